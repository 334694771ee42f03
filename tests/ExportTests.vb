''' <summary>
''' The tests drive the MAF export (Button7) and the VE export (Button8) through frmOptions, then
''' check the written CSV and the .txt report beside it. VeTable writes a VE table file. Options
''' answers frmOptions by running a setup and clicking a button, and TpsRange sets the hit count and
''' the TPS filter. The answers are consumed in window order: the options form, then the save
''' picker, then "No" to the question that follows.
''' </summary>
Public Class ExportTests

    ''' <summary>
    ''' The header has 17 RPM columns from 0 to 6400 in steps of 400. Each row, every 10 kPa from
    ''' startKpa up to 140, holds 17 cells of 50. startKpa 20 gives 13 rows; 0 gives 15.
    ''' </summary>
    Public Shared Function VeTable(name As String, Optional startKpa As Integer = 20) As String
        Dim lines As New List(Of String) From {",RPM 0,RPM 400,RPM 800,RPM 1200,RPM 1600,RPM 2000,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400"}
        For kpa As Integer = startKpa To 140 Step 10
            lines.Add("kPa " & kpa & String.Concat(Enumerable.Repeat(",50", 17)))
        Next
        Return Files.Make(name, lines.ToArray)
    End Function

    ''' <summary>Answers frmOptions: sets its fields, then clicks the button.</summary>
    Private Shared Function Options(setup As Action(Of frmOptions), Optional button As String = "OK") As Action(Of Form)
        ' Setup runs before the click, so the OK handler stores the values it set. Passing
        ' "Cancel" tests the cancelled path.
        Return Sub(f)
                   setup(CType(f, frmOptions))
                   Dialogs.Find(Of Button)(f, button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' An empty low value turns the TPS filter off. The high end is fixed at 100, and the hit count
    ''' defaults to "1".
    ''' </summary>
    Private Shared Function TpsRange(low As String, Optional hits As String = "1") As Action(Of frmOptions)
        Return Sub(o)
                   o.txtHitCount.Text = hits
                   o.chkTPS.Checked = low <> ""
                   o.txtTPSLow.Text = low
                   o.txtTPSHigh.Text = "100"
               End Sub
    End Function

    <Fact>
    Public Sub MafChangesFollowTheOptionsChosen()
        Using main As Form1 = OpenMain()
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"), ScanAndSettingsTests.MafTable("maf.csv"))
            Dim filtered As String = Files.Target("maf-filtered.csv")
            Using d As New Dialogs(Options(TpsRange("90")), Dialogs.Pick(filtered), "No")
                main.Button7.PerformClick()
            End Using
            Dim lines() As String = File.ReadAllLines(filtered)
            Assert.Equal(",Grams Per Second", lines(0))
            Assert.Equal(82, lines.Length)
            Assert.Equal("Hertz 2500,10", lines(9))
            Assert.Contains("The TPS Range used was from 90% to 100 %", File.ReadAllText(Path.ChangeExtension(filtered, "txt")))

            Dim all As String = Files.Target("maf-all.csv")
            Using d As New Dialogs(Options(TpsRange("")), Dialogs.Pick(all), "No")
                main.Button7.PerformClick()
            End Using
            lines = File.ReadAllLines(all)
            ' Without the TPS filter, more scan rows reach the 2500 Hz cell, and its value moves
            ' from 10 to 10.2.
            Assert.Equal(10.2, Val(lines(9).Split(","c)(1)), 3)
            Assert.Equal("Hertz 1500,2", lines(1))
            Assert.Contains("No TPS filtering was used", File.ReadAllText(Path.ChangeExtension(all, "txt")))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub BoostRowsAbove6400RpmAreReportedInThe6400Cell()
        Using main As Form1 = OpenMain()
            ' Four identical rows at 6500 rpm lie past the last RPM column, and the report is
            ' expected to put them in the 6400 cell.
            Dim rows() As String = Enumerable.Repeat("6500,9000,2,100,80", 4).ToArray()
            Load(main, Files.Make("boost.csv", {"RPM,MAF,LTFT,MAP(kPa),TP %"}.Concat(rows).ToArray()), ScanAndSettingsTests.MafTable("maf.csv"))
            Dim exported As String = Files.Target("boost-maf.csv")
            Using d As New Dialogs(Options(TpsRange("")), Dialogs.Pick(exported), "No")
                main.Button7.PerformClick()
            End Using
            Assert.Contains("RPM Cell: 6400   Average TPS: 80", File.ReadAllText(Path.ChangeExtension(exported, "txt")))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ABoostRowWhoseTpDroppedTakesItsOwnCellsLowTp()
        Using main As Form1 = OpenMain()
            Load(main, Files.Make("tpdrop.csv", "Time,RPM,MAF,LTFT,STFT,MAP(kPa),TP %,FT Cell,Gear,A/F,IAT", "3.1,2410,3520,-2.3,0.8,49,16.1,2,3,14.6,32",
                 "4.0,2000,6020,1.6,0.0,98,8.0,3,3,13.2,33", "4.1,2080,6510,1.6,0.0,99,9.5,3,3,12.9,33", "4.2,2150,7010,1.6,0.0,100,12.0,3,3,12.6,33",
                 "4.3,2190,7490,1.6,0.0,101,15.5,3,3,12.5,33"), ScanAndSettingsTests.MafTable("maf.csv"), VeTable("ve.csv"))
            ' The helper runs one export with the TPS filter off and returns the lines of its .txt
            ' report.
            Dim report As Func(Of Button, String()) = Function(export)
                                                          Dim exported As String = Files.Target("tpdrop-" & export.Name & ".csv")
                                                          Using d As New Dialogs(Options(TpsRange("")), Dialogs.Pick(exported), "No")
                                                              export.PerformClick()
                                                          End Using
                                                          Return File.ReadAllLines(Path.ChangeExtension(exported, "txt"))
                                                      End Function
            ' The expected average 12.3333 equals the mean of 9.5, 12 and 15.5, while Low TPS is
            ' the 8 of the first 2000-rpm row. The MAF export and both VE layouts must give this
            ' same line.
            Const cell2000 As String = "RPM Cell: 2000   Average TPS: 12.3333   High TPS: 15.5   Low TPS: 8"
            Assert.Contains(cell2000, report(main.Button7))
            Assert.Contains(cell2000, report(main.Button8))
            ' This switches to the table starting at 0 kPa and loads a 15-row table through
            ' Button6 before the third report.
            VarianceFileTests.VeRowsFromZero(main)
            Using d As New Dialogs(Dialogs.Pick(VeTable("ve0.csv", 0)))
                main.Button6.PerformClick()
            End Using
            Assert.Contains(cell2000, report(main.Button8))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub VeCellsWithoutHitsKeepTheirValueAtHitCountZero()
        Using main As Form1 = OpenMain()
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"), ve:=VeTable("ve.csv"))
            Dim exported As String = Files.Target("ve-zero-hits.csv")
            ' With a hit count of 0, cells that no scan row reaches must keep 50, and no NaN may
            ' appear.
            Using d As New Dialogs(Options(TpsRange("", "0")), Dialogs.Pick(exported), "No")
                main.Button8.PerformClick()
            End Using
            Assert.DoesNotContain("NaN", File.ReadAllText(exported))
            Assert.Equal("kPa 20" & String.Concat(Enumerable.Repeat(",50", 17)), File.ReadAllLines(exported)(1))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub MapAbove140LandsInTheKpa140RowOfTheZeroKpaTable()
        Using main As Form1 = OpenMain()
            VarianceFileTests.VeRowsFromZero(main)
            ' The single scan row has MAP 145, above the last row at 140 kPa.
            Load(main, Files.Make("map145.csv", "RPM,MAF,LTFT,STFT,MAP(kPa)", "2000,3000,10,0,145"), ve:=VeTable("ve0.csv", 0))
            Dim exported As String = Files.Target("ve0-changes.csv")
            Using d As New Dialogs(Options(TpsRange("", "0")), Dialogs.Pick(exported), "No")
                main.Button8.PerformClick()
            End Using
            Dim lines() As String = File.ReadAllLines(exported)
            ' lines(15) is the 140 kPa row, since the header is followed by rows 0 to 140. Column
            ' 6 is RPM 2000. The row moves from 50 to 55, while lines(13), the 120 kPa row, stays
            ' 50.
            Assert.Equal("55", lines(15).Split(","c)(6))
            Assert.Equal("50", lines(13).Split(","c)(6))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub CancelledOptionsWriteNothing()
        Using main As Form1 = OpenMain()
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"), ScanAndSettingsTests.MafTable("maf.csv"))
            Dim target As String = Files.Target("cancelled.csv")
            Using d As New Dialogs(Options(TpsRange(""), "Cancel"), Dialogs.Pick(target))
                main.Button7.PerformClick()
                ' Only the options form appears, so the save picker never opens and its answer
                ' goes unused.
                Assert.Single(d.Seen)
            End Using
            Assert.True(PublicVariables.CancelOptions)
            Assert.False(File.Exists(target))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub VeChangesFollowTheOptionsChosen()
        Using main As Form1 = OpenMain()
            Load(main, ScanAndSettingsTests.PowrTunerScan("scan.csv"), ve:=VeTable("ve.csv"))
            Assert.True(PublicVariables.VELoaded)
            Dim filtered As String = Files.Target("ve-filtered.csv")
            Using d As New Dialogs(Options(TpsRange("90")), Dialogs.Pick(filtered), "No")
                main.Button8.PerformClick()
            End Using
            Dim lines() As String = File.ReadAllLines(filtered)
            ' 14 lines are the header plus 13 rows from 20 to 140 kPa.
            Assert.Equal(14, lines.Length)
            ' No scan row passes the TPS range, so every cell keeps 50.
            Assert.All(lines.Skip(1), Sub(l) Assert.All(l.Split(","c).Skip(1), Sub(v) Assert.Equal("50", v)))

            Dim all As String = Files.Target("ve-all.csv")
            Using d As New Dialogs(Options(TpsRange("")), Dialogs.Pick(all), "No")
                main.Button8.PerformClick()
            End Using
            lines = File.ReadAllLines(all)
            Assert.Equal(14, lines.Length)
            Assert.Contains(lines.Skip(1).SelectMany(Function(l) l.Split(","c).Skip(1)), Function(v) v <> "50")

            Dim details As Action(Of frmOptions) = Sub(o)
                                                       TpsRange("")(o)
                                                       o.chkShowVEDetails.Checked = True
                                                   End Sub
            ' The extra "OK" answers the details window, whose caption must be the last one seen.
            ' The main form then shows tab 1, with the details file path in the DataGrid2 caption.
            Using d As New Dialogs(Options(details), Dialogs.Pick(Files.Target("ve-details.csv")), "No", "OK")
                main.Button8.PerformClick()
                Assert.Equal("VE Details", d.Seen.Last())
            End Using
            Assert.Equal(1, main.TabControl1.SelectedIndex)
            Assert.Equal(PublicVariables.VEDetailsPath, main.DataGrid2.CaptionText)
            ' ShowVEDetails is shared state, so it is reset here to keep later tests from opening
            ' the details window.
            PublicVariables.ShowVEDetails = False
            main.Hide()
        End Using
    End Sub
End Class
