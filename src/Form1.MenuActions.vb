' Menu and button actions for the main form: importing scan logs, MAF, VE and timing tables from
' CSV; exporting recalculated tables; and refreshing the spark-table grid. Each import remembers
' its folder, calls a loader that returns success, and then recolours or enables the buttons and
' menu items that depend on that data. Exports run an options or save dialog first and only then
' call the calculation routine. The timing grid is built only when a MAF table and scan data are
' both loaded, so import order decides which actions become available.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports Microsoft.win32
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports ZedGraph 'add to project using solution explorer - right click references/project/browse/(zedigraph.dll)
Imports System.Runtime.InteropServices

Partial Public Class Form1
	Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents DataGrid3 As System.Windows.Forms.DataGrid
    Friend WithEvents DataGrid7 As System.Windows.Forms.DataGrid
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Holds the result of the most recent scan import call only. A later failed import sets it
    ''' back to False even if earlier files are still loaded.
    ''' </summary>
    Private ScanDataImported As Boolean
    ''' <summary>
    ''' True after ImportMAFTable succeeds. The mg/cyl export accepts either this or MAFLoaded as
    ''' proof that a MAF table is present.
    ''' </summary>
    Private MAFTableImported As Boolean
    ''' <summary>
    ''' Top pixel offset of the first data cell in DataGrid3, captured right after the timing table
    ''' is bound.
    ''' </summary>
    Private Grid3TopMargin As Integer
    ''' <summary>
    ''' Set once DataGrid3 has been bound successfully, so other code can tell the grid holds a
    ''' table.
    ''' </summary>
    Private Grid3Loaded As Boolean

    ''' <summary>
    ''' Cancel in the save prompt returns before SaveLocations and Application.Exit, so the program
    ''' stays open. Yes saves the binary and then continues closing. No closes without saving.
    ''' </summary>
    Private Sub b_Close_Application()

        If BinaryFileChanged Then
            Dim response As MsgBoxResult
            response = MessageBox.Show("Do you want to save your changes in the binary file before closing?", "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
            If response = MsgBoxResult.Cancel Then Exit Sub
            If response = MsgBoxResult.Yes Then
                Save_Binary_File()
            End If
        End If

        ' Persists the remembered import and export folders so the next session opens its dialogs
        ' in the same places.
        SaveLocations()

        Application.Exit()

    End Sub

    Private Sub b_Import_Timing_Table()
        Dim fi As FileInfo

        Dim newDlg As New OpenFileDialog
        newDlg.Title = "Import Good Fuel Spark Table"
        newDlg.Filter = "*.csv|*.csv"
        ' This importer keeps its last folder in its own INI key. The MAF folder is the fallback
        ' when the key is absent.
        newDlg.InitialDirectory = ReadINI.sGetINI(s_File_Path, "Main", "Last_GFS_Path", LastMafLocation)
        If newDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If newDlg.FileName = "" Then Exit Sub

        fi = New FileInfo(newDlg.FileName)
        gTimingTablePath = newDlg.FileName

        ReadINI.writeINI(s_File_Path, "Main", "Last_GFS_Path", fi.DirectoryName)

        ' The 3 passed here matches the third index FillSparkTable later reads from Spark_Data.
        ' The True argument is passed through unchanged.
        TimingTableImported = ImportTimingTable(newDlg.FileName, 3, True)

        If TimingTableImported Then
            ' FillSparkTables builds the grid only when a MAF table and scan data are both loaded.
            ' Otherwise it shows an explanation, while the stock spark table is still filled on
            ' the next line.
            Call FillSparkTables()
            Fill_Stock_Spark_Table()
            DataGrid7.CaptionText = "Current timimg table - no changes have been made."
        End If
    End Sub

    Private Sub b_Import_VE_Table()
        Dim fi As FileInfo

        Dim newDlg As New OpenFileDialog
        newDlg.Title = "Import VE Table"
        newDlg.Filter = "*.csv|*.csv"
        newDlg.InitialDirectory = LastVELocation
        If newDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If newDlg.FileName = "" Then Exit Sub

        fi = New FileInfo(newDlg.FileName)
        ' VE imports keep their folder in LastVELocation and save it at once, unlike the timing
        ' importer, which writes its own INI key.
        LastVELocation = fi.DirectoryName
        SaveLocations()

        gVETablePath = newDlg.FileName

        VELoaded = ImportVETable(newDlg.FileName, False)


        ' VEEnabled is not changed here; it reflects whether the loaded scan had the PIDs needed
        ' for VE math. A VE table can load successfully, turning Button6 green, while its export
        ' actions stay disabled until a suitable scan is loaded and the VE file is reloaded.
        If VELoaded = True Then
            Button6.BackColor = Color.Lime
            If VEEnabled Then
                Button8.Enabled = True
                MenuItem15.Enabled = True
                Button4.Enabled = True
            Else
                MsgBox("You need to have at least the MAP(kPa), LTFT, STFT, and RPM scanned to calculate VE changes" + vbCrLf + vbCrLf + "Your imported scan file is missing at least one of these PIDs" + vbCrLf + vbCrLf + "Load a scan file that has these PIDs, then reload this VE file.")
            End If
        Else
            Button6.BackColor = Color.DarkGray
            Button8.Enabled = False
            MenuItem15.Enabled = False
        End If
    End Sub

    Private Sub b_Import_Scan_Data()
        Dim fi As FileInfo
        ' Used only in the message text; the actual line limit is enforced by the import routines.
        Dim MaxFields As Integer = 50000

        ' Disabled for the whole import and re-enabled only after a successful import further
        ' down.
        MenuItem52.Enabled = False

        MessageBox.Show("This will import up to " + MaxFields.ToString + " lines of scan data with up to 20 logged fields." + vbCrLf + vbCrLf + _
            "The scan data must contain AT LEAST the MAP (kPa), MAF, LTFT, and RPM for fuel trim adjustments." + vbCrLf + _
            "For Spark Table adjustments, Spark and KR are also required." + vbCrLf + vbCrLf + _
            "To enable some options and filters, you must also log:" + vbCrLf + " - Short Term Fuel Trim (STFT)" + vbCrLf + " - Fuel Cell (FT Cell)" + vbCrLf + " - Throttle Position (TP%)" + vbCrLf + " - Current Gear (Gear)" + vbCrLf + " - Air/Fuel Ratio (A/F)" + vbCrLf + vbCrLf + _
            "If you are not importing scan data from PowrTuner, be sure to select the correct file type.", "Import Scan Data", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Dim newDlg As New OpenFileDialog
        newDlg.Title = "Import Scan Data"
        newDlg.Filter = "PowrTuner scan logs (*.csv)|*.csv|LS1M scan logs (*.csv)|*.csv|AutoTap scan logs (*.csv)|*.csv"
        ' OpenIndex remembers which log format was used last, so the dialog preselects it next
        ' time.
        newDlg.FilterIndex = OpenIndex
        newDlg.InitialDirectory = LastScanLocation
        If newDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' The global path is recorded before the empty-name check, so it can hold an empty string
        ' when the dialog returns no file.
        gScanDataPath = newDlg.FileName
        If newDlg.FileName = "" Then Exit Sub

        fi = New FileInfo(newDlg.FileName)
        LastScanLocation = fi.DirectoryName
        SaveLocations()

        Me.Refresh()

        Dim response As MsgBoxResult
        Dim ClearData As Boolean

        OpenIndex = newDlg.FilterIndex

        ' Only PowrTuner logs (filter 1) can be appended to existing scan data. The LS1M and
        ' AutoTap importers get no append flag or clear prompts.
        If newDlg.FilterIndex = 1 Then
            ClearData = False

            If ScanLoaded = True Then
                ClearData = False
                ' ImportScanCount above 9 means ten files are already combined. The only way
                ' forward is to clear and start over; No aborts the import.
                If ImportScanCount > 9 Then
                    response = MessageBox.Show("You can only open 10 scan files at a time." + vbCrLf + vbCrLf + "Would you like to clear the list and import this one?", "Import Limit", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

                    If response = MsgBoxResult.Yes Then
                        ClearData = True
                    Else
                        Exit Sub
                    End If
                Else
                    response = MessageBox.Show("Do you want to clear the current scan data before importing this file?", "Clear Scan Data", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                    If response = MsgBoxResult.Cancel Then Exit Sub
                    If response = MsgBoxResult.Yes Then ClearData = True
                End If
            End If

            EnableMenus(False)
            ' The second argument is True only when data is already loaded and the user chose not
            ' to clear it, so this file is appended. For example, a first import has ScanLoaded
            ' False, so it always replaces. A second import answered No appends.
            ScanDataImported = ImportScanData(newDlg.FileName, ScanLoaded And Not ClearData)
        ElseIf newDlg.FilterIndex = 2 Then
            ScanDataImported = ImportLS1MScanData(newDlg.FileName)
        ElseIf newDlg.FilterIndex = 3 Then
            ScanDataImported = ImportAutotapScanData(newDlg.FileName)
        End If

        ' EnableMenus(False) runs only for the PowrTuner branch, but EnableMenus(True) at the end
        ' runs after every format, whether or not the import succeeded.
        ScanDataPath = newDlg.FileName

        If ScanDataImported = True Then
            Button2.BackColor = Color.Lime
            ScanLoaded = True
            MenuItem52.Enabled = True

            ' SparkDataEnabled reflects whether the scan carried the spark and KR fields, so the
            ' spark-analysis actions follow the newest scan.
            If SparkDataEnabled = True Then
                Button22.Enabled = True
                MenuItem10.Enabled = True
            Else
                Button22.Enabled = False
                MenuItem10.Enabled = False
            End If

            '/reload the spark table and create a copy without refilling the timing tables
            If TimingTableImported = True And MAFLoaded = True Then
                Reload_Spark_Tables()
            End If

            Fill_ComboxBox1()

            ' CheckBox1 decides whether imported or exported data is also displayed in a grid.
            ' Loading large logs into a grid is optional because it is slow.
            If CheckBox1.Checked Then
                FillTheGridScanData(ScanDataPath)
                TabControl1.SelectedIndex = 0
                ShownInGrid = True
            Else
                Call ClearDataGrid1()
                ShownInGrid = False
            End If

            ' MAFEnabled and VEEnabled are derived from the PIDs found in the scan. They gate the
            ' MAF and VE import buttons so a table is only imported when the scan can support its
            ' calculation.
            If MAFEnabled = True Then
                Button1.Enabled = True
            Else
                Button1.Enabled = False
            End If

            If VEEnabled = True Then
                Button6.Enabled = True
            Else
                Button6.Enabled = False
            End If
        End If

        Call EnableMenus(True)
    End Sub

    Private Sub b_Export_MgCyl_Table()
        Dim fi As FileInfo
        ' This requires that the last scan import succeeded, plus a MAF table from either flag.
        If ScanDataImported = True And (MAFLoaded = True Or MAFTableImported = True) Then
            SaveFileDialog1.Title = "Export Mg/Cyl with Scan Data"
            SaveFileDialog1.Filter = "Comma-Separated Values (*.csv)|*.csv"
            SaveFileDialog1.InitialDirectory = LastExportLocation
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If SaveFileDialog1.FileName = "" Then Exit Sub

            fi = New FileInfo(SaveFileDialog1.FileName)
            LastExportLocation = fi.DirectoryName
            SaveLocations()

            SaveFileName = SaveFileDialog1.FileName

            ' SetRanges must run before ExportMgCylTable so that the export uses the current range
            ' settings.
            Call SetRanges()

            Call ExportMgCylTable()

            If CheckBox1.Checked Then
                ' Label1 serves as a busy notice while the freshly written CSV is read back into
                ' the grid. The explicit refreshes paint it before the blocking FillTheGrid call.
                Label1.Visible = True
                Label1.Refresh()
                Me.Refresh()
                FillTheGrid(SaveFileName)
                Label1.Visible = False
                TabControl1.SelectedIndex = 1
            Else
                Call ClearDataGrid2()
            End If

            MessageBox.Show("Finished exporting mg/cyl data", "Export Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MsgBox("Import MAF table and Scan Data first")
        End If
    End Sub

    Private Sub b_Export_VE_Changes()
        Dim fi As FileInfo

        ' OptionFlag tells the shared frmOptions which export it configures (1 for VE, 2 for MAF).
        ' CancelOptions is preset to True, so the export continues only if the options form sets
        ' it to False.
        OptionFlag = 1
        CancelOptions = True

        Dim DefaultOptions As New frmOptions
        With DefaultOptions
            .Owner = Me
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
        End With

        If CancelOptions Then Exit Sub

        SaveFileDialog1.Filter = "Comma-Separated Values (*.csv)|*.csv"
        SaveFileDialog1.Title = "Save New VE Table"
        SaveFileDialog1.InitialDirectory = LastExportLocation
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If SaveFileDialog1.FileName = "" Then Exit Sub

        Dim UseLargeTable As Boolean
        Dim TableType As Short
        UseLargeTable = False
        ' With a binary loaded, its VE row count wins: 15 rows selects the large table, and
        ' anything else selects the small one. The INI key VE_Start_Value records the user's
        ' choice, "20" for the smaller table and "0" for the larger. For example, a binary with 15
        ' rows and an INI value of "20" triggers the first prompt. Yes jumps to label 5 with the
        ' large table chosen.
        If BinaryFileLoaded = True Then
            TableType = GetParameters(Current_OSID, RT.ret_VERowCount)
            If TableType = 15 And sGetINI(s_File_Path, "Main", "VE_Start_Value", "20") = "20" Then
                If MessageBox.Show("You have chosen to use the smaller VE table, but the binary file you imported" + vbCrLf + "contains the larger table.  Should the calculations be used for the larger table?", "Table Size Problem", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                    UseLargeTable = True
                    GoTo 5
                End If
            End If
            If TableType = 13 And sGetINI(s_File_Path, "Main", "VE_Start_Value", "20") = "0" Then
                If MessageBox.Show("You have chosen to use the larger VE table, but the binary file you imported" + vbCrLf + "contains the smaller table.  Should the calculations be used for the smaller table?", "Table Size Problem", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                    UseLargeTable = False
                    GoTo 5
                End If
            End If
            If TableType = 15 Then
                UseLargeTable = True
            Else
                UseLargeTable = False
            End If
        Else
            ' Without a binary, only the INI value decides. "20", which is also the default when
            ' the key is missing, selects the small table, and any other value selects the large
            ' one.
            If sGetINI(s_File_Path, "Main", "VE_Start_Value", "20") = "20" Then
                UseLargeTable = False
            Else
                UseLargeTable = True
            End If
        End If
5:
        ' ExportVEChanges2 writes the large-table layout and ExportVEChanges writes the small one.
        If UseLargeTable Then
            ExportVEChanges2(SaveFileDialog1.FileName)
        Else
            ExportVEChanges(SaveFileDialog1.FileName)
        End If
        fi = New FileInfo(SaveFileDialog1.FileName)
        LastExportLocation = fi.DirectoryName

        ' ShowVEDetails opens the detail file written during the export in the grid editor, with a
        ' note on how its three sections are laid out.
        If ShowVEDetails Then
            Call EditFileInGrid(VEDetailsPath)
            MessageBox.Show("The following table is split in to 3 sections." + vbCrLf + vbCrLf + _
            "Section 1 - The average fuel trim for each VE cell" + vbCrLf + _
            "Section 2 - The adjustmant amount applied to each VE cell" + vbCrLf + _
            "Section 3 - The adjustment as a percentage applied to each VE cell" + vbCrLf + vbCrLf + _
            "If you want to save a copy, click the 'Save As' button and select a name", "VE Details", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub b_Import_MAF_Table()
        Dim fi As FileInfo
        Dim newDlg As New OpenFileDialog

        newDlg.Title = "Import MAF Table"
        newDlg.Filter = "*.csv|*.csv"
        newDlg.InitialDirectory = LastMafLocation
        If newDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If newDlg.FileName = "" Then Exit Sub

        fi = New FileInfo(newDlg.FileName)
        LastMafLocation = fi.DirectoryName
        SaveLocations()

        gMafTablePath = newDlg.FileName

        MAFTableImported = ImportMAFTable(newDlg.FileName)

        ' A successful MAF import enables the MAF and mg/cyl actions. Button5 is only touched when
        ' visible, so a hidden Button5 keeps its state.
        If MAFTableImported = True Then
            Button1.BackColor = Color.Lime
            Button3.Enabled = True
            Button7.Enabled = True
            MenuItem14.Enabled = True
            MenuItem12.Enabled = True
            If Button5.Visible = True Then Button5.Enabled = True
            MAFLoaded = True
        Else
            Button1.BackColor = Color.DarkGray
            If Button5.Visible = True Then Button5.Enabled = False
        End If
    End Sub

    Private Sub b_Export_MAF_Changes()
        Dim fi As FileInfo

        ' This uses the same frmOptions handshake as the VE export, with mode 2 selecting the MAF
        ' options.
        OptionFlag = 2
        CancelOptions = True

        Dim DefaultOptions As New frmOptions
        With DefaultOptions
            .Owner = Me
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
        End With

        If CancelOptions Then Exit Sub

        SaveFileDialog1.Title = "Save New MAF Table"
        SaveFileDialog1.Filter = "Comma-Separated Values (*.csv)|*.csv"
        SaveFileDialog1.Title = "Save New MAF Table"
        SaveFileDialog1.InitialDirectory = LastExportLocation
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If SaveFileDialog1.FileName = "" Then Exit Sub

        ' The target folder is remembered only after ExportMAFChanges returns, so an exception in
        ' the export leaves LastExportLocation unchanged.
        ExportMAFChanges(SaveFileDialog1.FileName)

        fi = New FileInfo(SaveFileDialog1.FileName)
        LastExportLocation = fi.DirectoryName

    End Sub

    Private Sub b_Save_New_GFS_Table()
        Dim fi As FileInfo

        SaveFileDialog1.Filter = "Comma-Separated Values (*.csv)|*.csv"
        SaveFileDialog1.Title = "Save New Spark Table"
        SaveFileDialog1.InitialDirectory = LastExportLocation
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If SaveFileDialog1.FileName = "" Then Exit Sub

        Call ExportNewTimingTable(SaveFileDialog1.FileName)
        DataGrid7.CaptionText = "Timing Table - Saved As: " + SaveFileDialog1.FileName

        fi = New FileInfo(SaveFileDialog1.FileName)
        LastExportLocation = fi.DirectoryName

        ' The MBTS actions are unlocked only when a variance config is loaded and names an
        ' MBTS_Table. "NA" is the fallback returned when the key is absent.
        If Config_File_Exists Then
            If sGetINI(Config_File_Path, "Data_Paths", "MBTS_Table", "NA") <> "NA" Then
                Button17.Enabled = True
                MenuItem18.Enabled = True
            End If
        End If

    End Sub

    Private Sub b_Export_MBTS_Table()

        ' An MBTS table can only be built from a loaded variance config. If none exists, the user
        ' is offered MenuItem2's action, which runs that item's click handler as if it had been
        ' clicked.
        If Config_File_Exists Then
            SaveFileDialog1.Filter = "Comma-Separated Values (*.csv)|*.csv"
            SaveFileDialog1.Title = "Save New Mean Best Torque Spark Table"
            SaveFileDialog1.InitialDirectory = LastExportLocation
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
            If SaveFileDialog1.FileName = "" Then Exit Sub

            Call Create_MBTS_Table(SaveFileDialog1.FileName)
        Else
            Dim response As MsgBoxResult
            response = MessageBox.Show("You have not created a Spark Table Variance file yet." + vbCrLf + vbCrLf + "Do you want to create one now?", "Create File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If response = MsgBoxResult.Yes Then
                MenuItem2.PerformClick()
            Else
                MessageBox.Show("Can not create a MBTS table without first creating a Spark Table Variance file.")
            End If
        End If

    End Sub

    Private Sub b_Add_Timing()

        ' TimingOption selects the mode of the shared frmTimingOptions dialog (1 adds timing, 2
        ' removes it). As with frmOptions, the change is applied only if the dialog clears
        ' CancelOptions.
        CancelOptions = True
        TimingOption = 1


        Dim TimingOptions As New frmTimingOptions
        With TimingOptions
            .Owner = Me
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
        End With

        If CancelOptions Then Exit Sub

        Call Add_Timing()
        ' This redraws the modified spark table so the grid reflects the change just applied.
        Call Fill_New_Spark_Table()
    End Sub

    Private Sub b_Remove_Timing()

        CancelOptions = True
        TimingOption = 2

        Dim TimingOptions As New frmTimingOptions
        With TimingOptions
            .Owner = Me
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
        End With

        If CancelOptions Then Exit Sub

        ' The literal "blank" is passed as the single argument to Remove_Timing.
        Call Remove_Timing("blank")
        Call Fill_New_Spark_Table()
    End Sub

    Private Sub b_Change_Config_File()
        Dim newDlg As New OpenFileDialog

        newDlg.Title = "Set Default Spark Table Variance File"
        newDlg.Filter = "*.stv|*.stv"
        newDlg.InitialDirectory = Application.StartupPath
        If newDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If newDlg.FileName = "" Then Exit Sub

        ' The status bar shows Config_File_Path as set by Load_Config_File, not the dialog's file
        ' name, so it reflects what the loader actually recorded.
        Call Load_Config_File(newDlg.FileName)

        StatusBar1.Text = "Spark Table Variance file: " + Config_File_Path

    End Sub

    Public Sub FillSparkTables()

        ' Button21 is enabled before the check and disabled again in the else branch, so it ends
        ' up enabled only when both data sets are loaded.
        Button21.Enabled = True
        Call FillSparkTable()

        If MAFLoaded = True And ScanLoaded = True Then
            Call Fill_Average_KR_Table()
            Call Fill_MAX_KR_Table()
            Call Fill_Scanned_Spark_Table()
            ' The first arguments (6 and 5) are passed alongside the column index of the named
            ' scan header. The header lookup ties each custom table to a logged field rather than
            ' a fixed column position.
            Call Fill_Custom_Table_2(6, GetHeaderIndex("MPH"))
            Call Fill_Custom_Table_1(5, GetHeaderIndex("TP %"))
            Button15.Enabled = True
            Button19.Enabled = True
            MenuItem21.Enabled = True
            MenuItem20.Enabled = True
            MenuItem27.Enabled = True
        Else
            Dim errmssg As String

            Button15.Enabled = False
            Button19.Enabled = False
            Button21.Enabled = False
            MenuItem21.Enabled = False
            MenuItem20.Enabled = False
            MenuItem27.Enabled = False

            ' These branches cover every way the outer condition can fail, so errmssg is always
            ' set before the common suffix is appended.
            If MAFLoaded = False And ScanLoaded = False Then
                errmssg = "Can not generate KR or Spark tables without the supporting" + vbCrLf + "scan data and a MAF table."
            ElseIf MAFLoaded = False Then
                errmssg = "Can not generate KR or Spark tables without the supporting MAF table."
            ElseIf ScanLoaded = False Then
                errmssg = "Can not generate KR or Spark tables without the supporting scan data."
            End If
            errmssg = errmssg + vbCrLf + vbCrLf + "This data is needed to calculate mg/cyl and KR in each timing table cell."

            MessageBox.Show(errmssg, "Missing Data", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    Private Sub FillSparkTable()

        DataGrid3.ReadOnly = True
        DataGrid3.CaptionText = "Timing Table Imported From: " + gTimingTablePath
        Label1.Visible = True
        Label1.Text = "Loading data to grid..."

        Dim col As Integer = 0
        Dim zeile As Integer = 0
        Dim RowRPM As Integer = 0

        Dim ds As System.Data.DataSet = New System.Data.DataSet()
        Dim dt As System.Data.DataTable = New System.Data.DataTable()
        Dim dr As DataRow
        '/now fill grid with the cal
        ds = New DataSet
        dt = New DataTable
        Dim dct As DataColumn

        ds.Tables.Add(0)

        Try
            ' Column headers step by 200 RPM and gain an extra 200 once past 2500. The loop yields
            ' 400, 600 up to 2400 for columns 0 to 10, then 2800, 3200 up to 6400 for columns 11
            ' to 20, giving 21 columns in total.
            RowRPM = 400
            For col = 0 To 20
                dt.Columns.Add("col" + col.ToString)
                dt.Columns(col).ColumnName = RowRPM.ToString + " RPM"
                dt.Columns(col).DataType = System.Type.GetType("System.Single")
                RowRPM = RowRPM + 200
                If RowRPM >= 2500 Then RowRPM = RowRPM + 200
            Next
        Catch exh As Exception
            MsgBox("There was a problem loading this .csv file." + vbCrLf + exh.Message + vbCrLf + vbCrLf + _
        "Make sure you select the correct type of scan data when importing the file.")
            Exit Sub
        End Try

        RowRPM = 0
        Try
            ' The grid has 16 rows by 21 columns, filled from Spark_Data with the third index
            ' fixed at 3.
            For zeile = 0 To 15
                dr = dt.NewRow
                RowRPM = 0
                For RowRPM = 0 To 20
                    ' DoEvents runs for every cell, all 336 of them, keeping the form responsive
                    ' while the table is built.
                    System.Windows.Forms.Application.DoEvents()
                    dr(RowRPM) = Spark_Data(zeile, RowRPM, 3)
                Next
                dt.Rows.Add(dr)
            Next
        Catch exi As Exception
            MsgBox(exi.Message())
        End Try

        Label1.Visible = False
        System.Windows.Forms.Application.DoEvents()

        ' The dataset is emptied first so that Tables(0) on the binding line is this freshly built
        ' table.
        ds.Tables.Clear()
        ds.Tables.Add(dt)

        Try

            DataGrid3.PreferredColumnWidth = 75 'this sets the column width, great for a lot of columns
            DataGrid3.DataSource = ds.Tables(0)
            DataGrid3.ReadOnly = True
            ' GetCellBounds needs a bound table with at least one row, which is why it is read
            ' only after DataSource is set.
            Grid3TopMargin = DataGrid3.GetCellBounds(0, 0).Top
            DataGrid3.Refresh()
            Grid3Loaded = True

        Catch exj As Exception
            MsgBox(exj.Message())
        End Try

    End Sub

End Class
