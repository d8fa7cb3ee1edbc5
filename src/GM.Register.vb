Option Strict Off
Option Explicit On

Imports System.Globalization

Partial Module GM

    'IsRegister: the registration key that frmRegister stored for this product key is SKey.
    'ExpDate: the earlier of the two install-date records that ReadProductKey wrote; unset where neither can be read.
    Public Sub CheckRegister()
        Dim RegKey As String = My.Computer.Registry.GetValue(RegPath, HashKey, "") & ""
        IsRegister = (RegKey <> "" And RegKey = SKey)

        Dim Records As New List(Of String)
        Records.Add(DString(My.Computer.Registry.GetValue(ExpPath, "EVZIP", "") & "", "3edcxsw2"))
        If My.Computer.FileSystem.FileExists(ExpFile) Then
            Records.Add(DString(My.Computer.FileSystem.ReadAllText(ExpFile).Trim, "ytrewqas"))
        End If
        ExpDate = Nothing
        For Each PD As String In Records
            Dim D As Date
            If Date.TryParseExact(PD, " yyyy  MM ddYYYY", CultureInfo.InvariantCulture, DateTimeStyles.None, D) Then
                If ExpDate = Nothing Or D < ExpDate Then ExpDate = D
            End If
        Next
    End Sub
End Module
