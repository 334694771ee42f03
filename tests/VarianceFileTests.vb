''' <summary>
''' Tests the .stv variance file. NewVarianceFile answers WriteNewConfigFile's prompts in order: OK,
''' a stock table of 20s, the MBTS question, an MBTS table of 25s when the answer is Yes, and a
''' final OK. The tests check MBTSDiagResult, Config_File_Path and the INI keys read by ReadINI.
''' They also check what Create_MBTS_Table writes and the VE start value stored in s_File_Path.
''' </summary>
Public Class VarianceFileTests

    ''' <summary>Writes a new .stv file, answering the MBTS question with the given button.</summary>
    Private Shared Function NewVarianceFile(name As String, answer As String) As String
        Dim stv As String = Files.Target(name)
        ' The MBTS table pick is queued only for Yes, the one answer that asks for it.
        Dim answers As New List(Of Object) From {"OK", Dialogs.Pick(TimingTests.SparkTable("stock-gfs.csv", 20)), answer}
        If answer = "Yes" Then answers.Add(Dialogs.Pick(TimingTests.SparkTable("stock-mbts.csv", 25)))
        answers.Add("OK")
        Using d As New Dialogs(answers.ToArray)
            WriteNewConfigFile(stv)
        End Using
        Return stv
    End Function

    ''' <summary>Tools > Set Minimum TP% for KR data, choosing the entry at the index.</summary>
    Private Shared Sub SetMinimumTp(main As Form1, index As Integer)
        Using d As New Dialogs(New Action(Of Form)(Sub(f)
                                                       CType(f, SetMinKRTPS).ComboBox1.SelectedIndex = index
                                                       CType(f, SetMinKRTPS).Button1.PerformClick()
                                                   End Sub))
            main.MenuItem36.PerformClick()
        End Using
    End Sub

    ''' <summary>Tools > Set VE Table kPa Range, choosing rows from 0 kPa.</summary>
    Public Shared Sub VeRowsFromZero(main As Form1)
        Using d As New Dialogs(New Action(Of Form)(Sub(f)
                                                       CType(f, frmVESelect).rbStart0.Checked = True
                                                       CType(f, frmVESelect).btnOK.PerformClick()
                                                   End Sub))
            main.MenuItem38.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub MbtsTableIsTheWorkingTableScaledByTheStoredVariance()
        Using main As Form1 = TimingTests.OpenTiming()
            Dim stv As String = NewVarianceFile("with-mbts.stv", "Yes")
            ' The MBTS answer is recorded as 1 for Yes, 2 for No and 3 for a closed question.
            Assert.Equal(1, MBTSDiagResult)
            Assert.Equal(stv, PublicVariables.Config_File_Path)
            Dim mbts As String = Files.Target("new-mbts.csv")
            Using d As New Dialogs("OK")
                ' Each value is the working 24 scaled by the stored ratio: 24 × 25 / 20 = 30.
                Create_MBTS_Table(mbts)
            End Using
            Dim lines() As String = File.ReadAllLines(mbts)
            Assert.Equal(17, lines.Length)
            Assert.Equal("Mg/Cylinder 80," & String.Join(",", Enumerable.Repeat("30", 21)), lines(1))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub WithoutMbtsTheFileHoldsNoMbtsData()
        Using main As Form1 = TimingTests.OpenTiming()
            NewVarianceFile("without-mbts.stv", "No")
            Assert.Equal(2, MBTSDiagResult)
            ' Without MBTS, the file stores NA, and Create_MBTS_Table shows one message and writes
            ' one line.
            Assert.Equal("NA", ReadINI.sGetINI(PublicVariables.Config_File_Path, "Data_Paths", "MBTS_Table", ""))
            Dim mbts As String = Files.Target("no-mbts.csv")
            Using d As New Dialogs("OK")
                Create_MBTS_Table(mbts)
                Assert.Single(d.Seen)
            End Using
            Assert.Single(File.ReadAllLines(mbts))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub KrHistoryAndMinimumTpAreKeptInTheVarianceFile()
        Using main As Form1 = TimingTests.OpenTiming()
            Dim stv As String = NewVarianceFile("history.stv", "No")
            Using d As New Dialogs(New Action(Of Form)(Sub(f)
                                                           CType(f, frmTimingOptions).txtAmount.Text = "50"
                                                           CType(f, frmTimingOptions).btnOK.PerformClick()
                                                       End Sub))
                main.Button15.PerformClick()
            End Using
            ' Sums "row-column" keys over 16 by 21 cells, treating missing keys as 0. Removing 50
            ' of the 1.5 KR stores 0.75, and MenuItem28 clears it.
            Dim history = Function() Enumerable.Range(0, 16 * 21).Sum(Function(n) Val(ReadINI.sGetINI(stv, "Timing_Removed_For_KR", (n \ 21) & "-" & (n Mod 21), "0")))
            Assert.Equal(0.75, history(), 3)
            Using d As New Dialogs("Yes", "OK")
                main.MenuItem28.PerformClick()
            End Using
            Assert.Equal(0.0, history())

            SetMinimumTp(main, 4)
            Assert.Equal("5", ReadINI.sGetINI(stv, "Main", "Min_KR_TPS", "1"))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub KrRowsUnderTheStoredMinimumTpAreLeftOut()
        Using main As Form1 = TimingTests.OpenTiming()
            ' This is the 2000 RPM, 3000 MAF knocking cell, and column 8 is RPM 2000.
            Dim knocking As Integer = Cell_Calculations.GetSparkMgCylCell(2000, 3000, 4)
            Assert.Equal(1.5!, Spark_Data(knocking, 8, 1))
            PublicVariables.Config_File_Path = Files.Target("min-tp.stv")
            ' The knocking row's TP of 20 falls under the minimum stored at index 24, so its KR is
            ' left out.
            SetMinimumTp(main, 24)
            Using d As New Dialogs("Yes", "OK", "No")
                main.Button21.PerformClick()
            End Using
            Assert.Equal(0.0!, Spark_Data(knocking, 8, 1))
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheMbtsQuestionStops()
        Dim before As String = PublicVariables.Config_File_Path
        Dim stv As String = Files.Target("stopped.stv")
        ' An empty answer closes the MBTS question, so Config_File_Path keeps its earlier value.
        Using d As New Dialogs("OK", Dialogs.Pick(TimingTests.SparkTable("stock-gfs.csv", 20)), "")
            WriteNewConfigFile(stv)
        End Using
        Assert.Equal(3, MBTSDiagResult)
        Assert.Equal(before, PublicVariables.Config_File_Path)
    End Sub

    <Fact>
    Public Sub VeRangeChoiceDecidesWhichTableImports()
        ' 15 rows from 0 to 140 kPa, each cell holding its own kPa, so corner values show which
        ' rows were imported.
        Dim rows As New List(Of String) From {",RPM 0"}
        For kpa As Integer = 0 To 140 Step 10
            rows.Add("kPa " & kpa & String.Concat(Enumerable.Repeat("," & kpa, 17)))
        Next
        Dim ve0 As String = Files.Make("ve0.csv", rows.ToArray)
        Using main As Form1 = OpenMain()
            Assert.True(ImportVETable(ExportTests.VeTable("ve20.csv")))
            Assert.Equal(50.0!, PublicVariables.VETable(12, 16))
            VeRowsFromZero(main)
            ' Choosing rows from 0 kPa stores VE_Start_Value 0, and a later Cancel keeps it.
            Assert.Equal("0", ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "VE_Start_Value", "20"))
            Assert.True(ImportVETable(ve0))
            Assert.Equal(0.0!, PublicVariables.VETable(0, 0))
            Assert.Equal(140.0!, PublicVariables.VETable(14, 16))
            Using d As New Dialogs("Cancel")
                main.MenuItem38.PerformClick()
            End Using
            Assert.Equal("0", ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "VE_Start_Value", "20"))
            main.Hide()
        End Using
    End Sub
End Class
