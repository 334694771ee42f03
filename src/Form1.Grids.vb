' Loads comma-separated tables into two grids on this form, lets the user edit and re-save one of
' them, and plots MAF airflow tables with ZedGraph. A file the user picks goes through
' EditFileInGrid: when ReadNewScanFile returns True, FillTheGrid builds a DataTable from the
' PublicVariables GridData array and binds it to DataGrid2, and ShowGraph then plots it if
' FillTheGrid set OKtoGraph. Scan logs take a parallel path from the ScanData array through
' FillTheGridScanData into the read-only DataGrid1. ExportDataGrid writes DataGrid2 back out using
' the GridData header row, and CSVPath, OKtoGraph and GraphCount carry state between these steps.
Imports System.IO
Imports System.Windows.Forms
Imports ZedGraph
Imports System.Drawing

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' FillTheGrid resets this to False and sets it True only when a header equals "Grams Per
    ''' Second"; EditFileInGrid reads it right after FillTheGrid to decide whether to call
    ''' ShowGraph.
    ''' </summary>
    Private OKtoGraph As Boolean
    ''' <summary>
    ''' Set by EditFileInGrid only after a successful load, and before ShowGraph runs, because
    ''' ShowGraph titles the curve from it and Button11 reloads from it.
    ''' </summary>
    Private CSVPath As String
    ''' <summary>
    ''' Set True once FillTheGrid has bound its table to DataGrid2.
    ''' </summary>
    Private DGLoaded As Boolean

    ''' <summary>
    ''' The button handlers here only delegate to the b_ routines, which do the importing and
    ''' exporting.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        b_Import_MAF_Table()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        b_Import_Scan_Data()
    End Sub
    ''' <summary>
    ''' The loop bound is inclusive, so ScanDataColumnCount is the last column index, not a count.
    ''' Only row 0 (the header row) is read, and a header is added only if it is neither DBNull nor
    ''' Nothing.
    ''' </summary>
    Private Sub Fill_ComboxBox1()
        ComboBox1.Items.Clear()
        For i As Integer = 0 To PublicVariables.ScanDataColumnCount
            If Not IsDBNull(PublicVariables.ScanData(i, 0)) And Not PublicVariables.ScanData(i, 0) = Nothing Then
                ComboBox1.Items.Add(PublicVariables.ScanData(i, 0))
            End If
        Next
    End Sub
    ''' <summary>
    ''' The Jet text driver treats the file's folder as the database and the file name as a table,
    ''' which is why the connection uses DirectoryName and the query selects from the bracketed file
    ''' name.
    ''' </summary>
    Private Sub ImportToDataGrid()
        Dim xSource As New FileInfo(NewDataPath)
        Dim ConnectionString As String
        Dim MyDA As OleDb.OleDbDataAdapter
        Dim MyCommand As OleDb.OleDbCommand
        Dim MyConnection As OleDb.OleDbConnection
        Dim UpdatesReview As DataSet
        ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Extended Properties=Text;Data Source=" & xSource.DirectoryName

        MyConnection = New OleDb.OleDbConnection(ConnectionString)
        MyConnection.Open()

        MyCommand = New OleDb.OleDbCommand("SELECT * FROM [" & xSource.Name & "]", MyConnection)
        MyDA = New OleDb.OleDbDataAdapter
        MyDA.SelectCommand = MyCommand

        UpdatesReview = New DataSet

        Try
            ' A failed Fill is reported in a message box, and the connection is still closed below
            ' because the Catch swallows the error. The caption is the same fixed name whatever
            ' file NewDataPath points to.
            MyDA.Fill(UpdatesReview, xSource.Name)
            DataGrid1.CaptionText = "Updated_Scan_Data.csv"
            DataGrid1.DataSource = UpdatesReview.Tables(0).DefaultView
        Catch mye As Exception
            MsgBox(mye.Message)
        End Try

        MyConnection.Close()

    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        b_Export_MgCyl_Table()
    End Sub
    Private Sub OleDbConnection1_InfoMessage(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbInfoMessageEventArgs)

    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim dlg As New OpenFileDialog
        dlg.InitialDirectory = LastExportLocation
        dlg.Filter = "Comma Separated Value File (*.csv)|*.csv|Text File (*.txt|*.txt"

        If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If dlg.FileName = "" Then
            Exit Sub
        Else

            ' The test is case-sensitive, so only names ending in lowercase "csv" open in the edit
            ' grid; every other file opens in Notepad, maximized.
            If dlg.FileName.EndsWith("csv") Then
                EditFileInGrid(dlg.FileName)
            Else
                Shell("notepad.exe """ & dlg.FileName & """", AppWinStyle.MaximizedFocus)
            End If

        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CreateNewVETable()
        MsgBox("Finished writing new VE table" & vbCrLf & vbCrLf & "Saved as: " & Application.StartupPath & "\NewVE.csv")
    End Sub
    ''' <summary>
    ''' Builds a DataTable for DataGrid2 from GridData, where row 0 holds the headers and row 2 is
    ''' the sample row used to pick each column's type. Header text becomes the DataColumn name and
    ''' is also the key used to fill each row. A header repeated in the file makes the rename throw,
    ''' and the Catch then shows a message and exits before anything is bound.
    ''' </summary>
    Sub FillTheGrid(ByVal strGridTitle As String)
        DataGrid2.ReadOnly = False
        ' Slots 0 to 50 exist, so GridColumnCount + 1 must stay at 50 or below; a larger value
        ' throws inside the first Try, which shows a message and returns.
        Dim grdDefaultCols(50) As String
        Dim strDefaultColName As String
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dr As DataRow
        Dim col As DataColumn
        Dim LTFTCol As Integer
        Dim STFTCol As Integer
        Dim FTCount As Integer = 0
        Dim Temp1 As Single
        Dim Temp2 As Single
        Dim Total As Single
        Dim HasTotalFT As Boolean = False

        DataGrid2.CaptionText = strGridTitle

        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        ds = New DataSet
        dt = New DataTable
        'Empty cell in first column flag
        Dim FirstColEmpty As Boolean = False

        ds = New DataSet
        dt = New DataTable

        ' With Option Strict off the 0 becomes the table name "0". It is a placeholder that is
        ' cleared before dt is added.
        ds.Tables.Add(0)
        Dim column As Integer
        OKtoGraph = False
        Try

            For column = 0 To GridColumnCount

                Application.DoEvents()
                dt.Columns.Add("col" & column.ToString)

                ' One blank header is allowed and becomes "*"; a second blank header aborts the
                ' load before any rows are filled.
                If GridData(column, 0) = "" Then
                    If FirstColEmpty Then
                        MsgBox("Can not import the csv file." & vbCrLf & "There is more than 1 column without a name")
                        Exit Sub
                    Else
                        strDefaultColName = "*"
                        FirstColEmpty = True
                    End If
                Else
                    strDefaultColName = GridData(column, 0)
                    ' Any "Grams Per Second" header makes the file graphable.
                    If strDefaultColName = "Grams Per Second" Then
                        OKtoGraph = True
                    End If
                End If
                dt.Columns(column).ColumnName = strDefaultColName
                'If the data in the cell is numeric set the column data type to single

                If IsNumeric(GridData(column, 2)) And Not ShowVEDetails Then
                    dt.Columns(column).DataType = System.Type.GetType("System.Single")
                Else
                    If Not FirstColEmpty Then
                        dt.Columns(column).DataType = System.Type.GetType("System.String")
                    End If
                End If

                grdDefaultCols(column) = strDefaultColName

                ' Header matching is case-insensitive. For example, headers "RPM, ltft, STFT" give
                ' FTCount 2, and a second LTFT header would also count toward the 2.
                If PublicVariables.GridData(column, 0).ToUpper.ToString = "LTFT" Then
                    FTCount = FTCount + 1
                    LTFTCol = column
                End If
                If PublicVariables.GridData(column, 0).ToUpper.ToString = "STFT" Then
                    FTCount = FTCount + 1
                    STFTCol = column
                End If
                If PublicVariables.GridData(column, 0).ToUpper.ToString = "TOTAL FT" Then
                    HasTotalFT = True
                End If
            Next
            'Adds total FT

            If FTCount = 2 And HasTotalFT = False Then
                dt.Columns.Add("col" & (PublicVariables.GridColumnCount + 1).ToString)
                dt.Columns(PublicVariables.GridColumnCount + 1).DataType = System.Type.GetType("System.Single")
                dt.Columns(PublicVariables.GridColumnCount + 1).ColumnName = "Total FT"
                ' After the For loop, column holds GridColumnCount + 1, so this fills the same
                ' slot that the row loop reads for the Total FT value.
                grdDefaultCols(column) = "Total FT"
            End If

        Catch exINITCols As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & exINITCols.Message)
            Exit Sub
        End Try


        'Fill
        Dim newrow As DataRow
        Dim row As Integer
        Try
            ' Row 0 is the header row, so GridRowCount counts it. With GridRowCount 82, rows 1 to
            ' 81 are loaded.
            For row = 1 To GridRowCount - 1
                Application.DoEvents()
                newrow = dt.NewRow
                For column = 0 To GridColumnCount

                    ' In Single columns a non-numeric cell is stored as 0 instead of failing the
                    ' row.
                    If dt.Columns(column).DataType Is System.Type.GetType("System.Single") And Not ShowVEDetails Then
                        If IsNumeric(GridData(column, row)) Then
                            newrow(grdDefaultCols(column)) = GridData(column, row)
                        Else
                            newrow(grdDefaultCols(column)) = 0
                        End If
                    Else
                        newrow(grdDefaultCols(column)) = GridData(column, row)
                    End If

                Next

                If FTCount = 2 And HasTotalFT = False Then
                    ' CSng throws on a non-numeric cell. That ends the whole row loop at the
                    ' Catch, and rows already added are kept and bound. For example, LTFT 2.3 and
                    ' STFT -1.5 give a Total FT of 0.8.
                    Temp1 = CSng(GridData(LTFTCol, row))
                    Temp2 = CSng(GridData(STFTCol, row))
                    Total = Temp1 + Temp2
                    newrow(grdDefaultCols(PublicVariables.GridColumnCount + 1)) = Total
                End If

                dt.Rows.Add(newrow)
            Next
        Catch exINITCols As Exception
            MsgBox(exINITCols.Message)
        End Try
        Label1.Visible = False
        ds.Tables.Clear()
        ds.Tables.Add(dt)

        Try
            ' If binding fails, the Catch leaves the grid read-only. TabIndex sets the control's
            ' tab order, not the selected page; EditFileInGrid selects page 1 itself.
            Me.DataGrid2.PreferredColumnWidth = 50
            DataGrid2.DataSource = ds.Tables(0)
            DataGrid2.ReadOnly = False
            Me.DataGrid2.Refresh()
            DGLoaded = True
            Me.TabControl1.TabIndex = 1
        Catch ex As Exception

            DataGrid2.ReadOnly = True
            MsgBox(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' The header line comes from GridData row 0, not from the DataTable column names, so a blank
    ''' header is written back blank instead of as "*". Only columns 0 to GridColumnCount are
    ''' written, so an added Total FT column is not saved.
    ''' </summary>
    Private Sub ExportDataGrid(ByVal savefileas As String)
        Dim y As Integer
        Dim i As Integer
        Dim writer As StreamWriter = New StreamWriter(savefileas)
        Dim strTemp As String

        'Get column captions

        For y = 0 To PublicVariables.GridColumnCount
            strTemp = strTemp & PublicVariables.GridData(y, 0).ToString & ","
        Next
        ' The trailing comma is cut off. The loop always runs at least once, so at least one comma
        ' is there to remove.
        strTemp = strTemp.Substring(0, strTemp.Length - 1)
        writer.WriteLine(strTemp)
        ' Every row the grid shows is written, so rows the user added or deleted count too.
        For y = 0 To CType(DataGrid2.DataSource, DataTable).DefaultView.Count - 1
            strTemp = ""
            For i = 0 To PublicVariables.GridColumnCount
                ' DataGrid.Item takes (row, column). A cell showing "*" is written as a space. For
                ' example, cells 1500 and 2.1 give the line "1500,2.1".
                If DataGrid2.Item(y, i).ToString = "*" Then
                    strTemp = strTemp & " ,"
                Else
                    strTemp = strTemp & DataGrid2.Item(y, i).ToString & ","
                End If
            Next
            If Not strTemp = "" Then
                strTemp = strTemp.Substring(0, (strTemp.Length - 1))
            End If
            writer.WriteLine(strTemp)
        Next
        writer.Close()
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
       b_Import_VE_Table()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
      b_Export_MAF_Changes()
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        b_Close_Application()
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        b_Export_VE_Changes()
    End Sub
    ''' <summary>
    ''' Mirrors FillTheGrid for scan logs: it reads ScanData, uses row 2 to type each column, and
    ''' binds the result read-only to DataGrid1. It adds no Total FT column, and it ignores
    ''' ShowVEDetails.
    ''' </summary>
    Sub FillTheGridScanData(ByVal strGridTitle As String)

        DataGrid1.ReadOnly = True

        ' One is subtracted from ScanDataRowCount so that the header row is not counted.
        DataGrid1.CaptionText = (PublicVariables.ScanDataRowCount - 1).ToString & " Rows " & _
        "- Last Import Location: " & strGridTitle
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."
        Dim grdDefaultCols(50) As String

        Dim CurrentRow As Integer = 0
        Dim CurrentColumn As Integer = 0
        Dim column As Integer
        Dim strColName As String
        ' The scan's own last column; GridColumnCount belongs to the Edit Grid.
        Dim LastColumn As Integer = PublicVariables.ScanDataColumnCount

        Dim ds As New DataSet
        Dim dr As DataRow
        Dim dt As New DataTable
        ds = New DataSet
        dt = New DataTable

        ds.Tables.Add(0)

        Try

            For column = 0 To LastColumn
                ' Columns with no header are skipped, and LastColumn is lowered for each one at
                ' NextLoop.
                If ScanData(column, 0) = Nothing Then GoTo NextLoop

                dt.Columns.Add("col" & column.ToString)

                If PublicVariables.ScanData(column, 0) = Nothing Or PublicVariables.ScanData(column, 0) = "" Then
                    strColName = "col" & column.ToString
                Else
                    strColName = PublicVariables.ScanData(column, 0)
                End If

                dt.Columns(column).ColumnName = strColName
                'If the data in the cell is numeric set the column data type to single
                If ScanData(column, 2) = Nothing Then
                    dt.Columns(column).DataType = System.Type.GetType("System.String")
                Else
                    If IsNumeric(ScanData(column, 2)) Then
                        dt.Columns(column).DataType = System.Type.GetType("System.Single")
                    Else
                        dt.Columns(column).DataType = System.Type.GetType("System.String")
                    End If
                End If

                grdDefaultCols(column) = PublicVariables.ScanData(column, 0).ToString
NextLoop:
                ' The For bound was evaluated once, so lowering LastColumn does not shorten this
                ' loop. It only shortens the row loop below.
                If PublicVariables.ScanData(column, 0) = Nothing Then
                    LastColumn = LastColumn - 1
                End If
            Next
        Catch exINITCols As Exception

            MsgBox("There was a problem loading this .csv file." & vbCrLf & exINITCols.Message _
            & vbCrLf & vbCrLf & "Make sure you select the correct type of scan data " & _
            "when importing the file.")
            Exit Sub
        End Try
        Try
            For CurrentRow = 1 To PublicVariables.GridRowCount - 1
                dr = dt.NewRow
                For CurrentColumn = 0 To LastColumn

                    ' DoEvents runs once per cell so the form keeps repainting during a long load.
                    ' It also lets other clicks be handled before this load finishes.
                    Application.DoEvents()
                    If dt.Columns(CurrentColumn).DataType Is System.Type.GetType("System.Single") Then
                        If IsNumeric(ScanData(CurrentColumn, CurrentRow)) Then
                            dr(grdDefaultCols(CurrentColumn)) = PublicVariables.ScanData(CurrentColumn, CurrentRow)
                        Else
                            ' As in FillTheGrid, a non-numeric value in a Single column is stored
                            ' as 0.
                            dr(grdDefaultCols(CurrentColumn)) = 0
                        End If
                    Else
                        dr(grdDefaultCols(CurrentColumn)) = PublicVariables.ScanData(CurrentColumn, CurrentRow)
                    End If

                Next
                dt.Rows.Add(dr)

            Next
        Catch exINITCols As Exception
            MsgBox(exINITCols.Message)
        End Try
        Label1.Visible = False
        Application.DoEvents()
        ds.Tables.Clear()
        ds.Tables.Add(dt)

        Try
            Me.DataGrid1.PreferredColumnWidth = 50
            DataGrid1.DataSource = ds.Tables(0)
            DataGrid1.ReadOnly = True
            Me.DataGrid1.Refresh()

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub
    Private Sub EnableMenus(ByVal Menus_Enabled As Boolean)
        ' These five menu items are always enabled or disabled together.
        MenuItem1.Enabled = Menus_Enabled
        MenuItem4.Enabled = Menus_Enabled
        MenuItem11.Enabled = Menus_Enabled
        MenuItem19.Enabled = Menus_Enabled
        MenuItem50.Enabled = Menus_Enabled
    End Sub
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Display form title with version number

        Dim strThisVersion As String
        Dim strVer() As String
        strThisVersion = Application.ProductVersion.ToString
        strVer = strThisVersion.Split(".")
        Dim TitleBarText As String = "Table Modifier - The Scan Data Thingy - Version " & _
            strVer(0) & "." & strVer(1)

        Dim centerHorz As Integer
        Me.Height = 560
        Me.Refresh()

        ' The three group boxes are centred horizontally and share the same position at top 412,
        ' so the tab handler shows at most one of them. For example, a width of 800 with a group
        ' box width of 600 puts them at left 100.
        centerHorz = (Me.Width - GroupBox1.Width) / 2
        GroupBox1.Left = centerHorz
        GroupBox1.Top = 412
        GroupBox2.Left = centerHorz
        GroupBox2.Top = 412
        GroupBox3.Left = centerHorz
        GroupBox3.Top = 412


        ' In testing mode Button5 appears but stays disabled; otherwise it is hidden.
        If Testing Then
            Button5.Visible = True
            Button5.Enabled = False
            TitleBarText = TitleBarText & " - Testing..."
        Else
            Button5.Visible = False

        End If
        Me.Text = TitleBarText

        'Get defaults
        GetDefaults()

        'Set checkbox to use 3rd bank only
        Me.MenuItem34.Checked = CBool(sGetINI(PublicVariables.s_File_Path, "Main", "Use3rdonly", CStr(True)))
        StatusBar1.Text = "Spark Table Variance file: " & Config_File_Path

        If AutoShow Then
            Me.CheckBox1.Checked = True
        Else
            Me.CheckBox1.Checked = False
        End If

        If DiagVE Then
            Button4.Visible = True
        End If
        Me.Refresh()
        ' A file passed at startup is opened only if its last three characters are lowercase
        ' "csv".
        If Not OpenFileOnStart = "" Then
            If OpenFileOnStart.Substring(OpenFileOnStart.Length - 3, 3) = "csv" Then
                Me.Refresh()
                EditFileInGrid(OpenFileOnStart)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The label stays visible while LoadLocations runs. It is then hidden with its text already
    ''' set for the next import.
    ''' </summary>
    Private Sub GetDefaults()
        Me.Label1.Text = "Loading Defaults, Please wait..."
        Me.Label1.Visible = True
        Me.Refresh()
        LoadLocations()
        Me.Label1.Visible = False
        Me.Label1.Text = "Importing new data, Please wait..."

    End Sub
    ''' <summary>
    ''' Plots column 1 of DataGrid2 as grams per second against frequency, adding one coloured curve
    ''' per call until the user clears the graph. Column 1 is assumed even though OKtoGraph only
    ''' checks that a "Grams Per Second" header exists somewhere.
    ''' </summary>
    Private Sub ShowGraph()

        Dim xFileInfo As FileInfo
        Dim ip As Integer
        Dim thisPane As ZedGraphControl
        Dim GraphLine As Drawing.Color
        ' Indices 0 to 80 hold the 81 points of a MAF table, so the loop below needs GridRowCount - 2
        ' to be 80 or less.
        Dim Intake(80) As Double
        Dim Grams_Per_Second(80) As Double
        Dim HZ As Integer

        Dim myGraphPane As GraphPane
        If GraphCount > 0 Then
            If MessageBox.Show("Do you want to clear the old graph date before displaying the new data?", "Clear Graph", _
          MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                ' The replacement pane copies its rectangle and titles from ZedGraphControl1's
                ' pane but is placed on ZedGraph1, and resetting GraphCount makes the next curve
                ' blue again.
                myGraphPane = ZedGraphControl1.GraphPane
                ZedGraph1.GraphPane = New GraphPane( _
                myGraphPane.Rect, _
                myGraphPane.Title.Text, _
                myGraphPane.XAxis.Title.Text, _
                myGraphPane.YAxis.Title.Text)
                ZedGraph1.Refresh()
                GraphCount = 0
            End If

        End If
        xFileInfo = New FileInfo(CSVPath)
        GraphCount = GraphCount + 1
        thisPane = Me.ZedGraph1

        ' Curves 1 to 5 get fixed colours. From the sixth curve on, no case matches and GraphLine
        ' keeps its default value, Color.Empty.
        Select Case GraphCount

            Case 1
                GraphLine = Color.Blue
            Case 2
                GraphLine = Color.Red
            Case 3
                GraphLine = Color.Green
            Case 4
                GraphLine = Color.Purple
            Case 5
                GraphLine = Color.Brown
        End Select

        thisPane.GraphPane.Title.Text = xFileInfo.Name
        thisPane.IsShowPointValues = True

        ' HZ is raised before it is stored, so the first point is at 1500 Hz and point n is at
        ' 1500 + 125n. Index 80 is 11500 Hz.
        HZ = 1375

        Try

            ' Val returns 0 for text it cannot parse. AddCurve receives all 81 slots, and slots
            ' past GridRowCount - 2 keep their default of 0.
            For ip = 0 To GridRowCount - 2
                HZ = HZ + 125
                Intake(ip) = HZ
                Grams_Per_Second(ip) = Val(DataGrid2.Item(ip, 1).ToString)

            Next

            thisPane.GraphPane.AddCurve(xFileInfo.Name, _
            Intake, Grams_Per_Second, GraphLine, SymbolType.Diamond)

            thisPane.GraphPane.YAxis.Title.Text = "Grams Per Second"
            thisPane.GraphPane.XAxis.Title.Text = "Frequency (Hertz)"

            thisPane.GraphPane.Chart.Fill = New Fill(Color.White, _
              Color.White)
            thisPane.AxisChange()
        Catch ex As Exception
            ' Any failure while graphing, including an index past 80, is reduced to this one
            ' message.
            MsgBox("The data could not be graphed")
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Each page shows its own button set and at most one group box: page 0 has the import/export
    ''' buttons, page 1 has the grid edit buttons, and page 2 has the clear-graph button. Page 3
    ''' only switches group boxes, so buttons stay as the previous page left them, and page 4 hides
    ''' everything.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        'hide buttons
        Select Case TabControl1.SelectedIndex
            Case 0
                Me.Button10.Visible = False
                Me.Button11.Visible = False
                Me.Button12.Visible = False
                Me.Button1.Visible = True
                Me.Button2.Visible = True
                Me.Button3.Visible = True
                Me.Button4.Visible = True
                Me.Button6.Visible = True
                Me.Button7.Visible = True
                Me.Button8.Visible = True
                Me.Button9.Visible = True
                Me.Button13.Visible = False
                GroupBox1.Visible = True
                GroupBox2.Visible = False
                GroupBox3.Visible = False

            Case 1
                Me.Button10.Visible = True
                Me.Button11.Visible = True
                Me.Button12.Visible = True

                Me.Button1.Visible = False
                Me.Button2.Visible = False
                Me.Button3.Visible = False
                Me.Button4.Visible = False
                Me.Button6.Visible = False
                Me.Button7.Visible = False
                Me.Button8.Visible = False
                Me.Button9.Visible = False
                Me.Button13.Visible = False
                GroupBox1.Visible = False
                GroupBox2.Visible = True
                GroupBox3.Visible = False
            Case 2
                Me.Button10.Visible = False
                Me.Button11.Visible = False
                Me.Button12.Visible = False

                Me.Button1.Visible = False
                Me.Button2.Visible = False
                Me.Button3.Visible = False
                Me.Button4.Visible = False
                Me.Button6.Visible = False
                Me.Button7.Visible = False
                Me.Button8.Visible = False
                Me.Button9.Visible = False
                Me.Button13.Visible = True
                GroupBox1.Visible = True
                GroupBox2.Visible = False
                GroupBox3.Visible = False
            Case 3
                GroupBox1.Visible = False
                GroupBox2.Visible = False
                GroupBox3.Visible = True


            Case 4
                Me.Button10.Visible = False
                Me.Button11.Visible = False
                Me.Button12.Visible = False

                Me.Button1.Visible = False
                Me.Button2.Visible = False
                Me.Button3.Visible = False
                Me.Button4.Visible = False
                Me.Button6.Visible = False
                Me.Button7.Visible = False
                Me.Button8.Visible = False
                Me.Button9.Visible = False
                Me.Button13.Visible = False
                GroupBox1.Visible = False
                GroupBox2.Visible = False
                GroupBox3.Visible = False

        End Select

    End Sub
    ''' <summary>
    ''' EditFileInGrid ignores an empty file name.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "*.csv|*.csv"
        If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        EditFileInGrid(dlg.FileName)
    End Sub
    ''' <summary>
    ''' Runs the full load path for one file: read it, fill DataGrid2, record it as the current
    ''' file, switch to page 1, and graph it if it qualifies. If ReadNewScanFile returns False, none
    ''' of these state changes happen.
    ''' </summary>
    Public Sub EditFileInGrid(ByVal useFileName As String)
        If Not useFileName = "" Then
            Label1.Visible = True
            Label1.Text = "Loading data to grid..."
            Label1.Refresh()

            If ReadNewScanFile(useFileName) Then
                Call FillTheGrid(useFileName)
                CSVPath = useFileName
                csvLoaded = True
                TabControl1.SelectedIndex = 1
                ' Only a file that just loaded is graphed.
                If OKtoGraph Then ShowGraph()
            End If
            Label1.Visible = False
        End If


    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Comma-Separated Values (*.csv)|*.csv"
        dlg.Title = "Save Changes"
        dlg.InitialDirectory = LastExportLocation
        If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If Not dlg.FileName = "" Then ExportDataGrid(dlg.FileName)

    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' Reloads the last file and discards unsaved grid edits. If no file has loaded yet,
        ' CSVPath is Nothing, which VB treats as equal to "", so EditFileInGrid does nothing.
        EditFileInGrid(CSVPath)
    End Sub
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Application.Exit ends the whole application, not just this form.
        Application.Exit()

    End Sub
    ''' <summary>
    ''' Performs the same reset as the Yes branch in ShowGraph, without asking first.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim myGraphPane As GraphPane
        myGraphPane = ZedGraphControl1.GraphPane
        ZedGraph1.GraphPane = New GraphPane( _
        myGraphPane.Rect, _
        myGraphPane.Title.Text, _
        myGraphPane.XAxis.Title.Text, _
        myGraphPane.YAxis.Title.Text)
        ZedGraph1.Refresh()
        GraphCount = 0

    End Sub
    Private Sub CheckBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CheckBox1.MouseUp
        ' When checked, the scan is shown in DataGrid1 only if one is loaded and not yet shown,
        ' and ShownInGrid stops it being shown twice. AutoShow is saved in both cases.
        If CheckBox1.Checked = True Then
            AutoShow = True
            If ScanLoaded = True And ShownInGrid = False Then
                FillTheGridScanData(ScanDataPath)
                TabControl1.SelectedIndex = 0
                ShownInGrid = True
            End If


        Else
            AutoShow = False
        End If
        SaveLocations()

    End Sub
    Private Sub ClearDataGrid1()
        DataGrid1.DataSource = Nothing
        DataGrid1.ReadOnly = True
        DataGrid1.Refresh()
        ' This caption uses ScanDataRowCount as it is, while FillTheGridScanData shows one less.
        DataGrid1.CaptionText = PublicVariables.ScanDataRowCount.ToString & " Rows Imported"
    End Sub
    Private Sub ClearDataGrid2()
        DataGrid2.DataSource = Nothing
        DataGrid2.ReadOnly = True
        DataGrid2.Refresh()
        DataGrid2.CaptionText = ""

    End Sub

    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        ' Delegates the timing-table import to b_Import_Timing_Table.
        b_Import_Timing_Table()
    End Sub

End Class
