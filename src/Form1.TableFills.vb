Imports System.ComponentModel
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.IO
Imports ZedGraph

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each grid keeps the top of its first cell and a Loaded flag that is set only after a
    ''' successful bind. Grid7 also has a modified flag.
    ''' </summary>
    Private Grid4TopMargin As Integer
    Private Grid4Loaded As Boolean
    Private Grid5TopMargin As Integer
    Private Grid5Loaded As Boolean
    Private Grid6TopMargin As Integer
    Private Grid6Loaded As Boolean
    Private Grid7TopMargin As Integer
    Private Grid7Loaded As Boolean
    Private Grid7Modified As Boolean
    Private Grid8TopMargin As Integer
    Private Grid8Loaded As Boolean
    Private Grid9TopMargin As Integer
    Private Grid9Loaded As Boolean

    Friend WithEvents DataGrid4 As System.Windows.Forms.DataGrid
    Friend WithEvents DataGrid5 As System.Windows.Forms.DataGrid
    Friend WithEvents DataGrid6 As System.Windows.Forms.DataGrid
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents DataGrid8 As System.Windows.Forms.DataGrid
    Friend WithEvents DataGrid9 As System.Windows.Forms.DataGrid
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Shows plane 0 of Spark_Data as 16 rows by 21 RPM columns. The other fills here use plane 1
    ''' (maximum), 2 (scanned spark), 3 (stock) and 4 (new) with the same layout.
    ''' </summary>
    Private Sub Fill_Average_KR_Table()
        Dim Max_Col_Index As Integer
        Dim RPM_Increment As Integer
        Dim Row_Index As Integer

        DataGrid4.ReadOnly = True
        DataGrid4.CaptionText = "Import Location: " & gTimingTablePath
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Max_Col_Index = 0
        Row_Index = 0
        RPM_Increment = 0
        Dim ds As DataSet = New DataSet                             'creates a new dataset
        Dim RPM_column As DataColumn
        Dim row As DataRow
        Dim dt As DataTable = New DataTable
        ds = New DataSet                               'creates a new dataset
        dt = New DataTable                      'creates a new datatable
        ds.Tables.Add(0) 'adds a datatable to the dataset

        'Size and name all of the columns of the data table
        Try
            RPM_Increment = 400
            Max_Col_Index = 0
            ' Columns run 400 to 2400 RPM in 200 RPM steps, then 2800 to 6400 RPM in 400 RPM
            ' steps, so 2600 never appears. After column 10 (2400) the step gives 2600, which is
            ' at least 2500, so another 200 makes column 11 read 2800.
            While Max_Col_Index <= 20
                'Adds the RPM increment values to the table's column headers
                dt.Columns.Add("col" + Max_Col_Index.ToString)
                ' The column is added under a temporary name and then renamed. DataType can still
                ' be set here because the table has no rows yet.
                dt.Columns(Max_Col_Index).ColumnName = RPM_Increment.ToString + " RPM"
                dt.Columns(Max_Col_Index).DataType = System.Type.GetType("System.Single")
                RPM_Increment = RPM_Increment + 200
                ' Once the value reaches 2500 the extra 200 doubles the step to 400. Every fill
                ' method here builds the same 21 labels, so a change to the start, step or
                ' threshold belongs in all of them.
                If RPM_Increment >= 2500 Then RPM_Increment = RPM_Increment + 200
                Max_Col_Index = Max_Col_Index + 1
            End While
        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RPM_Increment = 0

        Try
            Row_Index = 0
            While Row_Index <= 15
                'This creates an instance of a row in the DataTable instance that we called "dt"
                row = dt.NewRow()
                'Fills the cells in the row with the average values
                Max_Col_Index = 0
                Max_Col_Index = 0
                While Max_Col_Index <= 20
                    ' Lets the form repaint the loading label while filling. It runs once per
                    ' cell, 336 times per grid (16 × 21), and can let other events run in the
                    ' middle of a fill.
                    Application.DoEvents()
                    If Spark_Data(Row_Index, Max_Col_Index, 0) <> 0 Then
                        row(Max_Col_Index) = Spark_Data(Row_Index, Max_Col_Index, 0)
                    Else
                        row(Max_Col_Index) = 0
                    End If
                    Max_Col_Index = Max_Col_Index + 1
                End While
                dt.Rows.Add(row)
                Row_Index = Row_Index + 1
            End While

        Catch ex As Exception
            ' An error while filling rows is reported, and the rows added so far are still bound
            ' below.
            MsgBox(ex.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()

        'Now add the datatable to the dataset
        ds.Tables.Clear()
        ' The table added at the start is cleared first so that Tables(0), bound below, is dt.
        ds.Tables.Add(dt) 'add the populated datatable to the dataset
        'now bind the datagrid control to the DataTable to display the data
        Try
            DataGrid4.PreferredColumnWidth = 75
            DataGrid4.DataSource = ds.Tables(0)
            DataGrid4.ReadOnly = True
            ' Top of the first data cell, taken after binding, when the grid already holds its 16
            ' rows.
            Grid4TopMargin = DataGrid4.GetCellBounds(0, 0).Top
            DataGrid4.CaptionText = "Average Knock Retard per Timing Table Cell"
            DataGrid4.Refresh()
            Grid4Loaded = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub   'Fills datagrid4 with the average recorded knock retard for the current scan data file
    Private Sub Fill_MAX_KR_Table()
        Dim Max_Col_Index As Integer
        Dim RPM_Increment As Integer
        Dim Row_Index As Integer

        DataGrid5.ReadOnly = True
        DataGrid5.CaptionText = "Import Location: " & gTimingTablePath
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Max_Col_Index = 0
        Row_Index = 0
        RPM_Increment = 0
        Dim ds As DataSet = New DataSet                             'creates a new dataset
        Dim RPM_column As DataColumn
        Dim row As DataRow
        Dim dt As DataTable = New DataTable
        ds = New DataSet                               'creates a new dataset
        dt = New DataTable                      'creates a new datatable
        ds.Tables.Add(0) 'adds a datatable to the dataset

        'Size and name all of the columns of the data table
        Try
            RPM_Increment = 400
            Max_Col_Index = 0
            While Max_Col_Index <= 20
                'Adds the RPM increment values to the table's column headers
                dt.Columns.Add("col" + Max_Col_Index.ToString)
                dt.Columns(Max_Col_Index).ColumnName = RPM_Increment.ToString + " RPM"
                dt.Columns(Max_Col_Index).DataType = System.Type.GetType("System.Single")
                RPM_Increment = RPM_Increment + 200
                If RPM_Increment >= 2500 Then RPM_Increment = RPM_Increment + 200
                Max_Col_Index = Max_Col_Index + 1
            End While
        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RPM_Increment = 0
        Try
            Row_Index = 0
            While Row_Index <= 15
                'This creates an instance of a row in the DataTable instance that we called "dt"
                row = dt.NewRow()
                Max_Col_Index = 0
                Max_Col_Index = 0
                While Max_Col_Index <= 20
                    Application.DoEvents()
                    row(Max_Col_Index) = Spark_Data(Row_Index, Max_Col_Index, 1)
                    Max_Col_Index = Max_Col_Index + 1
                End While
                dt.Rows.Add(row)
                Row_Index = Row_Index + 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()

        'Now add the datatable to the dataset
        ds.Tables.Clear()
        ds.Tables.Add(dt) 'add the populated datatable to the dataset
        'now bind the datagrid control to the DataTable to display the data
        Try
            DataGrid5.PreferredColumnWidth = 75
            DataGrid5.DataSource = ds.Tables(0)
            DataGrid5.ReadOnly = True
            Grid5TopMargin = DataGrid5.GetCellBounds(0, 0).Top
            DataGrid5.CaptionText = "Maximum Knock Retard per Timing Table Cell"
            DataGrid5.Refresh()
            Grid5Loaded = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub   'Fills datagrid5 with the maximum recorded knock retard for the current scan data file
    Private Sub Fill_Custom_Table_1(ByVal Array_Table As Integer, ByVal PID_Index As Integer)
        Dim Max_Col_Index As Integer
        Dim RPM_Increment As Integer
        Dim Row_Index As Integer

        ' A PID index of 100 returns before anything changes, leaving the grid's previous contents
        ' and caption in place.
        If PID_Index = 100 Then Exit Sub

        DataGrid8.ReadOnly = True
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Max_Col_Index = 0
        Row_Index = 0
        RPM_Increment = 0
        Dim ds As DataSet = New DataSet                             'creates a new dataset
        Dim RPM_column As DataColumn
        Dim row As DataRow
        Dim dt As DataTable = New DataTable
        ds = New DataSet                               'creates a new dataset
        dt = New DataTable                      'creates a new datatable
        ds.Tables.Add(0) 'adds a datatable to the dataset

        'Size and name all of the columns of the data table
        Try
            RPM_Increment = 400
            Max_Col_Index = 0
            While Max_Col_Index <= 20
                'Adds the RPM increment values to the table's column headers
                dt.Columns.Add("col" + Max_Col_Index.ToString)
                dt.Columns(Max_Col_Index).ColumnName = RPM_Increment.ToString + " RPM"
                dt.Columns(Max_Col_Index).DataType = System.Type.GetType("System.Single")
                RPM_Increment = RPM_Increment + 200
                If RPM_Increment >= 2500 Then RPM_Increment = RPM_Increment + 200
                Max_Col_Index = Max_Col_Index + 1
            End While
        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RPM_Increment = 0
        Try
            Row_Index = 0
            While Row_Index <= 15
                'This creates an instance of a row in the DataTable instance that we called "dt"
                row = dt.NewRow()
                Max_Col_Index = 0
                Max_Col_Index = 0
                While Max_Col_Index <= 20
                    Application.DoEvents()
                    ' Array_Table picks the Spark_Data plane, so any plane can be shown in the
                    ' same 16 × 21 layout.
                    row(Max_Col_Index) = Spark_Data(Row_Index, Max_Col_Index, Array_Table)
                    Max_Col_Index = Max_Col_Index + 1
                End While
                dt.Rows.Add(row)
                Row_Index = Row_Index + 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()

        'Now add the datatable to the dataset
        ds.Tables.Clear()
        ds.Tables.Add(dt) 'add the populated datatable to the dataset
        'now bind the datagrid control to the DataTable to display the data
        Try
            DataGrid8.PreferredColumnWidth = 75
            DataGrid8.DataSource = ds.Tables(0)
            DataGrid8.ReadOnly = True
            Grid8TopMargin = DataGrid8.GetCellBounds(0, 0).Top
            ' The caption and tab text come from ScanData(PID_Index, 0), so PID_Index must be a
            ' valid first index of ScanData.
            DataGrid8.CaptionText = strPIDFormat & " " & ScanData(PID_Index, 0) & " Per Timing Table Cell - using " & strScanFilter & " from scan data"
            TabPage10.Text = PublicVariables.ScanData(PID_Index, 0)
            DataGrid8.Refresh()
            Grid8Loaded = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub   'Fills datagrid8 with a selected table of data
    Private Sub Fill_Custom_Table_2(ByVal Array_Table As Integer, ByVal PID_Index As Integer)
        Dim Max_Col_Index As Integer
        Dim RPM_Increment As Integer
        Dim Row_Index As Integer

        If PID_Index = 100 Then Exit Sub

        DataGrid9.ReadOnly = True
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Max_Col_Index = 0
        Row_Index = 0
        RPM_Increment = 0
        Dim ds As DataSet = New DataSet                             'creates a new dataset
        Dim RPM_column As DataColumn
        Dim row As DataRow
        Dim dt As DataTable = New DataTable
        ds = New DataSet                               'creates a new dataset
        dt = New DataTable                      'creates a new datatable
        ds.Tables.Add(0) 'adds a datatable to the dataset

        'Size and name all of the columns of the data table
        Try
            RPM_Increment = 400
            Max_Col_Index = 0
            While Max_Col_Index <= 20
                'Adds the RPM increment values to the table's column headers
                dt.Columns.Add("col" + Max_Col_Index.ToString)
                dt.Columns(Max_Col_Index).ColumnName = RPM_Increment.ToString + " RPM"
                dt.Columns(Max_Col_Index).DataType = System.Type.GetType("System.Single")
                RPM_Increment = RPM_Increment + 200
                If RPM_Increment >= 2500 Then RPM_Increment = RPM_Increment + 200
                Max_Col_Index = Max_Col_Index + 1
            End While
        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RPM_Increment = 0
        Try
            Row_Index = 0
            While Row_Index <= 15
                'This creates an instance of a row in the DataTable instance that we called "dt"
                row = dt.NewRow()
                Max_Col_Index = 0
                Max_Col_Index = 0
                While Max_Col_Index <= 20
                    Application.DoEvents()
                    row(Max_Col_Index) = Spark_Data(Row_Index, Max_Col_Index, Array_Table)
                    Max_Col_Index = Max_Col_Index + 1
                End While
                dt.Rows.Add(row)
                Row_Index = Row_Index + 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()

        'Now add the datatable to the dataset
        ds.Tables.Clear()
        ds.Tables.Add(dt) 'add the populated datatable to the dataset
        'now bind the datagrid control to the DataTable to display the data
        Try
            DataGrid9.PreferredColumnWidth = 75
            DataGrid9.DataSource = ds.Tables(0)
            DataGrid9.ReadOnly = True
            Grid9TopMargin = DataGrid9.GetCellBounds(0, 0).Top
            DataGrid9.CaptionText = strPIDFormat & " " & ScanData(PID_Index, 0) & " Per Timing Table Cell - using " & strScanFilter & " from scan data"
            TabPage11.Text = PublicVariables.ScanData(PID_Index, 0)
            DataGrid9.Refresh()
            Grid9Loaded = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub   'Fills datagrid9 with a selected table of data
    Private Sub Fill_Scanned_Spark_Table()
        Dim Max_Col_Index As Integer
        Dim RPM_Increment As Integer
        Dim Row_Index As Integer

        DataGrid6.ReadOnly = True
        DataGrid6.CaptionText = "Average Spark Advance per Timing Table Cell"
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Max_Col_Index = 0
        Row_Index = 0
        RPM_Increment = 0
        Dim ds As DataSet = New DataSet                             'creates a new dataset
        Dim RPM_column As DataColumn
        Dim row As DataRow
        Dim dt As DataTable = New DataTable
        ds = New DataSet                               'creates a new dataset
        dt = New DataTable                      'creates a new datatable
        ds.Tables.Add(0) 'adds a datatable to the dataset

        'Size and name all of the columns of the data table
        Try
            RPM_Increment = 400
            Max_Col_Index = 0
            While Max_Col_Index <= 20
                'Adds the RPM increment values to the table's column headers
                dt.Columns.Add("col" + Max_Col_Index.ToString)
                dt.Columns(Max_Col_Index).ColumnName = RPM_Increment.ToString + " RPM"
                dt.Columns(Max_Col_Index).DataType = System.Type.GetType("System.Single")
                RPM_Increment = RPM_Increment + 200
                If RPM_Increment >= 2500 Then RPM_Increment = RPM_Increment + 200
                Max_Col_Index = Max_Col_Index + 1
            End While
        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RPM_Increment = 0
        Try
            Row_Index = 0
            While Row_Index <= 15
                'This creates an instance of a row in the DataTable instance that we called "dt"
                row = dt.NewRow()
                Max_Col_Index = 0
                Max_Col_Index = 0
                While Max_Col_Index <= 20
                    Application.DoEvents()
                    row(Max_Col_Index) = Spark_Data(Row_Index, Max_Col_Index, 2)
                    Max_Col_Index = Max_Col_Index + 1
                End While
                dt.Rows.Add(row)
                Row_Index = Row_Index + 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()

        'Now add the datatable to the dataset
        ds.Tables.Clear()
        ds.Tables.Add(dt) 'add the populated datatable to the dataset
        'now bind the datagrid control to the DataTable to display the data
        Try
            DataGrid6.PreferredColumnWidth = 75
            DataGrid6.DataSource = ds.Tables(0)
            DataGrid6.ReadOnly = True
            Grid6TopMargin = DataGrid6.GetCellBounds(0, 0).Top
            DataGrid6.Refresh()
            Grid6Loaded = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub   'Fills datagrid6 with the average scanned spark
    ''' <summary>
    ''' Fills DataGrid7 from plane 4. The stock fill below uses the same grid, so whichever runs
    ''' last is what shows.
    ''' </summary>
    Sub Fill_New_Spark_Table()
        Dim Max_Col_Index As Integer
        Dim RPM_Increment As Integer
        Dim Row_Index As Integer

        DataGrid7.ReadOnly = True
        DataGrid7.CaptionText = "Timing Table - Not Saved"
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Max_Col_Index = 0
        Row_Index = 0
        RPM_Increment = 0
        Dim ds As DataSet = New DataSet                             'creates a new dataset
        Dim RPM_column As DataColumn
        Dim row As DataRow
        Dim dt As DataTable = New DataTable
        ds = New DataSet                               'creates a new dataset
        dt = New DataTable                      'creates a new datatable
        ds.Tables.Add(0) 'adds a datatable to the dataset

        'Size and name all of the columns of the data table
        Try
            RPM_Increment = 400
            Max_Col_Index = 0
            While Max_Col_Index <= 20
                'Adds the RPM increment values to the table's column headers
                dt.Columns.Add("col" + Max_Col_Index.ToString)
                dt.Columns(Max_Col_Index).ColumnName = RPM_Increment.ToString + " RPM"
                dt.Columns(Max_Col_Index).DataType = System.Type.GetType("System.Single")
                RPM_Increment = RPM_Increment + 200
                If RPM_Increment >= 2500 Then RPM_Increment = RPM_Increment + 200
                Max_Col_Index = Max_Col_Index + 1
            End While
        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RPM_Increment = 0
        Try
            Row_Index = 0
            While Row_Index <= 15
                'This creates an instance of a row in the DataTable instance that we called "dt"
                row = dt.NewRow()
                Max_Col_Index = 0
                Max_Col_Index = 0
                While Max_Col_Index <= 20
                    Application.DoEvents()
                    row(Max_Col_Index) = Spark_Data(Row_Index, Max_Col_Index, 4)
                    Max_Col_Index = Max_Col_Index + 1
                End While
                dt.Rows.Add(row)
                Row_Index = Row_Index + 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()

        'Now add the datatable to the dataset
        ds.Tables.Clear()
        ds.Tables.Add(dt) 'add the populated datatable to the dataset
        'now bind the datagrid control to the DataTable to display the data
        Try
            DataGrid7.PreferredColumnWidth = 75
            DataGrid7.DataSource = ds.Tables(0)
            ' This table is left editable, while the scan grids stay read-only.
            DataGrid7.ReadOnly = False
            Grid7TopMargin = DataGrid7.GetCellBounds(0, 0).Top
            DataGrid7.Refresh()
            Grid7Loaded = True
            Button14.Enabled = True
            ' Button17 is enabled only when a configuration file exists. Button14 and the two menu
            ' items are enabled whenever the table loads.
            If PublicVariables.Config_File_Exists = True Then
                Button17.Enabled = True
            End If
            MenuItem17.Enabled = True
            MenuItem18.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub   'Fills datagrid7 with the new spark table
    ''' <summary>
    ''' Fills DataGrid7 from plane 3, replacing whatever table it showed before.
    ''' </summary>
    Sub Fill_Stock_Spark_Table()
        Dim Max_Col_Index As Integer
        Dim RPM_Increment As Integer
        Dim Row_Index As Integer

        DataGrid7.ReadOnly = True
        DataGrid7.CaptionText = "Timing Table - Not Saved"
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Max_Col_Index = 0
        Row_Index = 0
        RPM_Increment = 0
        Dim ds As DataSet = New DataSet                             'creates a new dataset
        Dim RPM_column As DataColumn
        Dim row As DataRow
        Dim dt As DataTable = New DataTable
        ds = New DataSet                               'creates a new dataset
        dt = New DataTable                      'creates a new datatable
        ds.Tables.Add(0) 'adds a datatable to the dataset

        'Size and name all of the columns of the data table
        Try
            RPM_Increment = 400
            Max_Col_Index = 0
            While Max_Col_Index <= 20
                'Adds the RPM increment values to the table's column headers
                dt.Columns.Add("col" + Max_Col_Index.ToString)
                dt.Columns(Max_Col_Index).ColumnName = RPM_Increment.ToString + " RPM"
                dt.Columns(Max_Col_Index).DataType = System.Type.GetType("System.Single")
                RPM_Increment = RPM_Increment + 200
                If RPM_Increment >= 2500 Then RPM_Increment = RPM_Increment + 200
                Max_Col_Index = Max_Col_Index + 1
            End While
        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RPM_Increment = 0
        Try
            Row_Index = 0
            While Row_Index <= 15
                'This creates an instance of a row in the DataTable instance that we called "dt"
                row = dt.NewRow()
                Max_Col_Index = 0
                Max_Col_Index = 0
                While Max_Col_Index <= 20
                    Application.DoEvents()
                    row(Max_Col_Index) = Spark_Data(Row_Index, Max_Col_Index, 3)
                    Max_Col_Index = Max_Col_Index + 1
                End While
                dt.Rows.Add(row)
                Row_Index = Row_Index + 1
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()

        'Now add the datatable to the dataset
        ds.Tables.Clear()
        ds.Tables.Add(dt) 'add the populated datatable to the dataset
        'now bind the datagrid control to the DataTable to display the data
        Try
            DataGrid7.PreferredColumnWidth = 75
            DataGrid7.DataSource = ds.Tables(0)
            DataGrid7.ReadOnly = False
            Grid7TopMargin = DataGrid7.GetCellBounds(0, 0).Top
            DataGrid7.Refresh()
            Grid7Loaded = True
            Button14.Enabled = True
            If PublicVariables.Config_File_Exists = True Then
                Button17.Enabled = True
            End If
            MenuItem17.Enabled = True
            MenuItem18.Enabled = True
            ' Loading the stock table resets the modified flag for this grid.
            Grid7Modified = False
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub   'Fills datagrid7 with the stock spark table
    Public Sub LoadAdditionalTables(ByVal useOSID As String)
        ' Loads a list of the additional tables available in the binary file
        Dim listOfAllTables(40) As String
        Dim currentTable As String
        Dim i As Integer

        ' Load the array with the table names
        For i = 0 To 39
            ' Names come from entries 1 to 40 of Table_Information. Slot 40 of the 41-slot array
            ' is never filled, and a blank name leaves its slot Nothing.
            currentTable = Table_Information(TP.Table_Name, i + 1)
            If currentTable <> "" Then listOfAllTables(i) = currentTable
        Next i

        ' Nothing entries sort ahead of the names. In VB they compare equal to "", so the loop
        ' below skips them.
        Array.Sort(listOfAllTables)

        ' Add the sorted array of table names to the listbox
        ListBox1.Items.Clear()
        For i = 0 To 40
            currentTable = listOfAllTables(i)
            If currentTable <> "" Then ListBox1.Items.Add(currentTable)
        Next i

        ' With no names to show, both the list and Button18 are disabled.
        If ListBox1.Items.Count < 1 Then
            ListBox1.Enabled = False
            Button18.Enabled = False
            Label3.Text = "There are no additional tables available for this binary file"
        Else
            ListBox1.Enabled = True
            Button18.Enabled = True
            Label3.Text = "There are " & ListBox1.Items.Count.ToString & " additional tables available for this binary file"
        End If

    End Sub

    ''' <summary>
    ''' Writes the contents of DataGrid10 into the BinaryFile array at the address of the table
    ''' selected in ListBox1, then records the change in BinaryFileChanged.
    ''' </summary>
    Private Sub Save_Grid()

        Dim i_grid_row As Integer
        Dim k As Integer
        Dim b_useOSversion As Boolean
        Dim start_table As Integer = 0

        'used to find the selected table
        For k = 0 To 40
            ' Only the first matching name is used, and if none matches start_table stays 0.
            ' ListBox1 must have a selection, because a SelectedIndex of -1 makes Items throw.
            If Table_Information(TP.Table_Name, k) = ListBox1.Items(ListBox1.SelectedIndex).ToString Then
                start_table = k
                Exit For
            End If
        Next

        ' get the address of the first element in the table
        Dim i_byte_of_binary As Integer = Convert.ToInt32(Table_Information(TP.Start_Position, start_table), 16)
        'gets the scaling value for the selected table
        Dim table_scale As Single = Table_Information(TP.Factor, start_table)
        Dim strByte As String = ""
        Dim strDecimal_Equivalent As String = ""
        'Variable used for the number of columns to export to the binary
        Dim col_limit As Integer = Table_Information(TP.Row_Count, start_table)
        'Variable used for the number of rows to export to the binary
        Dim row_limit As Integer = Table_Information(TP.Column_Count, start_table)

        ' AllowNegative marks an OS-based table. An empty entry means not OS-based, and any other
        ' text is converted to Boolean.
        Dim tempValue As String = Table_Information(TP.AllowNegative, start_table)

        'Handles differntiating 8f and OS-Based tables
        If tempValue = "" Then
            b_useOSversion = False
        Else : b_useOSversion = Table_Information(TP.AllowNegative, start_table)
        End If

        ' Cells are written row by row, each row col_limit cells wide, starting at the hex address
        ' in Start_Position. A table of R rows and C columns takes R × C × 2
        ' bytes, so 16 × 21 cells take 672 bytes.
        Dim k_cell_count As Integer = 0
        Dim l_cell_count As Integer = 0
        Dim dec_value As Single = 0
        Dim b_negative_vals As Boolean = False
        For k_cell_count = 0 To row_limit - 1
            For l_cell_count = 0 To col_limit - 1
                ' DataGrid.Item takes the row first and then the column, so k_cell_count is the
                ' row.
                dec_value = DataGrid10.Item(k_cell_count, l_cell_count)
                strDecimal_Equivalent = CStr(dec_value)

                ' Grid values are divided by the table scale to get the stored raw number. For
                ' example, 12.5 with a scale of 0.5 gives 25.
                dec_value = dec_value / table_scale
                If b_useOSversion = True And Math.Round(dec_value) < 0 Then
                    ' For OS-based tables a negative raw value is stored as its two's complement,
                    ' so -1 becomes 65535, hex FFFF. Other tables clamp negatives to 0.
                    dec_value = dec_value + 65536
                Else
                    If dec_value < 0 Then dec_value = 0
                End If
                ' A word holds at most 65535, so larger values are clamped to it.
                If dec_value > 65535 Then dec_value = 65535

                strByte = Hex(dec_value)

                ' Pads to four hex digits so the two Substring calls below always find two bytes,
                ' and 0 gives "0000".
                If strByte.Length = 3 Then
                    strByte = "0" & strByte
                Else
                    If strByte.Length = 2 Then
                        strByte = "00" & strByte
                    Else
                        If strByte.Length = 1 Then
                            strByte = "000" & strByte
                        End If
                    End If
                End If

                'Places values in proper address and every other byte
                BinaryFile(i_byte_of_binary) = Convert.ToInt32(strByte.Substring(0, 2), 16)
                i_byte_of_binary += 1
                BinaryFile(i_byte_of_binary) = Convert.ToInt32(strByte.Substring(2, 2), 16)
                i_byte_of_binary += 1
            Next
        Next
        'tells user binary file was modified at least once
        BinaryFileChanged = True
    End Sub

End Class
