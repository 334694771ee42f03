' Menu, button and form-closing handlers on the main form for working with a loaded binary file
' and its tables. Importing a bin through MenuItem52 requires a scan first, clears the VE, MAF and
' timing flags in PublicVariables, imports the file through Bin_Mod, and reads its OSID to pick
' table information. It then enables buttons and menu items according to which of those flags
' ended up True. Six menu handlers share Adjust_New_Table to raise or lower the selected rows of
' the timing grid DataGrid7 by 1 to 3. PublicVariables.BinaryFileChanged links saving to closing,
' since the close handler offers Save_Binary_File before the form goes away.
Imports ZedGraph
Imports System.IO
Imports Microsoft.Win32

Partial Public Class Form1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passed to ExportDataGrid by MenuItem39; as an Integer field it is 0 until something assigns
    ''' it.
    ''' </summary>
    Private CurrentGridNumber As Integer

    Private Sub MenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem34.Click
        ' Toggles the stored setting: a checked item writes False and an unchecked one writes
        ' True.
        If MenuItem34.Checked Then
            writeINI(s_File_Path, "Main", "Use3rdonly", False)
        Else
            writeINI(s_File_Path, "Main", "Use3rdonly", True)
        End If

        ' The checkmark is read back from the INI file rather than flipped directly, so it always
        ' shows what was actually stored; True is the default when the key is missing.
        MenuItem34.Checked = sGetINI(s_File_Path, "Main", "Use3rdonly", True)
    End Sub

    Private Sub MenuItem35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        Save_Selected(2)
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub MenuItem36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem36.Click
        Dim frmMinKRTPS As New SetMinKRTPS
        frmMinKRTPS.StartPosition = FormStartPosition.CenterParent
        frmMinKRTPS.ShowDialog()
    End Sub



    Private Sub MenuItem38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem38.Click
        Dim VE_Selection As New frmVESelect()
        ' Opened modally, so the main form waits until the selection dialog is closed.
        VE_Selection.ShowDialog()
    End Sub


    Private Sub MenuItem39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem39.Click
        ExportDataGrid(CurrentGridNumber)
    End Sub

    ''' <summary>
    ''' Adds or subtracts amount in every cell of each selected row of DataGrid7, e.g. a cell of 20
    ''' becomes 22 with increase True and amount 2. Unselected rows are left untouched.
    ''' </summary>
    Private Sub Adjust_New_Table(ByVal increase As Boolean, ByVal amount As Integer)
        Dim x As Integer
        Dim y As Integer
        ' Rows 0 to 15, the 16 load rows, are checked.
        For x = 0 To 15
            If DataGrid7.IsSelected(x) Then
                ' Columns 0 to 20 give 21 cells per row, and all of them shift by the same amount.
                For y = 0 To 20
                    If increase Then
                        DataGrid7.Item(x, y) = DataGrid7.Item(x, y) + amount
                    Else
                        DataGrid7.Item(x, y) = DataGrid7.Item(x, y) - amount
                    End If
                Next
            End If
        Next
        ' The grid is repainted once after all the cell changes instead of once per cell.
        DataGrid7.Refresh()
    End Sub

    Private Sub MenuItem41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem41.Click
        ' MenuItem41, 47 and 42 raise the selection by 1, 2 and 3; MenuItem44, 46 and 45 lower it
        ' by the same steps.
        Adjust_New_Table(True, 1)
    End Sub

    Private Sub MenuItem47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem47.Click
        Adjust_New_Table(True, 2)
    End Sub

    Private Sub MenuItem42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem42.Click
        Adjust_New_Table(True, 3)
    End Sub

    Private Sub MenuItem44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem44.Click
        Adjust_New_Table(False, 1)
    End Sub

    Private Sub MenuItem46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem46.Click
        Adjust_New_Table(False, 2)
    End Sub

    Private Sub MenuItem45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem45.Click
        Adjust_New_Table(False, 3)
    End Sub

    Private Sub MenuItem51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem51.Click


        'Allow user to select .bin file, then get the OSID from the binary

        Dim ofdImportBinary As New OpenFileDialog

        ofdImportBinary.Filter = "Binary Files (*.bin)|*.bin"
        ofdImportBinary.ShowDialog()
        ' The result of ShowDialog is not checked; an empty FileName is taken as a cancelled
        ' dialog.
        If ofdImportBinary.FileName = "" Then
            'User Hit Cancel
        Else
            Dim Temp_OSID As String

            ' Only reports the OSID and loads nothing, so no PublicVariables state changes here.
            Temp_OSID = Bin_Mod.Get_OSID(ofdImportBinary.FileName)
            MessageBox.Show("OSID is " & Temp_OSID)
        End If
    End Sub



    Private Sub MenuItem52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem52.Click

        ' A scan must be imported first, because the VE checks further down depend on which PIDs
        ' the scan contains.
        If PublicVariables.ScanLoaded = False Then
            MsgBox("Please import a scan before importing the tables")
        Else


            Dim ofdImportBinary As New OpenFileDialog

            ofdImportBinary.Filter = "Binary Files (*.bin)|*.bin"
            ofdImportBinary.InitialDirectory = PublicVariables.LastBinLocation
            ofdImportBinary.ShowDialog()

            If ofdImportBinary.FileName = "" Then
                'User Hit Cancel
            Else
                ' Cleared only once a file is chosen, so a cancelled dialog keeps what was loaded.
                PublicVariables.VELoaded = False
                PublicVariables.MAFLoaded = False
                PublicVariables.TimingTableImported = False
                ' The path, loaded flag and OSID are recorded only when the import returns True;
                ' on False only the cleared flags remain.
                If Bin_Mod.ImportBinaryFile(ofdImportBinary.FileName) = True Then
                    PublicVariables.BinaryFilePath = ofdImportBinary.FileName

                    PublicVariables.BinaryFileLoaded = True  'Not switching the data path, Import binary file handles that

                    ' BinaryFilePath is set on the line before, so the OSID is read from the file
                    ' that was just imported.
                    PublicVariables.Current_OSID = Bin_Mod.Get_OSID(PublicVariables.BinaryFilePath)
                    ' Table information is chosen from the OSID before Auto_Fill_Tables and
                    ' LoadAdditionalTables run.
                    TableInformation.GetTables(CType(PublicVariables.Current_OSID, Long))

                    ' Later import dialogs open from this stored path.
                    PublicVariables.LastBinLocation = PublicVariables.BinaryFilePath
                    Bin_Mod.Auto_Fill_Tables(PublicVariables.BinaryFilePath)
                    MenuItem54.Enabled = True
                    LoadAdditionalTables(PublicVariables.Current_OSID)
                    MessageBox.Show("The binary file has been loaded in to memory.  When you export a new MAF or VE table" & vbCrLf & _
                                 "these changes will also be made in memory.  If you would like to export a new bin" & vbCrLf & _
                                 "file with these changes, be sure to click File -> Save Binary File.", "Binary Loaded in Memory", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If
            ' These UI updates run after a cancel or a failed import too; after a cancel they
            ' reflect the flags left by the previous load. The MAF block has no Else, so when
            ' MAFLoaded is False the MAF controls keep whatever state they already had.
            If PublicVariables.MAFLoaded Then
                Button1.BackColor = Color.Lime
                Button3.Enabled = True
                Button7.Enabled = True
                MenuItem14.Enabled = True
                MenuItem12.Enabled = True
                ' Button5 is enabled only if it is already visible.
                If Button5.Visible = True Then
                    Button5.Enabled = True
                End If

            End If

            If PublicVariables.VELoaded Then
                Button6.BackColor = Color.Lime
                ' A VE table can be loaded while VE calculations stay unavailable, and in that
                ' case the user is told which scanned PIDs are needed.
                If VEEnabled = True Then
                    Button8.Enabled = True
                    MenuItem15.Enabled = True
                    Button4.Enabled = True
                Else
                    MsgBox("You need to have at least the MAP(kPa), LTFT, STFT, and RPM scanned to calculate VE changes" & vbCrLf & vbCrLf & _
                    "Your imported scan file is missing at least one of these PIDs" & vbCrLf & vbCrLf & _
                    "Load a scan file that has these PIDs, then reload this VE file.")
                End If
            Else
                ' Unlike the MAF controls, the VE controls are actively disabled when no VE table
                ' is loaded.
                Button6.BackColor = Color.DarkGray
                Button8.Enabled = False
                MenuItem15.Enabled = False
            End If

            If PublicVariables.TimingTableImported = True Then
                FillSparkTables()
                Fill_Stock_Spark_Table()
                DataGrid7.CaptionText = ("Current timimg table - no changes have been made.")
                ' After an import this reads the flag set above, and Button21 is disabled whenever
                ' a binary is in memory.
                If PublicVariables.BinaryFileLoaded = True Then
                    Button21.Enabled = False
                End If
            End If

        End If
    End Sub

    Private Sub MenuItem54_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem54.Click
        'Save the Binary File

        Save_Binary_File()
    End Sub


    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' Each change of selection in ListBox1 refills DataGrid10.
        FillDataGrid10()
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        Save_Grid()
    End Sub

    Private Sub DataGrid3_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs)

    End Sub

    Private Sub DataGrid10_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGrid10.Paint
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        Dim TPSData As String

        'get PE vs TPS adjustment info... combine with X Tag adjustment & final

        TPSData = InputBox("Enter Throttle Position to figure PE vs TPS.")

        ' Val turns non-numeric or empty input, including a cancelled InputBox, into 0, and CInt
        ' rounds fractions, so an entry of 45.6 becomes 46.
        MsgBox("PE vs TPS AFR Adder = " & GetPEvsTime(CInt(Val(TPSData)), 4.58F).ToString)
    End Sub


    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If PublicVariables.BinaryFileChanged Then
            Dim D As MsgBoxResult

            ' MessageBox returns a DialogResult. Its numeric values for Yes and Cancel match
            ' MsgBoxResult, so the comparisons below hold.
            D = MessageBox.Show("Do you want to save your changes in the binary file before closing?", "Save Changes", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
            If MsgBoxResult.Cancel = D Then
                ' Setting Cancel keeps the form open, and the changes stay unsaved in memory.
                e.Cancel = True
                Exit Sub
            End If

            If MsgBoxResult.Yes = D Then
                ' Answering No skips saving and lets the form close, so the in-memory binary
                ' changes are lost.
                Save_Binary_File()
            End If
        End If
    End Sub

    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click
    End Sub


    Private Sub DataGrid10_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles DataGrid10.Navigate

    End Sub

End Class
