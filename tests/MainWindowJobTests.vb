Imports System.Reflection

Public Class MainWindowJobTests

    ''' <summary>A click on a grid, which the program answers by remembering the grid.</summary>
    Private Shared Sub ClickOn(c As Control)
        ' Control.OnClick is protected, so it is found by reflection with NonPublic and Instance
        ' and invoked with EventArgs.Empty, which raises the grid's Click as a mouse click would.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub SparkImportFillsTheTimingTabsAndReloadAsksBeforeResetting()
        Using main As Form1 = TimingTests.OpenTiming()
            ' After the timing import, each of the seven timing grids from DataGrid3 to DataGrid9
            ' must be bound; the two checked cells show every table starting at 24.
            For Each g As DataGrid In {main.DataGrid3, main.DataGrid4, main.DataGrid5, main.DataGrid6, main.DataGrid7, main.DataGrid8, main.DataGrid9}
                Assert.NotNull(g.DataSource)
            Next
            Assert.Equal(24.0!, CSng(main.DataGrid3(0, 0)))
            Assert.Equal(24.0!, CSng(main.DataGrid7(15, 20)))
            ' Writing 30 straight into plane 4 of Spark_Data, the plane that DataGrid7 shows,
            ' marks an edit that a reload must either keep or throw away.
            Spark_Data(0, 0, 4) = 30
            ' The answers go to the three prompts in the order asserted below, and the final No to
            ' "Reset Table" must leave the edited 30 in place.
            Using d As New Dialogs("No", "OK", "No")
                main.Button21.PerformClick()
                Assert.Equal({"KR Filter", "Reset Spark Tables", "Reset Table"}, d.Seen)
            End Using
            Assert.Equal(30.0!, Spark_Data(0, 0, 4))
            ' The same prompts answered Yes at "Reset Table" put 24 back in both the array and
            ' DataGrid7.
            Using d As New Dialogs("No", "OK", "Yes")
                main.Button21.PerformClick()
            End Using
            Assert.Equal(24.0!, Spark_Data(0, 0, 4))
            Assert.Equal(24.0!, CSng(main.DataGrid7(0, 0)))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub NewTableIsAdjustedAndSavedInTheLayoutItIsReadBackFrom()
        Using main As Form1 = TimingTests.OpenTiming()
            ' Rows 0 and 2 of DataGrid7 are selected on its tab, and the two menu items move them
            ' from 24 to 26, checked at columns 0 and 20, while unselected row 1 keeps 24.
            main.TabControl2.SelectedTab = main.TabPage9
            main.DataGrid7.Select(0)
            main.DataGrid7.Select(2)
            main.MenuItem42.PerformClick()
            main.MenuItem44.PerformClick()
            Assert.Equal(26.0!, CSng(main.DataGrid7(0, 0)))
            Assert.Equal(26.0!, CSng(main.DataGrid7(2, 20)))
            Assert.Equal(24.0!, CSng(main.DataGrid7(1, 0)))

            ' Files.Target deletes any file of this name that an earlier run left, so the
            ' read-back below sees only this save.
            Dim saved As String = Files.Target("new-gfs.csv")
            Using d As New Dialogs(Dialogs.Pick(saved))
                main.Button14.PerformClick()
            End Using
            ' Reading the file back through Import_Timing_Table shows it was saved in the
            ' importer's own layout: cell (0,0) of an adjusted row is 26 and cell (1,5) of the
            ' untouched row is 24. Spark_Data also holds the 26.
            Dim table As Array = Import_Timing_Table(saved)
            Assert.Equal(26.0!, table(0, 0))
            Assert.Equal(24.0!, table(1, 5))
            Assert.Equal(26.0!, Spark_Data(2, 20, 4))

            Dim exported As String = Files.Target("stock-grid.csv")
            ' The export under MenuItem29 uses the grid last clicked, so DataGrid3, which keeps
            ' the stock 24s, must match a spark table of 24 line for line.
            ClickOn(main.DataGrid3)
            Using d As New Dialogs(Dialogs.Pick(exported))
                main.MenuItem29.PerformClick()
            End Using
            Assert.Equal(File.ReadAllLines(TimingTests.SparkTable("expected.csv", 24)), File.ReadAllLines(exported))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub SelectedRowsOfBothGridsAreSaved()
        Using main As Form1 = OpenMain()
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"))
            ' Selecting row 1 picks the second reading of PowrTunerScan, so the save holds the
            ' header plus the 2000 RPM line only.
            main.DataGrid1.Select(1)
            Dim rows As String = Files.Target("selected-scan.csv")
            Using d As New Dialogs(Dialogs.Pick(rows), "OK")
                main.MenuItem32.PerformClick()
            End Using
            Assert.Equal({"RPM,MAF,LTFT,STFT,MAP(kPa),Spark,KR,TP %", "2000,3000,4,-1,50,26,1.5,20"}, File.ReadAllLines(rows))

            ' Button4 opens the MAF table in the edit grid and switches to tab 1. Row 80 is the
            ' last of 81 rows, so the saved line is Hertz 1500+125×80 = 11500 with 2+80 = 82
            ' grams.
            Using d As New Dialogs(Dialogs.Pick(ScanAndSettingsTests.MafTable("grid.csv")))
                main.Button4.PerformClick()
            End Using
            Assert.Equal(1, main.TabControl1.SelectedIndex)
            main.DataGrid2.Select(80)
            rows = Files.Target("selected-grid.csv")
            Using d As New Dialogs(Dialogs.Pick(rows), "OK")
                main.MenuItem35.PerformClick()
            End Using
            Assert.Equal({",Grams Per Second", "Hertz 11500,82"}, File.ReadAllLines(rows))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ChartGraphsAMafTableAndClearGraphEmptiesIt()
        Using main As Form1 = OpenMain()
            ' GraphCount is shared state that earlier tests in the same run may have changed, so
            ' it is zeroed before graphing.
            PublicVariables.GraphCount = 0
            main.EditFileInGrid(ScanAndSettingsTests.MafTable("graphed.csv"))
            ' Graphing the 81-row table must give exactly one curve, with point 80 at X 11500 and
            ' Y 82.
            Dim curve = main.ZedGraph1.GraphPane.CurveList.Single()
            Assert.Equal(81, curve.Points.Count)
            Assert.Equal(11500.0, curve.Points(80).X)
            Assert.Equal(82.0, curve.Points(80).Y)
            ' Button13 is pressed with tab 2 selected, and afterwards the pane must hold no
            ' curves.
            main.TabControl1.SelectedIndex = 2
            main.Button13.PerformClick()
            Assert.Empty(main.ZedGraph1.GraphPane.CurveList)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub CompareTimingTablesShowsTheDifferenceAndPercentage()
        ' Regional settings with a decimal comma give the same numbers.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma. The saved culture is put back at the end.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Using main As Form1 = OpenMain()
            main.MenuItem25.PerformClick()
            ' MenuItem25 opens a compare window. Taking the last open frmCompareTables gets the
            ' newest one if an earlier one is still open.
            Dim compare As frmCompareTables = Application.OpenForms.OfType(Of frmCompareTables).Last()
            ' The first table is all 20 and the second all 25. Plane 2 then holds the difference,
            ' 25 − 20 = 5, and plane 3 the percentage, 5 / 20 = 25, which DataGrid4 shows.
            Using d As New Dialogs("OK", Dialogs.Pick(TimingTests.SparkTable("first.csv", 20)), "OK", Dialogs.Pick(TimingTests.SparkTable("second.csv", 25)))
                compare.Button1.PerformClick()
            End Using
            Assert.Equal(5.0!, compare.Compare_Spark_Data(3, 7, 2))
            Assert.Equal(25.0!, compare.Compare_Spark_Data(15, 20, 3))
            Assert.Equal(25.0!, CSng(compare.DataGrid4(15, 20)))
            compare.Close()
            main.Hide()
        End Using
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

    <Fact>
    Public Sub Ls1mAndAutoTapLogsAreReadUnderTheProgramsNames()
        Using main As Form1 = OpenMain()
            ' OpenIndex 2 reads the LS1M layout, whose MAFF and MAP columns come back as MAF and
            ' MAP(kPa). 29.53 inHg converts to 100 kPa. The row count of 3 is the header row plus
            ' two readings.
            PublicVariables.OpenIndex = 2
            Using d As New Dialogs("OK", Dialogs.Pick(Files.Make("ls1m.csv", "LS1M", "log", "RPM,MAFF,LFT1,SFT1,MAP,FTC", "rpm,Hz,%,%,inHg,", "", "",
                                                                   "2000,3000,2,1,29.53,1", "2400,3200,3,0,14.77,2")))
                main.Button2.PerformClick()
            End Using
            Assert.Equal("MAF", PublicVariables.ScanData(1, 0))
            Assert.Equal("MAP(kPa)", PublicVariables.ScanData(4, 0))
            Assert.Equal("100", PublicVariables.ScanData(4, 1))
            Assert.Equal(3, PublicVariables.ScanDataRowCount)
            Assert.True(PublicVariables.MAFEnabled And PublicVariables.VEEnabled)

            ' With OpenIndex 3 the AutoTap long headers land in columns 1 to 6 under the program's
            ' short names, and 29.53 in Hg again reads as 100.
            PublicVariables.OpenIndex = 3
            Using d As New Dialogs("OK", Dialogs.Pick(Files.Make("autotap.csv",
                    "Time Stamp (seconds),Engine Speed(RPM),Mass Air Flow Raw Input Frequency(Hz),Long Term Fuel Trim Bank 1(%),Short Term Fuel Trim Bank 1(%),Manifold Absolute Pressure (MAP)(in Hg),Knock Retard(Deg),",
                    "0.1,2000,3000,2,1,29.53,0.5,")))
                main.Button2.PerformClick()
            End Using
            Assert.Equal({"RPM", "MAF", "LTFT", "STFT", "MAP(kPa)", "KR"}, Enumerable.Range(1, 6).Select(Function(i) PublicVariables.ScanData(i, 0)))
            Assert.Equal("100", PublicVariables.ScanData(5, 1))
            Assert.True(PublicVariables.MAFEnabled And PublicVariables.VEEnabled)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ASecondPowrTunerScanIsAppendedOrReplacesTheFirst()
        Using main As Form1 = OpenMain()
            ' The first scan gives 4 rows, a header and three readings. Answering No appends the
            ' second, giving 4 + 3 = 7 rows with its 2400 RPM reading last. Yes replaces it,
            ' leaving 4 rows again.
            Load(main, ScanAndSettingsTests.PowrTunerScan("first-scan.csv"))
            Using d As New Dialogs("OK", Dialogs.Pick(ScanAndSettingsTests.PowrTunerScan("second-scan.csv")), "No")
                main.Button2.PerformClick()
            End Using
            Assert.Equal(7, PublicVariables.ScanDataRowCount)
            Assert.Equal("2400", PublicVariables.ScanData(0, 6))
            Using d As New Dialogs("OK", Dialogs.Pick(ScanAndSettingsTests.PowrTunerScan("third-scan.csv")), "Yes")
                main.Button2.PerformClick()
            End Using
            Assert.Equal(4, PublicVariables.ScanDataRowCount)

            ' Ten scans are the limit: No keeps them, Yes clears them for the new one.
            For n As Integer = 1 To 9
                Using d As New Dialogs("OK", Dialogs.Pick(ScanAndSettingsTests.PowrTunerScan("more-scan.csv")), "No")
                    main.Button2.PerformClick()
                End Using
            Next
            ' Nine more appends make ten scans in all, 4 + 9 × 3 = 31 rows.
            Assert.Equal(31, PublicVariables.ScanDataRowCount)
            For Each answer As String In {"No", "Yes"}
                Using d As New Dialogs("OK", Dialogs.Pick(ScanAndSettingsTests.PowrTunerScan("limit-scan.csv")), answer)
                    main.Button2.PerformClick()
                    Assert.Equal("Import Limit", d.Seen.Last())
                End Using
                ' Whichever answer is given at the limit, MenuItem1 must stay enabled.
                Assert.True(main.MenuItem1.Enabled)
            Next
            Assert.Equal(4, PublicVariables.ScanDataRowCount)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ThirdGearLimitAndShowScanDataAreRemembered()
        Using main As Form1 = OpenMain()
            ' On fresh settings MenuItem34 starts checked. CheckBox1 is unchecked and then its
            ' protected OnMouseUp is raised by reflection, as a real click would raise it.
            Assert.True(main.MenuItem34.Checked)
            main.MenuItem34.PerformClick()
            Assert.False(main.MenuItem34.Checked)
            main.CheckBox1.Checked = False
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.CheckBox1, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
            main.Hide()
        End Using
        ' This second window is opened without OpenMain, so it reads the settings file the first
        ' window wrote, and both options must come back unchecked.
        Using main As New Form1
            main.Show()
            Assert.False(main.MenuItem34.Checked)
            Assert.False(main.CheckBox1.Checked)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub StartUpOptionsShowTheVeButtonAndOpenTheFileGiven()
        ' Testing and OpenFileOnStart are shared, so the Finally clears them for the tests that
        ' follow.
        PublicVariables.Testing = True
        PublicVariables.GraphCount = 0
        PublicVariables.OpenFileOnStart = ScanAndSettingsTests.MafTable("on-start.csv")
        Try
            Using main As Form1 = OpenMain()
                Assert.EndsWith("Testing...", main.Text)
                Assert.True(main.Button5.Visible)
                ' With Testing on, the title ends "Testing...", Button5 is shown to the left of
                ' GroupBox1, and the start-up file fills DataGrid2 on tab 1 with its 81 rows.
                Assert.True(main.Button5.Right < main.GroupBox1.Left)
                Assert.Equal(1, main.TabControl1.SelectedIndex)
                Assert.Equal(81, CType(main.DataGrid2.DataSource, DataTable).Rows.Count)
                main.Hide()
            End Using
        Finally
            PublicVariables.Testing = False
            PublicVariables.OpenFileOnStart = ""
        End Try
    End Sub

    <Fact>
    Public Sub MgCylTableIsExportedAndShownInTheEditGrid()
        Using main As Form1 = OpenMain()
            ' The scan and MAF table are both loaded before Button3's export, which asks the two
            ' questions asserted.
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"), ScanAndSettingsTests.MafTable("maf.csv"))
            Dim exported As String = Files.Target("mgcyl.csv")
            Using d As New Dialogs(Dialogs.Pick(exported), "OK")
                main.Button3.PerformClick()
                Assert.Equal({"Export Mg/Cyl with Scan Data", "Export Complete"}, d.Seen)
            End Using
            Dim lines() As String = File.ReadAllLines(exported)
            ' The export writes the eight scan columns plus five new ones, with one line per
            ' reading: header plus three readings gives 4 lines. In the first line, Total FT 3 is
            ' its LTFT 2 plus STFT 1.
            Assert.Equal("RPM,MAF,LTFT,STFT,MAP(kPa),Spark,KR,TP %,Actual Mg/Cyl,Mg/Cyl Cell,RPM Cell,VE,Total FT", lines(0))
            Assert.Equal(4, lines.Length)
            Assert.StartsWith("1500,2500,2,1,40,24,0,10,", lines(1))
            Assert.EndsWith(",120,1400,-,3", lines(1))
            Assert.Equal(1, main.TabControl1.SelectedIndex)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub AFileNamedAfterASwitchOpensAtStartUp()
        ' The MAF table is written into Files.Dir, and the working folder is set there so that the
        ' bare name after "/debug" resolves.
        ScanAndSettingsTests.MafTable("after-switch.csv")
        Files.FreshSettings()
        PublicVariables.GraphCount = 0
        Dim before As String = Environment.CurrentDirectory
        Dim caption As String = Nothing
        ' Each time the program waits for input, an open message is closed, else the main window
        ' is closed as a user closes it.
        Dim leave As EventHandler = Sub(s, e)
                                        ' Single requires exactly one main window. Any other
                                        ' visible open form is treated as the message to close.
                                        Dim main As Form1 = Application.OpenForms.OfType(Of Form1)().Single()
                                        Dim message As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot main AndAlso f.Visible)
                                        If message IsNot Nothing Then
                                            message.Close()
                                        Else
                                            caption = main.DataGrid2.CaptionText
                                            main.Close()
                                        End If
                                    End Sub
        Environment.CurrentDirectory = Files.Dir
        AddHandler Application.Idle, leave
        Try
            ' Main returns only once the idle handler has closed the main window, and by then
            ' caption holds DataGrid2's caption. DiagProg set by "/debug" is cleared in the
            ' Finally.
            Module1.Main({"/debug", "after-switch.csv"})
            Assert.True(PublicVariables.DiagProg)
            Assert.Equal("after-switch.csv", caption)
        Finally
            RemoveHandler Application.Idle, leave
            Environment.CurrentDirectory = before
            PublicVariables.DiagProg = False
            PublicVariables.OpenFileOnStart = ""
        End Try
    End Sub

    <Fact>
    Public Sub CancellingASecondImportLeavesTheMenusOn()
        Using main As Form1 = OpenMain()
            Load(main, ScanAndSettingsTests.PowrTunerScan("first-scan.csv"))
            ' Cancelling the append-or-replace question must leave the first scan's 4 rows and
            ' keep all five menu items enabled.
            Using d As New Dialogs("OK", Dialogs.Pick(ScanAndSettingsTests.PowrTunerScan("second-scan.csv")), "Cancel")
                main.Button2.PerformClick()
            End Using
            Assert.Equal(4, PublicVariables.ScanDataRowCount)
            Assert.All({main.MenuItem1, main.MenuItem4, main.MenuItem11, main.MenuItem19, main.MenuItem50}, Sub(m) Assert.True(m.Enabled))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ReloadFileReadsTheFileAgain()
        Using main As Form1 = OpenMain()
            PublicVariables.GraphCount = 0
            Dim grid As String = ScanAndSettingsTests.MafTable("reloaded.csv")
            main.EditFileInGrid(grid)
            ' The file is changed on disk from 2 to 7 grams at 1500 Hz. After Button11 is answered
            ' Yes, cell (0,1) of DataGrid2 must show the new value.
            File.WriteAllText(grid, File.ReadAllText(grid).Replace("Hertz 1500,2", "Hertz 1500,7"))
            Using d As New Dialogs("Yes")
                main.Button11.PerformClick()
            End Using
            Assert.Equal("7", CStr(main.DataGrid2(0, 1)))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ASecondMgCylExportFromTheExportMenuIsShownInTheEditGridToo()
        Using main As Form1 = OpenMain()
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"), ScanAndSettingsTests.MafTable("maf.csv"))
            ' Each of the two exports through MenuItem12 must ask the same two questions, so a
            ' second export behaves like the first.
            For Each name As String In {"first-mgcyl.csv", "second-mgcyl.csv"}
                Using d As New Dialogs(Dialogs.Pick(Files.Target(name)), "OK")
                    main.MenuItem12.PerformClick()
                    Assert.Equal({"Export Mg/Cyl with Scan Data", "Export Complete"}, d.Seen)
                End Using
            Next
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub MgCylOfAReadingJustBelowAMafRowLiesBetweenTheTwoRows()
        Using main As Form1 = OpenMain()
            ' The first MAF row has none below it; a Milliseconds column holds no colons.
            Load(main, Files.Make("below-row.csv", "Milliseconds,RPM,MAF,LTFT,MAP(kPa)", "56789,1500,2490,2,40", "56800,1500,1500,2,40"), ScanAndSettingsTests.MafTable("maf.csv"))
            Dim exported As String = Files.Target("below-row-mgcyl.csv")
            Using d As New Dialogs(Dialogs.Pick(exported), "OK")
                main.Button3.PerformClick()
                Assert.Equal({"Export Mg/Cyl with Scan Data", "Export Complete"}, d.Seen)
            End Using
            ' Val reads only the leading number of column 5, and the values are compared to two
            ' decimals. 2490 Hz falls between the 2375 and 2500 Hz MAF rows, and 1500 Hz is the
            ' table's first row.
            Assert.Equal(132.27, Val(File.ReadAllLines(exported)(1).Split(","c)(5)), 2)
            Assert.Equal(26.67, Val(File.ReadAllLines(exported)(2).Split(","c)(5)), 2)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ShowingTheScanKeepsTheColumnsOfTheEditGrid()
        Using main As Form1 = OpenMain()
            ' CheckBox1 is off while the files load and is turned on before the export.
            main.CheckBox1.Checked = False
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"), ScanAndSettingsTests.MafTable("maf.csv"))
            main.CheckBox1.Checked = True
            Using d As New Dialogs(Dialogs.Pick(Files.Target("shown-mgcyl.csv")), "OK")
                main.Button3.PerformClick()
            End Using
            ' After the mouse-up, DataGrid1 must show just the scan's 8 columns, while the edit
            ' grid keeps all 8 + 5 = 13 columns of the export.
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.CheckBox1, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
            Assert.Equal(8, CType(main.DataGrid1.DataSource, DataTable).Columns.Count)
            Dim saved As String = Files.Target("shown-grid.csv")
            main.TabControl1.SelectedIndex = 1
            Using d As New Dialogs(Dialogs.Pick(saved))
                main.Button10.PerformClick()
            End Using
            Assert.Equal(13, File.ReadAllLines(saved)(0).Split(","c).Length)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub EditGridSavesTheRowsAddedAndDeleted()
        Using main As Form1 = OpenMain()
            PublicVariables.GraphCount = 0
            main.EditFileInGrid(ScanAndSettingsTests.MafTable("edited.csv"))
            Dim table As DataTable = CType(main.DataGrid2.DataSource, DataTable)
            ' The added row continues the table's pattern, 11500 + 125 and 82 + 1, and it must be
            ' written last.
            table.Rows.Add("Hertz 11625", 83)
            Dim saved As String = Files.Target("edited-saved.csv")
            Using d As New Dialogs(Dialogs.Pick(saved))
                main.Button10.PerformClick()
            End Using
            Assert.Equal("Hertz 11625,83", File.ReadAllLines(saved).Last())
            table.Rows(0).Delete()
            table.Rows(0).Delete()
            ' Deleting the earlier save makes the second save write a new file. 81 rows plus 1
            ' added minus 2 deleted leaves 80 rows plus the header, 81 lines, and the first row
            ' left is Hertz 1750,4.
            Using d As New Dialogs(Dialogs.Pick(Files.Target("edited-saved.csv")))
                main.Button10.PerformClick()
            End Using
            Assert.Equal({",Grams Per Second", "Hertz 1750,4"}, File.ReadAllLines(saved).Take(2))
            Assert.Equal(81, File.ReadAllLines(saved).Length)
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub TestingButtonWritesANewVeTableAndDebugWritesTheDiagnosticFile()
        PublicVariables.Testing = True
        PublicVariables.DiagProg = True
        Try
            Using main As Form1 = OpenMain()
                Dim scan As String = Files.Make("iat-scan.csv", "RPM,MAF,LTFT,STFT,MAP(kPa),IAT", "1500,2500,2,1,40,30", "2000,3000,4,-1,50,30", "1600,2500,2,1,25,30", "1600,2500,2,1,25,30")
                Load(main, scan, ScanAndSettingsTests.MafTable("maf.csv"))
                ' NewVE.csv and, below, dadiag.csv are written in the program's start-up folder,
                ' so each is deleted first and only this run's output is read.
                Dim newVe As String = Path.Combine(Application.StartupPath, "NewVE.csv")
                File.Delete(newVe)
                Using d As New Dialogs("OK")
                    main.Button5.PerformClick()
                End Using
                Assert.Equal(14, File.ReadAllLines(newVe).Length)
                ' Two rows at 25 kPa and 1600 RPM give the kPa 20 row its estimate there.
                Assert.Equal(0.1379, Val(File.ReadAllLines(newVe)(1).Split(","c)(5)), 3)

                Dim diag As String = Path.Combine(Application.StartupPath, "dadiag.csv")
                File.Delete(diag)
                ' The Action clicks OK on the options window. The next answers pick the MAF file
                ' to save and answer No.
                Using d As New Dialogs(New Action(Of Form)(Sub(f) CType(f, frmOptions).btnOK.PerformClick()), Dialogs.Pick(Files.Target("diag-maf.csv")), "No")
                    main.Button7.PerformClick()
                End Using
                Assert.StartsWith("FT,MAF Cell,Hit Counter", File.ReadAllLines(diag)(0))
                main.Hide()
            End Using
        Finally
            PublicVariables.Testing = False
            PublicVariables.DiagProg = False
        End Try
    End Sub

    <Fact>
    Public Sub ClosingWithAChangedImageAsksFirst()
        Using main As Form1 = OpenMain()
            ' A changed image makes both closing the window and Button9 ask "Save Changes", and
            ' Cancel must leave the window open each time. The flag is cleared again so that later
            ' tests start with an unchanged image.
            PublicVariables.BinaryFileChanged = True
            Using d As New Dialogs("Cancel")
                main.Close()
                Assert.Equal({"Save Changes"}, d.Seen)
            End Using
            Assert.True(main.Visible)
            Using d As New Dialogs("Cancel")
                main.Button9.PerformClick()
                Assert.Equal({"Save Changes"}, d.Seen)
            End Using
            Assert.True(main.Visible)
            PublicVariables.BinaryFileChanged = False
            main.Hide()
        End Using
    End Sub
End Class
