Option Strict Off
Option Explicit On

'The typed DataSet over tc.dll: a table for each lookup of GM, whose Select hands back its own row class.
Partial Public Class DSet
    Inherits DataSet

    ''' <summary>
    ''' Each table gets only String columns, in the order given, so Pinyin holds CWord then Spell.
    ''' The lambda is what lets the generic table create rows of this file's own row classes.
    ''' </summary>
    Public ReadOnly Pinyin As New DSetTable(Of PinyinRow)("Pinyin", Function(rb) New PinyinRow(rb), "CWord", "Spell")
    Public ReadOnly TelecodeCN As New DSetTable(Of TelecodeCNRow)("TelecodeCN", Function(rb) New TelecodeCNRow(rb), "uword", "tcode")
    Public ReadOnly TelecodeTW As New DSetTable(Of TelecodeTWRow)("TelecodeTW", Function(rb) New TelecodeTWRow(rb), "uword", "tcode")
    Public ReadOnly NotTran As New DSetTable(Of NotTranRow)("NotTran", Function(rb) New NotTranRow(rb), "aword")
    ''' <summary>
    ''' SysData is a plain DataTable with no columns declared here, so its rows are ordinary
    ''' DataRows. A Fill through an adapter adds whatever columns the query returns, since that is
    ''' the default missing-schema action of a data adapter.
    ''' </summary>
    Public ReadOnly SysData As New DataTable("SysData")

    Public Sub New()
        Me.DataSetName = "DSet"
        ' The tables appear in Tables in the order of this array.
        Me.Tables.AddRange(New DataTable() {Pinyin, TelecodeCN, TelecodeTW, NotTran, SysData})
    End Sub

    Public Class DSetTable(Of TRow As DataRow)
        Inherits DataTable

        ''' <summary>
        ''' NewRowFromBuilder calls this factory. It makes NewRow, Rows.Add and adapter Fill produce
        ''' TRow instances instead of plain DataRows.
        ''' </summary>
        Private ReadOnly NewRowOf As Func(Of DataRowBuilder, TRow)

        ''' <summary>
        ''' With no ColumnNames the table starts without columns until something fills it.
        ''' </summary>
        Public Sub New(ByVal TableName As String, ByVal NewRowOf As Func(Of DataRowBuilder, TRow), ByVal ParamArray ColumnNames() As String)
            MyBase.New(TableName)
            Me.NewRowOf = NewRowOf
            For Each ColumnName As String In ColumnNames
                Me.Columns.Add(ColumnName, GetType(String))
            Next
        End Sub

        ''' <summary>
        ''' This must name the same class that NewRowOf returns, because DataTable uses it as the
        ''' type of its rows.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(TRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return NewRowOf(builder)
        End Function
    End Class

    Public Class PinyinRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        ''' <summary>
        ''' If Spell holds DBNull, CStr makes this property throw InvalidCastException rather than
        ''' return an empty string.
        ''' </summary>
        Public ReadOnly Property Spell() As String
            Get
                Return CStr(Me("Spell"))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' TelecodeCNRow and TelecodeTWRow share this base, so code can read tcode from rows of either
    ''' table through one type.
    ''' </summary>
    Public Class TelecodeRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public ReadOnly Property tcode() As String
            Get
                Return CStr(Me("tcode"))
            End Get
        End Property
    End Class

    Public Class TelecodeCNRow
        Inherits TelecodeRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
    End Class

    Public Class TelecodeTWRow
        Inherits TelecodeRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
    End Class

    ''' <summary>
    ''' This row class adds no accessor, so its single aword column is read by name.
    ''' </summary>
    Public Class NotTranRow
        Inherits DataRow

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
        End Sub
    End Class
End Class

Namespace DSetTableAdapters

    'What the five table adapters share: Fill clears the table, then reads it whole from tc.dll.
    Public MustInherit Class DSetTableAdapter

        ''' <summary>
        ''' Clearing first makes a second Fill replace the rows instead of appending duplicates,
        ''' since the tables have no primary key. The query is built from the table's own name, so
        ''' that name must match a table in the database. Using disposes the connection even when
        ''' Fill throws. The return value is the count of rows added.
        ''' </summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            dataTable.Clear()
            Using Connection As New OleDb.OleDbConnection(My.Settings.tcConnectionString)
                Return New OleDb.OleDbDataAdapter("SELECT * FROM " & dataTable.TableName, Connection).Fill(dataTable)
            End Using
        End Function
    End Class

    ''' <summary>
    ''' None of the five adapters adds anything to the base class. Any of them can fill any table,
    ''' because the table passed in decides what is read.
    ''' </summary>
    Public Class PinyinTableAdapter
        Inherits DSetTableAdapter
    End Class

    Public Class TelecodeCNTableAdapter
        Inherits DSetTableAdapter
    End Class

    Public Class TelecodeTWTableAdapter
        Inherits DSetTableAdapter
    End Class

    Public Class NotTranTableAdapter
        Inherits DSetTableAdapter
    End Class

    Public Class SysDataTableAdapter
        Inherits DSetTableAdapter
    End Class
End Namespace
