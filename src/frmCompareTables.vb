' Loads two spark timing tables from CSV files, works out how far the second differs from the
' first cell by cell, and shows the result in four read-only grids. Button1_Click drives the whole
' run: it imports the first file into layer 0 of Compare_Spark_Data and the second into layer 1,
' then FigureVariance fills layer 2 (difference in degrees) and layer 3 (percent) and calls the
' four Fill routines that bind each layer to its own DataGrid. The array is shared form state and
' is never cleared, so cells that an import does not reach keep values from earlier runs.
Option Strict Off
Option Explicit On 

Public Class frmCompareTables

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Indexed as (row 0..16, column 0..21, layer 0..6); the imports write columns 0 to 20, and
    ''' layers 0 to 4 are written by the code here.
    ''' </summary>
    Public Compare_Spark_Data(16, 21, 6) As Single
    ''' <summary>
    ''' Hold the result of the latest import; Button1_Click stops the sequence as soon as one is
    ''' False.
    ''' </summary>
    Dim GFSTableImported As Boolean
    Dim MBTSTableImported As Boolean
    Dim ModGFSTableImported As Boolean

    ''' <summary>
    ''' Full paths go into the grid captions; the names, stripped of folder and extension, go into
    ''' tab titles and the difference captions.
    ''' </summary>
    Dim strTable1Path As String
    Dim strTable2Path As String
    Dim strTable1Name As String
    Dim strTable2Name As String

    ''' <summary>
    ''' Runs the two imports in order and only then computes the differences, because FigureVariance
    ''' reads layers 0 and 1 and needs both filled.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        MessageBox.Show("Import your first timing table", "Import Spark Table", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Dim Dlg As New OpenFileDialog
        Dlg.Filter = "*.csv|*.csv"
        If Dlg.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If
        If Dlg.FileName = "" Then
            Exit Sub
        End If
        GFSTableImported = ImportGFSTable(Dlg.FileName)
        strTable1Path = Dlg.FileName
        ' Keeps the text after the last backslash and then drops the last four characters, so
        ' "C:\maps\stock.csv" becomes "stock".
        strTable1Name = Dlg.FileName.Substring(Dlg.FileName.LastIndexOf("\") + 1)
        strTable1Name = strTable1Name.Remove(strTable1Name.Length - 4, 4)
        Me.TabControl1.TabPages(0).Text = strTable1Name
        Me.TabControl1.Refresh()
        ' The tab title is set before this check, so it shows the chosen file name even when the
        ' import failed.
        If Not GFSTableImported Then
            Exit Sub
        End If
        MessageBox.Show("Import your second timing table", "Import Spark Table", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Dlg = New OpenFileDialog
        Dlg.Filter = "*.csv|*.csv"
        If Dlg.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If
        If Dlg.FileName = "" Then
            Exit Sub
        End If
        MBTSTableImported = ImportMBTSTable(Dlg.FileName)
        strTable2Path = Dlg.FileName
        strTable2Name = Dlg.FileName.Substring(Dlg.FileName.LastIndexOf("\") + 1)
        strTable2Name = strTable2Name.Remove(strTable2Name.Length - 4, 4)
        Me.TabControl1.TabPages(1).Text = strTable2Name
        Me.TabControl1.Refresh()
        If Not MBTSTableImported Then
            Exit Sub
        End If

        ' Reached only when both imports returned True.
        FigureVariance()

    End Sub
    ''' <summary>
    ''' Parses a table into layer 1 and returns False, after showing a message, when the file cannot
    ''' be opened or a row cannot be parsed.
    ''' </summary>
    Private Function ImportMBTSTable(ByVal PathToTable As String) As Boolean
        Dim c1 As Integer
        Dim c2 As Integer
        Dim FoundTiming As Boolean = False

        Dim MFIfile As System.IO.StreamReader
        Try
            MFIfile = New System.IO.StreamReader(PathToTable)
        Catch exc As Exception
            MsgBox("Can not import Timing table from:" & Chr(13) & Chr(10) & PathToTable & Chr(13) & Chr(10) & Chr(13) & Chr(10) & exc.Message)
            Return False
        End Try

        Dim LineOfData As String
        ' The first line is read and discarded as the header row.
        LineOfData = MFIfile.ReadLine
        Dim columnvalues As Array
        Try
            For c1 = 0 To 16
                LineOfData = MFIfile.ReadLine
                ' ReadLine gives Nothing at end of file, and in VB a string compared with Nothing
                ' is also equal when it is empty, so a blank line ends the table too.
                If LineOfData = Nothing Then
                    Exit For
                End If
                columnvalues = LineOfData.Split(",")
                ' The row whose label field is exactly this text is stored and then ends the read,
                ' even if fewer than 17 rows came before it.
                If columnvalues(0) = "Mg/Cylinder 680" Then
                    FoundTiming = True
                End If
                For c2 = 0 To 20
                    ' Fields 1 to 21 fill columns 0 to 20, field 0 being the row label; a row with
                    ' fewer than 22 fields or a non-numeric field raises an exception that is
                    ' caught below, leaving the rows already stored in place.
                    Compare_Spark_Data(c1, c2, 1) = CSng(columnvalues(c2 + 1))
                Next
                If FoundTiming Then
                    Exit For
                End If
            Next
            ImportMBTSTable = True
        Catch exc As Exception
            MsgBox("There was an error importing the Timing table from:" & Chr(13) & Chr(10) & PathToTable & Chr(13) & Chr(10) & Chr(13) & Chr(10) & exc.Message)
            ImportMBTSTable = False
        End Try
        ' Runs after both the success and the failure path of the parse.
        MFIfile.Close()
    End Function
    ''' <summary>
    ''' Same parsing as ImportMBTSTable, but writes layer 0, which is the base the differences are
    ''' measured from.
    ''' </summary>
    Private Function ImportGFSTable(ByVal PathToTable As String) As Boolean
        Dim c1 As Integer
        Dim c2 As Integer
        Dim FoundTiming As Boolean = False

        Dim MFIfile As System.IO.StreamReader
        Try
            MFIfile = New System.IO.StreamReader(PathToTable)
        Catch exc As Exception
            MsgBox("Can not import Timing table from:" & Chr(13) & Chr(10) & PathToTable & Chr(13) & Chr(10) & Chr(13) & Chr(10) & exc.Message)
            Return False
        End Try

        Dim LineOfData As String
        LineOfData = MFIfile.ReadLine
        Dim columnvalues As Array
        Try
            For c1 = 0 To 16
                LineOfData = MFIfile.ReadLine
                If LineOfData = Nothing Then
                    Exit For
                End If
                columnvalues = LineOfData.Split(",")
                If columnvalues(0) = "Mg/Cylinder 680" Then
                    FoundTiming = True
                End If
                For c2 = 0 To 20
                    Compare_Spark_Data(c1, c2, 0) = CSng(columnvalues(c2 + 1))
                Next
                If FoundTiming Then
                    Exit For
                End If
            Next
            ImportGFSTable = True
        Catch exc As Exception
            MsgBox("There was an error importing the Timing table from:" & Chr(13) & Chr(10) & PathToTable & Chr(13) & Chr(10) & Chr(13) & Chr(10) & exc.Message)
            ImportGFSTable = False
        End Try
        MFIfile.Close()
    End Function
    ''' <summary>
    ''' Same parsing again, writing layer 4.
    ''' </summary>
    Private Function ImportTimingTable(ByVal PathToTable As String) As Boolean
        Dim c1 As Integer
        Dim c2 As Integer
        Dim FoundTiming As Boolean = False

        Dim MFIfile As System.IO.StreamReader
        Try
            MFIfile = New System.IO.StreamReader(PathToTable)
        Catch exc As Exception
            MsgBox("Can not import Timing table from:" & Chr(13) & Chr(10) & PathToTable & Chr(13) & Chr(10) & Chr(13) & Chr(10) & exc.Message)
            Return False
        End Try

        Dim LineOfData As String
        LineOfData = MFIfile.ReadLine
        Dim columnvalues As Array
        Try
            For c1 = 0 To 16
                LineOfData = MFIfile.ReadLine
                If LineOfData = Nothing Then
                    Exit For
                End If
                columnvalues = LineOfData.Split(",")
                If columnvalues(0) = "Mg/Cylinder 680" Then
                    FoundTiming = True
                End If
                For c2 = 0 To 20
                    Compare_Spark_Data(c1, c2, 4) = CSng(columnvalues(c2 + 1))
                Next
                If FoundTiming Then
                    Exit For
                End If
            Next
            ImportTimingTable = True
        Catch exc As Exception
            MsgBox("There was an error importing the Timing table from:" & Chr(13) & Chr(10) & PathToTable & Chr(13) & Chr(10) & Chr(13) & Chr(10) & exc.Message)
            ImportTimingTable = False
        End Try
        MFIfile.Close()
    End Function
    ''' <summary>
    ''' For every one of the 17 by 21 cells, stores table 2 minus table 1 in layer 2 and that
    ''' difference as a percentage of table 1 in layer 3, then rebuilds all four grids.
    ''' </summary>
    Private Sub FigureVariance()
        Dim intCol As Integer
        Dim intRow As Integer
        Dim Difference As Single
        Dim PercentDifference As Single
        For intRow = 0 To 16
            For intCol = 0 To 20
                ' Positive means the second table has more timing than the first in that cell.
                Difference = Compare_Spark_Data(intRow, intCol, 1) - Compare_Spark_Data(intRow, intCol, 0)
                ' Rounded to 4 decimals as text that Val reads back. The text is written with a
                ' decimal point whatever the regional settings, since Val stops at a comma.
                Difference = Val(Difference.ToString("0.####", Globalization.CultureInfo.InvariantCulture))
                Compare_Spark_Data(intRow, intCol, 2) = Difference
                ' Example: table 1 at 20 and table 2 at 23.5 give a difference of 3.5 and a ratio
                ' of 0.175; for 30 and 25 the ratio is -0.16666667, kept as -0.1667.
                PercentDifference = Compare_Spark_Data(intRow, intCol, 2) / Compare_Spark_Data(intRow, intCol, 0)
                ' When table 1 holds 0, the ratio is Infinity or NaN, whose invariant text has no
                ' leading digits, so Val turns it into 0.
                PercentDifference = Val(PercentDifference.ToString("0.####", Globalization.CultureInfo.InvariantCulture))
                ' Because the ratio was already cut to four decimals, the percentage has at most
                ' two, so 0.175 gives 17.5 and -0.1667 gives -16.67.
                Compare_Spark_Data(intRow, intCol, 3) = (Val((PercentDifference * 100).ToString("###.#####", Globalization.CultureInfo.InvariantCulture)))

            Next
        Next

        ' Each grid is rebuilt from scratch from its own layer, so the order of these calls only
        ' affects which grid appears first.
        Fill_GFS_Table()
        Fill_MBTS_Table()
        Fill_Diff1_Table()
        Fill_Diff2_Table()
    End Sub
    ''' <summary>
    ''' Closes the form; the imported data lives only in this form's fields.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows layer 0 in DataGrid1 as 16 rows under 21 RPM column headers.
    ''' </summary>
    Private Sub Fill_GFS_Table()

        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.CaptionText = "Table 1 - " & strTable1Path
        Dim intRPMx As Integer
        Dim incr As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim dSet As New DataSet
        Dim newrow As DataRow
        Dim newtable As New DataTable
        dSet = New DataSet
        newtable = New DataTable
        ' Placeholder table that is cleared before the real table is added, so Tables(0) is
        ' newtable when it is bound.
        dSet.Tables.Add(0)
        Try
            ' Headers step by 200 up to 2400; once the running value reaches 2500 an extra 200 is
            ' added each pass, so column 11 is 2800 and the last, column 20, is 6400.
            intRPMx = 400
            For incr = 0 To 20
                newtable.Columns.Add("col" + incr.ToString())
                newtable.Columns(incr).ColumnName = intRPMx.ToString & " RPM"
                newtable.Columns(incr).DataType = System.Type.GetType("System.Single")
                intRPMx = intRPMx + 200
                If intRPMx >= 2500 Then
                    intRPMx = intRPMx + 200
                End If
            Next
        Catch exc As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & exc.Message & vbCrLf & vbCrLf & "Make sure you select " _
            & "the correct type of scan data when importing the file.")
            Exit Sub
        End Try
        intRPMx = 0
        Try
            ' Only rows 0 to 15 are shown, although the imports and FigureVariance also handle row
            ' 16.
            For j = 0 To 15
                newrow = newtable.NewRow()
                For i = 0 To 20

                    ' Lets the form process pending messages while the table is filled.
                    Application.DoEvents()
                    newrow(i) = Compare_Spark_Data(j, i, 0)

                Next
                newtable.Rows.Add(newrow)
            Next
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
        Application.DoEvents()
        dSet.Tables.Clear()
        dSet.Tables.Add(newtable)
        Try
            Me.DataGrid1.PreferredColumnWidth = 75
            ' Binding the new table replaces whatever the grid showed from an earlier run.
            Me.DataGrid1.DataSource = dSet.Tables(0)
            Me.DataGrid1.ReadOnly = True
            Me.DataGrid1.Refresh()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same table layout as Fill_GFS_Table, filled from layer 1 into DataGrid2.
    ''' </summary>
    Private Sub Fill_MBTS_Table()

        Me.DataGrid2.ReadOnly = True
        ' Caption uses the full path of the second file.
        Me.DataGrid2.CaptionText = "Table 2 - " & strTable2Path
        Dim intRPMx As Integer
        Dim incr As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim dSet As New DataSet
        Dim newrow As DataRow
        Dim newtable As New DataTable
        dSet = New DataSet
        newtable = New DataTable
        dSet.Tables.Add(0)
        Try
            intRPMx = 400
            For incr = 0 To 20
                newtable.Columns.Add("col" + incr.ToString())
                newtable.Columns(incr).ColumnName = intRPMx.ToString & " RPM"
                newtable.Columns(incr).DataType = System.Type.GetType("System.Single")
                intRPMx = intRPMx + 200
                If intRPMx >= 2500 Then
                    intRPMx = intRPMx + 200
                End If
            Next
        Catch exc As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & exc.Message & vbCrLf & vbCrLf & "Make sure you select " _
            & "the correct type of scan data when importing the file.")
            Exit Sub
        End Try
        intRPMx = 0
        Try
            For j = 0 To 15
                newrow = newtable.NewRow()
                intRPMx = 0
                For i = 0 To 20

                    Application.DoEvents()
                    newrow(i) = Compare_Spark_Data(j, i, 1)

                Next
                newtable.Rows.Add(newrow)
            Next
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
        Application.DoEvents()
        dSet.Tables.Clear()
        dSet.Tables.Add(newtable)
        Try
            Me.DataGrid2.PreferredColumnWidth = 75
            Me.DataGrid2.DataSource = dSet.Tables(0)
            Me.DataGrid2.ReadOnly = True
            Me.DataGrid2.Refresh()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same table layout, filled from layer 2 into DataGrid3; the caption names table 2 first to
    ''' match the subtraction order.
    ''' </summary>
    Private Sub Fill_Diff1_Table()

        Me.DataGrid3.ReadOnly = True
        Me.DataGrid3.CaptionText = "Difference in degrees between '" & strTable2Name & _
        "' and '" & strTable1Name & "'"
        Dim intRPMx As Integer
        Dim incr As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim dSet As New DataSet
        Dim newrow As DataRow
        Dim newtable As New DataTable
        dSet = New DataSet
        newtable = New DataTable
        dSet.Tables.Add(0)
        Try
            intRPMx = 400
            For incr = 0 To 20
                newtable.Columns.Add("col" + incr.ToString())
                newtable.Columns(incr).ColumnName = intRPMx.ToString & " RPM"
                newtable.Columns(incr).DataType = System.Type.GetType("System.Single")
                intRPMx = intRPMx + 200
                If intRPMx >= 2500 Then
                    intRPMx = intRPMx + 200
                End If
            Next
        Catch exc As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & exc.Message & vbCrLf & vbCrLf & "Make sure you select " _
            & "the correct type of scan data when importing the file.")
            Exit Sub
        End Try
        intRPMx = 0
        Try
            For j = 0 To 15
                newrow = newtable.NewRow()
                intRPMx = 0
                For i = 0 To 20

                    Application.DoEvents()
                    ' Values are the differences in degrees already rounded to four decimals by
                    ' FigureVariance.
                    newrow(i) = Compare_Spark_Data(j, i, 2)

                Next
                newtable.Rows.Add(newrow)
            Next
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
        Application.DoEvents()
        dSet.Tables.Clear()
        dSet.Tables.Add(newtable)
        Try
            Me.DataGrid3.PreferredColumnWidth = 75
            Me.DataGrid3.DataSource = dSet.Tables(0)
            Me.DataGrid3.ReadOnly = True
            Me.DataGrid3.Refresh()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same table layout, filled from layer 3 into DataGrid4, with the percentage relative to table
    ''' 1.
    ''' </summary>
    Private Sub Fill_Diff2_Table()

        Me.DataGrid4.ReadOnly = True
        Me.DataGrid4.CaptionText = "Difference as a percentage between '" & strTable2Name & _
        "' and '" & strTable1Name & "'"
        Dim intRPMx As Integer
        Dim incr As Integer = 0
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim dSet As New DataSet
        Dim newrow As DataRow
        Dim newtable As New DataTable
        dSet = New DataSet
        newtable = New DataTable
        dSet.Tables.Add(0)
        Try
            intRPMx = 400
            For incr = 0 To 20
                newtable.Columns.Add("col" + incr.ToString())
                newtable.Columns(incr).ColumnName = intRPMx.ToString & " RPM"
                newtable.Columns(incr).DataType = System.Type.GetType("System.Single")
                intRPMx = intRPMx + 200
                If intRPMx >= 2500 Then
                    intRPMx = intRPMx + 200
                End If
            Next
        Catch exc As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & exc.Message & vbCrLf & vbCrLf & "Make sure you select " _
            & "the correct type of scan data when importing the file.")
            Exit Sub
        End Try
        intRPMx = 0
        Try
            For j = 0 To 15
                newrow = newtable.NewRow()
                intRPMx = 0
                For i = 0 To 20

                    Application.DoEvents()
                    ' A cell where table 1 was 0 shows 0 here, as set in FigureVariance.
                    newrow(i) = Compare_Spark_Data(j, i, 3)

                Next
                newtable.Rows.Add(newrow)
            Next
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
        Application.DoEvents()
        dSet.Tables.Clear()
        dSet.Tables.Add(newtable)
        Try
            Me.DataGrid4.PreferredColumnWidth = 75
            ' Bound last, so this grid holds the final step of the run.
            Me.DataGrid4.DataSource = dSet.Tables(0)
            Me.DataGrid4.ReadOnly = True
            Me.DataGrid4.Refresh()

        Catch exc As Exception
            MsgBox(exc.Message)
        End Try
    End Sub


End Class
