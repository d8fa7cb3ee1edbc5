Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Xml
Imports System.Management


Partial Module GM
    ''' <summary>
    ''' Shared in-memory dataset that the lookup functions below query; ReloadDB refills its Pinyin,
    ''' TelecodeTW, TelecodeCN, NotTran and SysData tables from the database at DBPath.
    ''' </summary>
    Public GDS As New DSet
    ''' <summary>
    ''' Each adapter is discarded and recreated by ReloadDB, so after a reload it binds to the
    ''' connection string built from the current DBPath.
    ''' </summary>
    Public GTAPinyin As DSetTableAdapters.PinyinTableAdapter
    Public GTACN As DSetTableAdapters.TelecodeCNTableAdapter
    Public GTATW As DSetTableAdapters.TelecodeTWTableAdapter
    Public GTANotTran As DSetTableAdapters.NotTranTableAdapter
    Public GTASysData As DSetTableAdapters.SysDataTableAdapter

    ''' <summary>
    ''' Chooses which telecode table ToTele searches: Simplified uses TelecodeCN, and any other
    ''' value uses TelecodeTW.
    ''' </summary>
    Public Enum ChineseType
        Simplified = 0
        Traditional = 1
    End Enum

    Public EKey As String = "1qazxsw2"
    ''' <summary>
    ''' DES key buffer shared by EString and DString; each call overwrites it with the UTF-8 bytes
    ''' of the first eight characters of its key argument.
    ''' </summary>
    Public key() As Byte = New Byte(7) {}
    ''' <summary>
    ''' Fixed eight-byte initialization vector used by both EString and DString; text encrypted by
    ''' one decrypts with the other only when both use this same IV and key text.
    ''' </summary>
    Public IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
    Enum CryptoAction
        ActionEncrypt = 1
        ActionDecrypt = 2
    End Enum

    ''' <summary>
    ''' Preference globals: loadPreference fills AlwaysTop, ShareDB, ShareDBPath and the derived
    ''' DBPath, and savePreference writes back all but DBPath.
    ''' </summary>
    Public AlwaysTop As Boolean = True, ShareDB As Boolean = False, DBPath As String = "", ShareDBPath As String = "", DSN As String = "", MName As String = Environment.MachineName
    Public AppName As String = "電報碼中文工具"

    ''' <summary>
    ''' Registry location of the encrypted product key value "TPK" that ReadProductKey reads or
    ''' creates.
    ''' </summary>
    Public KeyPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\BraviRen\GE\"
    Public RegPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\TDT\SE\"
    ''' <summary>
    ''' Registry location of the encrypted first-run date value "EVZIP", written only when it is
    ''' still empty.
    ''' </summary>
    Public ExpPath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\TPoo\EDZIP\"
    Public IsRegister As Boolean = False, ProductKey As String, HashKey As String, SKey As String
    ''' <summary>
    ''' File in the system folder that ReadProductKey creates once, holding the first-run date
    ''' encrypted with its own key text.
    ''' </summary>
    Public ExpFile As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\tlog.sys"
    Public ExpDate As Date
    ''' <summary>
    ''' Supplies the processor identifier that ReadProductKey folds into a newly generated key.
    ''' </summary>
    Public CI As New clsComputerInfo


    ''' <summary>
    ''' Step order matters: loadPreference sets DBPath before ReloadDB builds its connection string,
    ''' and ProductKey must exist before GenKey and the Substring(3, 8) call read it; any exception
    ''' shows its message and ends the process.
    ''' </summary>
    Public Sub SystemStart()
        Try
            loadPreference()
            ReloadDB()
            ProductKey = ReadProductKey()
            SKey = GenKey(ProductKey)
            ' Characters 3 through 10 of the product key; a key shorter than 11 characters throws
            ' here and stops startup.
            HashKey = ProductKey.Substring(3, 8)
            CheckRegister()
            CheckExpiration()
        Catch ex As Exception
            MsgBox(ex.Message)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Only unregistered copies are checked; the day count is today minus ExpDate, so an ExpDate 10
    ''' days ago gives 10 and passes, while 31 days ago or any future date (negative count) shows
    ''' the license dialog.
    ''' </summary>
    Public Sub CheckExpiration()
        If Not IsRegister Then
            Dim myTimespan As TimeSpan = Today - ExpDate
            Dim TotalDate As Integer = myTimespan.Days
            If (TotalDate > 30 Or TotalDate < 0) Then
                Dim frm As New frmLic
                frmLic.ShowDialog()
                ' Whether or not the registration form is shown, the End that follows terminates
                ' the application.
                If frmLic.IsR Then
                    Dim frm2 As New frmRegister
                    frm2.ShowInTaskbar = True
                    frm2.ShowDialog()
                End If
                End
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the Jet OLE DB connection string from DBPath and stores it in the application
    ''' setting, then recreates each adapter and fills its table in GDS; any failure shows one
    ''' generic message and is not rethrown.
    ''' </summary>
    Public Sub ReloadDB()
        Try
            My.Settings("tcConnectionString") = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + GM.DBPath + ";Persist Security Info=True;" _
                         & "OLE DB Services=-1;" _
                         & "Jet OLEDB:Database Password=<DB_PASSWORD>"

            GTAPinyin = Nothing
            GTATW = Nothing
            GTACN = Nothing
            GTANotTran = Nothing
            GTASysData = Nothing


            GTAPinyin = New DSetTableAdapters.PinyinTableAdapter()
            GTACN = New DSetTableAdapters.TelecodeCNTableAdapter()
            GTATW = New DSetTableAdapters.TelecodeTWTableAdapter()
            GTANotTran = New DSetTableAdapters.NotTranTableAdapter()
            GTASysData = New DSetTableAdapters.SysDataTableAdapter()
            GTAPinyin.Fill(GDS.Pinyin)
            GTATW.Fill(GDS.TelecodeTW)
            GTACN.Fill(GDS.TelecodeCN)
            GTANotTran.Fill(GDS.NotTran)
            GTASysData.Fill(GDS.SysData)
        Catch ex As Exception
            MsgBox("資料庫檔案讀取錯誤 !!")
        End Try
    End Sub

    ''' <summary>
    ''' Converts text one character at a time: characters with a row in NotTran are copied
    ''' unchanged, and every other character goes through StrConv to simplified Chinese with locale
    ''' 0x804. For "AB" where only "A" has a NotTran row, "A" is kept and "B" is converted.
    ''' </summary>
    Public Function ToSimpC(ByVal SC As String) As String
        Dim CWord As String, TmpString As String = "", Dr() As DSet.NotTranRow
        For i As Integer = 0 To SC.Length - 1
            CWord = SC.Substring(i, 1)
            ' Doubling single quotes keeps an apostrophe in the input from breaking the
            ' DataTable.Select filter expression.
            Dr = GDS.NotTran.Select("aword='" & CWord.Replace("'", "''") & "'")
            If Dr.Length > 0 Then
                TmpString &= CWord
            Else
                TmpString &= StrConv(CWord, vbSimplifiedChinese, &H804)
            End If
        Next
        Return TmpString
    End Function

    ''' <summary>
    ''' Splits text into chunks of at most 35 characters; element 0 holds the chunk count as text
    ''' and elements 1 onward hold the chunks. For 80 characters it returns "3", then characters
    ''' 0-34, 35-69 and 70-79. For exactly 70 characters a third, empty chunk is produced and
    ''' counted, and empty input gives "1" plus one empty chunk.
    ''' </summary>
    Public Function SplitStringPinYin(ByVal Pinyin As String) As String()
        Dim PinArray() As String = New String(0) {}, Start As Long = 0, L As Long = Pinyin.Length()
        ' The upper bound Int(L / 35) + 1 leaves one slot for the count plus one for each chunk,
        ' including a final partial or empty chunk.
        ReDim PinArray(Int(L / 35) + 1)
        While True
            If L >= ((Start + 1) * 35) Then
                PinArray(Start + 1) = Pinyin.Substring(Start * 35, 35)
            Else
                PinArray(Start + 1) = Pinyin.Substring(Start * 35, Pinyin.Length - (Start * 35))
                Exit While
            End If
            Start += 1
        End While
        ' Start is the zero-based index of the last chunk written, so Start + 1 is the count.
        PinArray(0) = (Start + 1).ToString
        Return PinArray
    End Function

    ''' <summary>
    ''' Whole input is converted to traditional characters, then each character that is not a digit,
    ''' letter, punctuation, separator, white space or symbol is replaced by the first matching
    ''' Spell in the Pinyin table, or "????" when there is none; all other characters are copied. If
    ''' a character's Spell is "zhong", that character followed by "!" traces to "zhong " and then,
    ''' after the trim before punctuation, "zhong!".
    ''' </summary>
    Public Function GetPinYin(ByVal Sor As String) As String
        Dim Dr() As DSet.PinyinRow, CW As String, C As Char, SPre As Char, Result As String = "", Spell As String = "", PreNum As Boolean = False
        Sor = StrConv(Sor, vbTraditionalChinese, &H804)
        For Each C In Sor.Trim.ToCharArray()
            ' SPre is the last character already emitted; it is only compared when Result is
            ' non-empty, since the Result = "" test covers the empty case.
            If Result = "" Then
                SPre = CChar("")
            Else
                SPre = Result.Substring(Result.Length - 1, 1)
            End If

            If Not Char.IsDigit(C) And Not Char.IsUpper(C) And Not Char.IsLower(C) And Not Char.IsPunctuation(C) And Not Char.IsSeparator(C) And Not Char.IsWhiteSpace(C) And Not Char.IsSymbol(C) Then
                ' No quote escaping is needed because an apostrophe counts as punctuation and
                ' never reaches this branch.
                Dr = GDS.Pinyin.Select("CWord='" & C & "'")
                If Dr.Length > 0 Then
                    CW = Dr(0).Spell.Trim()
                Else
                    CW = "????"
                End If
                ' A syllable gets a leading space only when it follows other text that does not
                ' already end in a space, punctuation, separator or symbol; it always gets a
                ' trailing space.
                If Result = "" Or (SPre = " ") Or (Char.IsPunctuation(SPre) Or Char.IsSeparator(SPre) Or Char.IsWhiteSpace(SPre) Or Char.IsSymbol(SPre)) Then
                    Spell = CW & " "
                Else
                    Spell = " " & CW & " "
                End If
                PreNum = True
            Else
                ' Directly after a syllable, an input space is dropped because the syllable
                ' already ended with one, and punctuation or a symbol first trims that trailing
                ' space so it sits against the syllable.
                If PreNum Then
                    If C.ToString = " " Then
                        Spell = ""
                    Else
                        Spell = C.ToString
                    End If
                    If (Char.IsPunctuation(C) Or Char.IsSeparator(C) Or Char.IsWhiteSpace(C) Or Char.IsSymbol(C)) Then
                        Result = Result.Trim
                    End If

                Else
                    Spell = C.ToString
                End If
                PreNum = False
            End If
            Result &= Spell
        Next
        Return Result.Trim
    End Function

    ''' <summary>
    ''' Same character scan as GetPinYin, but each Chinese character becomes its tcode from the
    ''' table chosen by CT, or "????" when missing. Codes are separated by single spaces: two
    ''' characters with codes 1111 and 2222 give "1111 " then "1111 2222 ", trimmed to "1111 2222".
    ''' </summary>
    Public Function ToTele(ByVal Sor As String, ByVal CT As ChineseType) As String
        Dim C As Char, CW As String, Result As String = "", SPre As Char, PreNum As Boolean = False
        For Each C In Sor.Trim.ToCharArray()
            If Result = "" Then
                SPre = CChar("")
            Else
                SPre = Result.Substring(Result.Length - 1, 1)
            End If
            If Not Char.IsDigit(C) And Not Char.IsUpper(C) And Not Char.IsLower(C) And Not Char.IsPunctuation(C) And Not Char.IsSeparator(C) And Not Char.IsWhiteSpace(C) And Not Char.IsSymbol(C) Then
                Select Case CT
                    Case GM.ChineseType.Simplified
                        ' As in GetPinYin, an apostrophe is punctuation and never reaches this
                        ' lookup, so the filter needs no escaping.
                        Dim Dr() As DSet.TelecodeCNRow = GDS.TelecodeCN.Select("uword='" & C & "'")
                        If Dr.Length > 0 Then
                            CW = Dr(0).tcode.Trim
                        Else
                            CW = "????"
                        End If
                    Case Else
                        Dim Dr() As DSet.TelecodeTWRow = GDS.TelecodeTW.Select("uword='" & C & "'")
                        If Dr.Length > 0 Then
                            CW = Dr(0).tcode.Trim
                        Else
                            CW = "????"
                        End If
                End Select
                If Result = "" Or SPre = " " Then
                    Result &= CW & " "
                Else
                    Result &= " " & CW & " "
                End If

                PreNum = True
            Else
                ' A space right after a code is dropped because the code already added its own
                ' trailing space; unlike GetPinYin, punctuation does not trim that space.
                If PreNum Then
                    If C.ToString = " " Then
                        Result &= ""
                    Else
                        Result &= C.ToString
                    End If
                Else
                    Result &= C.ToString
                End If
                PreNum = False
            End If
        Next
        Return Result.Trim
    End Function

    ''' <summary>
    ''' Reads config.xml from the application folder: AlwaysTop is true only for "Y" in any case,
    ''' DBMode "1" means local and any other text means shared, and DBPath is recalculated. A
    ''' missing node raises an exception that is reported, leaving the later globals at their
    ''' previous values.
    ''' </summary>
    Public Sub loadPreference()
        Dim f As String, xml As Xml.XmlDocument = New Xml.XmlDocument
        Try
            ' Clearing the resolver keeps XmlDocument.Load from fetching external DTDs or
            ' entities.
            xml.XmlResolver = Nothing
            xml.Load(My.Application.Info.DirectoryPath & "\config.xml")
            Dim node As XmlNode = xml.SelectSingleNode("/Telecode/AlwaysTop")
            f = node.InnerText
            If f.ToUpper = "Y" Then
                AlwaysTop = True
            Else
                AlwaysTop = False
            End If

            node = xml.SelectSingleNode("/Telecode/DBMode")
            f = node.InnerText
            If f.ToUpper = "1" Then
                ShareDB = False
            Else
                ShareDB = True
            End If

            node = xml.SelectSingleNode("/Telecode/DBPath")
            f = node.InnerText
            ShareDBPath = f


            ' The local tc.dll path is set first so it stays in effect unless shared mode is on,
            ' ShareDBPath is non-empty and that directory exists.
            DBPath = My.Application.Info.DirectoryPath & "\tc.dll"
            If ShareDB Then
                If f <> "" Then
                    If My.Computer.FileSystem.DirectoryExists(f) Then
                        DBPath = ShareDBPath & "\tc.dll"
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Config.xml 參數讀取錯誤 : " & ex.Message, MsgBoxStyle.Exclamation, AppName)
        Finally
            xml = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes the current preferences back into the existing config.xml, which must already contain
    ''' all three nodes. Shared mode is saved as "2", which loadPreference reads back as shared
    ''' because only "1" means local.
    ''' </summary>
    Public Sub savePreference()
        Dim xml As Xml.XmlDocument = New Xml.XmlDocument
        Try
            xml.XmlResolver = Nothing
            xml.Load(My.Application.Info.DirectoryPath & "\config.xml")
            Dim node As XmlNode = xml.SelectSingleNode("/Telecode/AlwaysTop")
            If AlwaysTop Then
                node.InnerText = "Y"
            Else
                node.InnerText = "N"
            End If
            node = xml.SelectSingleNode("/Telecode/DBMode")
            If ShareDB Then
                node.InnerText = "2"
            Else
                node.InnerText = "1"
            End If
            node = xml.SelectSingleNode("/Telecode/DBPath")
            node.InnerText = ShareDBPath
            xml.Save(My.Application.Info.DirectoryPath & "\config.xml")
        Catch ex As Exception
            MsgBox("Config.xml 參數寫入錯誤 : " & ex.Message, MsgBoxStyle.Exclamation, AppName)
        Finally
            xml = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stored key decrypted when TPK exists; otherwise builds a 16-character key. It is
    ''' "S" plus alphabet characters for day, year mod 35, an A/P flag with a minute character,
    ''' month and hour, then five processor-id characters, then a four-character GetCRC value. The
    ''' new key is stored encrypted, and the first-run date is recorded in the registry and ExpFile
    ''' if they are absent.
    ''' </summary>
    Public Function ReadProductKey() As String
        Dim PKey As String = ""

        Dim Crc As String
        Dim Chars() As Char = "SW23O1QAMKI89TGBNZXLPEDCVFR45UJHY67".ToCharArray
        Dim C, Y, M, D, h, m1 As String
        Dim PT As Integer
        Dim IV As Integer
        Dim rn As Integer

        PKey = My.Computer.Registry.GetValue(KeyPath, "TPK", "")
        If IsNothing(PKey) Then PKey = ""


        If PKey = "" Then

            Dim Ti As DateTime = DateAndTime.Now
            Randomize()

            ' Day (1-31), hour (0-23) and month (1-12) index the 35-character alphabet directly,
            ' but the year needs Mod 35 to stay inside it.
            PT = Ti.Year Mod 35
            Y = Chars(PT)

            PT = Ti.Month
            M = Chars(PT)

            PT = Ti.Day
            D = Chars(PT)

            PT = Ti.Hour
            h = Chars(PT)

            PT = Ti.Minute
            ' Minutes 35-59 are written as "P" plus the character at minute minus 35, and minutes
            ' 0-34 as "A" plus the character at the minute; minute 47 becomes "P" and index 12.
            If PT >= 35 Then
                m1 = "P"
                PT = PT - 35
            Else
                m1 = "A"
            End If
            m1 = m1 & Chars(PT)

            PKey = "S" & D & Y & m1 & M & h

            Dim CO As String
            Try
                CO = CI.GetProcessorId.ToUpper
            Catch ex As Exception
                CO = ""
            End Try
            ' Keeps only the last five characters of the upper-cased processor id; shorter ids are
            ' padded by the loop below.
            If CO.Length >= 5 Then
                CO = CO.Substring(CO.Length - 5, 5)
            End If

            ' Appends random characters until CO has five; a five-character or longer id skips the
            ' loop, and an empty id gets five random ones. Codes 49-57 are ASCII "1"-"9", and
            ' codes 65-90 are "A"-"Z".
            For PT = CO.Length To 4
                IV = Int(2 * Rnd() + 1)
                If IV = 1 Then
                    rn = CInt(Int(9 * Rnd()) + 49)
                Else
                    rn = CInt(Int(26 * Rnd()) + 65)
                End If

                CO = CO & Chr(rn)
            Next

            PKey = PKey & CO

            ' GetCRC reads the first 12 characters, exactly the length built so far.
            Crc = GetCRC(PKey)

            CO = CI.GetProcessorId

            PKey = PKey & Crc
            My.Computer.Registry.SetValue(KeyPath, "TPK", GM.EString(PKey, "rewqvcxz"))

            ' The same formatted date is encrypted with different key text for the registry value
            ' and for ExpFile.
            Dim PD As String = Format(Today, " yyyy  MM ddYYYY")

            Dim EV As String = My.Computer.Registry.GetValue(ExpPath, "EVZIP", "")
            If IsNothing(EV) Then EV = ""
            If EV = "" Then
                My.Computer.Registry.SetValue(ExpPath, "EVZIP", GM.EString(PD, "3edcxsw2"))
            End If

            If Not My.Computer.FileSystem.FileExists(ExpFile) Then
                Dim nF As New System.IO.FileStream(ExpFile, System.IO.FileMode.Create)
                Dim sw As New StreamWriter(nF)
                sw.WriteLine(GM.EString(PD, "ytrewqas"))
                sw.Close()
                nF.Close()
            End If
        Else
            PKey = GM.DString(PKey, "rewqvcxz")
        End If

        Return PKey

    End Function

    ''' <summary>
    ''' Same generation as ReadProductKey, except the five characters after the date part are always
    ''' random instead of taken from the processor id.
    ''' </summary>
    Public Function ReadProductKey_BK() As String
        Dim PKey As String = "", i As Long, PTemp As String = ""

        Dim Crc As String
        Dim Chars() As Char = "SW23O1QAMKI89TGBNZXLPEDCVFR45UJHY67".ToCharArray
        Dim C, Y, M, D, h, m1 As String
        Dim PT As Integer
        Dim IV As Integer
        Dim rn As Integer

        PKey = My.Computer.Registry.GetValue(KeyPath, "TPK", "")
        If IsNothing(PKey) Then PKey = ""


        If PKey = "" Then

            Dim Ti As DateTime = DateAndTime.Now
            Randomize()

            PT = Ti.Year Mod 35
            Y = Chars(PT)

            PT = Ti.Month
            M = Chars(PT)

            PT = Ti.Day
            D = Chars(PT)

            PT = Ti.Hour
            h = Chars(PT)

            PT = Ti.Minute
            If PT >= 35 Then
                m1 = "P"
                PT = PT - 35
            Else
                m1 = "A"
            End If
            m1 = m1 & Chars(PT)

            PKey = "S" & D & Y & m1 & M & h
            For PT = 0 To 4
                IV = Int(2 * Rnd() + 1)
                If IV = 1 Then
                    rn = CInt((Int(9 * Rnd()) + 49))
                Else
                    rn = CInt((Int(26 * Rnd()) + 65))
                End If
                PKey = PKey & Chr(rn)
            Next
            Crc = GetCRC(PKey)

            PKey = PKey & Crc
            My.Computer.Registry.SetValue(KeyPath, "TPK", GM.EString(PKey, "rewqvcxz"))

            Dim PD As String = Format(Today, " yyyy  MM ddYYYY")

            Dim EV As String = My.Computer.Registry.GetValue(ExpPath, "EVZIP", "")
            If IsNothing(EV) Then EV = ""
            If EV = "" Then
                My.Computer.Registry.SetValue(ExpPath, "EVZIP", GM.EString(PD, "3edcxsw2"))
            End If

            If Not My.Computer.FileSystem.FileExists(ExpFile) Then
                Dim nF As New System.IO.FileStream(ExpFile, System.IO.FileMode.Create)
                Dim sw As New StreamWriter(nF)
                sw.WriteLine(GM.EString(PD, "ytrewqas"))
                sw.Close()
                nF.Close()
            End If
        Else
            PKey = GM.DString(PKey, "rewqvcxz")
        End If

        Return PKey

    End Function

    ''' <summary>
    ''' Derives a 20-character key from a product key of at least 16 characters. A seed I3 weights
    ''' characters 0-15; T = I3 Mod 20 picks the first output slot and n = I3 Mod 16 picks the first
    ''' five-character window. Slots are filled T..19 then 0..T-1. If the key is too short, the
    ''' exception is shown and "" is returned.
    ''' </summary>
    Public Function GenKey(ByVal PKey As String) As String
        Dim ChK As String = "QIRUT3J5GZM6XY78ALSKFH21PWO4E9DNCBV"
        Dim i As Integer, rf As Integer, T As Integer = 0, n As Integer, I3 As Integer, I1 As Integer, I2 As Integer
        Dim Chars() As Char = ChK.ToCharArray, PC() As Char = PKey.ToCharArray
        Dim SK(20) As Char
        GenKey = ""
        Try
            I3 = 24
            For i = 0 To 5
                I3 = I3 + Asc(PC(i + 10)) * (i + 1) - i
            Next
            For i = 0 To 9
                I3 = I3 + Asc(PC(i)) * (i + 1) + i
            Next
            T = I3 Mod 20
            n = I3 Mod 16
            ' VB evaluates the For bounds once, so reusing T as a window index inside the loop
            ' does not change which slots are visited.
            For i = T To T + 19
                If i > 19 Then
                    rf = i - 20
                Else
                    rf = i
                End If

                For Y As Integer = n To n + 4
                    If Y > 15 Then
                        T = Y - 16
                    Else
                        T = Y
                    End If
                    ' I1 is never reset, so each slot depends on the windows of every slot filled
                    ' before it; the window index wraps at 16, so positions 14-18 read characters
                    ' 14, 15, 0, 1, 2.
                    I1 = I1 + ((Asc(PC(T)) + Y) * (rf + 1)) + I3
                Next
                I2 = I1 Mod 35
                SK(rf) = ChK.Chars(I2)
                n += 1
                ' n is reset only after it passes 16, so a window can start at 16, which the wrap
                ' above maps to characters 0-4.
                If n > 16 Then n = 0
            Next
            For i = 0 To 19 Step 1
                GenKey = GenKey & CStr(SK(i))
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, AppName)
        End Try
        Return GenKey
    End Function



    ''' <summary>
    ''' Needs at least 12 characters. It seeds I3 with 12 plus each of the first 12 character codes
    ''' times its position, then turns the triples 0-2, 3-5, 6-8 and 9-11 into one alphabet
    ''' character each (weights 3, 2, 1, plus I3, Mod 35), giving four characters.
    ''' </summary>
    Public Function GetCRC(ByVal PKey As String) As String
        Dim ChK As String = "Q1SC3W2D5VEF4BRG6NTH9MY8JUKI7LOPZAX"
        Dim i1 As Integer, I2 As Integer, I3 As Integer, i As Integer
        GetCRC = ""
        Dim Chars() As Char = ChK.ToCharArray, PC() As Char = PKey.ToCharArray

        I3 = 12
        For i = 0 To 11
            I3 = I3 + Asc(PC(i)) * (i + 1)
        Next
        For i = 0 To 9 Step 3

            I2 = Asc(PC(i)) * 3 + Asc(PC(i + 1)) * 2 + Asc(PC(i + 2)) + I3
            i1 = I2 Mod 35
            GetCRC = GetCRC & Chars(i1)
        Next
        Return GetCRC
    End Function

    ''' <summary>
    ''' Base64-decodes, DES-decrypts with the shared IV and a key from the first eight characters of
    ''' the key text, and reads the bytes as ASCII. The key text must yield exactly eight UTF-8
    ''' bytes. Any failure returns the exception message as the result instead of throwing, so
    ''' callers get that text in place of a decrypted value.
    ''' </summary>
    Public Function DString(ByVal stringToDecrypt As String, ByVal sEncryptionKey As String) As String
        Dim buf(stringToDecrypt.Length) As Byte

        Try
            key = System.Text.Encoding.UTF8.GetBytes(Left(sEncryptionKey, 8))
            Dim rij As New DESCryptoServiceProvider()
            buf = System.Convert.FromBase64String(stringToDecrypt)

            Dim ms As MemoryStream = New MemoryStream
            Dim cs As CryptoStream = New CryptoStream(ms, rij.CreateDecryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(buf, 0, buf.Length)
            cs.FlushFinalBlock()


            ' ASCII is also used by EString, so non-ASCII characters do not survive a round trip.
            DString = System.Text.Encoding.ASCII.GetString(ms.ToArray())

        Catch ex As Exception
            DString = ex.Message
        Finally

        End Try

        Return DString

    End Function

    ''' <summary>
    ''' Mirror of DString: ASCII bytes are DES-encrypted with the shared key and IV and returned as
    ''' Base64. On failure the exception message is returned as if it were ciphertext.
    ''' </summary>
    Public Function EString(ByVal stringToEncrypt As String, ByVal SEncryptionKey As String) As String
        Dim buf() As Byte
        Try

            key = System.Text.Encoding.UTF8.GetBytes(Left(SEncryptionKey, 8))

            Dim rij As New DESCryptoServiceProvider()

            buf = System.Text.Encoding.ASCII.GetBytes(stringToEncrypt)

            Dim ms As MemoryStream = New MemoryStream
            Dim cs As CryptoStream = New CryptoStream(ms, rij.CreateEncryptor(key, IV), CryptoStreamMode.Write)
            cs.Write(buf, 0, buf.Length)
            cs.FlushFinalBlock()

            EString = System.Convert.ToBase64String(ms.ToArray())

        Catch ex As Exception
            EString = ex.Message
        End Try

        Return EString
    End Function


    ''' <summary>
    ''' Returns the ASCII bytes of the password text itself.
    ''' </summary>
    Public Function CreateKey(ByVal strPassword As String) As Byte()
        Dim bytSalt() As Byte
        bytSalt = System.Text.Encoding.ASCII.GetBytes("salt")
        Dim deriver As PasswordDeriveBytes = New PasswordDeriveBytes(strPassword, bytSalt)
        Dim bytKey() As Byte
        bytKey = System.Text.Encoding.ASCII.GetBytes(strPassword)
        Return bytKey
    End Function

    ''' <summary>
    ''' Returns the ASCII bytes of the password text itself, the same bytes CreateKey returns for
    ''' the same input.
    ''' </summary>
    Public Function CreateIV(ByVal strPassword As String) As Byte()
        Dim bytSalt() As Byte
        bytSalt = System.Text.Encoding.ASCII.GetBytes("salt")
        Dim deriver As PasswordDeriveBytes = New PasswordDeriveBytes(strPassword, bytSalt)
        Dim bytIV() As Byte
        bytIV = System.Text.Encoding.ASCII.GetBytes(strPassword)
        Return bytIV
    End Function

End Module
