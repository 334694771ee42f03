''' <summary>
''' Drives Form1's Timing tab through its buttons and menus. OpenTiming loads a three-row scan and a
''' MAF table, then imports a spark table holding 24 in every cell. The Dialogs helper answers each
''' form or message box the click opens, in the order given. Results are read from the shared
''' Spark_Data array: layer 1 holds KR, layer 2 marks scanned cells, layer 4 holds working values
''' and layer 5 holds custom grid values. Cell finds the knocking and clean cells, so assertions
''' need no fixed indexes.
''' </summary>
Public Class TimingTests

    ''' <summary>Two rows in one knocking cell (TP 20 and 40) and one clean row in another cell.</summary>
    Public Shared Function TimingScan(name As String) As String
        Return Files.Make(name, "RPM,MAF,LTFT,STFT,MAP(kPa),Spark,KR,TP %,MPH",
                          "2000,3000,0,0,50,26,1.5,20,30",
                          "2000,3000,0,0,50,26,0,40,40",
                          "3200,5000,0,0,60,30,0,50,50")
    End Function

    ''' <summary>
    ''' Yields 17 lines: a header with a blank first cell and 21 RPM columns from 400 to 6400, then
    ''' 16 rows from Mg/Cylinder 80 to 680 in steps of 40, every cell holding value.
    ''' </summary>
    Public Shared Function SparkTable(name As String, value As Single) As String
        Dim lines As New List(Of String) From {",RPM 400,RPM 600,RPM 800,RPM 1000,RPM 1200,RPM 1400,RPM 1600,RPM 1800,RPM 2000,RPM 2200,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400"}
        For mg As Integer = 80 To 680 Step 40
            lines.Add("Mg/Cylinder " & mg & String.Concat(Enumerable.Repeat("," & value, 21)))
        Next
        Return Files.Make(name, lines.ToArray)
    End Function

    ''' <summary>Opens the main window on the Timing tab with the scan, MAF and spark tables.</summary>
    Public Shared Function OpenTiming() As Form1
        Dim main As Form1 = OpenMain()
        Load(main, TimingScan("timing-scan.csv"), ScanAndSettingsTests.MafTable("maf.csv"))
        main.TabControl1.SelectedIndex = 3
        ImportSpark(main)
        Return main
    End Function

    Public Shared Sub ImportSpark(main As Form1)
        ' The file prompt receives the generated table of 24s and the next question receives No.
        ' Calling this again resets the working cells to 24, and the first test relies on that.
        Using d As New Dialogs(Dialogs.Pick(SparkTable("gfs.csv", 24)), "No")
            main.Button22.PerformClick()
        End Using
    End Sub

    ''' <summary>The first cell (load, rpm) that the test picks: with KR, or scanned without KR.</summary>
    Private Shared Function Cell(knocking As Boolean) As Integer()
        ' Scans 17 load rows by 21 columns in row-major order for the first scanned cell whose KR
        ' is nonzero (knocking) or zero (clean). With TimingScan these are the 2000 RPM cell and
        ' the 3200 RPM cell. Returns Nothing when no cell matches.
        For i As Integer = 0 To 16
            For j As Integer = 0 To 20
                If Spark_Data(i, j, 2) <> 0 AndAlso (Spark_Data(i, j, 1) <> 0) = knocking Then Return {i, j}
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The limiter is off and unscanned cells are skipped, so only cells the scan reached change.
    ''' rpmHigh defaults to 6400, the top SparkTable column, so no column is excluded unless a lower
    ''' value is passed.
    ''' </summary>
    Private Shared Function Timing(amount As String, Optional rpmHigh As String = "6400", Optional withKR As Boolean = False) As Action(Of Form)
        Return Sub(f)
                   Dim t As frmTimingOptions = CType(f, frmTimingOptions)
                   t.txtAmount.Text = amount
                   t.chkAddWithKR.Checked = withKR
                   t.chkLimiter.Checked = False
                   t.chkSkipNonScanned.Checked = True
                   t.txtRPMHigh.Text = rpmHigh
                   t.btnOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub RemoveAndAddTimingChangeTheNewTableAsSet()
        Using main As Form1 = OpenTiming()
            Dim k() As Integer = Cell(True), c() As Integer = Cell(False)
            Assert.Equal(1.5!, Spark_Data(k(0), k(1), 1))
            Using d As New Dialogs(Timing("50"))
                main.Button15.PerformClick()
            End Using
            ' Removing 50 of the 1.5 KR takes 0.75 off the knocking cell (24 - 0.75 = 23.25) and
            ' leaves the clean cell at 24.
            Assert.Equal(23.25!, Spark_Data(k(0), k(1), 4))
            Assert.Equal(24.0!, Spark_Data(c(0), c(1), 4))
            Using d As New Dialogs(Timing("2"))
                main.Button19.PerformClick()
            End Using
            ' Adding 2 without KR moves only the clean cell (24 to 26), and unscanned cell (0, 0)
            ' stays 24. DataGrid7 shows the same 26.
            Assert.Equal(26.0!, Spark_Data(c(0), c(1), 4))
            Assert.Equal(23.25!, Spark_Data(k(0), k(1), 4))
            Assert.Equal(24.0!, Spark_Data(0, 0, 4))
            Assert.Equal(26.0!, CSng(main.DataGrid7.Item(c(0), c(1))))

            ImportSpark(main)
            ' After re-importing, a 2400 RPM ceiling leaves the 3200 RPM clean cell at 24. A 1000
            ' RPM ceiling leaves the 2000 RPM knocking cell at 24.
            Using d As New Dialogs(Timing("2", "2400"))
                main.Button19.PerformClick()
            End Using
            Assert.Equal(24.0!, Spark_Data(c(0), c(1), 4))
            Using d As New Dialogs(Timing("50", "1000"))
                main.Button15.PerformClick()
            End Using
            Assert.Equal(24.0!, Spark_Data(k(0), k(1), 4))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub AddTimingWithKrAddsTheAmountOnceToTheWorkingValue()
        Using main As Form1 = OpenTiming()
            Dim k() As Integer = Cell(True)
            Using d As New Dialogs(Timing("50"))
                main.Button15.PerformClick()
            End Using
            Using d As New Dialogs(Timing("1", withKR:=True))
                main.Button19.PerformClick()
            End Using
            ' Removal gives 23.25, and adding 1 with withKR applies it once: 23.25 + 1 = 24.25.
            Assert.Equal(24.25!, Spark_Data(k(0), k(1), 4))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub CancelledTimingOptionsChangeNothing()
        Using main As Form1 = OpenTiming()
            Dim c() As Integer = Cell(False)
            Using d As New Dialogs("Cancel")
                main.Button19.PerformClick()
            End Using
            Assert.Equal(24.0!, Spark_Data(c(0), c(1), 4))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ShazamLowersKnockAndRaisesCleanCells()
        Using main As Form1 = OpenTiming()
            Dim k() As Integer = Cell(True), c() As Integer = Cell(False)
            Using d As New Dialogs(New Action(Of Form)(Sub(f As Form)
                                       CType(f, frmShazamOptions).txtAmount.Text = "3"
                                       CType(f, frmShazamOptions).btnOK.PerformClick()
                                   End Sub), "Yes", "OK")
                main.MenuItem27.PerformClick()
            End Using
            ' With amount 3, the clean cell gains exactly 3 (24 to 27). The knocking cell loses
            ' 0.75, half its 1.5 KR.
            Assert.Equal(23.25!, Spark_Data(k(0), k(1), 4))
            Assert.Equal(27.0!, Spark_Data(c(0), c(1), 4))
            main.Hide()
        End Using
    End Sub

    Private Shared Function Customize(format As String, filter As String) As Action(Of Form)
        Return Sub(f)
                   Dialogs.Find(Of RadioButton)(f, format).Checked = True
                   Dialogs.Find(Of RadioButton)(f, filter).Checked = True
                   CType(f, frmCustGridOptions).btnOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub CustomGridShowsThePidPerCellInTheChosenFormat()
        Using main As Form1 = OpenTiming()
            Dim k() As Integer = Cell(True)
            main.TabControl2.SelectedIndex = 4
            main.ComboBox1.Text = "TP %"
            ' The knocking cell holds TP 20 and 40, so the maximum is 40, the minimum 20, the
            ' average (20 + 40) / 2 = 30 and the sum 60.
            Dim expected As New Dictionary(Of String, Single) From {{"Maximum", 40}, {"Minimum", 20}, {"Average", 30}, {"Sum", 60}}
            For Each format As String In expected.Keys
                Using d As New Dialogs(Customize(format, "all rows"))
                    main.Button16.PerformClick()
                End Using
                Assert.Equal(expected(format), Spark_Data(k(0), k(1), 5))
            Next
            Assert.Equal("Sum TP % Per Timing Table Cell - using all rows from scan data", main.DataGrid8.CaptionText)
            ' Only the TP 20 row carries KR (1.5), so "with KR" sums to 20 and "without KR" sums
            ' to 40.
            Using d As New Dialogs(Customize("Sum", "rows with KR"))
                main.Button16.PerformClick()
            End Using
            Assert.Equal(20.0!, Spark_Data(k(0), k(1), 5))
            Using d As New Dialogs(Customize("Sum", "rows without KR"))
                main.Button16.PerformClick()
            End Using
            Assert.Equal(40.0!, Spark_Data(k(0), k(1), 5))

            ' Cancelling after switching the PID to RPM leaves layer 5 at the earlier sum of 40.
            Using d As New Dialogs("Cancel")
                main.ComboBox1.Text = "RPM"
                main.Button16.PerformClick()
            End Using
            Assert.Equal(40.0!, Spark_Data(k(0), k(1), 5))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub CustomGridOfAScanWithoutKrHasNoRowsWithKr()
        Using main As Form1 = OpenMain()
            Load(main, Files.Make("no-kr.csv", "RPM,MAF,LTFT,STFT,MAP(kPa),Spark,TP %", "2000,3000,0,0,50,26,20"))
            Using d As New Dialogs(Dialogs.Pick(BinaryImageTests.MakeImage()))
                main.MenuItem52.PerformClick()
            End Using
            main.TabControl1.SelectedIndex = 3
            main.TabControl2.SelectedIndex = 4
            main.ComboBox1.Text = "TP %"
            Using d As New Dialogs(Customize("Sum", "rows without KR"))
                main.Button16.PerformClick()
            End Using
            ' Across all 17 by 21 cells, the lone row gives 20 without KR and 0 with KR, because
            ' the scan has no KR column.
            Assert.Equal(20.0!, Enumerable.Range(0, 17).Sum(Function(i) Enumerable.Range(0, 21).Sum(Function(j) Spark_Data(i, j, 5))))
            Using d As New Dialogs(Customize("Sum", "rows with KR"))
                main.Button16.PerformClick()
            End Using
            Assert.Equal(0.0!, Enumerable.Range(0, 17).Sum(Function(i) Enumerable.Range(0, 21).Sum(Function(j) Spark_Data(i, j, 5))))
            main.Hide()
        End Using
    End Sub
End Class
