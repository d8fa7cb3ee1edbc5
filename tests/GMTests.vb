<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'GM reads config.xml and tc.dll beside the program, which the test host runs from a copy of its own.
Public Class ShippedFiles
    ''' <summary>
    ''' The folder of the assembly holding DSet can differ from the host's BaseDirectory, which is
    ''' why the files are copied across.
    ''' </summary>
    Public Shared ReadOnly AppDir As String = Path.GetDirectoryName(GetType(DSet).Assembly.Location)

    Public Sub New()
        For Each Name As String In {"config.xml", "tc.dll"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name), Path.Combine(AppDir, Name), True)
        Next
        ' loadPreference runs first because it is what sets DBPath, as PreferenceTests shows.
        loadPreference()
        ReloadDB()
    End Sub
End Class

Public Class ConversionTests
    Implements IClassFixture(Of ShippedFiles)

    <Fact>
    Public Sub TelegraphCodesFromEitherTable()
        Assert.Equal("0022 2429 7193 1032", ToTele("中文电报", ChineseType.Simplified))
        Assert.Equal("0022 2429 7193 1032", ToTele("中文電報", ChineseType.Traditional))
        ' The ASCII run "1a," passes through as a single token. 丂, missing from the table, becomes
        ' ????.
        Assert.Equal("0022 1a, ???? 2429", ToTele("中1a,丂文", ChineseType.Simplified))
        ' Simplified 报 is not in the Traditional table and so yields ????. The space in the source
        ' adds no extra token.
        Assert.Equal("???? 1032", ToTele("报 報", ChineseType.Traditional))
    End Sub

    <Fact>
    Public Sub ToSimpCKeepsWhatNotTranLists()
        Assert.Equal("电报码中文", ToSimpC("電報碼中文"))
        ' The fixture is shared across the class, so the added aword row is removed in Finally to
        ' keep NotTran unchanged for other tests.
        Dim Kept As DataRow = GDS.NotTran.Rows.Add("報")
        Try
            Assert.Equal("电報码中文", ToSimpC("電報碼中文"))
        Finally
            GDS.NotTran.Rows.Remove(Kept)
        End Try
    End Sub

    <Fact>
    Public Sub PinyinOfSimplifiedAsOfTraditional()
        Assert.Equal("zhōng wén", GetPinYin("中文"))
        Assert.Equal("diàn 1 bào，zhōng", GetPinYin("电1报，中"))
        Assert.Equal(GetPinYin("電1報，中"), GetPinYin("电1报，中"))
    End Sub

    <Fact>
    Public Sub LongPinyinSplitsIntoLinesOf35()
        ' 72 characters split as 35, 35 and 2, so element 0 is "3".
        Assert.Equal({"3", New String("a"c, 35), New String("b"c, 35), "cc"}, SplitStringPinYin(New String("a"c, 35) & New String("b"c, 35) & "cc"))
    End Sub
End Class

Public Class PreferenceTests
    Implements IClassFixture(Of ShippedFiles)

    Private ReadOnly Config As String = Path.Combine(ShippedFiles.AppDir, "config.xml")

    <Fact>
    Public Sub SharedFolderMovesDBPathOnlyWhereItExists()
        ' Trimming the trailing "/" keeps DBPath from doubling the separator. The temp folder
        ' exists, so the shared path takes effect.
        AlwaysTop = True : ShareDB = True : ShareDBPath = Path.GetTempPath().TrimEnd("/"c)
        savePreference()
        AlwaysTop = False : ShareDB = False
        loadPreference()
        Assert.Contains("<AlwaysTop>Y</AlwaysTop>", File.ReadAllText(Config))
        Assert.True(AlwaysTop And ShareDB)
        Assert.Equal(ShareDBPath & "\tc.dll", DBPath)

        ' This folder does not exist, so after the reload DBPath falls back to the program folder.
        ShareDBPath = "/no/such/folder"
        savePreference()
        loadPreference()
        Assert.Equal(ShippedFiles.AppDir & "\tc.dll", DBPath)
    End Sub
End Class

'The licence records go to a registry key and a file of the tests' own, not the program's.
Public Class LicenceTests

    ''' <summary>
    ''' xUnit runs this before every test. It deletes the test key tree (False means no error if it
    ''' is missing), points all three paths at that tree, and deletes the temp file so that each
    ''' test starts with no install-date file.
    ''' </summary>
    Public Sub New()
        My.Computer.Registry.CurrentUser.DeleteSubKeyTree("Software\TeleCodeToolTests", False)
        KeyPath = "HKEY_CURRENT_USER\Software\TeleCodeToolTests\Key\"
        RegPath = "HKEY_CURRENT_USER\Software\TeleCodeToolTests\Reg\"
        ExpPath = "HKEY_CURRENT_USER\Software\TeleCodeToolTests\Exp\"
        ExpFile = Path.GetTempFileName()
        File.Delete(ExpFile)
    End Sub

    <Fact>
    Public Sub ProductKeyIsMadeOnceWithItsInstallDate()
        ' The first call creates the key. The second must return the same one, and its last 4
        ' characters are the CRC of the first 12.
        ProductKey = ReadProductKey()
        Assert.Equal(16, ProductKey.Length)
        Assert.Equal(GetCRC(ProductKey.Substring(0, 12)), ProductKey.Substring(12))
        Assert.Equal(ProductKey, ReadProductKey())
        CheckRegister()
        Assert.Equal(Today, ExpDate)
    End Sub

    <Fact>
    Public Sub ExpDateIsTheEarlierRecordThatCanBeRead()
        ' An empty record does not parse, so a single readable record decides ExpDate. With two
        ' records the earlier wins, and with none ExpDate stays Nothing.
        InstallDates(#1/2/2026#, Nothing)
        Assert.Equal(#1/2/2026#, ExpDate)
        InstallDates(Nothing, #3/4/2026#)
        Assert.Equal(#3/4/2026#, ExpDate)
        InstallDates(#3/4/2026#, #1/2/2026#)
        Assert.Equal(#1/2/2026#, ExpDate)
        InstallDates(Nothing, Nothing)
        Assert.Equal(Nothing, ExpDate)
    End Sub

    <Fact>
    Public Sub WrongStoredKeyDoesNotRegister()
        ProductKey = ReadProductKey()
        SKey = GenKey(ProductKey)
        ' HashKey is the 8 characters starting at index 3, the registry value name that
        ' CheckRegister reads.
        HashKey = ProductKey.Substring(3, 8)
        My.Computer.Registry.SetValue(RegPath, HashKey, "WRONG" & SKey)
        CheckRegister()
        Assert.False(IsRegister)
    End Sub

    Private Sub InstallDates(ByVal InRegistry As Date, ByVal InFile As Date)
        ' The date is written with the same format and keys that CheckRegister decodes with.
        ' Nothing writes an empty string.
        My.Computer.Registry.SetValue(ExpPath, "EVZIP", If(InRegistry = Nothing, "", EString(Format(InRegistry, " yyyy  MM ddYYYY"), "3edcxsw2")))
        File.WriteAllText(ExpFile, If(InFile = Nothing, "", EString(Format(InFile, " yyyy  MM ddYYYY"), "ytrewqas")))
        CheckRegister()
    End Sub
End Class
