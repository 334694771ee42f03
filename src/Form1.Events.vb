' Handles the main form's events. Most menu items and buttons pass straight to helper routines.
' The code here fills DataGrid10 from the loaded binary image, labels and exports the 16-row by
' 21-column load-by-RPM grids, and writes the edited DataGrid7 table back into BinaryFile. On a
' tab change the form records the top of a grid's first row as GridNTopMargin, and that grid's
' Paint handler draws row labels only while the margin is non-zero, so a grid must be loaded and
' its tab visited before labels appear. A click on a grid stores its number in CurrentGridNumber,
' which the export menu item passes to ExportDataGrid.
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.VisualBasic.FileIO
Imports ZedGraph
Imports System.Drawing.Imaging
Imports System.Math
Imports Microsoft.Office.Core
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a DataTable from the Table_Information entry named by the selected ListBox1 item,
    ''' decodes each cell from BinaryFile as big-endian hex scaled by Factor, and binds the result
    ''' to DataGrid10 together with the entry's description in TextBox1.
    ''' </summary>
    Private Sub FillDataGrid10()

        Dim AllowNegative As Boolean
        Dim x As Integer
        Dim i As Integer
        Dim instruction() As String
        Dim InitialValue As Integer
        Dim newDataSet As DataSet
        Dim colCtr As Integer
        Dim Multiplier As Single
        Dim TableColumnCount As String
        Dim LastRow As String
        Dim BinAddress As Integer
        Dim BinCtr As Integer
        Dim ctr As Integer
        Dim ColumnName As DataColumn
        Dim NewGFSRow As DataRow
        Dim ColumnValue As String
        Dim instruction2 As String
        Dim newTable As DataTable
        Dim BytesPerCell As Integer
        Dim newRow As DataRow
        Dim ColSize As Integer
        Dim HighByteData As String
        Dim rowCtr As Integer
        Dim index As Integer
        index = 0

        ' Only entries 0 to 40 are searched, and the first match wins; if no name matches, index
        ' stays 0 and entry 0 is displayed.
        For x = 0 To 40

            If Table_Information(TP.Table_Name, x) = ListBox1.Items(ListBox1.SelectedIndex).ToString Then
                index = x
                Exit For
            End If

        Next

        'Fill out the table's info Column:Row
        'Title:1
        'Address:2
        'Number of Columns:7
        'Number of Rows:6

        DataGrid10.CaptionText = Table_Information(TP.Table_Name, index)

        'fill out the info boxes
        TableColumnCount = Table_Information(TP.Row_Count, index)
        ' Holds the row count minus one, so the row loop reads exactly Column_Count rows.
        LastRow = (Table_Information(TP.Column_Count, index) - 1)
        ' Start_Position is stored as hex text, so a value of "100" gives byte offset 256 into
        ' BinaryFile.
        BinAddress = Convert.ToInt32(Table_Information(TP.Start_Position, index), 16)

        instruction = New String(100) {}

        colCtr = 0

        rowCtr = 0

        ctr = 0

        'Create the temp data set
        newDataSet = New DataSet()
        newTable = New DataTable()

        ' Val turns blank or non-numeric text into 0, so a missing Row_Header_Start makes the
        ' column headers begin at 0.
        InitialValue = CInt(Val(Table_Information(TP.Row_Header_Start, index)))
        ' A blank header step falls back to 5, and a zero step is raised to 1 below, so the
        ' headers always increase from column to column.
        If Table_Information(TP.Row_Header_Step, index) = "" Then
            ColSize = 5
        Else
            ColSize = CInt(Val(Table_Information(TP.Row_Header_Step, index)))
        End If

        If ColSize = 0 Then ColSize = 1

        ' Every decoded cell is multiplied by this value; because Val yields 0 for blank or
        ' non-numeric text, a missing Factor turns every cell into 0.
        Multiplier = CSng(Val(Table_Information(TP.Factor, index)))
        BytesPerCell = CInt(Val(Table_Information(TP.Element_Size, index)))
        ' A blank AllowNegative counts as False; any other text goes through CBool, which throws
        ' on text it cannot read as a Boolean.
        ColumnValue = Table_Information(TP.AllowNegative, index)
        If ColumnValue = "" Then
            AllowNegative = False
        Else
            AllowNegative = CBool(Table_Information(TP.AllowNegative, index))
        End If

        ' The DataSet and DataTable are created fresh on every call, so no rows carry over from
        ' the previous selection; the table added here is removed again by Tables.Clear before the
        ' real table is added.
        newDataSet = New DataSet
        newTable = New DataTable
        newDataSet.Tables.Add(0)
        Try

            'Create columns for the table
            ctr = InitialValue
            ' TableColumnCount holds the text of Row_Count and is converted to a number implicitly.
            For colCtr = 0 To (TableColumnCount - 1)
                ' Each column is renamed to its header value, the start plus colCtr times the
                ' step: with start 400, step 200 and three columns the headers are "400", "600"
                ' and "800".
                newTable.Columns.Add("col" & colCtr.ToString)
                newTable.Columns(colCtr).ColumnName = ctr.ToString
                ' Columns are typed Single so that the string written into each cell is converted
                ' to a number when the row is filled.
                newTable.Columns(colCtr).DataType = System.Type.GetType("System.Single")
                ctr += ColSize
            Next

        Catch ex As Exception
            MsgBox("There was a problem loading this .csv file." & vbCrLf & _
                ex.Message & vbCrLf & vbCrLf & _
                "Make sure you select the correct type of scan data when importing" & _
                " the file.")
            ' If the columns cannot be created, nothing is bound and DataGrid10 keeps whatever it
            ' showed before.
            Exit Sub
        End Try

        ctr = 0

        'Loop for each row of data.
        Try
            ' BinCtr is never reset between rows, so the table must be stored row after row with
            ' no gaps: rows * columns * BytesPerCell bytes from BinAddress.
            BinCtr = BinAddress
            ' Rows are read in order from BinAddress, and the byte position carries on from one
            ' row to the next.
            For rowCtr = 0 To LastRow
                'Create a new row
                NewGFSRow = newTable.NewRow

                ' Each cell accumulates its hex digits in instruction2, which is cleared after the
                ' cell is stored, so digits from one cell never reach the next.
                ctr = 0
                ' Each cell takes BytesPerCell bytes, read first byte as the most significant;
                ' e.g. BytesPerCell 2 with bytes 01 F4 gives hex "01F4" = 500 before Multiplier.
                For ctr = 0 To (TableColumnCount - 1)
                    'Loop to count the amount of bytes to read
                    For i = 1 To BytesPerCell
                        'Grab the binary information
                        HighByteData = Hex(BinaryFile(BinCtr))

                        'Increment the counter 1 to move to the next byte
                        BinCtr += 1

                        'Make 2 bytes for hex value
                        If HighByteData.Length < 2 Then
                            ' Single-digit hex is padded so each byte keeps two places: bytes 01
                            ' and 0A give "010A" = 266 rather than "1A" = 26.
                            instruction2 += "0" & HighByteData
                        Else
                            instruction2 += HighByteData
                        End If
                    Next

                    'Check if the high bit is set, if so grab remainder and add to max value
                    If Convert.ToInt32(instruction2, 16) > 32767 And AllowNegative Then
                        ' With AllowNegative set, the hex is read as 16-bit two's complement:
                        ' "FF9C" = 65436 becomes 65436 - 65536 = -100, and is then multiplied by
                        ' Multiplier.
                        ColumnValue = CStr((Convert.ToInt32(instruction2, 16) - 65536) * Multiplier)
                    Else
                        ColumnValue = CStr(Convert.ToInt32(instruction2, 16) * Multiplier)
                    End If

                    ' Yields to the message loop once per cell so the form keeps repainting while
                    ' a large table is decoded.
                    Application.DoEvents()

                    'Set the column value
                    NewGFSRow(ctr) = ColumnValue

                    'Reset variables
                    ColumnValue = CStr(0)
                    instruction2 = ""
                Next

                'Add the row to the table
                newTable.Rows.Add(NewGFSRow)
            Next

        Catch ex As Exception
            ' A failure partway through only shows the message; the rows added so far are still
            ' bound below.
            MsgBox(ex.Message)
        End Try

        'Remove all tables that currently exist in the data set
        newDataSet.Tables.Clear()

        'Add the new table to the data set
        newDataSet.Tables.Add(newTable)

        ' Binding replaces the grid's previous source, and ReadOnly False lets the user edit the
        ' decoded Single values in place.
        Application.DoEvents()
        'Set the datasource to the data set
        'Allow the column to be modified
        Try
            DataGrid10.DataSource = newDataSet.Tables(0)
            DataGrid10.ReadOnly = False
            DataGrid10.PreferredColumnWidth = 50
            DataGrid10.Refresh()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Dim tmpDesc As String

        ' The description shown in TextBox1 comes from the same table entry as the caption.
        tmpDesc = Table_Information(TP.Table_Description, index)
        TextBox1.Text = tmpDesc

    End Sub

#Region " Datagrid Paint events "

    ''' <summary>
    ''' Paints row labels starting at "80 mg/cyl" and stepping by 40 for the first 16 rows whose top
    ''' lies below Grid6TopMargin, drawing in white at x = 12 over the grid's row-header area.
    ''' </summary>
    Private Sub DataGrid6_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid6.Paint
        Dim lastY As Integer = 0
        Dim rowHead As String
        Dim ctr As Integer

        Dim offsetMg As Integer = 40

        ' The margin is zero until TabControl2_SelectedIndexChanged records it for a loaded grid,
        ' so nothing is drawn before then.
        If Grid6TopMargin = 0 Then Exit Sub

        For ctr = 0 To 15 Step 1

            ' Two pixels are added to the cell top so the text sits slightly inside the row.
            lastY = DataGrid6.GetCellBounds(ctr, 0).Top + 2

            If lastY > Grid6TopMargin Then
                ' offsetMg starts at 40 and is raised before it is drawn, so the first labelled
                ' row reads 80, the second 120, matching the "Mg/Cylinder 80" first row of the CSV
                ' exports.
                offsetMg += 40
                rowHead = offsetMg.ToString & " mg/cyl"
                e.Graphics.DrawString(rowHead, DataGrid6.CaptionFont, New SolidBrush(Color.White), 12, lastY)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Draws the same row labels as DataGrid6_Paint for DataGrid3, gated on Grid3TopMargin.
    ''' </summary>
    Private Sub DataGrid3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid3.Paint
        Dim lastY As Integer = 0
        Dim rowHead As String
        Dim ctr As Integer
        Dim offsetMg As Integer = 40

        If Grid3TopMargin = 0 Then Exit Sub

        For ctr = 0 To 15 Step 1

            lastY = DataGrid3.GetCellBounds(ctr, 0).Top + 2

            If lastY > Grid3TopMargin Then
                offsetMg += 40
                rowHead = offsetMg.ToString & " mg/cyl"
                e.Graphics.DrawString(rowHead, DataGrid3.CaptionFont, New SolidBrush(Color.White), 12, lastY)

            End If

        Next
    End Sub

    ''' <summary>
    ''' Draws the same row labels as DataGrid6_Paint for DataGrid4, gated on Grid4TopMargin.
    ''' </summary>
    Private Sub DataGrid4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid4.Paint
        Dim lastY As Integer = 0
        Dim rowHead As String
        Dim ctr As Integer
        Dim offsetMg As Integer = 40

        If Grid4TopMargin = 0 Then Exit Sub

        For ctr = 0 To 15 Step 1

            lastY = DataGrid4.GetCellBounds(ctr, 0).Top + 2

            If lastY > Grid4TopMargin Then
                offsetMg += 40
                rowHead = offsetMg.ToString & " mg/cyl"
                e.Graphics.DrawString(rowHead, DataGrid4.CaptionFont, New SolidBrush(Color.White), 12, lastY)

            End If

        Next
    End Sub

    ''' <summary>
    ''' Draws the same row labels as DataGrid6_Paint for DataGrid5, gated on Grid5TopMargin.
    ''' </summary>
    Private Sub DataGrid5_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid5.Paint
        Dim lastY As Integer = 0
        Dim rowHead As String
        Dim ctr As Integer
        Dim offsetMg As Integer = 40

        If Grid5TopMargin = 0 Then Exit Sub

        For ctr = 0 To 15 Step 1

            lastY = DataGrid5.GetCellBounds(ctr, 0).Top + 2

            If lastY > Grid5TopMargin Then
                offsetMg += 40
                rowHead = offsetMg.ToString & " mg/cyl"
                e.Graphics.DrawString(rowHead, DataGrid5.CaptionFont, New SolidBrush(Color.White), 12, lastY)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws the same row labels as DataGrid6_Paint for DataGrid7, the editable new table, gated on
    ''' Grid7TopMargin.
    ''' </summary>
    Private Sub DataGrid7_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid7.Paint
        Dim lastY As Integer = 0
        Dim rowHead As String
        Dim ctr As Integer
        Dim offsetMg As Integer = 40

        If Grid7TopMargin = 0 Then Exit Sub

        For ctr = 0 To 15 Step 1

            lastY = DataGrid7.GetCellBounds(ctr, 0).Top + 2

            If lastY > Grid7TopMargin Then
                offsetMg += 40
                rowHead = offsetMg.ToString & " mg/cyl"
                e.Graphics.DrawString(rowHead, DataGrid7.CaptionFont, New SolidBrush(Color.White), 12, lastY)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws the same row labels as DataGrid6_Paint for DataGrid8, the first custom table, gated on
    ''' Grid8TopMargin.
    ''' </summary>
    Private Sub DataGrid8_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid8.Paint
        Dim lastY As Integer = 0
        Dim rowHead As String
        Dim ctr As Integer

        Dim offsetMg As Integer = 40

        If Grid8TopMargin = 0 Then Exit Sub

        For ctr = 0 To 15 Step 1
            lastY = DataGrid8.GetCellBounds(ctr, 0).Top + 2

            If lastY > Grid8TopMargin Then
                offsetMg += 40
                rowHead = offsetMg.ToString & " mg/cyl"
                e.Graphics.DrawString(rowHead, DataGrid8.CaptionFont, New SolidBrush(Color.White), 12, lastY)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws the same row labels as DataGrid6_Paint for DataGrid9, the second custom table, gated
    ''' on Grid9TopMargin.
    ''' </summary>
    Private Sub DataGrid9_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid9.Paint
        Dim lastY As Integer = 0
        Dim rowHead As String
        Dim ctr As Integer

        Dim offsetMg As Integer = 40

        If Grid9TopMargin = 0 Then Exit Sub

        For ctr = 0 To 15 Step 1
            lastY = DataGrid9.GetCellBounds(ctr, 0).Top + 2

            If lastY > Grid9TopMargin Then
                offsetMg += 40
                rowHead = offsetMg.ToString & " mg/cyl"
                e.Graphics.DrawString(rowHead, DataGrid9.CaptionFont, New SolidBrush(Color.White), 12, lastY)
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the form at least 695 by 560 pixels, but only in the Normal window state, so minimise
    ''' and maximise are not affected.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Normal Then
            '   do resize code here
            If Me.Height < 560 Then Me.Height = 560
            If Me.Width < 695 Then Me.Width = 695
        End If
    End Sub

    ''' <summary>
    ''' Each tab shows one grid: tab 0 is DataGrid3, 1 is DataGrid6, 2 DataGrid5, 3 DataGrid4, 4
    ''' DataGrid8, 5 DataGrid9 and 6 DataGrid7; tab 7 does nothing.
    ''' </summary>
    Private Sub TabControl2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl2.SelectedIndexChanged
        ' The custom-table controls are disabled first and turned back on only for tabs 4 and 5,
        ' the two tabs that CreateNewGrid can fill.
        ComboBox1.Enabled = False
        Button16.Enabled = False
        Select Case TabControl2.SelectedIndex

            Case 0
                If Grid3Loaded Then
                    ' Recording the first row's top arms the Paint handler, and the Refresh makes
                    ' it draw the labels at once.
                    Grid3TopMargin = DataGrid3.GetCellBounds(0, 0).Top
                    DataGrid3.Refresh()
                End If

            Case 1
                If Grid6Loaded Then
                    Grid6TopMargin = DataGrid6.GetCellBounds(0, 0).Top
                    DataGrid6.Refresh()
                End If

            Case 2
                If Grid5Loaded Then
                    Grid5TopMargin = DataGrid5.GetCellBounds(0, 0).Top
                    DataGrid5.Refresh()
                End If

            Case 3
                If Grid4Loaded Then
                    Grid4TopMargin = DataGrid4.GetCellBounds(0, 0).Top
                    DataGrid4.Refresh()
                End If

            Case 4
                If Grid8Loaded Then
                    Grid8TopMargin = DataGrid8.GetCellBounds(0, 0).Top
                    DataGrid8.Refresh()
                End If
                ComboBox1.Enabled = True
                Button16.Enabled = True
            Case 5
                If Grid9Loaded Then
                    Grid9TopMargin = DataGrid9.GetCellBounds(0, 0).Top
                    DataGrid9.Refresh()
                End If
                ComboBox1.Enabled = True
                Button16.Enabled = True
            Case 6
                If Grid7Loaded Then
                    Grid7TopMargin = DataGrid7.GetCellBounds(0, 0).Top
                    DataGrid7.Refresh()
                End If

            Case 7

        End Select

    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click

        Reload_Spark_Tables()

    End Sub

    ''' <summary>
    ''' Re-imports the timing table from gTimingTablePath and refills the spark, average KR, maximum
    ''' KR and per-cell spark tables; the new table in DataGrid7 is reset only if the user answers
    ''' Yes.
    ''' </summary>
    Private Sub Reload_Spark_Tables()
        Dim chResult As MsgBoxResult

        ' Nothing happens until a timing table path has been set.
        If gTimingTablePath = "" Then Exit Sub

        ' The four tables are refilled only when the import reports success, so a failed import
        ' leaves them as they were.
        TimingTableImported = ImportTimingTable(gTimingTablePath, 3, False)

        If TimingTableImported Then
            FillSparkTable()
            Fill_Average_KR_Table()
            Fill_MAX_KR_Table()
            Fill_Scanned_Spark_Table()
            MessageBox.Show("The Spark Table, Ave KR, Max KR, and Spark Per Cell tables have been reset." & vbCrLf & vbCrLf & _
                "Any new table that may have been created has not been changed - verify before importing.", "Reset Spark Tables", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            chResult = MessageBox.Show("Do you want to reset the changes made to the new table?", "Reset Table", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If chResult = MsgBoxResult.Yes Then ResetNewTable()
        End If

    End Sub

    ''' <summary>
    ''' Restores the new table by copying Spark_Data layer 3 over layer 4 for all 16 by 21 cells and
    ''' writing each value into DataGrid7, which must already be loaded.
    ''' </summary>
    Private Sub ResetNewTable()
        Dim x As Integer
        Dim y As Integer

        If Grid7Loaded Then
            For x = 0 To 15
                For y = 0 To 20
                    Spark_Data(x, y, 4) = Spark_Data(x, y, 3)
                    DataGrid7(x, y) = Spark_Data(x, y, 4)
                Next
            Next
            DataGrid7.Refresh()
        End If
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click

        b_Remove_Timing()

    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click

        b_Add_Timing()

    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click

        b_Save_New_GFS_Table()


    End Sub

    ''' <summary>
    ''' Writes DataGrid7 to a CSV at savefileas, copies the values into Spark_Data layer 4 and, when
    ''' a binary image is loaded, also writes them into BinaryFile at Table_Location.
    ''' </summary>
    Private Sub ExportNewTimingTable(ByVal savefileas As String)
        Dim xCtr As Integer
        Dim yCtr As Integer
        Dim mgCtr As Integer
        Dim tWriter As StreamWriter
        Dim lineout As String
        Dim msg As String
        Dim AdjustThisValue As String
        Dim lTableLocation As Long

        Try
            tWriter = New StreamWriter(savefileas)
        Catch ex As System.Exception
            MessageBox.Show("Could not open " & savefileas & vbCrLf & vbCrLf & ex.Message, _
                        "Error opening file", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' Row labels begin at 80 and rise by 40 per row, giving 80 to 680 for the 16 rows.
        mgCtr = 80
        ' The header has an empty first cell followed by 21 RPM columns, one for each grid column
        ' 0 to 20.
        tWriter.WriteLine(",RPM 400,RPM 600,RPM 800,RPM 1000,RPM 1200,RPM 1400,RPM 1600,RPM 1800,RPM 2000,RPM 2200,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")

        For xCtr = 0 To 15 Step 1
            lineout = "Mg/Cylinder " & mgCtr.ToString

            For yCtr = 0 To 20 Step 1
                lineout = lineout & "," & DataGrid7(xCtr, yCtr).ToString
                ' Layer 4 of Spark_Data is updated from the grid as each cell is written, so it
                ' matches what was exported.
                Spark_Data(xCtr, yCtr, 4) = CSng(DataGrid7(xCtr, yCtr))
            Next
            tWriter.WriteLine(lineout)
            mgCtr += 40
        Next

        tWriter.Close()

        ' Without a loaded binary image only the CSV is written and no confirmation is shown.
        If BinaryFileLoaded Then

            ' Get_GFS_Table_Info is called first because it sets Table_Location, the hex start
            ' offset of the table for Current_OSID.
            Call Get_GFS_Table_Info(Current_OSID)
            lTableLocation = Convert.ToInt32(Table_Location, 16)

            ' The binary order is RPM column outer and load row inner, two bytes per cell, so cell
            ' (x, y) begins at Table_Location + (y * 16 + x) * 2: for x = 2 and y = 1 that is
            ' offset 36, and the whole table spans 672 bytes.
            For yCtr = 0 To 20
                For xCtr = 0 To 15
                    'Get value and adjust to binary
                    AdjustThisValue = AdjustBinaryValue(CSng(DataGrid7(xCtr, yCtr).ToString), False)

                    'Change value in the binary array
                    BinaryFile(lTableLocation) = Convert.ToInt32(AdjustThisValue.Substring(0, 2), 16)
                    ' AdjustBinaryValue's result is read as four hex digits, with the first pair
                    ' stored as the high byte and the second pair in the next byte.
                    lTableLocation += 1
                    BinaryFile(lTableLocation) = Convert.ToInt32(AdjustThisValue.Substring(2, 2), 16)
                    lTableLocation += 1
                Next
            Next

            If BinaryFileLoaded Then
                msg = "Your new GFS Table has been exported." & vbCrLf & vbCrLf & _
            "The new GFS table has also been saved to the bin file in memory." & vbCrLf & _
            "To create a new binfile with these changes, click 'File' and 'Save Binary File'."

                ' Sets the flag showing that the in-memory image now differs from the file on
                ' disk.
                BinaryFileChanged = True
            Else
                msg = "Finished creating your new MBTS table!"
            End If


            MessageBox.Show(msg, "Saved", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Needs a field chosen in ComboBox1; CancelCustomUpdate is cleared before the options dialog
    ''' opens so that only a cancel made in this session stops CreateNewGrid.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If ComboBox1.Text = "" Then Exit Sub
        CancelCustomUpdate = False

        Dim frm As New frmCustGridOptions
        frm.ShowDialog()

        If Not CancelCustomUpdate Then
            CreateNewGrid()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the custom table on the current tab: tab 4 builds table 5 into DataGrid8 and tab 5
    ''' builds table 6 into DataGrid9, using the field in ComboBox1. Other tabs do nothing.
    ''' </summary>
    Public Sub CreateNewGrid()
        If TabControl2.SelectedIndex = 4 Then

            ' The grid is refilled only when Customize_Table returns True; afterwards the margin
            ' is recorded again so the row labels are redrawn.
            If Customize_Table(5, ComboBox1.Text) Then
                Fill_Custom_Table_1(5, GetHeaderIndex(ComboBox1.Text))
                If Grid8Loaded Then
                    Grid8TopMargin = DataGrid8.GetCellBounds(0, 0).Top
                    DataGrid8.Refresh()
                End If
            End If

        ElseIf TabControl2.SelectedIndex = 5 Then
            If Customize_Table(6, ComboBox1.Text) Then
                Fill_Custom_Table_2(6, GetHeaderIndex(ComboBox1.Text))
                If Grid9Loaded Then
                    Grid9TopMargin = DataGrid9.GetCellBounds(0, 0).Top
                    DataGrid9.Refresh()
                End If

            End If
        End If
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' The status bar shows the path only when creating the config file succeeds.
        If m_Create_Config_File() Then StatusBar1.Text = "Spark Table Variance file: " & Config_File_Path

    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click

        Call b_Import_Scan_Data()

    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Call b_Import_MAF_Table()

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Call b_Import_VE_Table()

    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        Call b_Import_Timing_Table()

    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        ' The import, export and save menu items pass straight to the helper routines shared with
        ' the matching buttons.
        b_Export_MgCyl_Table()
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        b_Export_MAF_Changes()


    End Sub

    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        b_Save_New_GFS_Table()

    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        b_Export_MBTS_Table()

    End Sub

    ''' <summary>
    ''' Any key released in DataGrid7 marks it modified, even a key that changes no value.
    ''' </summary>
    Private Sub DataGrid7_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid7.KeyUp
        Grid7Modified = True
        DataGrid7.Text = "Changes not saved..."
    End Sub

    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        b_Export_MBTS_Table()

    End Sub

    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        b_Add_Timing()

    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        b_Remove_Timing()

    End Sub

    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        b_Close_Application()

    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click

        b_Change_Config_File()


    End Sub

    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click

        Dim frm As New frmCompareTables
        frm.Show()

    End Sub

    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        ' huh is cleared before the options dialog opens, and Fill_New_Spark_Table runs after it
        ' closes however the dialog was dismissed.
        huh = False
        Dim frm As New frmShazamOptions
        frm.ShowDialog()
        Fill_New_Spark_Table()
        MessageBox.Show("You new table has been created!" & vbCrLf & vbCrLf & _
        "To save the new table, click 'Save New Table' on the 'Timing' tab." & vbCrLf & vbCrLf & _
        "If you want to create a new MBTS table also, click on 'Create MBTS Table'", _
        "Finished...", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click

        b_Export_VE_Changes()

    End Sub

    ''' <summary>
    ''' Asks for confirmation first, then reports whether ClearKRHistory returned True.
    ''' </summary>
    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        Dim chResult As MsgBoxResult
        chResult = MessageBox.Show("Are you sure you want to clear the KR history from the SVT file?", _
        "Clear KR History", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If chResult = MsgBoxResult.Yes Then
            If ClearKRHistory() Then
                MessageBox.Show("KR History has been cleared", "Clear KR History", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("An error occured - Could not clear KR history", "Clear KR History", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The clear-KR-history item is available only while Config_File_Exists is set, and it is
    ''' re-checked each time the form gets focus.
    ''' </summary>
    Private Sub Form1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If Config_File_Exists Then
            MenuItem28.Enabled = True
        Else
            MenuItem28.Enabled = False
        End If
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

    End Sub

    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        ' CurrentGridNumber is whichever grid was clicked last; if no grid 3 to 9 has been
        ' clicked, the file gets only the header and row labels.
        ExportDataGrid(CurrentGridNumber)
    End Sub

    ''' <summary>
    ''' Exports grid 3 to 9 in the same layout as ExportNewTimingTable: a header of 21 RPM columns
    ''' and 16 rows labelled 80 to 680 mg/cyl. Unlike that routine, it leaves Spark_Data and
    ''' BinaryFile untouched.
    ''' </summary>
    Private Sub ExportDataGrid(ByVal GridNumber As Integer)

        SaveFileDialog1.Filter = "Comma-Separated Values (*.csv)|*.csv"
        SaveFileDialog1.Title = "Save Table"
        SaveFileDialog1.InitialDirectory = LastExportLocation
        Dim xCtr As Integer
        Dim yCtr As Integer
        Dim mgCtr As Integer
        Dim tWriter As StreamWriter
        Dim lineout As String

        ' Cancelling the dialog writes nothing, and an empty file name is skipped as well.
        If SaveFileDialog1.ShowDialog = DialogResult.Cancel Then Exit Sub
        If Not SaveFileDialog1.FileName = "" Then
            Try
                tWriter = New StreamWriter(SaveFileDialog1.FileName)
            Catch ex As System.Exception
                MessageBox.Show("Could not open " & SaveFileDialog1.FileName & vbCrLf & vbCrLf & ex.Message, _
                            "Error opening file", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
                Exit Sub
            End Try

            mgCtr = 80
            tWriter.WriteLine(",RPM 400,RPM 600,RPM 800,RPM 1000,RPM 1200,RPM 1400,RPM 1600,RPM 1800,RPM 2000,RPM 2200,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")

            For xCtr = 0 To 15 Step 1
                lineout = "Mg/Cylinder " & mgCtr.ToString

                For yCtr = 0 To 20 Step 1
                    ' The chosen grid must have at least 16 rows and 21 columns, because every
                    ' cell in that range is read.
                    Select Case GridNumber
                        Case 3
                            lineout = lineout & "," & DataGrid3(xCtr, yCtr).ToString
                        Case 4
                            lineout = lineout & "," & DataGrid4(xCtr, yCtr).ToString
                        Case 5
                            lineout = lineout & "," & DataGrid5(xCtr, yCtr).ToString
                        Case 6
                            lineout = lineout & "," & DataGrid6(xCtr, yCtr).ToString
                        Case 7
                            lineout = lineout & "," & DataGrid7(xCtr, yCtr).ToString
                        Case 8
                            lineout = lineout & "," & DataGrid8(xCtr, yCtr).ToString
                        Case 9
                            lineout = lineout & "," & DataGrid9(xCtr, yCtr).ToString
                    End Select
                Next
                tWriter.WriteLine(lineout)
                mgCtr += 40
            Next

            tWriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Writes a header line and then only the selected rows of DataGrid1 (GridNumber 1) or
    ''' DataGrid2 (GridNumber 2) to a CSV chosen by the user, then reports how many data rows were
    ''' saved.
    ''' </summary>
    Private Sub Save_Selected(ByVal GridNumber As Integer)
        SaveFileDialog1.Filter = "Comma-Separated Values (*.csv)|*.csv"
        SaveFileDialog1.Title = "Save Table"
        SaveFileDialog1.InitialDirectory = LastExportLocation

        Dim LineCount As Integer
        Dim Sentence As String
        Dim tWriter As StreamWriter

        If SaveFileDialog1.ShowDialog = DialogResult.Cancel Then Exit Sub
        If Not SaveFileDialog1.FileName = "" Then
            Try
                tWriter = New StreamWriter(SaveFileDialog1.FileName)
            Catch ex As System.Exception
                MessageBox.Show("Could not open " & SaveFileDialog1.FileName & vbCrLf & vbCrLf & ex.Message, _
                            "Error opening file", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
                Exit Sub
            End Try

            Dim c As Integer
            Dim r As Integer

            ' The DataGrid1 header comes from ColumnNames and the DataGrid2 header from row 0 of
            ' GridData; both loops are inclusive, so a column count of 5 writes 6 fields.
            If GridNumber = 1 Then
                Sentence = ColumnNames(0)
                For c = 1 To ScanDataColumnCount
                    Sentence = Sentence & "," & ColumnNames(c)
                Next
            ElseIf GridNumber = 2 Then
                Sentence = GridData(0, 0)
                For c = 1 To GridColumnCount
                    Sentence = Sentence & "," & GridData(c, 0)
                Next
            End If
            tWriter.WriteLine(Sentence)

            If GridNumber = 1 Then
                ' The loop stops at RowCount - 2, so the final row index is never checked; with
                ' ScanDataRowCount 10, rows 0 to 8 are tested.
                For r = 0 To ScanDataRowCount - 2

                    If DataGrid1.IsSelected(r) Then
                        LineCount += 1
                        Sentence = DataGrid1(r, 0).ToString
                        For c = 1 To ScanDataColumnCount
                            Sentence = Sentence & "," & DataGrid1(r, c).ToString
                        Next
                        tWriter.WriteLine(Sentence)
                    End If

                Next
            ElseIf GridNumber = 2 Then
                For r = 0 To GridRowCount - 2

                    If DataGrid2.IsSelected(r) Then
                        LineCount += 1
                        Sentence = DataGrid2(r, 0).ToString
                        For c = 1 To GridColumnCount
                            Sentence = Sentence & "," & DataGrid2(r, c).ToString
                        Next
                        tWriter.WriteLine(Sentence)
                    End If

                Next
            End If

            tWriter.Close()

            ' LineCount counts data rows only; the header line is not included.
            MsgBox("Saved " & LineCount.ToString & " lines to" & vbCrLf & SaveFileDialog1.FileName)

        End If

    End Sub

    ''' <summary>
    ''' Each grid's click handler records that grid's number for the export menu item.
    ''' </summary>
    Private Sub DataGrid3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid3.Click
        CurrentGridNumber = 3
    End Sub

    Private Sub DataGrid4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid4.Click
        CurrentGridNumber = 4
    End Sub

    Private Sub DataGrid5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid5.Click
        CurrentGridNumber = 5
    End Sub

    Private Sub DataGrid6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid6.Click
        CurrentGridNumber = 6
    End Sub

    Private Sub DataGrid7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid7.Click
        CurrentGridNumber = 7
    End Sub

    Private Sub DataGrid8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid8.Click
        CurrentGridNumber = 8
    End Sub

    Private Sub DataGrid9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid9.Click
        CurrentGridNumber = 9
    End Sub

    Private Sub MenuItem32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem32.Click

        ' The save-selected menu item always saves from DataGrid1, the scan-data grid.
        Save_Selected(1)

    End Sub

End Class
