''' <summary>
''' Tests the scan reader, MAF-table reader, settings-file helpers and folder memory by calling them
''' directly, and checks the main window's title and tab count. PowrTunerScan and MafTable build the
''' input files in the shared test folder, and MainWindowJobTests uses them too. The readers report
''' through shared PublicVariables, so each test checks those after the call, and the fuel-cell
''' tests first clear GridData, which an earlier test may have left holding text. The settings tests
''' call FreshSettings so that they start from an empty settings file.
''' </summary>
Public Class ScanAndSettingsTests

    Public Shared Function PowrTunerScan(name As String) As String
        Return Files.Make(name, "RPM,MAF,LTFT,STFT,MAP(kPa),Spark,KR,TP %",
                          "1500,2500,2,1,40,24,0,10",
                          "2000,3000,4,-1,50,26,1.5,20",
                          "2400,3200,-2,0,60,28,0,30")
    End Function

    ''' <summary>
    ''' Row i reads Hertz 1500+125i with 2+i grams, so the default 81 rows run from Hertz 1500,2 to
    ''' Hertz 11500,82.
    ''' </summary>
    Public Shared Function MafTable(name As String, Optional rows As Integer = 81) As String
        Dim lines As New List(Of String) From {",Grams Per Second"}
        For i As Integer = 0 To rows - 1
            lines.Add("Hertz " & (1500 + 125 * i) & "," & (2 + i))
        Next
        Return Files.Make(name, lines.ToArray)
    End Function

    <Fact>
    Public Sub PowrTunerScanSetsFlagsAndCounts()
        Using d As New Dialogs()
            Assert.True(ImportScanData(PowrTunerScan("scan.csv")))
            Assert.Empty(d.Seen)
        End Using
        Assert.True(PublicVariables.MAFEnabled)
        Assert.True(PublicVariables.VEEnabled)
        Assert.True(PublicVariables.SparkDataEnabled)
        Assert.True(PublicVariables.STFTOptionEnabled)
        Assert.True(PublicVariables.TPSFilterAvailable)
        ' The counts are 7 for eight header names and 4 for the header plus three readings. Cell
        ' (0,3) is the RPM of the third reading.
        Assert.Equal(7, PublicVariables.ScanDataColumnCount)
        Assert.Equal(4, PublicVariables.ScanDataRowCount)
        Assert.Equal("2400", PublicVariables.ScanData(0, 3))
    End Sub

    <Fact>
    Public Sub FuelTrimCellsOneToFiveAreShiftedWithoutAWarning()
        ' The shift applies to the Edit Grid's data too, which an earlier test may have left as text.
        Array.Clear(PublicVariables.GridData, 0, PublicVariables.GridData.Length)
        Using d As New Dialogs()
            ' FT Cells 1 and 5 in column 4 must come back as 0 and 4, one lower, and no message
            ' may appear.
            Assert.True(ImportScanData(Files.Make("ftcell.csv", "RPM,MAF,LTFT,MAP(kPa),FT Cell", "1500,2500,2,40,1", "2000,3000,4,50,5")))
            Assert.Empty(d.Seen)
        End Using
        Assert.True(PublicVariables.FuelCellFilterEnabled)
        Assert.Equal({"0", "4"}, {PublicVariables.ScanData(4, 1), PublicVariables.ScanData(4, 2)})
    End Sub

    <Fact>
    Public Sub AppendedOneToFiveLogShiftsOnlyItsOwnCells()
        Array.Clear(PublicVariables.GridData, 0, PublicVariables.GridData.Length)
        Dim log As String = Files.Make("ftappend.csv", "RPM,MAF,LTFT,MAP(kPa),FT Cell", "1500,2500,2,40,1", "2000,3000,4,50,5")
        Using d As New Dialogs()
            Assert.True(ImportScanData(log))
            ' The second call appends the same log, and the result 0,4,0,4 shows the first log's
            ' cells were not shifted twice.
            Assert.True(ImportScanData(log, True))
            Assert.Empty(d.Seen)
        End Using
        Assert.Equal({"0", "4", "0", "4"}, {1, 2, 3, 4}.Select(Function(r) PublicVariables.ScanData(4, r)))
    End Sub

    <Fact>
    Public Sub ScanWithoutLtftEnablesNeitherMafNorVe()
        Assert.True(ImportScanData(Files.Make("nofuel.csv", "RPM,MAF,MAP(kPa)", "1500,2500,40")))
        Assert.False(PublicVariables.MAFEnabled)
        Assert.False(PublicVariables.VEEnabled)
    End Sub

    <Fact>
    Public Sub MafTableIsRead()
        Assert.True(ImportMAFTable(MafTable("maf.csv")))
        Assert.Equal("1500", PublicVariables.MAFTable(0, 0))
        Assert.Equal("11500", PublicVariables.MAFTable(0, 80))
        Assert.Equal("82", PublicVariables.MAFTable(1, 80))
    End Sub

    <Fact>
    Public Sub ShortMafTableFailsWithAMessage()
        Using d As New Dialogs("OK")
            ' A table of 40 rows instead of 81 is refused with exactly one message.
            Assert.False(ImportMAFTable(MafTable("short.csv", 40)))
            Assert.Single(d.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsRoundTripThroughIni()
        Files.FreshSettings()
        Dim ini As String = Files.Dir & "\settings.ini"
        File.Delete(Path.Combine(Files.Dir, "settings.ini"))
        Assert.Equal("none", ReadINI.sGetINI(ini, "Main", "LastScanPath", "none"))
        ReadINI.writeINI(ini, "Main", "LastScanPath", "/data/scans")
        ReadINI.writeINI(ini, "Main", "Index", "3")
        ReadINI.writeINI(ini, "Main", "LastScanPath", "/data/new")
        Assert.Equal("/data/new", ReadINI.sGetINI(ini, "Main", "LastScanPath", "none"))
        Assert.Equal("3", ReadINI.sGetINI(ini, "Main", "Index", "0"))
        Assert.Equal("x", ReadINI.sGetINI(ini, "Other", "Index", "x"))
        ' A 300-character default comes back cut to 254 characters.
        Assert.Equal(New String("a"c, 254), ReadINI.sGetINI(ini, "Main", "Missing", New String("a"c, 300)))
    End Sub

    <Fact>
    Public Sub FoldersPickedInOneRunAreOfferedInTheNext()
        Files.FreshSettings()
        ' The scan folder is saved, cleared in memory, and then loaded back from the settings.
        PublicVariables.LastScanLocation = "/data/scans"
        SaveLocations()
        PublicVariables.LastScanLocation = ""
        LoadLocations()
        Assert.Equal("/data/scans", PublicVariables.LastScanLocation)
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithItsTitle()
        Files.FreshSettings()
        SetRanges()
        Using f As New Form1
            f.Show()
            Assert.StartsWith("Table Modifier - The Scan Data Thingy - Version ", f.Text)
            Assert.Equal(5, f.TabControl1.TabCount)
            f.Hide()
        End Using
    End Sub
End Class
