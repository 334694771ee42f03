' Starts the program and holds the shared import, export and settings routines, all of which read
' and write the global arrays and flags in PublicVariables. Main reads the switches, fills the RPM
' and mg/cyl ranges with SetRanges, shows Form1 and runs the message loop. The scan importers put
' column names in row 0 of ScanData and text values from row 1 on, set the row count to the index
' after the last row read, and raise the feature flags the exports check. ImportMAFTable and
' ImportVETable fill MAFTable and VETable, which the exports then read, so those tables must be
' imported before an export runs. Each export bins the filtered scan rows into table cells,
' averages their fuel trims, writes a CSV table and a text report, and, when a binary is loaded,
' writes the new cells into BinaryFile. Folder and option settings go through ReadINI in
' LoadLocations and SaveLocations, with OpenIndex.tmf as the older store.
Imports System.IO
Imports Microsoft.Win32
Friend Module Module1
    ''' <summary>
    ''' Multiplier for the Variable Fuel Trim Adjustments in ExportMAFChanges, where each MAF cell's
    ''' modifier becomes the absolute value of its average trim times this value. It starts at 5,
    ''' and Main clamps any /vta_value= setting to 1..20.
    ''' </summary>
    Public VTA_Value As Short = 5

    ''' <summary>
    ''' Marks the entry thread as single-threaded apartment, which Windows Forms needs for its
    ''' dialogs. Main tests every argument against the switches, treats the first argument that does
    ''' not start with a slash as the start of a file path, then prepares the ranges and starts the
    ''' form.
    ''' </summary>
    <STAThread()> _
    Public Sub Main(ByVal cmdArgs() As String)
        ' Runs before the arguments are read, so the registry step happens even when the program
        ' only shows the /? help.
        Call CheckRegKey()

        Dim a As Integer

        If cmdArgs.Length > 0 Then 'Scan Command Line and look for a /DEBUG
            ' Each argument is tested against every switch, and ToLower makes /DEBUG, /Debug and
            ' /debug all match; only /? is compared exactly.
            For a = 0 To cmdArgs.Length - 1
                If cmdArgs(a).ToLower = "/debug" Then
                    PublicVariables.DiagProg = True
                End If
                If cmdArgs(a).ToLower = "/testing" Then
                    PublicVariables.Testing = True
                End If
                ' The length test keeps Left and Substring in range: the switch must carry at
                ' least one character after the 11-character prefix, so "/vta_value=8" (12
                ' characters) gives "8", while a bare "/vta_value=" is ignored and the value stays
                ' 5.
                If cmdArgs(a).Length > 11 Then
                    If Strings.Left(cmdArgs(a).ToLower, 11) = "/vta_value=" Then
                        ' Val reads only the leading number, so "/vta_value=12abc" gives 12 and a
                        ' non-numeric value gives 0, which the next two lines raise to 1. The
                        ' Double result is converted to Short on assignment.
                        VTA_Value = Val(cmdArgs(a).Substring(11, cmdArgs(a).Length - 11))
                        ' Clamp to 1..20: 35 becomes 20, and 0 or a negative value becomes 1.
                        If VTA_Value > 20 Then VTA_Value = 20
                        If VTA_Value < 1 Then VTA_Value = 1
                    End If
                End If

                ' The help box only shows text; after it closes, the loop and the normal start-up
                ' carry on.
                If cmdArgs(a).ToString = "/?" Then
                    MessageBox.Show("There are 5 command line options for use with this program." & vbCrLf & vbCrLf & _
                    "/? - Displays what you are reading now..." & vbCrLf & vbCrLf & _
                    "/testing - Adds a button to test different routines - creates a new VE table (Requires MAF data)" & vbCrLf & vbCrLf & _
                    "/debug - This will output another text file when running a MAF correction" & _
                    vbCrLf & "     that displays additional information on each value in the calculated array" & vbCrLf & vbCrLf & _
                    "/vta_value=xxx  this is the amount of modification to use when enabling Variable Fuel Trim Modifications" & vbCrLf & vbCrLf & _
                    "<File Name>  This will open a .csv file in the edit grid when the program starts.")
                End If

                ' This is probably a file name
                If cmdArgs(a).StartsWith("/") = False Then
                    ' Once a non-switch argument appears, it and the arguments after it are joined
                    ' with spaces. This rejoins a path split at spaces.
                    For b As Integer = a To cmdArgs.Length - 1
                        ' OpenFileOnStart is appended to, not reset, so it needs to be empty on
                        ' entry. Arguments "C:\My" and "Logs\a.csv" build "C:\My Logs\a.csv "
                        ' before the trim.
                        PublicVariables.OpenFileOnStart = PublicVariables.OpenFileOnStart & cmdArgs(b).ToString & " "
                    Next
                    ' TrimEnd drops the space added after the last piece.
                    PublicVariables.OpenFileOnStart = PublicVariables.OpenFileOnStart.TrimEnd()
                    ' Stopping here means any argument after the file name, even one starting with
                    ' a slash, becomes part of the path instead of being read as a switch:
                    ' "log.csv /debug" gives the path "log.csv /debug".
                    Exit For
                End If
            Next
        End If

        ' RPMRange and MgCylRange must be filled before the form can start an export that reads
        ' them.
        Call SetRanges()
        Dim dagui As Form1 = New Form1
        ' Application.Run with no form argument keeps the message loop going after this form
        ' closes; the loop only ends when Application.Exit or ExitThread is called.
        dagui.Show()
        Application.Run()
    End Sub
    ''' <summary>
    ''' Opens a per-user shell cache key under HKEY_CURRENT_USER for writing and, for each value
    ''' name that equals this program's path (StartupPath plus table_modifier.exe, compared without
    ''' case), sets its data to "Table Modifier". Any failure, such as a denied open, is swallowed
    ''' so start-up goes on.
    ''' </summary>
    Private Function CheckRegKey()

        Try
            Dim k As Microsoft.Win32.RegistryKey
            k = Registry.CurrentUser.OpenSubKey("Software\\Microsoft\\Windows\\ShellNoRoam\\MUICache", True)

            ' OpenSubKey returns Nothing when the key does not exist, and then nothing is done.
            If k IsNot Nothing Then

                Dim subKey As Array = k.GetValueNames()
                Dim proc As String = Application.StartupPath & "\table_modifier.exe"

                For Each key As String In subKey
                    If key.ToLower = proc.ToLower Then
                        ' Writes only when the stored text differs, so an entry that already reads
                        ' "Table Modifier" is left untouched.
                        If k.GetValue(key) <> "Table Modifier" Then
                            Try
                                ' The inner Try lets one failed write be ignored without leaving
                                ' the loop over the other value names.
                                k.SetValue(key, "Table Modifier")
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Next

            End If

            k = Nothing
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Subtracts one from the FT Cell column of the rows that this import read, from FirstRow on, in
    ''' both ScanData and GridData so the two stay in step. This maps cells 1 to 5 onto the 0 to 4 that
    ''' FTCellRange uses. When MinFTC is below 1 it warns and turns the fuel cell filter off, but still
    ''' shifts.
    ''' </summary>
    Public Sub ModifyScanFuelCell(ByVal MaxFTC As Integer, ByVal MinFTC As Integer, ByVal FTCol As Integer, ByVal FirstRow As Integer)
        ' Example: cells numbered 0..5 give MinFTC 0, and after the shift they would run -1..4,
        ' which cannot fit the 0..4 the filter uses.
        If MinFTC < 1 Then
            MessageBox.Show("There is a problem with the scan data." & vbCrLf & _
                vbCrLf & "There are some lines in the scan with a fuel trim cell less than 0 (" & _
                MinFTC.ToString & ") and/or some lines greater than 5 (" & MaxFTC.ToString & ")" & _
                vbCrLf & vbCrLf & "This program uses fuel trim cells 0-4.  The changes needed to make " & _
                "this scan file compatible with this software are not possible.   " & vbCrLf & vbCrLf & _
                "Fuel Trim Cell filtering will be disabled, the files generated by this program " & _
                "should be verified before importing in to Powrtuner.")
            PublicVariables.FuelCellFilterEnabled = False
        End If

        ' Rows before FirstRow were read, and shifted if needed, by an earlier import.
        For a As Long = FirstRow To PublicVariables.ScanDataRowCount
            ' The cells hold text; late binding converts them to numbers for the subtraction and
            ' the result is stored back, so "5" becomes 4.
            PublicVariables.ScanData(FTCol, a) = PublicVariables.ScanData(FTCol, a) - 1
            PublicVariables.GridData(FTCol, a) = PublicVariables.GridData(FTCol, a) - 1
        Next
    End Sub
    ''' <summary>
    ''' Reads the remembered folders, index and options. An INI file marked Converted=Yes is the
    ''' source; an INI file without that mark hands the work to Load_Locations, which reads
    ''' OpenIndex.tmf; with no INI file at all every folder defaults to the program folder. In every
    ''' case Config_File_Exists is then set from Config_File_Path.
    ''' </summary>
    Public Sub LoadLocations()
        If File.Exists(PublicVariables.s_File_Path) Then
            ' SaveLocations always writes Converted=Yes, so once settings have been saved through
            ' it this INI file is read here instead of OpenIndex.tmf.
            If ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "Converted", "No") = "Yes" Then
                ' Each key falls back to its default when absent, so an INI file holding only
                ' Converted=Yes still yields the program folder for every path and 0 for the
                ' index.
                PublicVariables.OpenIndex = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "Index", "0")
                PublicVariables.LastScanLocation = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "LastScanPath", Application.StartupPath)
                PublicVariables.LastMafLocation = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "LastMafPath", Application.StartupPath)
                PublicVariables.LastVELocation = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "LastVEPath", Application.StartupPath)
                PublicVariables.LastExportLocation = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "LastExportPath", Application.StartupPath)
                PublicVariables.Config_File_Path = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "DefaultConfigPath", "None")
                ' The default passed is the Boolean False, and the returned text is stored through
                ' CStr, so a missing key gives the text of False.
                PublicVariables.AutoShow = CStr(ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "AutoShowData", False))
                PublicVariables.LastBinLocation = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "LastBinLocation", Application.StartupPath)
            Else
                Call Load_Locations()
            End If
        Else
            ' With no INI file nothing is written here; the values live only in memory until
            ' SaveLocations runs.
            PublicVariables.OpenIndex = 0
            PublicVariables.LastScanLocation = Application.StartupPath
            PublicVariables.LastMafLocation = Application.StartupPath
            PublicVariables.LastVELocation = Application.StartupPath
            PublicVariables.LastExportLocation = Application.StartupPath
            PublicVariables.LastBinLocation = Application.StartupPath
            PublicVariables.Config_File_Path = "None"
            PublicVariables.AutoShow = True
        End If

        ' "None" is the marker for no default configuration file. A path that is set but whose
        ' file is gone also counts as not existing, so later code only has to check the one flag.
        If PublicVariables.Config_File_Path = "None" Then
            PublicVariables.Config_File_Exists = False
        Else
            If File.Exists(PublicVariables.Config_File_Path) Then
                PublicVariables.Config_File_Exists = True
            Else
                PublicVariables.Config_File_Exists = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Parses the older OpenIndex.tmf settings file as key=value lines, or creates it with defaults
    ''' when it is missing. Up to seven lines are read and each line is tested against every known
    ''' prefix, so the keys may come in any order.
    ''' </summary>
    Public Sub Load_Locations()
        Dim iCounts As Integer
        Dim MyStream As IO.StreamReader
        If File.Exists(Application.StartupPath & "\OpenIndex.tmf") Then
            ' OpenIndex.tmf exists, read it in
            Try
                MyStream = New IO.StreamReader(Application.StartupPath & "\OpenIndex.tmf")
                Dim iLine As Integer
                iLine = 1
                Do Until iLine > 7
                    Dim oLine As String = MyStream.ReadLine
                    ' This prefix test has no length guard: a line shorter than six characters, or
                    ' the end of the file where ReadLine returns Nothing, throws, and the Catch
                    ' and Finally below take over with defaults for whatever was not read.
                    If oLine.Substring(0, 6) = "Index=" Then
                        ' Only the single character after "Index=" is read, so "Index=7" gives 7
                        ' and "Index=12" gives 1.
                        PublicVariables.OpenIndex = Val(oLine.Substring(6, 1))
                        iCounts = iCounts + 1
                    End If
                    ' The length tests keep Substring in range; here the prefix is 13 characters
                    ' and the test is Length > 14, so the value needs at least two characters and
                    ' "LastScanPath=C" is skipped.
                    If oLine.Length > 14 Then
                        If oLine.Substring(0, 13) = "LastScanPath=" Then
                            PublicVariables.LastScanLocation = oLine.Substring(13, oLine.Length - 13)
                            iCounts = iCounts + 1
                        End If
                    End If
                    If oLine.Length > 13 Then
                        If oLine.Substring(0, 12) = "LastMafPath=" Then
                            PublicVariables.LastMafLocation = oLine.Substring(12, oLine.Length - 12)
                            iCounts = iCounts + 1
                        End If
                    End If
                    If oLine.Length > 12 Then
                        If oLine.Substring(0, 11) = "LastVEPath=" Then
                            PublicVariables.LastVELocation = oLine.Substring(11, oLine.Length - 11)
                            iCounts = iCounts + 1
                        End If
                    End If
                    If oLine.Length > 16 Then
                        If oLine.Substring(0, 15) = "LastExportPath=" Then
                            PublicVariables.LastExportLocation = oLine.Substring(15, oLine.Length - 15)
                            iCounts = iCounts + 1
                        End If
                    End If
                    If oLine.Length > 13 Then
                        If oLine.Substring(0, 13) = "AutoShowData=" Then
                            ' CBool throws on text it cannot read as a Boolean, which ends the
                            ' read through the Catch.
                            PublicVariables.AutoShow = CBool(oLine.Substring(13, oLine.Length - 13))
                            iCounts = iCounts + 1
                        End If
                    End If
                    If oLine.Length > 15 Then
                        If oLine.Substring(0, 15) = "ConfigFilePath=" Then
                            PublicVariables.Config_File_Path = oLine.Substring(15, oLine.Length - 15)
                            iCounts = iCounts + 1
                        End If
                    End If
                    ' iCounts counts matched keys across all lines read so far. If the first line
                    ' matches no key, the file is taken to be the bare number that the
                    ' ImportScanIndex setter writes, so the whole line becomes OpenIndex and
                    ' reading stops. After one match, unknown lines are simply skipped.
                    If iCounts = 0 Then
                        PublicVariables.OpenIndex = oLine
                        Exit Do
                    End If
                    iLine = iLine + 1
                Loop

                MyStream.Close()
            Catch ex As Exception
                ' A read error is not reported; the stream is closed and the Finally block
                ' supplies defaults.
                If MyStream IsNot Nothing Then MyStream.Close()
            Finally
                ' Finally runs after both a full read and an error, so every path the file did not
                ' supply gets the program folder, and an empty configuration path becomes "None"
                ' with Config_File_Exists False.
                If PublicVariables.OpenIndex = Nothing Then PublicVariables.OpenIndex = 0
                If PublicVariables.LastScanLocation = "" Then PublicVariables.LastScanLocation = Application.StartupPath
                If PublicVariables.LastMafLocation = "" Then PublicVariables.LastMafLocation = Application.StartupPath
                If PublicVariables.LastVELocation = "" Then PublicVariables.LastVELocation = Application.StartupPath
                If PublicVariables.LastExportLocation = "" Then PublicVariables.LastExportLocation = Application.StartupPath
                If PublicVariables.Config_File_Path = "" Then
                    PublicVariables.Config_File_Path = "None"
                    PublicVariables.Config_File_Exists = False
                End If
            End Try
        Else
            ' OpenIndex.tmf does not exist, Create a default version
            PublicVariables.OpenIndex = 0
            PublicVariables.LastScanLocation = Application.StartupPath
            PublicVariables.LastMafLocation = Application.StartupPath
            PublicVariables.LastVELocation = Application.StartupPath
            PublicVariables.LastExportLocation = Application.StartupPath
            PublicVariables.Config_File_Path = "None"
            PublicVariables.Config_File_Exists = False
            PublicVariables.AutoShow = True

            ' Writes the defaults to a new OpenIndex.tmf in the program folder so the file exists
            ' on the next run.
            Dim MyStream2 As New IO.StreamWriter(Application.StartupPath & "\OpenIndex.tmf")
            MyStream2.Write("LineIndex = 0")
            MyStream2.Write("LastScanPath=" & PublicVariables.LastScanLocation)
            MyStream2.Write("LastMafPath=" & PublicVariables.LastMafLocation)
            MyStream2.Write("LastVEPath=" & PublicVariables.LastVELocation)
            MyStream2.Write("LastExportPath=" & PublicVariables.LastExportLocation)
            MyStream2.Write("AutoShowData = False")
            MyStream2.Close()
        End If
    End Sub
    ''' <summary>
    ''' Writes every remembered setting to the Main section of the INI file and marks it
    ''' Converted=Yes, which makes LoadLocations read this file from then on instead of falling back
    ''' to OpenIndex.tmf. OpenIndex and AutoShow are stored as text.
    ''' </summary>
    Public Sub SaveLocations()
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "Converted", "Yes")
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "Index", PublicVariables.OpenIndex.ToString)
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "LastScanPath", PublicVariables.LastScanLocation)
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "LastMafPath", PublicVariables.LastMafLocation)
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "LastVEPath", PublicVariables.LastVELocation)
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "LastExportPath", PublicVariables.LastExportLocation)
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "AutoShowData", CStr(PublicVariables.AutoShow))
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "DefaultConfigPath", PublicVariables.Config_File_Path)
        ReadINI.writeINI(PublicVariables.s_File_Path, "Main", "LastBinLocation", PublicVariables.LastBinLocation)
    End Sub
    ''' <summary>
    ''' Fills the two lookup ranges used when placing scan rows in table cells. Both loops test
    ''' after the body, so each end value is included.
    ''' </summary>
    Public Sub SetRanges()
        Dim currentValue As Integer = 0
        Dim i As Integer

        ' RPMRange gets 400, 600, ... 7000: (7000 - 400) / 200 + 1 = 34 entries at indices 0..33,
        ' so the array needs at least 34 slots. i starts at its default of 0.
        currentValue = 400
        Do
            PublicVariables.RPMRange(i) = currentValue
            i = i + 1
            currentValue = currentValue + 200
        Loop While currentValue <= 7000

        i = 0
        ' MgCylRange gets 80, 120, ... 680: (680 - 80) / 40 + 1 = 16 entries at indices 0..15.
        ' Neighbours are 40 apart, which the match within 20 in ExportMgCylTable relies on so that
        ' each value between them lands on one entry.
        currentValue = 80
        Do
            PublicVariables.MgCylRange(i) = currentValue
            i = i + 1
            currentValue = currentValue + 40
        Loop While currentValue <= 680
    End Sub
    ''' <summary>
    ''' Stores a single number in OpenIndex.tmf. The getter reads the first line with Val and
    ''' returns 0 when the file is missing or unreadable; the setter replaces the whole file with
    ''' that one number, which is the bare-number form Load_Locations recognises.
    ''' </summary>
    Public Property ImportScanIndex() As Integer
        Get
            Try
                Dim sr As StreamReader = New StreamReader(Application.StartupPath & "\OpenIndex.tmf")
                ' Val reads the leading number of the line, so "3" gives 3, while a settings line
                ' such as "Index=3" gives 0.
                Dim L As Integer = Val(sr.ReadLine)
                sr.Close()
                Return L
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Integer)
            Dim sw As StreamWriter = New StreamWriter(Application.StartupPath & "\OpenIndex.tmf")
            sw.WriteLine(value.ToString)
            sw.Close()
        End Set
    End Property
    ''' <summary>
    ''' Loads the 81 rows of a saved MAF table into MAFTable: column 0 of each row gets the
    ''' frequency text and column 1 the value text. Rows look like "Hertz 1500,12.3", the form
    ''' ExportMAFChanges writes, so an exported table can be imported again. Returns False with a
    ''' message when the file cannot be opened or a row is missing or malformed.
    ''' </summary>
    Public Function ImportMAFTable(ByVal PathToTable As String) As Boolean
        Dim i As Integer
        Dim blnReturn As Boolean
        Dim sr As StreamReader
        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import MAF table from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

        ' The first line is a header and is discarded.
        Dim s As String = sr.ReadLine
        Try
            ' Exactly 81 data rows, indices 0..80, are read; a shorter file makes ReadLine return
            ' Nothing and Split throw, which lands in the Catch with the rows read so far already
            ' stored.
            For i = 0 To 80
                s = sr.ReadLine
                Dim ar() As String = s.Split(",")
                s = ar(0)
                ' Substring(6) drops the six characters of "Hertz ", so "Hertz 1500" stores
                ' "1500".
                PublicVariables.MAFTable(0, i) = s.Substring(6, s.Length - 6)
                PublicVariables.MAFTable(1, i) = ar(1)
            Next
            blnReturn = True

        Catch ex As Exception
            MsgBox("There was an error importing the MAF table from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
        End Try
        ' The reader is closed on both the success and the error path because this Catch does not
        ' return early.
        sr.Close()

        Return blnReturn
    End Function
    ''' <summary>
    ''' Reads a comma-separated scan log into ScanData, names in row 0 and text values from row 1,
    ''' sets the column and row counts, and raises the flags that say which corrections the columns
    ''' allow. With AddToExisting the file must carry the same header as the one already loaded, and
    ''' its rows go after the existing ones. Returns True once the rows are read.
    ''' </summary>
    Public Function ImportScanData(ByVal PathToTable As String, Optional ByVal AddToExisting As Boolean = False) As Boolean
        Dim i As Integer
        Dim ictr As Integer
        Dim iCount As Integer
        Dim blnReturn As Boolean
        Dim Row_Start As Integer
        Dim FTCol As Integer = -1
        Dim FT_Max As Integer
        Dim FT_Min As Integer = Integer.MaxValue

        If AddToExisting = True Then
            ' ScanDataRowCount is the index just past the last row read, so appended rows start
            ' right after the existing ones: after 100 rows in 1..100 the count is 101 and the new
            ' file fills from 101.
            Row_Start = PublicVariables.ScanDataRowCount
            PublicVariables.ImportScanCount += 1
        Else
            PublicVariables.ScanDataRowCount = 0
            PublicVariables.ScanDataColumnCount = 0
            PublicVariables.GridColumnCount = 0
            PublicVariables.ScanData.Initialize()
            PublicVariables.ColumnNames.Initialize()
            PublicVariables.ImportedScanPaths.Initialize()
            ' A fresh import starts data at row 1 because row 0 holds the column names.
            Row_Start = 1
            PublicVariables.ImportScanCount = 1
        End If

        ' ImportedScanPaths is used from index 1, in step with ImportScanCount, so the MAF report
        ' can list paths 1..ImportScanCount.
        PublicVariables.ImportedScanPaths(PublicVariables.ImportScanCount) = PathToTable

        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim l As Integer = 0
        Dim sr As StreamReader
        ' The feature flags are cleared here and set again only by the header scan below.
        PublicVariables.MAFEnabled = False
        PublicVariables.VEEnabled = False
        PublicVariables.SparkDataEnabled = False
        Dim fl() As String = New String(50) {}
        PublicVariables.STFTOptionEnabled = False
        PublicVariables.FuelCellFilterEnabled = False
        PublicVariables.TPSFilterAvailable = False

        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import Scan Data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

        Dim s As String = sr.ReadLine
        ' Comparing with Nothing in Visual Basic also matches an empty string, so an empty first
        ' line skips the header scan and every flag stays off.
        If Not (s = Nothing) Then
            fl = s.Split(",")
            iCount = fl.Length - 1

            For i = 0 To iCount
                If AddToExisting = True Then
                    ' Appending needs each header name to equal the one at the same position from
                    ' the earlier file; on the first mismatch the file is closed and the function
                    ' returns False before any row is read.
                    If PublicVariables.ColumnNames(i) <> fl(i) Then
                        MessageBox.Show("The scan you are trying to import does not" & vbCrLf & "match the scan file you already imported." & vbCrLf & vbCrLf & "Can not add this scan file.  Import the file" & vbCrLf & "after clearing the existing data." _
                            , "Import Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        sr.Close()
                        Exit Function
                    End If
                End If
            Next

            ' The column counts hold the last index, not the number of columns: 20 names give 19,
            ' which is why loops elsewhere run 0 To ScanDataColumnCount.
            PublicVariables.ScanDataColumnCount = iCount
            PublicVariables.GridColumnCount = iCount

            For ictr = 0 To iCount
                ' A blank name, such as the empty field after a trailing comma, ends the naming;
                ' the count above still includes it.
                If fl(ictr) = "" Then Exit For

                PublicVariables.ColumnNames(ictr) = fl(ictr)
                PublicVariables.ScanData(ictr, 0) = fl(ictr)

                ' Three counters decide the features: j counts LTFT, RPM and MAP(kPa) for the VE
                ' correction, k counts LTFT and MAF for the MAF correction, and l counts KR and
                ' SPARK. Names are compared in upper case. A repeated column pushes a counter past
                ' its target, so two MAF columns give k = 3 and the MAF correction stays off.
                If PublicVariables.ScanData(ictr, 0).ToUpper = "LTFT" Then
                    j += 1
                    k += 1
                End If
                If PublicVariables.ScanData(ictr, 0).ToUpper = "RPM" Then
                    j += 1
                End If
                If PublicVariables.ScanData(ictr, 0).ToUpper = "MAF" Then
                    k += 1
                End If

                If PublicVariables.ScanData(ictr, 0).ToUpper = "MAP(KPA)" Then
                    j += 1
                End If

                ' If more than one FT Cell column exists, the last one is the one tracked for the
                ' range check.
                If PublicVariables.ScanData(ictr, 0).ToUpper = "FT CELL" Then
                    PublicVariables.FuelCellFilterEnabled = True
                    FTCol = ictr
                End If

                If PublicVariables.ScanData(ictr, 0).ToUpper = "STFT" Then
                    PublicVariables.STFTOptionEnabled = True
                End If

                If PublicVariables.ScanData(ictr, 0).ToUpper = "TP %" Then
                    PublicVariables.TPSFilterAvailable = True
                End If

                If PublicVariables.ScanData(ictr, 0).ToUpper = "A/F" Then
                    PublicVariables.AirFuelFilterAvailable = True
                End If

                If PublicVariables.ScanData(ictr, 0).ToUpper = "KR" Then
                    l += 1
                End If
                If PublicVariables.ScanData(ictr, 0).ToUpper = "SPARK" Then
                    l += 1
                End If
            Next
        End If

        If k = 2 Then PublicVariables.MAFEnabled = True
        If j = 3 Then PublicVariables.VEEnabled = True

        ' Comparison binds tighter than And, so this is k And (l = 2). With both KR and SPARK
        ' present, l = 2 is True (-1) and the bitwise And returns k itself, true whenever k is not
        ' 0; with any other l it gives 0.
        If k And l = 2 Then
            PublicVariables.SparkDataEnabled = True
        End If

        Try
            ' Rows fill up to index 49999. A blank line or the end of the file, where ReadLine
            ' gives Nothing and Nothing equals "", stops the read.
            For j = Row_Start To 49999
                s = sr.ReadLine()
                If s = "" Then Exit For

                fl = s.Split(",")
                iCount = fl.Length - 1
                For i = 0 To iCount
                    ' An empty field ends the row, so the columns after it are not written for
                    ' that row.
                    If fl(i) = "" Then Exit For
                    PublicVariables.ScanData(i, j) = fl(i)

                    ' FTCol stays -1 when there is no FT Cell column, so this never matches then.
                    ' FT_Min starts at Integer.MaxValue and FT_Max at 0, so the first value read
                    ' sets the minimum and only values above 0 move the maximum; both cover this
                    ' file's rows only.
                    If i = FTCol Then
                        If Val(fl(i)) > FT_Max Then
                            FT_Max = Val(fl(i))
                        End If
                        If Val(fl(i)) < FT_Min Then
                            FT_Min = Val(fl(i))
                        End If
                    End If
                Next
            Next
            blnReturn = True

            ' j is the row where reading stopped, one past the last data row: 100 data rows from
            ' row 1 leave j = 101, and the exports loop to ScanDataRowCount - 1.
            PublicVariables.ScanDataRowCount = j
            PublicVariables.GridRowCount = j
            ' Cells above 4 mean the log numbers them from 1, so only this file's rows, from
            ' Row_Start on, are shifted down: cells 1..5 become 0..4.
            If FT_Max > 4 Then
                ModifyScanFuelCell(FT_Max, FT_Min, FTCol, Row_Start)
            End If
        Catch ex As Exception
            ' On an error while reading rows, the rows read so far stay in ScanData but the row
            ' counts are not updated.
            MsgBox("There was an error reading the scan data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
        End Try
        sr.Close()
        Return blnReturn
    End Function
    ''' <summary>
    ''' Reads a scan log with a preamble: the column names are on the third line and their units on
    ''' the fourth, followed by two more lines that are skipped. The names are changed to the ones
    ''' the rest of the module looks for, the units decide whether MAP is converted and whether the
    ''' MAF column can be used, and the rows are stored from index 1. Names are compared with exact
    ''' case here.
    ''' </summary>
    Public Function ImportLS1MScanData(ByVal PathToTable As String) As Boolean
        Dim i As Integer
        Dim ictr As Integer
        Dim blnReturn As Boolean

        'initialize variables
        PublicVariables.ScanDataRowCount = 0
        PublicVariables.ScanDataColumnCount = 0
        PublicVariables.GridColumnCount = 0
        PublicVariables.ScanData.Initialize()

        'Import the LT1 scan (2)          
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim m As Integer = 0
        Dim fl() As String = New String(50) {}
        Dim sr As StreamReader
        Dim MapColumn As Integer = 0
        Dim convertInHg As Boolean = False
        Dim iCount As Integer
        Dim inHgValue As Single
        PublicVariables.MAFEnabled = False
        PublicVariables.VEEnabled = False
        fl = New String(50) {}
        PublicVariables.STFTOptionEnabled = False
        PublicVariables.FuelCellFilterEnabled = False

        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import Scan Data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

        Dim s As String = sr.ReadLine
        s = sr.ReadLine 'The LT1 scan has two lines before the pid names
        s = sr.ReadLine '

        fl = s.Split(",")
        iCount = fl.Length - 1

        For i = 0 To iCount

            ' The renames run in order on the same field, so an original MAF column becomes "MAF
            ' LB/MN" and is no longer counted as MAF, while the MAFF column becomes "MAF".
            If fl(i) = "LFT1" Then fl(i) = "LTFT"
            ' The MAP column's unit is checked and converted below.
            If fl(i) = "MAP" Then
                fl(i) = "MAP(kPa)"
                MapColumn = i
            End If
            If fl(i) = "FTC" Then fl(i) = "FT Cell"
            If fl(i) = "MAF" Then fl(i) = "MAF LB/MN"
            If fl(i) = "MAFF" Then fl(i) = "MAF"
            ' m keeps the index of the first MAF column; any later one is renamed MAF2 so it is
            ' not counted as well.
            If fl(i) = "MAF" Then
                If m = 0 Then
                    m = i
                Else
                    fl(i) = "MAF2"
                End If
            End If

            If fl(i) = "O2L" Then fl(i) = "O2"
            If fl(i) = "SFT1" Then fl(i) = "STFT"
            ' Each "----" placeholder lowers the last column index by one, so the loops below stop
            ' that many columns early.
            If fl(i) = "----" Then iCount = iCount - 1
        Next
        PublicVariables.ScanDataColumnCount = iCount
        PublicVariables.GridColumnCount = iCount

        For ictr = 0 To iCount
            If fl(ictr) = "" Then Exit For

            PublicVariables.ScanData(ictr, 0) = fl(ictr)

            ' j counts LTFT, RPM, MAP(kPa) and also STFT here, so VE needs 4 matches instead of
            ' the 3 in ImportScanData.
            If PublicVariables.ScanData(ictr, 0) = "LTFT" Then
                j += 1
                k += 1
            End If
            If PublicVariables.ScanData(ictr, 0) = "RPM" Then
                j += 1
            End If
            If PublicVariables.ScanData(ictr, 0) = "MAF" Then
                k += 1
            End If

            If PublicVariables.ScanData(ictr, 0) = "MAP(kPa)" Then
                j += 1
            End If

            If PublicVariables.ScanData(ictr, 0) = "FT Cell" Then
                PublicVariables.FuelCellFilterEnabled = True
            End If

            If PublicVariables.ScanData(ictr, 0) = "STFT" Then
                PublicVariables.STFTOptionEnabled = True
                j += 1
            End If
        Next
        If k = 2 Then PublicVariables.MAFEnabled = True
        If j = 4 Then PublicVariables.VEEnabled = True

        ' The line after the names holds each column's unit, read by the same column indices.
        s = sr.ReadLine
        fl = s.Split(",")
        ' MapColumn stays 0 when no MAP column was named, so the unit checked is then column 0's.
        If fl(MapColumn) = "inHg" Then
            convertInHg = True
        End If

        ' A MAF unit other than "Hz" turns the MAF correction off even when both needed columns
        ' exist, and the message shows the unit found.
        If Not fl(m) = "Hz" Then
            PublicVariables.MAFEnabled = False
            MsgBox("In order to process the MAF table changes, the" & vbCrLf & "MAF pid in your scan data MUST be in Hertz" & vbCrLf & vbCrLf & "The current MAF scale is " & fl(m).ToString)
        End If

        ' Two more lines after the units are discarded before the data.
        s = sr.ReadLine
        s = sr.ReadLine

        Try
            For j = 1 To 49999
                s = sr.ReadLine
                If s = "" Then Exit For
                fl = s.Split(",")
                iCount = fl.Length - 1
                For i = 0 To iCount
                    If fl(i) = "" Then Exit For
                    PublicVariables.ScanData(i, j) = fl(i)
                Next
                If convertInHg = True Then
                    inHgValue = Val(PublicVariables.ScanData(MapColumn, j))
                    If Not inHgValue = 0 Then
                        ' Converts inHg to kPa by dividing by 0.2953 and rounding to a whole
                        ' number through "###": 29.53 gives 100 and 14.5 gives 49. Zero readings
                        ' are left as they were.
                        PublicVariables.ScanData(MapColumn, j) = Format(inHgValue / 0.2953, "###")
                    End If
                End If
            Next
            blnReturn = True

            ' As in ImportScanData, the count is the index one past the last data row.
            PublicVariables.ScanDataRowCount = j
            PublicVariables.GridRowCount = j
        Catch ex As Exception
            MsgBox("There was an error reading the scan data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
        End Try
        sr.Close()
        Return blnReturn
    End Function
    ''' <summary>
    ''' Reads a scan log whose header uses long descriptive names, maps those names to the short
    ''' ones the rest of the module uses, converts an inHg MAP column to kPa when it is the only MAP
    ''' column, and stores the rows in ScanData from index 1. The mapped names are also written, one
    ''' per line, to tmp.txt in the program folder.
    ''' </summary>
    Public Function ImportAutotapScanData(ByVal PathToTable As String) As Boolean
        Dim i As Integer
        Dim tempstr As String
        Dim blnReturn As Boolean

        'initialize variables
        PublicVariables.ScanDataRowCount = 0
        PublicVariables.ScanDataColumnCount = 0
        PublicVariables.GridColumnCount = 0
        PublicVariables.ScanData.Initialize()

        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim mH2G As Single = 0
        Dim inHGPID As Integer = 0
        Dim KPAPID As Integer = 0
        Dim convertInHg As Boolean = False
        Dim fl() As String = New String(50) {}
        Dim sr As StreamReader
        Dim rLine As Integer = 1
        PublicVariables.MAFEnabled = False
        PublicVariables.VEEnabled = False
        fl = New String(50) {}
        PublicVariables.STFTOptionEnabled = False
        PublicVariables.FuelCellFilterEnabled = False
        Dim inHgValue As Single

        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import Scan Data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

        Dim s As String = sr.ReadLine


        fl = s.Split(",")
        ' Length - 2 leaves the last split field out: a header of ten names ending with a comma
        ' splits into 11 fields and gives a last index of 9.
        Dim iC As Integer = fl.Length - 2
        PublicVariables.ScanDataColumnCount = iC
        PublicVariables.GridColumnCount = iC

        For i = 0 To iC
            ' Every timestamp column gets a running number, "1- Time Stamp (seconds)", "2- Time
            ' Stamp (seconds)" and so on, so repeated timestamp columns keep different names.
            If fl(i) = "Time Stamp (seconds)" Then
                fl(i) = rLine.ToString & "- Time Stamp (seconds)"
                rLine = rLine + 1
            End If

            If fl(i) = "Throttle Position Angle(%)" Then
                fl(i) = "TP %"
            End If

            If fl(i) = "Long Term Fuel Trim Bank 1(%)" Then
                fl(i) = "LTFT"
            End If

            If fl(i) = "Engine Speed(RPM)" Then
                fl(i) = "RPM"
            End If

            If fl(i) = "Ignition Timing Advance(Deg)" Then
                fl(i) = "Spark"
            End If

            If fl(i) = "Knock Retard(Deg)" Then
                fl(i) = "KR"
            End If

            If fl(i) = "Engine Coolant Temperature(°F)" Then
                fl(i) = "ECT"
            End If

            If fl(i) = "Short Term Fuel Trim Bank 1(%)" Then
                fl(i) = "STFT"
            End If

            If fl(i) = "Air Fuel Ratio(:1)" Then
                fl(i) = "A/F"
            End If

            If fl(i) = "Fuel Trim Cell(!!)" Then
                fl(i) = "FT Cell"
            End If

            If fl(i) = "O2 Sensor - Bank 1 Sensor 1 (mV)()" Then
                fl(i) = "O2"
            End If
            If fl(i) = "O2 Sensor - Bank 1 Sensor 1 (mV)" Then
                fl(i) = "O2"
            End If

            ' KPAPID counts MAP columns in either unit; inHGPID remembers where the inHg one is.
            If fl(i) = "Manifold Absolute Pressure (MAP)(kPA)" Then
                fl(i) = "MAP(kPa)"
                KPAPID = KPAPID + 1
            End If

            If fl(i) = "Manifold Absolute Pressure (MAP)(in Hg)" Then
                fl(i) = "MAP(inHg)"
                inHGPID = i
                KPAPID = KPAPID + 1
            End If

            If fl(i) = "Mass Air Flow Raw Input Frequency(Hz)" Then
                fl(i) = "MAF"
            End If
        Next

        ' tmp.txt is written before the inHg rename below, so it shows MAP(inHg) for that column.
        Dim sw As StreamWriter = New StreamWriter(Application.StartupPath & "\tmp.txt")
        For i = 0 To iC
            sw.WriteLine(fl(i))
        Next
        sw.Close()

        ' Only when exactly one MAP column exists and it is the inHg one is it renamed MAP(kPa)
        ' and converted row by row. With both units present the inHg column keeps its own name. An
        ' index of 0 counts as no inHg column, so one in the first position is not converted.
        If KPAPID = 1 And Not inHGPID = 0 Then
            fl(inHGPID) = "MAP(kPa)"
            convertInHg = True
        End If

        For i = 0 To iC

            If fl(i) = "" Then Exit For

            PublicVariables.ScanData(i, 0) = fl(i)

            ' Same counting as ImportLS1MScanData, with STFT included, so VE needs 4 matches.
            If PublicVariables.ScanData(i, 0) = "LTFT" Then
                j += 1
                k += 1
            End If
            If PublicVariables.ScanData(i, 0) = "RPM" Then
                j += 1
            End If
            If PublicVariables.ScanData(i, 0) = "MAF" Then
                k += 1
            End If

            If PublicVariables.ScanData(i, 0) = "MAP(kPa)" Then
                j += 1
            End If

            If PublicVariables.ScanData(i, 0) = "FT Cell" Then
                PublicVariables.FuelCellFilterEnabled = True
            End If

            If PublicVariables.ScanData(i, 0) = "STFT" Then
                PublicVariables.STFTOptionEnabled = True
                j += 1
            End If

            If PublicVariables.ScanData(i, 0) = "TP %" Then
                PublicVariables.TPSFilterAvailable = True
            End If
        Next

        If k = 2 Then PublicVariables.MAFEnabled = True
        If j = 4 Then PublicVariables.VEEnabled = True

        Try
            For j = 1 To 49999
                s = sr.ReadLine
                If s = "" Then Exit For
                fl = s.Split(",")
                ' iC is reused for each row's field count; the column counts set from the header
                ' are not changed.
                iC = fl.Length - 1
                For i = 0 To iC
                    If fl(i) = "" Then Exit For
                    PublicVariables.ScanData(i, j) = fl(i)
                Next

                If convertInHg = True Then
                    inHgValue = Val(PublicVariables.ScanData(inHGPID, j))
                    If Not inHgValue = 0 Then
                        PublicVariables.ScanData(inHGPID, j) = Format(inHgValue / 0.2953, "###")
                    End If
                End If
            Next
            blnReturn = True

            PublicVariables.ScanDataRowCount = j
            PublicVariables.GridRowCount = j
        Catch ex As Exception
            MsgBox("There was an error reading the scan data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
        End Try
        sr.Close()
        Return blnReturn
    End Function
    ''' <summary>
    ''' Reads the CSV at NewDataPath into a fresh local array of 53 by 50001 strings, header in row
    ''' 0 and values from row 1, and returns that array; ScanData itself is not touched, only
    ''' ScanDataColumnCount and ScanDataRowCount change. ExportMgCylTable points NewDataPath at its
    ''' output, so this reads that export back. If the file cannot be opened the function returns
    ''' Nothing.
    ''' </summary>
    Public Function GetNewData() As Array
        Dim i As Integer
        Dim j As Integer
        Dim ictr As Integer
        Dim PD As String
        Dim blnReturn As Boolean
        Dim TempScan(52, 50000) As String
        Dim fl(50) As String

        Dim sr As StreamReader
        Try
            sr = New StreamReader(PublicVariables.NewDataPath)
        Catch ex As Exception
            MsgBox("Can not import Scan Data from:" & vbCrLf & PublicVariables.NewDataPath & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
            Exit Function
        End Try

        Dim s As String = sr.ReadLine()
        fl = s.Split(",")
        Dim iC As Integer = fl.Length - 1
        PublicVariables.ScanDataColumnCount = iC

        For i = 0 To iC
            ' An empty header field ends the header copy.
            If fl(i) = "" Then Exit For
            TempScan(i, 0) = fl(i)
        Next

        Try
            For j = 1 To 49999
                s = sr.ReadLine()
                If s = "" Then Exit For
                fl = s.Split(",")
                iC = fl.Length - 1
                For i = 0 To iC
                    If fl(i) = "" Then Exit For
                    TempScan(i, j) = fl(i)
                Next
            Next
            blnReturn = True

            ' As elsewhere, the row count is the index just past the last row read.
            PublicVariables.ScanDataRowCount = j
        Catch ex As Exception
            MsgBox("There was an error importing the MAF table from:" & vbCrLf & PublicVariables.NewDataPath & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
        End Try
        sr.Close()
        Return TempScan
    End Function
    ''' <summary>
    ''' Copies every scan row to SaveFileName with derived columns appended and mirrors the same
    ''' table into GridData for display. For each row it finds the MAF frequency in MAFTable to get
    ''' grams per second, turns that and RPM into mg per cylinder, picks the nearest mg/cyl and RPM
    ''' cells, and adds estimated VE and total fuel trim. When the needed columns exist and a binary
    ''' is loaded, PE mode also works out an estimated air/fuel ratio from the PE tables. The export
    ''' path is stored in NewDataPath for GetNewData.
    ''' </summary>
    Public Function ExportMgCylTable()
        Dim f1 As New FileInfo(PublicVariables.SaveFileName)
        Dim FileToCreate As String = PublicVariables.SaveFileName

        PublicVariables.NewDataPath = FileToCreate
        Dim fs As StreamWriter = Nothing
        Try
            fs = New StreamWriter(FileToCreate)
            ' 1000 marks an optional column that was not found; rpmPID, kghPID, frmPID and krPID
            ' default to column 0 instead.
            Dim iatPID As Integer = 1000
            Dim LTFT As Integer = 1000
            Dim STFT As Integer = 1000
            Dim AF As Integer = 1000
            Dim timePID As Integer = 1000
            Dim TPSs As Integer = 1000
            Dim ect As Integer = 1000
            Dim rpmPID As Integer = 0
            Dim kghPID As Integer = 0
            Dim frmPID As Integer = 0
            Dim krPID As Integer = 0
            Dim a As Integer
            Dim i As Integer
            Dim j As Integer
            Dim tableIndex As Integer
            Dim tempstr As String = Nothing
            Dim strVE As String
            Dim totalFT As String
            Dim peMode As Boolean = False
            Dim TPScalc As Boolean = False
            Dim mafValue As Single
            Dim tableHertz As Single
            Dim rpmValue As Single
            Dim gramsPerSecond As Single
            Dim mgcylg As Single
            Dim mgcyl As Single
            Dim mgcells As Integer
            Dim rpmcells As Integer
            Dim scanSeconds As Single
            Dim TPSstart As Single
            Dim PETLmetime As Single
            Dim peTPS As Single
            Dim basePEAF As Single
            Dim PEvsTP As Single
            Dim PEvsTi As Single
            Dim estAF As Single
            Dim estVE As Single

            'Are all the required PID's present??

            For a = 0 To PublicVariables.ScanDataColumnCount
                ' Each header is compared in upper case, and when a name repeats, the later column
                ' wins.
                If PublicVariables.ScanData(a, 0).ToUpper = "RPM" Then rpmPID = a
                If PublicVariables.ScanData(a, 0).ToUpper = "MAF" Then kghPID = a
                If PublicVariables.ScanData(a, 0).ToUpper = "SPARK" Then frmPID = a
                If PublicVariables.ScanData(a, 0).ToUpper = "KR" Then krPID = a
                If PublicVariables.ScanData(a, 0).ToUpper = "FRAME" Then frmPID = a
                If PublicVariables.ScanData(a, 0).ToUpper = "IAT" Then iatPID = a
                If PublicVariables.ScanData(a, 0).ToUpper = "LTFT" Then LTFT = a
                If PublicVariables.ScanData(a, 0).ToUpper = "STFT" Then STFT = a
                If PublicVariables.ScanData(a, 0).ToUpper = "A/F" Then AF = a
                If PublicVariables.ScanData(a, 0).ToUpper = "TP %" Then TPSs = a
                If PublicVariables.ScanData(a, 0).ToUpper = "ECT" Then ect = a
                ' Both timestamp forms are matched with exact case; which one is found decides how
                ' scanSeconds is parsed below.
                If PublicVariables.ScanData(a, 0) = "Time(hh:mm:ss:mmm)" Or PublicVariables.ScanData(a, 0) = "Milliseconds" Then timePID = a
            Next
            peMode = False
            ' PE mode needs A/F, ECT, TP % and a timestamp column, plus a loaded binary file for
            ' the PE tables.
            If AF < 1000 And ect < 1000 And TPSs < 1000 And timePID < 1000 Then
                If PublicVariables.BinaryFileLoaded = True Then
                    peMode = True
                End If
            End If
            tempstr = PublicVariables.ScanData(0, 0)
            PublicVariables.GridData(0, 0) = PublicVariables.ScanData(0, 0)
            For a = 1 To PublicVariables.ScanDataColumnCount

                tempstr = tempstr & "," & PublicVariables.ScanData(a, 0)
                PublicVariables.GridData(a, 0) = PublicVariables.ScanData(a, 0)
            Next
            If peMode = True Then
                fs.WriteLine(tempstr & ",Base PE A/F,PEvsTPS,Sec,PEvsTime,Est A/F,nothing")
                ' After the header loop a is ScanDataColumnCount + 1, the first column past the
                ' scan data: with last index 19 the derived headers start at column 20. In PE mode
                ' the CSV header lists the PE columns while GridData still names the mg/cyl
                ' columns and adds Calc A/F Ratio.
                PublicVariables.GridData(a, 0) = "Actual Mg/Cyl"
                PublicVariables.GridData(a + 1, 0) = "Mg/Cyl Cell"
                PublicVariables.GridData(a + 2, 0) = "RPM Cell"
                PublicVariables.GridData(a + 3, 0) = "VE %"
                PublicVariables.GridData(a + 4, 0) = "Total FT"
                PublicVariables.GridData(a + 5, 0) = "Calc A/F Ratio"
            Else
                fs.WriteLine(tempstr & ",Actual Mg/Cyl,Mg/Cyl Cell,RPM Cell,VE,Total FT")
                PublicVariables.GridData(a, 0) = "Actual Mg/Cyl"
                PublicVariables.GridData(a + 1, 0) = "Mg/Cyl Cell"
                PublicVariables.GridData(a + 2, 0) = "RPM Cell"
                PublicVariables.GridData(a + 3, 0) = "VE %"
                PublicVariables.GridData(a + 4, 0) = "Total FT"
            End If

            TPScalc = False

            'Loop through the scan data and calculate all cell values 
            For j = 1 To PublicVariables.ScanDataRowCount - 1
                If timePID < 1000 AndAlso Not PublicVariables.ScanData(timePID, j) = Nothing Then
                    If PublicVariables.ScanData(timePID, j).LastIndexOf(":") < 0 Then
                        ' A Milliseconds column holds a plain count, so 56789 gives 56.789.
                        scanSeconds = Val(PublicVariables.ScanData(timePID, j)) / 1000
                    Else
                        ' For "hh:mm:ss:mmm" the two characters before the last colon are the
                        ' seconds and the three after it the milliseconds: "12:03:45:678" gives 45
                        ' and then 45.678. Hours and minutes are dropped, so the value starts
                        ' again every minute.
                        scanSeconds = PublicVariables.ScanData(timePID, j).Substring(PublicVariables.ScanData(timePID, j).LastIndexOf(":") - 2, 2)
                        scanSeconds = Convert.ToSingle(scanSeconds.ToString & "." & PublicVariables.ScanData(timePID, j).Substring(PublicVariables.ScanData(timePID, j).LastIndexOf(":") + 1, 3).ToString)
                    End If
                End If

                tableIndex = 0
                'find base mg/cyl for this maf
                Do
                    mafValue = Val(PublicVariables.ScanData(kghPID, j))
                    tableHertz = Val(PublicVariables.MAFTable(0, tableIndex))
                    rpmValue = Val(PublicVariables.ScanData(rpmPID, j))
                    ' Only the first MAF row within 62.5 is used. If none matches, gramsPerSecond
                    ' and mgcyl keep the previous scan row's values.
                    If mafValue - tableHertz >= -62.5 And mafValue - tableHertz <= 62.5 Then
                        ' The helper receives the matched MAF row and how far the reading lies
                        ' from that row's frequency.
                        gramsPerSecond = Cell_Calculations.GetActualGramsPerSecond(tableIndex, mafValue - tableHertz)
                        ' The x1000 here and the /1000 before EstimatedVE cancel out, so
                        ' EstimatedVE receives gramsPerSecond at its original scale.
                        gramsPerSecond = gramsPerSecond * 1000

                        ' At 3000 rpm the divisor is 3000/60/2 x 6 = 150. gramsPerSecond 30 becomes
                        ' 30000, and 30000 / 150 gives an mgcyl of 200.
                        mgcylg = ((rpmValue / 60) / 2 * 6)
                        mgcyl = gramsPerSecond / mgcylg
                        Exit Do
                    End If
                    tableIndex = tableIndex + 1
                Loop Until tableIndex > 80

                ' The RPM cell is looked up for every row, whether or not a MAF row matched.
                rpmcells = Cell_Calculations.Get_VE_RPM_Cell(PublicVariables.ScanData(rpmPID, j), False)
                ' mg/cyl of 680 or more is pinned to the top cell. Below that, the first
                ' MgCylRange value within 20 is used, so 213 gives 200, and 220, exactly between
                ' 200 and 240, also gives 200 because 200 is tried first.
                If mgcyl < 680 Then
                    For tableIndex = 0 To PublicVariables.MgCylRange.Length - 1
                        If mgcyl - PublicVariables.MgCylRange(tableIndex) >= -20 And mgcyl - PublicVariables.MgCylRange(tableIndex) <= 20 Then
                            mgcells = PublicVariables.MgCylRange(tableIndex)
                            Exit For
                        End If
                    Next
                Else
                    mgcells = 680
                End If
                If peMode = True Then
                    ' The PE timer starts on the first row whose throttle reaches the enable
                    ' threshold for its RPM cell and runs while the throttle stays at or above it:
                    ' crossing at 45.0 s and a row at 46.5 s give 1.5 s. The estimated A/F is the
                    ' base value for the coolant temperature plus the throttle and time offsets; a
                    ' row below the threshold resets the timer and the estimate to 0.
                    peTPS = TableInformation.GetPEEnableTPS(rpmcells)
                    If Val(PublicVariables.ScanData(TPSs, j)) >= peTPS Then
                        If TPScalc = False Then TPSstart = scanSeconds
                        TPScalc = True
                        PETLmetime = scanSeconds - TPSstart
                        basePEAF = TableInformation.GetBasePEAF(Val(PublicVariables.ScanData(ect, j)))
                        estAF = basePEAF
                        PEvsTP = TableInformation.GetPEvsTPS(Val(PublicVariables.ScanData(TPSs, j)))
                        estAF = estAF + PEvsTP
                        PEvsTi = TableInformation.GetPEvsTime(rpmcells, PETLmetime)
                        estAF = estAF + PEvsTi
                    Else
                        estAF = 0
                        PETLmetime = 0
                        TPScalc = False
                    End If
                End If
                tempstr = PublicVariables.ScanData(0, j)
                PublicVariables.GridData(0, j) = PublicVariables.ScanData(0, j)
                For i = 1 To PublicVariables.ScanDataColumnCount
                    tempstr = tempstr & "," & PublicVariables.ScanData(i, j)
                    ' Column 0 is copied as text; the other scan columns go into GridData as
                    ' numbers through Val, so a non-numeric field becomes 0.
                    PublicVariables.GridData(i, j) = Val(PublicVariables.ScanData(i, j))
                Next
                ' The not-found marker 1000 fails this test, so a log without IAT gets "-" for VE.
                If iatPID < 100 Then
                    estVE = Cell_Calculations.EstimatedVE(Val(PublicVariables.ScanData(iatPID, j)), Val(PublicVariables.ScanData(rpmPID, j)), gramsPerSecond / 1000)
                    strVE = estVE.ToString
                Else
                    strVE = "-"
                End If
                ' Total trim is LTFT plus STFT: 3.5 and -1.2 give 2.3; if either column is missing
                ' the cell gets "-".
                If LTFT < 100 And STFT < 100 Then
                    Dim ftSum As Double = Val(PublicVariables.ScanData(LTFT, j)) + Val(PublicVariables.ScanData(STFT, j))
                    totalFT = ftSum.ToString
                Else
                    totalFT = "-"
                End If
                If peMode = True Then
                    tempstr = tempstr & "," & basePEAF.ToString & "," & PEvsTP.ToString & "," & PETLmetime & "," & _
                        PEvsTi.ToString & "," & estAF.ToString & ",0"
                Else
                    tempstr = tempstr & "," & mgcyl.ToString & "," & mgcells.ToString & "," & rpmcells.ToString & "," & strVE & "," & totalFT
                End If
                ' i is now ScanDataColumnCount + 1, the same column the derived headers started
                ' at, so each value lines up with its header.
                PublicVariables.GridData(i, j) = mgcyl.ToString
                PublicVariables.GridData(i + 1, j) = mgcells
                PublicVariables.GridData(i + 2, j) = rpmcells
                PublicVariables.GridData(i + 3, j) = strVE
                PublicVariables.GridData(i + 4, j) = totalFT

                If peMode = True Then
                    ' Only in PE mode does the grid get the estimated A/F, in the sixth derived
                    ' column after Total FT.
                    PublicVariables.GridData(i + 5, j) = estAF
                End If

                fs.WriteLine(tempstr)

            Next
            If peMode = True Then
                ' GridColumnCount is the last column index. With 20 scan columns (last index 19),
                ' adding 5 gives 24, which is i + 4 with i = 20.
                PublicVariables.GridColumnCount = PublicVariables.ScanDataColumnCount + 6
            Else
                PublicVariables.GridColumnCount = PublicVariables.ScanDataColumnCount + 5
            End If
            fs.Close()
        Catch ex As Exception
            ' On error the file is closed and a message shown; GridData keeps whatever rows were
            ' filled, and GridColumnCount is not updated.
            If fs IsNot Nothing Then fs.Close()
            MessageBox.Show("Could not export the mg/cyl changes." & vbCrLf & vbCrLf & _
                ex.Message, "Error Exporting", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Loads any CSV into GridData for display only, leaving ScanData alone. All header fields are
    ''' kept, empty data fields become "-", and GridRowCount is set one past the last row. Returns
    ''' False when the file cannot be opened or has no lines.
    ''' </summary>
    Public Function ReadNewScanFile(ByVal PathToTable As String) As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim blnReturn As Boolean = False

        PublicVariables.GridColumnCount = 0
        PublicVariables.GridData.Initialize()
        Dim fl(50) As String

        Dim sr As StreamReader
        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import Scan Data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

        Dim s As String = sr.ReadLine()
        ' ReadLine returns Nothing only for a file with no lines; an empty first line still passes
        ' and gives one blank header.
        If s Is Nothing Then
            MsgBox("The file you are trying to open is not a valid .csv file" & vbCrLf & PathToTable)
            sr.Close()
            Return False
        End If

        fl = s.Split(",")
        Dim iC As Integer = fl.Length - 1
        PublicVariables.GridColumnCount = iC

        For i = 0 To iC
            PublicVariables.GridData(i, 0) = fl(i)
        Next

        Try
            For j = 1 To 49999
                s = sr.ReadLine()
                ' A blank line or the end of the file ends the rows.
                If s = "" Then Exit For
                fl = s.Split(",")
                iC = fl.Length - 1
                For i = 0 To iC
                    If fl(i) = "" Then
                        PublicVariables.GridData(i, j) = "-"
                    Else
                        PublicVariables.GridData(i, j) = fl(i)
                    End If
                Next
            Next
            blnReturn = True

            PublicVariables.GridRowCount = j
        Catch ex As Exception
            MsgBox("There was an error reading the scan data from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
        End Try
        sr.Close()
        Return blnReturn
    End Function
    ''' <summary>
    ''' Reads a saved VE table into VETable, or into VECompareTable when compareve is True. After
    ''' the header, each row's label is in field 0 and its 17 RPM values are in fields 1..17, stored
    ''' at columns 0..16. The row limit comes from the VE_Start_Value setting, and a row labelled
    ''' "kPa 140" ends the import once it is stored.
    ''' </summary>
    Public Function ImportVETable(ByVal PathToTable As String, Optional ByVal compareve As Boolean = False) As Boolean
        Dim i As Integer
        Dim strINIPath As String
        Dim j As Integer
        Dim stop_import As Boolean = False
        Dim last_line As Integer
        Dim sr As StreamReader
        Dim fl As Array

        Dim blnReturn As Boolean
        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import VE table from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            Return False
        End Try

        Dim s As String = sr.ReadLine
        strINIPath = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "VE_Start_Value", "20")
        ' With the default start of 20 the limit is 13, at most 14 rows; otherwise 15, at most 16
        ' rows. The "kPa 140" row stops it first: in a table starting at 20 kPa it is row 12, and
        ' in one starting at 0 kPa it is row 14.
        If strINIPath = "20" Then
            last_line = 13
        Else
            last_line = 15
        End If

        Try
            ' A file with fewer rows makes ReadLine return Nothing and Split throw, which is
            ' reported through the Catch.
            For j = 0 To last_line
                s = sr.ReadLine
                fl = s.Split(",")
                ' The flag is set before the row is stored and the loop exits only after storing
                ' it, so the 140 kPa row is kept.
                If fl(0) = "kPa 140" Then stop_import = True
                If compareve = True Then
                    For i = 0 To 16
                        If i < 17 Then PublicVariables.VECompareTable(j, i) = fl(i + 1)
                    Next
                Else
                    For i = 0 To 16
                        If i < 17 Then PublicVariables.VETable(j, i) = fl(i + 1)
                    Next
                End If
                If stop_import = True Then Exit For
            Next
            blnReturn = True
        Catch ex As Exception
            MsgBox("There was an error importing the VE table from:" & vbCrLf & PathToTable & _
                    vbCrLf & vbCrLf & ex.Message)
            blnReturn = False
        End Try
        sr.Close()
        Return blnReturn
    End Function
    ''' <summary>
    ''' Builds a corrected MAF table from the scan data and MAFTable. Each scan row that passes the
    ''' enabled filters adds its fuel trim to the first MAF row within 62.5 Hz of its frequency;
    ''' each cell's average trim then moves its value by that percentage, scaled by the modifier.
    ''' The new table goes to SaveFileAs as "Hertz freq,value" lines, a report goes to a .txt beside
    ''' it, and with a binary loaded the values are written into BinaryFile. The same pass gathers
    ''' throttle statistics near atmospheric MAP for the report's PE section.
    ''' </summary>
    Public Function ExportMAFChanges(ByVal SaveFileAs As String) As Boolean
        Dim i As Integer
        Dim a As Integer
        Dim b As Integer
        Dim y As Integer
        Dim z As Integer
        Dim ictr As Integer
        Dim blnReturn As Boolean
        Dim tempstr As String
        Dim tempstr1 As String
        Dim strDataAverage As String
        Dim mafValue As Single
        Dim tableHertz As Single
        Dim ltftValue As Single
        Dim NewVal As Single
        Dim CellAdjust As Single
        Dim Avg_FT As Single
        Dim FTSum As Single
        Dim HitSum As Single
        Dim LastFTAverage As Single
        Dim LastFTCell As Integer
        Dim CellVariance As Single
        Dim BlendValue As Single
        Dim rpmCell As Long
        Dim mafcell As Integer
        Dim oldValueWidth As Integer
        Dim adjustmentWidth As Integer
        Dim averageWidth As Integer
        Dim FTave As Single
        Dim strFTave As String
        Dim strfuelCells As String
        ' myArray rows for each MAF cell 0..80: 0 trim sum, 1 matched frequency, 2 hit count (set
        ' to -1 for a filled-in cell), 3 hit flag, 4 adjustment, 5 new value, 6 average trim, 7
        ' percent variance from the cell before, 8 blend of the two neighbours.
        Dim myArray(10, 80) As Single
        ' PEArray rows for each RPM cell: 0 throttle sum, 1 RPM sum, 2 MAF sum, 3 row count, 4
        ' highest throttle, 5 lowest throttle.
        Dim PEArray(6, 16) As Single
        Dim MAF_Location As Long
        Dim thirdGearOnly As Boolean
        Dim inThirdGear As Boolean
        Dim SkipCell As Boolean
        Dim ProblemFound As Boolean
        Dim icount2 As Integer
        Dim sw As StreamWriter
        Dim sw2 As StreamWriter
        Dim sw3 As StreamWriter
        Dim sw4 As StreamWriter
        Dim ltft As Integer = 0
        Dim maf As Integer = 0
        Dim FTC As Integer = 0
        Dim STFT As Integer = 0
        ' 100 marks RPM, GEAR, MAP and TP % as not found; the other columns default to 0.
        Dim RPM As Integer = 100
        Dim GEAR As Integer = 100
        Dim mapkPa As Integer = 100
        Dim TPS As Integer = 100
        Dim boost As Boolean = False
        Dim TPSFound As Boolean = False
        Dim AFR As Integer = 0
        ' The report path replaces the last three characters of the table name with txt: "new.csv"
        ' gives "new.txt".
        Dim reportPath As String = SaveFileAs.Substring(0, (SaveFileAs.Length - 3)) & "txt"

        For i = 0 To PublicVariables.ScanDataColumnCount
            If PublicVariables.ScanData(i, 0).ToUpper = "LTFT" Then ltft = i
            If PublicVariables.ScanData(i, 0).ToUpper = "MAF" Then maf = i
            If PublicVariables.ScanData(i, 0).ToUpper = "FT CELL" Then FTC = i
            If PublicVariables.ScanData(i, 0).ToUpper = "STFT" Then STFT = i
            If PublicVariables.ScanData(i, 0).ToUpper = "RPM" Then RPM = i
            If PublicVariables.ScanData(i, 0).ToUpper = "GEAR" Then GEAR = i
            If PublicVariables.ScanData(i, 0).ToUpper = "MAP(KPA)" Then
                mapkPa = i
                boost = True
            End If
            If PublicVariables.ScanData(i, 0).ToUpper = "TP %" Then
                TPS = i
                TPSFound = True
            End If
            ' A/F is matched with exact case here, unlike the other names.
            If PublicVariables.ScanData(i, 0) = "A/F" Then AFR = i
        Next

        Try
            sw = New StreamWriter(SaveFileAs)
            sw2 = New StreamWriter(reportPath)
        Catch ex As Exception
            MsgBox("Error opening files..." & vbCrLf & vbCrLf & ex.Message)
            ' Exit Function returns the default False.
            Exit Function
        End Try

        If GEAR < 100 Then
            ' The third-gear-only option is read from the INI, default True, only when the log has
            ' a GEAR column.
            thirdGearOnly = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "Use3rdonly", True)
        Else
            thirdGearOnly = False
        End If

        ' Read in the data
        '
        For a = 1 To PublicVariables.ScanDataRowCount - 1
            ' Avg_FT is only assigned when STFT is active, so otherwise it stays 0 and adds
            ' nothing to the trim below.
            If PublicVariables.STFTOptionActive Then Avg_FT = Val(PublicVariables.ScanData(STFT, a))
            mafValue = Val(PublicVariables.ScanData(maf, a))
            ltftValue = Val(PublicVariables.ScanData(ltft, a))

            '
            'Check the FT Cell filter
            '
            If PublicVariables.FuelCellFilterActive = True Then
                ' The FT Cell text is turned into an index into FTCellRange, and a False entry
                ' drops the row. The values must lie within FTCellRange's bounds, which
                ' ModifyScanFuelCell brings to 0..4.
                If PublicVariables.FTCellRange(CInt(Val(PublicVariables.ScanData(FTC, a)))) = False Then
                    GoTo skiphit
                End If
            End If
            '
            'Check the MafVoltage or Freq filter
            '
            If PublicVariables.MafFreqOptionActive = True Then
                ' Rows whose MAF frequency is outside the inclusive range are dropped.
                If mafValue < PublicVariables.LowFreqRange Or mafValue > PublicVariables.HighFreqRange Then
                    GoTo skiphit
                End If
            End If
            '
            'Check the TPS Filter
            '
            If PublicVariables.TPSFilterEnabled = True Then
                ' The TP % text is compared with the numeric limits through late binding.
                If PublicVariables.ScanData(TPS, a) < PublicVariables.TPSLowRange Or _
                    PublicVariables.ScanData(TPS, a) > PublicVariables.TPSHighRange Then
                    GoTo skiphit
                End If
            End If
            '
            'Check the Advanced Fuel Cell filtering
            '
            If PublicVariables.AdvFuelCellActive = True Then
                ' Rows in the chosen fuel cell are kept only when the throttle is inside the
                ' advanced range; rows in other cells pass untouched.
                If (Val(PublicVariables.ScanData(FTC, a)) = PublicVariables.AdvFuelCell) _
                    AndAlso (PublicVariables.ScanData(TPS, a) < PublicVariables.AdvTPSLowRange _
                    Or PublicVariables.ScanData(TPS, a) > PublicVariables.AdvTPSHighRange) Then
                    GoTo skiphit
                End If
            End If

            ' Check 3rd gear
            If thirdGearOnly = True Then
                ' A row counts as third gear only when its GEAR value equals 3; with the option
                ' off every row counts. This only limits the PE statistics below, not the MAF
                ' hits.
                If PublicVariables.ScanData(GEAR, a) = 3 Then
                    inThirdGear = True
                Else
                    inThirdGear = False
                End If
            Else
                inThirdGear = True
            End If

            ' Find hits on the PE_Enable_TPS table for PE data
            If TPSFound And boost Then
                ' Only rows with MAP strictly between 97 and 102 kPa and RPM above 600 are used.
                If PublicVariables.ScanData(mapkPa, a) > 97 And PublicVariables.ScanData(mapkPa, a) < 102 And PublicVariables.ScanData(RPM, a) > 600 And inThirdGear Then
                    rpmCell = Cell_Calculations.GetRPMCell(PublicVariables.ScanData(RPM, a), True)
                    ' Sums and count take only rows whose throttle is at least the previous row's.
                    ' For the first data row the previous row is the header, whose Val is 0, so it
                    ' always qualifies.
                    If Val(PublicVariables.ScanData(TPS, a - 1)) <= Val(PublicVariables.ScanData(TPS, a)) Then
                        PEArray(0, rpmCell) = PEArray(0, rpmCell) + CDbl(PublicVariables.ScanData(TPS, a))
                        PEArray(1, rpmCell) = PEArray(1, rpmCell) + CDbl(PublicVariables.ScanData(RPM, a))
                        PEArray(2, rpmCell) = PEArray(2, rpmCell) + mafValue
                        PEArray(3, rpmCell) = PEArray(3, rpmCell) + 1
                    End If
                    ' High and low throttle take every matching row. The low slot starts at 0, so
                    ' it is first set to 100 and then lowered: rows at 35 and 40 leave low 35 and
                    ' high 40.
                    If PEArray(4, rpmCell) < PublicVariables.ScanData(TPS, a) Then PEArray(4, rpmCell) = PublicVariables.ScanData(TPS, a)
                    If PEArray(5, rpmCell) = 0 Then PEArray(5, rpmCell) = 100
                    If PEArray(5, rpmCell) > PublicVariables.ScanData(TPS, a) Then PEArray(5, rpmCell) = PublicVariables.ScanData(TPS, a)
                End If
            End If

            ' Check the A/F Filter
            '
            If PublicVariables.AirFuelFilterActive = True Then
                If Not PublicVariables.ScanData(AFR, a) Is Nothing Then
                    If Val(PublicVariables.ScanData(AFR, a).ToString) < PublicVariables.AirFuelFilterLow _
                        Or Val(PublicVariables.ScanData(AFR, a).ToString) > PublicVariables.AirFuelFilterHigh Then
                        GoTo skiphit
                    End If
                End If
            End If

            ' Only the first MAF row within 62.5 Hz takes the hit, and the loop then exits.
            For b = 0 To 80
                mafValue = Val(PublicVariables.ScanData(maf, a))
                tableHertz = Val(PublicVariables.MAFTable(0, b))
                If mafValue - tableHertz >= -62.5 And mafValue - tableHertz <= 62.5 Then
                    mafcell = PublicVariables.MAFTable(0, b)
                    If PublicVariables.UseCloseCellChecking = True Then
                        ' With close cell checking, a reading within 62.5 Hz but farther than
                        ' 15.625 Hz, a quarter of 62.5, from that row is dropped rather than tried
                        ' against the next row: 1520 against a 1500 row is dropped.
                        If mafValue - tableHertz >= -15.625 And mafValue - tableHertz <= 15.625 Then
                        Else
                            Exit For
                        End If
                    End If

                    myArray(1, b) = mafcell
                    myArray(2, b) = myArray(2, b) + 1
                    If PublicVariables.STFTOptionEnabled Then
                        ' With STFT the hit adds LTFT plus STFT: LTFT 4 and STFT 2 add 6.
                        myArray(0, b) = myArray(0, b) + (ltftValue + Avg_FT)
                    Else
                        myArray(0, b) = myArray(0, b) + ltftValue
                    End If
                    myArray(3, b) = 1
                    Exit For
                End If
            Next
' The filters jump here, straight to the next scan row.
skiphit:
        Next

        ' The first diagnostic dump shows the sums and hit counts before any adjustment, so rows 4
        ' to 8 are still 0.
        If PublicVariables.DiagProg = True Then
            sw3 = New StreamWriter(Application.StartupPath & "\dadiag.csv")
            sw3.WriteLine("FT,MAF Cell,Hit Counter,Blend Hit Counter,Adjustment,New Maf,Ave FT,Variance Average,Estimated Change")
            sw3.WriteLine(",,,,,,,,")
            sw3.WriteLine("Before,Adjustments,and,after,filters,,,")
            sw3.WriteLine(",,,,,,,,")
            For z = 0 To 80
                sw3.Write(myArray(0, z).ToString & ",")
                sw3.Write(myArray(1, z).ToString & ",")
                sw3.Write(myArray(2, z).ToString & ",")
                sw3.Write(myArray(3, z).ToString & ",")
                sw3.Write(myArray(4, z).ToString & ",")
                sw3.Write(myArray(5, z).ToString & ",")
                sw3.Write(myArray(6, z).ToString & ",")
                sw3.Write(myArray(7, z).ToString & ",")
                sw3.Write(myArray(8, z).ToString)
                sw3.WriteLine()
            Next
            sw3.Close()
        End If

        ' Write top section of the MAF table
        sw.WriteLine(",Grams Per Second")
        sw2.WriteLine("This file was generated on " & Date.Today & " at " & Now.ToShortTimeString & vbCrLf)
        sw2.WriteLine("It is a good idea to turn off 'Word Wrap' to view this file if your screen resolution ")
        sw2.WriteLine("is less than 1024 X 768 and your using notepad.  Also, a fixed width font such as")
        sw2.WriteLine("Courier New will make it a lot easier to read the table at the bottom of this report " & vbCrLf)
        sw2.WriteLine("**The changes created by this program are only suggestions based upon the imported scan.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======            File information             =====  ")
        sw2.WriteLine("  ")
        ' One import reports gScanDataPath; several list every stored path from 1 to
        ' ImportScanCount.
        If PublicVariables.ImportScanCount < 2 Then
            sw2.WriteLine("The path to the scan file that was imported was: " & vbCrLf & _
            "     " & PublicVariables.gScanDataPath & vbCrLf)
        Else
            sw2.WriteLine("The paths to the " & PublicVariables.ImportScanCount.ToString & " scan files that were imported was:")
            For y = 1 To PublicVariables.ImportScanCount
                sw2.WriteLine("     " & PublicVariables.ImportedScanPaths(y))
            Next
            sw2.WriteLine("     ")
        End If

        If PublicVariables.BinaryFileLoaded Then
            sw2.WriteLine("The MAF table was extracted from the binary file located at: " & vbCrLf & _
                "     " & PublicVariables.BinaryFilePath & vbCrLf)
        Else
            sw2.WriteLine("The path to the MAF table that was imported was: " & vbCrLf & _
                "     " & PublicVariables.gMafTablePath & vbCrLf)
        End If
        sw2.WriteLine("The suggested MAF table has been generated and was saved to:")
        sw2.WriteLine("     " & SaveFileAs & vbCrLf)
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======             Applied Filters             =====  ")
        sw2.WriteLine("  ")
        If PublicVariables.FuelCellFilterActive = True Then
            sw2.WriteLine("Fuel Trim Cell filtering was enabled." & vbCrLf & _
                "The following cells were used in the calculations:")
            strfuelCells = ""
            ' Only cells 0..4 are listed, the range ModifyScanFuelCell produces.
            For y = 0 To 4
                If PublicVariables.FTCellRange(y) = True Then
                    strfuelCells = strfuelCells & "Fuel Trim Cell " & y.ToString & "     "
                End If
            Next
            sw2.WriteLine(strfuelCells)
        Else
            sw2.WriteLine("No fuel cell filters were used, all fuel cells (0-5) were used " & _
                "in the calculations")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.STFTOptionActive = True Then
            sw2.WriteLine("The Long Term Fuel Trim (LTFT) and the Short Term Fuel Trim (STFT) " & _
                "were used to calculate fuel trim")
        Else
            sw2.WriteLine("Only the Long Term Fuel Trim (LTFT) was used to calculate fuel trim")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.MafFreqOptionActive = True Then
            sw2.WriteLine("The MAF Range used was from " & _
                PublicVariables.LowFreqRange & " to " & _
                PublicVariables.HighFreqRange.ToString & " Hertz")
        Else
            sw2.WriteLine("No MAF frequency filtering was used, all MAF ranges were included")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.TPSFilterEnabled = True Then
            sw2.WriteLine("The TPS Range used was from " & _
            PublicVariables.TPSLowRange.ToString & "% to " & _
            PublicVariables.TPSHighRange.ToString & " %")
        Else
            sw2.WriteLine("No TPS filtering was used")
        End If

        If PublicVariables.UseCloseCellChecking Then
            sw2.WriteLine("  ")
            sw2.WriteLine("Close Cell Filtering was enabled - only the data within 25% of table cells was used")
        End If

        If PublicVariables.AirFuelFilterActive = True Then
            sw2.WriteLine("  ")
            sw2.WriteLine("Air/Fuel ratio filtering was used.  The A/F ratio must have been between")
            sw2.WriteLine("     " & PublicVariables.AirFuelFilterLow & ":1 and " & _
                          PublicVariables.AirFuelFilterHigh & ":1 for the data " & _
                          "to have been used in these calculations")
        End If

        If PublicVariables.AdvFuelCellActive = True Then
            sw2.WriteLine("  ")
            sw2.WriteLine("* Advanced Fuel Cell Filtering was used")
            sw2.WriteLine("     The scan data in Fuel Cell " & PublicVariables.AdvFuelCell.ToString & _
               " was filtered by TP ranges between " & _
               PublicVariables.AdvTPSLowRange.ToString & "% to " & _
               PublicVariables.AdvTPSHighRange.ToString & "%")
            sw2.WriteLine("     Only these rows were included in the calculations for this fuel cell.")
        End If

        sw2.WriteLine("  ")
        sw2.WriteLine("The Fuel Trim Modifier was set to " & PublicVariables.ModificationModifier.ToString & "%")
        If PublicVariables.VariableTrimAdjustments = True Then
            sw2.WriteLine("     Variable Fuel Trim Adjustments " & _
                "were made based on LTFT for each MAF cell")
        End If

        sw2.WriteLine("  ")
        sw2.WriteLine("The Hit Counter was set to " & PublicVariables.HitCountOption.ToString & _
            ".  This means the fuel trims must" & vbCrLf & "     not have been 0 for at least " & _
            PublicVariables.HitCountOption.ToString & " frames within the specified range." & vbCrLf & _
            "     For example, this keeps blips of +10 fuel trims from skewing the calculations.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")

        ' The PE section needs the option plus TP % and RPM columns, which are 100 when absent.
        If PublicVariables.UsePESection And Not TPS = 100 And Not RPM = 100 Then
            sw2.WriteLine("      ======     Boost, TP %, and PE Information     =====  ")
            sw2.WriteLine("  ")
            rpmCell = 0
            icount2 = 0
            For y = 0 To 16
                ' A cell is listed only with at least 3 rows, and its averages are sums over the
                ' row count, so a throttle sum of 120 over 3 rows gives 40. rpmCell is reused as
                ' the label, 0, 400, 800 and so on.
                If PEArray(3, y) > 2 Then
                    icount2 = icount2 + 1
                    sw2.WriteLine("RPM Cell: " & rpmCell.ToString & "   Average TPS: " & _
                    Format(PEArray(0, y) / PEArray(3, y), "##.####") & "   High TPS: " & _
                    Format(PEArray(4, y), "##.####") & "   Low TPS: " & _
                    Format(PEArray(5, y), "##.####"))
                    sw2.WriteLine("  Average MAF: " & (PEArray(2, y) / PEArray(3, y)).ToString & _
                    "  Average RPM: " & (PEArray(1, y) / PEArray(3, y)).ToString)
                    sw2.WriteLine("  ")
                End If
                rpmCell = rpmCell + 400
            Next
            sw2.WriteLine("  ")
            If icount2 > 0 Then
                sw2.WriteLine("This is the AVERAGE TP % when the engine started making boost for each RPM cell")
                sw2.WriteLine("in the PE_Enable_TPS table.")
                sw2.WriteLine(" ")
                sw2.WriteLine("This was figured by averaging the TP% in each row where the MAP kPa was ")
                If thirdGearOnly = True Then
                    sw2.WriteLine("between 97 & 102, the TP% was the same or higher than the previous ")
                    sw2.WriteLine("scanned row, and the transmission was in 3rd gear.")
                Else
                    sw2.WriteLine("between 97 & 102 and the TP% was the same or higher than the previous ")
                    sw2.WriteLine("scanned row.")
                End If
                sw2.WriteLine(" ")
                sw2.WriteLine("Also, there must have been at least 3 rows in each RPM cell before ")
                sw2.WriteLine("calculations would have been performed.")
                sw2.WriteLine(" ")
                sw2.WriteLine("These values are averages, check your scan data before making changes " & _
                           "to PE_Enable_TPS.")
            Else
                sw2.WriteLine("There was not enough scan information to compile any PE information.")
            End If
            sw2.WriteLine("  ")
            sw2.WriteLine("  ")
        End If

        sw2.WriteLine("      ======         Change Table Description        =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The following table explains the suggested changes.  It contains:")
        sw2.WriteLine("  MAF cell - This corresponds to the cell in the MAF table")
        sw2.WriteLine("  Old MAF Value - the value from the imported MAF table")
        sw2.WriteLine("  Average FT - This is the average Fuel Trim calculated from the imported scan file")
        sw2.WriteLine("  Adjustment Amount - the adjustment amount to be applied to the current MAF")
        sw2.WriteLine("  Suggested Change - This is the calculated changes to be applied to the old MAF table")
        sw2.WriteLine("  Hits - This is the number of times a non-zero fuel trim was logged in this cell")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======     How adjustments were calculated     =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The Adjustment Amount is calculated by figuring the average Fuel Trim for")
        sw2.WriteLine("each cell in the MAF table, then applying it as a % to the MAF table value." & vbCrLf)
        sw2.WriteLine("Any blank spaces indicate no change was to be applied  Either the fuel trim")
        sw2.WriteLine("average was 0, a filter was applied, or the MAF cell affected was not in the scan")

        ' Calculate the adjustments for each MAF cell
        '
        SkipCell = False
        ' LastFTCell is the highest MAF row whose trim sum is not 0; it bounds the carried-on
        ' correction below.
        For y = 0 To 80
            If myArray(0, y) <> 0 Then LastFTCell = y
        Next
        For y = 0 To 80
            If myArray(2, y) <> 0 Then
                FTSum = myArray(0, y)
                HitSum = myArray(2, y)
                ' The average trim is the sum over the hits: 30 over 6 hits gives 5%.
                ' LastFTAverage ends as the average of the highest cell that had hits.
                myArray(6, y) = FTSum / HitSum
                LastFTAverage = myArray(6, y)
                SkipCell = False
                If PublicVariables.VarienceEnabled Then
                    ' With the variance option, an average strictly between the low and high
                    ' limits leaves the cell unchanged.
                    If myArray(6, y) < PublicVariables.VarienceHigh And myArray(6, y) > PublicVariables.VarienceLow Then SkipCell = True
                End If
                If PublicVariables.VariableTrimAdjustments Then
                    ' Variable trims set the modifier per cell to the absolute value of the
                    ' average times VTA_Value: -3.4 times 5 gives 17%. The global
                    ' ModificationModifier keeps the last such cell's value after this method.
                    PublicVariables.ModificationModifier = CInt(myArray(6, y) * VTA_Value)
                    If PublicVariables.ModificationModifier < 0 Then PublicVariables.ModificationModifier = PublicVariables.ModificationModifier * -1
                End If
                If PublicVariables.ModificationModifier > 0 Then
                    ' The adjustment is the average as a percentage of the old value, scaled by
                    ' the modifier: average 5, value 20 and modifier 50 give 5/100 × 20 = 1, then
                    ' × 0.5 = 0.5, so the new value is 20.5. A modifier of 0 gives no change.
                    CellAdjust = myArray(6, y) / 100 * CDbl(PublicVariables.MAFTable(1, y))
                    CellAdjust = CellAdjust * (PublicVariables.ModificationModifier / 100)
                Else
                    CellAdjust = 0
                End If
                myArray(4, y) = CellAdjust
                If SkipCell Then
                    myArray(5, y) = CSng(PublicVariables.MAFTable(1, y))
                    myArray(4, y) = 0
                Else
                    myArray(5, y) = CDbl(PublicVariables.MAFTable(1, y)) + CellAdjust
                End If
            Else
                ' With continued correction, a cell without hits above the last trimmed cell
                ' reuses LastFTAverage and is marked with -1 hits; neither the variance skip nor
                ' the modifier check applies here.
                If PublicVariables.ContinueCorrection And y > LastFTCell Then
                    myArray(6, y) = LastFTAverage
                    CellAdjust = myArray(6, y) / 100 * CDbl(PublicVariables.MAFTable(1, y))
                    CellAdjust = CellAdjust * (PublicVariables.ModificationModifier / 100)
                    myArray(4, y) = CellAdjust
                    myArray(5, y) = CDbl(PublicVariables.MAFTable(1, y)) + CellAdjust
                    myArray(2, y) = -1
                Else
                    ' Any other cell without hits keeps its old value.
                    myArray(5, y) = CSng(PublicVariables.MAFTable(1, y))
                End If
            End If
        Next

        ' Calculate the variance and the blended values
        '
        myArray(8, 0) = myArray(5, 0)
        ' The end cells have only one neighbour, so their blended value is their own new value.
        myArray(8, 80) = myArray(5, 80)
        For y = 1 To 79
            If y > 0 Then
                ' Variance is the percent change from the cell before, using new values: 10 then
                ' 11.5 gives 15.
                CellVariance = (myArray(5, y) - myArray(5, y - 1)) / myArray(5, y - 1)
                If CellVariance <> 0 Then
                    myArray(7, y) = CSng(Format(CellVariance * 100, "###.#####"))
                Else
                    myArray(7, y) = 0
                End If
            End If
            ' The blend is the midpoint of the two neighbours and ignores the cell itself:
            ' neighbours 10 and 12 give (12 - 10) / 2 + 10 = 11.
            BlendValue = (myArray(5, y + 1) - myArray(5, y - 1)) / 2 + myArray(5, y - 1)
            myArray(8, y) = CSng(Format(BlendValue, "###.#####"))
        Next

        ProblemFound = False
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======    Possible problems in the MAF table   =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("These are areas where the difference between 2 cells is greater than 15% or less than 2%")
        sw2.WriteLine("The only cells that were checked were cells that matched the imported scan data.")
        sw2.WriteLine("Because of the variations in MAF frequencies through out the table, this is something")
        sw2.WriteLine("that should be manually adjusted if needed.  The suspect MAF cell is shown in ( )")
        If PublicVariables.BlendAdjustment Then
            sw2.WriteLine(" ")
            sw2.WriteLine("You are estimating missing MAF cells, the variance may have been calculated using")
            sw2.WriteLine("the original MAF values.  If you don't see a problem in the indicated cells, check")
            sw2.WriteLine("the original values to see if the variance was calculated from there.  If so, no")
            sw2.WriteLine("problem is present - the variance was in the original MAF table.")
        End If
        sw2.WriteLine(" ")
        sw2.WriteLine("Note:  This does not indicate a problem.  These are simply areas that may need to be")
        sw2.WriteLine("       looked at a little closer.")
        sw2.WriteLine("  ")
        For y = 1 To 80
            ' A cell is listed when its variance is above 15 or below 2, negatives included, and
            ' it has more than one hit, which leaves out the -1 carried-on cells. The parentheses
            ' mark the current cell for a positive variance and the cell before it otherwise.
            If myArray(7, y) > 15 Or myArray(7, y) < 2 Then
                If myArray(2, y) > 1 Then
                    If myArray(7, y) > 0 Then
                        sw2.WriteLine("Varience between MAF cell " & PublicVariables.MAFTable(0, y - 1) & " and (" & _
                            PublicVariables.MAFTable(0, y) & ") is " & myArray(7, y) & "%")
                    Else
                        sw2.WriteLine("Varience between MAF cell (" & PublicVariables.MAFTable(0, y - 1) & ") and " & _
                            PublicVariables.MAFTable(0, y) & " is " & myArray(7, y) & "%")
                    End If
                    ProblemFound = True
                End If
            End If
        Next
        If Not ProblemFound Then sw2.WriteLine("No problems detected")

        If PublicVariables.DiagProg = True Then
            sw4 = New StreamWriter(Application.StartupPath & "\dadiag.csv", True)
            sw4.WriteLine("-,-,-,-,-,-,-,-,-")
            sw4.WriteLine("After,Adjustments,,,,,,,")
            For z = 0 To 80
                sw4.Write(myArray(0, z).ToString & ",")
                sw4.Write(myArray(1, z).ToString & ",")
                sw4.Write(myArray(2, z).ToString & ",")
                sw4.Write(myArray(3, z).ToString & ",")
                sw4.Write(myArray(4, z).ToString & ",")
                sw4.Write(myArray(5, z).ToString & ",")
                sw4.Write(myArray(6, z).ToString & ",")
                sw4.Write(myArray(7, z).ToString & ",")
                sw4.Write(myArray(8, z).ToString)
                sw4.WriteLine(" ")
            Next
            sw4.Close()
        End If

        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("MAF Cell    | Old MAF Value  |  Average FT  |  Adjustment Amount  |  New MAF Value   |  Hits  |  Cell Variance")
        sw2.WriteLine("=================================================================================================================")

        If PublicVariables.BinaryFileLoaded Then
            ' The MAF table's start in BinaryFile is read as hex text from Bin_Mod.Table_Location
            ' after the lookup for the current OS id.
            TableInformation.Get_MAF_Table_Info(PublicVariables.Current_OSID)
            MAF_Location = Convert.ToInt32(Bin_Mod.Table_Location, 16)
        End If

        For y = 0 To 80
            ' Cells with fewer hits than HitCountOption, including those with none, go this way;
            ' carried-on cells (-1) and cells with enough hits take the other branch. With
            ' HitCountOption 0, a cell without hits fails this test, and the other branch writes
            ' its unchanged value.
            If myArray(2, y) < PublicVariables.HitCountOption And myArray(2, y) > -1 Then
                ' if Hits < HitCounter...
                If PublicVariables.BlendAdjustment = True And y > 0 Then
                    ' With blending, a low-hit cell after the first takes the neighbour midpoint
                    ' and is labelled Estimated; otherwise its old value is written back.
                    strDataAverage = myArray(8, y).ToString
                    tempstr1 = "Estimated"
                Else
                    strDataAverage = PublicVariables.MAFTable(1, y)
                    tempstr1 = ""
                End If

                ictr = 14
                ' The padding puts each report column at a fixed position: "Hertz " plus a
                ' four-character frequency is 10 characters, so 14 - 10 = 4 spaces follow.
                sw2.WriteLine("Hertz " & PublicVariables.MAFTable(0, y) & Space(ictr - (Len(PublicVariables.MAFTable(0, y)) + 6)) & _
                PublicVariables.MAFTable(1, y) & Space(17 - Len(PublicVariables.MAFTable(1, y))) & _
                tempstr1 & Space(17 - tempstr1.Length) & Space(21) & strDataAverage & _
                Space(20 - strDataAverage.Length) & _
                myArray(2, y).ToString & Space(10 - myArray(2, y).ToString.Length) & myArray(7, y) & "%")
                ' A 0 in row 1 means no scan row matched this cell, so the table frequency is
                ' written instead.
                If myArray(1, y) = 0 Then
                    sw.WriteLine("Hertz " & PublicVariables.MAFTable(0, y) & "," & strDataAverage)
                Else
                    sw.WriteLine("Hertz " & myArray(1, y) & "," & strDataAverage)
                End If
                If PublicVariables.BinaryFileLoaded = True Then
                    ' Each value becomes two bytes, the first two hex digits first: "1A2B" writes
                    ' 0x1A and then 0x2B. Both branches advance MAF_Location by 2 per cell, so the
                    ' 81 cells fill 162 consecutive bytes in table order.
                    tempstr = Bin_Mod.AdjustBinaryValue(strDataAverage, False)
                    PublicVariables.BinaryFile(MAF_Location) = Convert.ToInt32(tempstr.Substring(0, 2), 16)
                    MAF_Location = MAF_Location + 1
                    PublicVariables.BinaryFile(MAF_Location) = Convert.ToInt32(tempstr.Substring(2, 2), 16)
                    MAF_Location = MAF_Location + 1
                End If
            Else
                'Begin new fuel trim pid insert 

                FTave = myArray(6, y)
                NewVal = myArray(5, y)

                If Len(PublicVariables.MAFTable(0, y).ToString) = 4 Then
                    ictr = 14
                Else
                    ictr = 14
                End If

                ' The widths shift by one for a negative average so the minus sign does not push
                ' the later report columns out of line.
                If FTave < 0 Then
                    oldValueWidth = 16
                Else
                    oldValueWidth = 17
                End If

                If FTave < 0 Then
                    adjustmentWidth = 22
                Else
                    adjustmentWidth = 21
                End If

                If FTave < 0 Then
                    averageWidth = 17
                Else
                    averageWidth = 17
                End If

                strFTave = FTave.ToString
                sw2.WriteLine("Hertz " & PublicVariables.MAFTable(0, y) & _
                    Space(ictr - (Len(PublicVariables.MAFTable(0, y).ToString) + 6)) & _
                    PublicVariables.MAFTable(1, y) & Space(oldValueWidth - Len(PublicVariables.MAFTable(1, y))) & _
                    strFTave & Space(averageWidth - Len(strFTave)) & myArray(4, y).ToString & _
                    Space(adjustmentWidth - Len(myArray(4, y).ToString)) & NewVal.ToString & Space(20 - NewVal.ToString.Length) & _
                    myArray(2, y).ToString & Space(10 - myArray(2, y).ToString.Length) & _
                    myArray(7, y) & "%")

                ' The CSV line has the form ImportMAFTable reads back.
                sw.WriteLine("Hertz " & PublicVariables.MAFTable(0, y) & "," & NewVal.ToString)
                If PublicVariables.BinaryFileLoaded = True Then

                    tempstr = Bin_Mod.AdjustBinaryValue(NewVal, False)
                    PublicVariables.BinaryFile(MAF_Location) = Convert.ToInt32(tempstr.Substring(0, 2), 16)
                    MAF_Location = MAF_Location + 1
                    PublicVariables.BinaryFile(MAF_Location) = Convert.ToInt32(tempstr.Substring(2, 2), 16)
                    MAF_Location = MAF_Location + 1

                End If
                ' End new fuel trim pid insert 
            End If
        Next y

        sw.Close()
        sw2.Close()
        If PublicVariables.BinaryFileLoaded Then
            MessageBox.Show("The updates to the MAF Table have been stored." & vbCrLf & _
                vbCrLf & "To use the new binary file, be sure to click File -> Save Binary", "Saved", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' BinaryFileChanged marks the in-memory binary as changed; the message tells the user
            ' it still has to be saved.
            PublicVariables.BinaryFileChanged = True
        End If
        blnReturn = True
        If MessageBox.Show("Finished exporting " & vbCrLf & SaveFileAs & _
            vbCrLf & vbCrLf & "An explanation of the changes has been saved as" & _
            vbCrLf & reportPath & vbCrLf & "Do you want to view the report now?", "Open Report?", _
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Opens the report in a maximised window through Shell when the user answers Yes.
            Shell("notepad.exe " & reportPath, AppWinStyle.MaximizedFocus)
        End If

        Return blnReturn
    End Function
    Public Sub GetFTRange(ByVal icounter As Integer)
    End Sub
    ''' <summary>
    ''' Builds a corrected VE table with 13 MAP rows, 20 to 140 kPa in steps of 10, and 17 RPM
    ''' columns, 0 to 6400 in steps of 400. Each scan row that passes the filters adds its fuel trim
    ''' to the nearest cell, and cells with enough hits get their VETable value moved by the average
    ''' trim scaled by the modifier. It writes the table CSV, a .txt report beside it, optionally a
    ''' details file with a variance comparison, and, with a binary loaded, the new cells into
    ''' BinaryFile.
    ''' </summary>
    Public Function ExportVEChanges(ByVal SaveFileAs As String) As Boolean
        Dim n As Integer
        Dim icount As Integer
        Dim blnReturn As Boolean
        Dim FTave As Single
        Dim averageWidth As Integer
        Dim oldValueWidth As Integer
        Dim CellAdjust As Single
        Dim adjustmentWidth As Integer
        Dim adjustmentPadding As Integer
        Dim DetailsRowString As String
        Dim debugfile As StreamWriter
        Dim reportPath As String = SaveFileAs.Substring(0, (SaveFileAs.Length - 3)) & "txt"
        Dim debugfilepath As String = Application.StartupPath & "\tmp.csv"
        Dim RowString As String
        Dim rpmStep As Integer
        Dim kpaStep As Integer
        Dim mapValue As Single
        Dim ltftValue As Single
        Dim rpmValue As Single
        Dim stftValue As Single
        Dim rpmCell As Single
        Dim kpaRow As Integer
        Dim rpmCol As Integer
        Dim nearestKpa As Integer
        Dim nearestRpm As Integer
        ' 100 marks TP %, BOOST, A/F, GEAR and MAF as not found; LTFT, MAP, RPM, STFT and FT Cell
        ' default to column 0.
        Dim ltft As Integer = 0
        Dim maf As Integer = 100
        Dim mapkPa As Integer = 0
        Dim RPM As Integer = 0
        Dim STFT As Integer = 0
        Dim FTC As Integer = 0
        Dim tpCol As Integer = 100
        Dim boost As Integer = 100
        Dim AFR As Integer = 100
        Dim GEAR As Integer = 100
        Dim MakeCell As Single
        Dim inThirdGear As Boolean
        Dim thirdGearOnly As Boolean
        ' myArray rows for each cell: 0 hit count, 1 trim sum, 2 last MAP value, 3 average trim, 4
        ' adjustment, 5 new value.
        Dim myArray(5, 15, 17) As Single
        Dim PEArray(6, 16) As Single
        Dim hexValue As String
        Dim sw As StreamWriter
        Dim sw2 As StreamWriter

        For n = 0 To PublicVariables.ScanDataColumnCount
            If PublicVariables.ScanData(n, 0).ToUpper = "MAF" Then maf = n
            If PublicVariables.ScanData(n, 0).ToUpper = "LTFT" Then ltft = n
            If PublicVariables.ScanData(n, 0).ToUpper = "MAP(KPA)" Then mapkPa = n
            If PublicVariables.ScanData(n, 0).ToUpper = "RPM" Then RPM = n
            If PublicVariables.ScanData(n, 0).ToUpper = "STFT" Then STFT = n
            If PublicVariables.ScanData(n, 0).ToUpper = "FT CELL" Then FTC = n
            If PublicVariables.ScanData(n, 0).ToUpper = "TP %" Then tpCol = n
            If PublicVariables.ScanData(n, 0).ToUpper = "BOOST" Then boost = n
            If PublicVariables.ScanData(n, 0).ToUpper = "A/F" Then AFR = n
            If PublicVariables.ScanData(n, 0).ToUpper = "GEAR" Then GEAR = n
        Next

        Try
            sw = New StreamWriter(SaveFileAs)
            sw2 = New StreamWriter(reportPath)
            If PublicVariables.ShowVEDetails Then
                debugfile = New StreamWriter(debugfilepath)
                ' NewVEPath is set only with details on; SaveVEVariance later reads the new table
                ' back from it.
                PublicVariables.NewVEPath = SaveFileAs
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        If GEAR < 100 Then
            thirdGearOnly = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "Use3rdonly", True)
        Else
            thirdGearOnly = False
        End If

        ' Read in the data
        '
        For n = 1 To PublicVariables.ScanDataRowCount - 1
            mapValue = Val(PublicVariables.ScanData(mapkPa, n))
            ltftValue = Val(PublicVariables.ScanData(ltft, n))
            rpmValue = Val(PublicVariables.ScanData(RPM, n))
            kpaRow = 0
            rpmCol = 0

            ' Check 3rd gear
            If thirdGearOnly = True Then
                ' As in ExportMAFChanges, the gear test only limits the PE statistics, not the VE
                ' hits.
                If PublicVariables.ScanData(GEAR, n) = 3 Then
                    inThirdGear = True
                Else
                    inThirdGear = False
                End If
            Else
                inThirdGear = True
            End If

            ' Find hits on the PE_Enable_TPS table for PE data
            If tpCol < 100 Then
                ' Here the PE statistics are gathered before any filter runs, unlike in
                ' ExportMAFChanges, and the MAF sum is only added when a MAF column exists.
                If mapValue > 97 And mapValue < 102 And rpmValue > 600 And inThirdGear Then
                    rpmCell = Cell_Calculations.GetRPMCell(rpmValue, True)
                    If Val(PublicVariables.ScanData(tpCol, n - 1)) <= Val(PublicVariables.ScanData(tpCol, n)) Then
                        PEArray(0, rpmCell) = PEArray(0, rpmCell) + CDbl(PublicVariables.ScanData(tpCol, n))
                        PEArray(1, rpmCell) = PEArray(1, rpmCell) + CDbl(PublicVariables.ScanData(RPM, n))
                        If maf < 100 Then
                            PEArray(2, rpmCell) = PEArray(2, rpmCell) + CDbl(PublicVariables.ScanData(maf, n))
                        End If
                        PEArray(3, rpmCell) = PEArray(3, rpmCell) + 1
                    End If
                    If PEArray(4, rpmCell) < PublicVariables.ScanData(tpCol, n) Then PEArray(4, rpmCell) = PublicVariables.ScanData(tpCol, n)
                    If PEArray(5, rpmCell) = 0 Then PEArray(5, rpmCell) = 100
                    If PEArray(5, rpmCell) > PublicVariables.ScanData(tpCol, n) Then PEArray(5, rpmCell) = PublicVariables.ScanData(tpCol, n)
                End If
            End If

            'Check the FT Cell filter
            If PublicVariables.FuelCellFilterActive = True Then
                If PublicVariables.FTCellRange(CInt(Val(PublicVariables.ScanData(FTC, n)))) = False Then
                    GoTo skiphit
                End If
            End If

            'Check the TPS Filter
            If PublicVariables.TPSFilterEnabled And Not tpCol = 100 Then
                If PublicVariables.ScanData(tpCol, n) < PublicVariables.TPSLowRange Or _
                    PublicVariables.ScanData(tpCol, n) > PublicVariables.TPSHighRange Then
                    GoTo skiphit
                End If
            End If

            If PublicVariables.STFTOptionActive Then stftValue = Val(PublicVariables.ScanData(STFT, n))

            'Check the MAP kPa filter
            If PublicVariables.MafFreqOptionActive = True Then
                ' In this method the frequency range option filters the MAP value in kPa.
                If mapValue < PublicVariables.LowFreqRange Or mapValue > PublicVariables.HighFreqRange Then
                    GoTo skiphit
                End If
            End If

            'Check the Advanced Fuel Cell filtering
            If PublicVariables.AdvFuelCellActive = True Then
                If (Val(PublicVariables.ScanData(FTC, n)) = PublicVariables.AdvFuelCell) _
                    AndAlso (PublicVariables.ScanData(tpCol, n) < PublicVariables.AdvTPSLowRange _
                    Or PublicVariables.ScanData(tpCol, n) > PublicVariables.AdvTPSHighRange) Then
                    GoTo skiphit
                End If
            End If

            'Check the A/F Filter
            If PublicVariables.AirFuelFilterActive = True Then
                If Not PublicVariables.ScanData(AFR, n) Is Nothing Then
                    If Val(PublicVariables.ScanData(AFR, n).ToString) < PublicVariables.AirFuelFilterLow _
                        Or Val(PublicVariables.ScanData(AFR, n).ToString) > PublicVariables.AirFuelFilterHigh Then
                        GoTo skiphit
                    End If
                End If
            End If

            ' Find the RPM column
            If rpmValue < 6400 Then
                For rpmStep = 0 To 6400 Step 400
                    If rpmValue - rpmStep >= -199.99 And rpmValue - rpmStep <= 199.99 Then
                        nearestRpm = rpmStep
                        Exit For
                    End If
                    rpmCol = rpmCol + 1
                Next
            Else
                nearestRpm = 6400
                rpmCol = 16
            End If

            ' Find the MAP kPa row
            If mapValue > 20 And mapValue < 140 Then
                For kpaStep = 20 To 140 Step 10
                    If mapValue - kpaStep >= -5 And mapValue - kpaStep <= 5 Then
                        nearestKpa = kpaStep
                        Exit For
                    End If
                    kpaRow = kpaRow + 1
                Next
            Else
                If mapValue <= 20 Then
                    nearestKpa = 20
                    kpaRow = 0
                End If
                If mapValue >= 140 Then
                    nearestKpa = 140
                    kpaRow = 12
                End If
            End If

            ' Every row that reaches here counts as a hit, whatever its trim value.
            myArray(0, kpaRow, rpmCol) = myArray(0, kpaRow, rpmCol) + 1
            myArray(2, kpaRow, rpmCol) = mapValue
            If PublicVariables.STFTOptionActive Then
                myArray(1, kpaRow, rpmCol) = myArray(1, kpaRow, rpmCol) + (ltftValue + stftValue)
            Else
                myArray(1, kpaRow, rpmCol) = myArray(1, kpaRow, rpmCol) + ltftValue
            End If
skiphit:
        Next

        'write the top section of the ve table
        '
        sw.WriteLine(",RPM 0,RPM 400,RPM 800,RPM 1200,RPM 1600,RPM 2000,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")
        If PublicVariables.ShowVEDetails Then debugfile.WriteLine(",RPM 0,RPM 400,RPM 800,RPM 1200,RPM 1600,RPM 2000,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")
        sw2.WriteLine("This file was generated on " & Date.Today & " at " & Now.ToShortTimeString & vbCrLf)
        sw2.WriteLine("It is a good idea to turn off 'Word Wrap' to view this file if your screen")
        sw2.WriteLine("resolution is less than 1024 X 768 and your using notepad" & vbCrLf)
        sw2.WriteLine("**The changes created by this program are only suggestions based " & _
            "upon the imported scan.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======            File information             =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The path to the scan file that was imported was " & vbCrLf & _
            "     " & PublicVariables.gScanDataPath & vbCrLf)
        If PublicVariables.BinaryFileLoaded Then
            sw2.WriteLine("The VE table was extracted from the binary file located at: " & vbCrLf & _
                "     " & PublicVariables.BinaryFilePath & vbCrLf)
        Else
            sw2.WriteLine("The path to the VE table that was imported was " & vbCrLf & _
                "     " & PublicVariables.gVETablePath & vbCrLf)
        End If
        sw2.WriteLine("The suggested VE table has been generated and was saved to")
        sw2.WriteLine("     " & SaveFileAs & vbCrLf)
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======             Applied Filters             =====  ")
        sw2.WriteLine("  ")
        If PublicVariables.FuelCellFilterActive = True Then
            sw2.WriteLine("Fuel Trim Cell filtering was enabled." & vbCrLf & _
                "The following cells were used in the calculations:")
            Dim strfuelCells As String = "Fuel Trim Cell "
            For icount = 0 To 4
                If PublicVariables.FTCellRange(icount) = True Then
                    strfuelCells = strfuelCells & icount.ToString & "     "
                End If
            Next
            sw2.WriteLine(strfuelCells)
        Else
            sw2.WriteLine("No fuel cell filters were used, all fuel cells (0-5) were " & _
                "used in the calculations")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.STFTOptionActive = True Then
            sw2.WriteLine("The Long Term Fuel Trim (LTFT) and the Short Term " & vbCrLf & _
                "Fuel Trim (STFT) were used to calculate fuel trim")
        Else
            sw2.WriteLine("Only the Long Term Fuel Trim (LTFT) was used to calculate fuel trim")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.MafFreqOptionActive = True Then
            sw2.WriteLine("The MAP kPa Range used was from " & _
                PublicVariables.LowFreqRange & " to " & _
                PublicVariables.HighFreqRange.ToString & " Hertz")
        Else
            sw2.WriteLine("No MAP kPa filtering was used, all MAP ranges were included")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.TPSFilterEnabled = True Then
            sw2.WriteLine("The TPS Range used was from " & _
            PublicVariables.TPSLowRange.ToString & "% to " & _
            PublicVariables.TPSHighRange.ToString & " %")
        Else
            sw2.WriteLine("No TPS filtering was used")
        End If

        If PublicVariables.AdvFuelCellActive = True Then
            sw2.WriteLine("  ")
            sw2.WriteLine("*Advanced Fuel Cell Filtering was used")
            sw2.WriteLine("     The scan data in Fuel Cell " & PublicVariables.AdvFuelCell.ToString & _
               " was filtered by TP ranges between " & _
               PublicVariables.AdvTPSLowRange.ToString & "% to " & _
               PublicVariables.AdvTPSHighRange.ToString & "%")
            sw2.WriteLine("     The lines filtered were not use in the calculations")
        End If

        sw2.WriteLine("  ")
        sw2.WriteLine("The Fuel Trim Modifier was set to " & PublicVariables.ModificationModifier.ToString & "%")
        sw2.WriteLine("  ")
        sw2.WriteLine("The Hit Counter was set to " & PublicVariables.HitCountOption.ToString & _
             ".  This means the fuel trim must" & vbCrLf & "not have been 0 for at least " & _
             PublicVariables.HitCountOption.ToString & " frames within the specified range." & vbCrLf & _
             "For example, this keeps blips of +10 fuel trims from skewing the calculations.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")

        If PublicVariables.UsePESection And Not tpCol = 100 And Not RPM = 100 Then
            sw2.WriteLine("      ======     Boost, TP %, and PE Information     =====  ")
            sw2.WriteLine("  ")
            rpmCell = 0
            For icount = 0 To 16
                If PEArray(3, icount) > 2 Then
                    sw2.WriteLine("RPM Cell: " & rpmCell.ToString & "   Average TPS: " & _
                    Format(PEArray(0, icount) / PEArray(3, icount), "##.####") & "   High TPS: " & _
                    Format(PEArray(4, icount), "##.####") & "   Low TPS: " & _
                    Format(PEArray(5, icount), "##.####"))
                    sw2.WriteLine("  Average MAF: " & (PEArray(2, icount) / PEArray(3, icount)).ToString & _
                    "  Average RPM: " & (PEArray(1, icount) / PEArray(3, icount)).ToString)
                    sw2.WriteLine("  ")
                End If
                rpmCell = rpmCell + 400
            Next
            sw2.WriteLine("  ")
            sw2.WriteLine("This is the AVERAGE TP % when the engine started making boost for each RPM cell")
            sw2.WriteLine("in the PE_Enable_TPS table.  This was figured by averaging the TP% in each row ")
            sw2.WriteLine("where the MAP kPa was between 97 and 102, and the TP% was the same or higher than")
            sw2.WriteLine("the previous scanned row.  Also, there must have been at least 3 rows in each RPM")
            sw2.WriteLine("cell before calculations would have been performed.")
            sw2.WriteLine("These values are averages, check your scan data before making changes to PE_Enable_TPS.")
            sw2.WriteLine("  ")
            sw2.WriteLine("  ")
        End If

        sw2.WriteLine("      ======         Change Table Description        =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The following table explains the suggested changes.  It contains:")
        sw2.WriteLine("MAP kPa - This corresponds to the MAP kPa row in the VE table")
        sw2.WriteLine("RPM Cell - This corresponds to the RPM column in the VE table")
        sw2.WriteLine("Old Value - the value from the imported VE table")
        sw2.WriteLine("Average FT - This is the average Fuel Trim calculated from the imported " & _
                          "scan file")
        sw2.WriteLine("Adjustment Amount - the adjustment amount to be applied to the current VE cell")
        sw2.WriteLine("Suggested Change - This is the new value for the current VE Cell")
        sw2.WriteLine("Hits - This is the number of times a non-zero fuel trim was logged " & _
                          "in this cell")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======     How adjustments were calculated     =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The Adjustment Amount is calculated by figuring the average Fuel Trim " & "for")
        sw2.WriteLine("each cell in the VE table, then applying it as a % to the VE table value." & _
            vbCrLf)
        sw2.WriteLine("  ")
        sw2.WriteLine("The following list shows the suggested changes only." & vbCrLf & _
            "  ** Any cells not listed were left unchanged.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("MAP kPa  |  RPM Cell  |  Old Value  |  Average FT  |  Adjustment Amount  |  New Value   |  Hits  ")
        sw2.WriteLine("=======================================================================================================")

        For kpaStep = 0 To 12
            ' Row kpaStep is labelled (kpaStep + 2) x 10, so row 0 is 20 kPa and row 12 is 140
            ' kPa.
            RowString = "kPa " & ((kpaStep + 2) * 10)
            ' The details row mirrors RowString but holds average trims, or "-" for cells without
            ' enough hits.
            If PublicVariables.ShowVEDetails Then DetailsRowString = "kPa " & ((kpaStep + 2) * 10)
            For rpmStep = 0 To 16
                ' A cell with no hits keeps its table value, whatever the HitCountOption.
                If myArray(0, kpaStep, rpmStep) >= PublicVariables.HitCountOption And myArray(0, kpaStep, rpmStep) > 0 Then
                    ' Average trim over hits, then the adjustment as a percent of the old cell
                    ' scaled by the modifier: a trim sum of 24 over 8 hits gives 3, and with VE 80
                    ' and modifier 100 the adjustment is 2.4, so the new value is 82.4.
                    FTave = myArray(1, kpaStep, rpmStep) / myArray(0, kpaStep, rpmStep)
                    myArray(3, kpaStep, rpmStep) = FTave
                    DetailsRowString = DetailsRowString & "," & myArray(3, kpaStep, rpmStep).ToString

                    CellAdjust = FTave / 100 * PublicVariables.VETable(kpaStep, rpmStep)
                    CellAdjust = CellAdjust * (PublicVariables.ModificationModifier / 100)
                    myArray(4, kpaStep, rpmStep) = CellAdjust

                    averageWidth = 15
                    ' A negative average is one character wider, so the next columns shift to keep
                    ' the report aligned.
                    If FTave < 0 Then
                        oldValueWidth = 14 : adjustmentWidth = 23
                    Else
                        oldValueWidth = 15 : adjustmentWidth = 22
                    End If

                    Dim SkipCell As Boolean

                    SkipCell = False

                    '
                    ' Is this a VarianceScan
                    '
                    If PublicVariables.VarienceEnabled = True Then
                        ' An average strictly inside the variance limits leaves the cell unchanged
                        ' and its adjustment shown as 0.
                        If myArray(3, kpaStep, rpmStep) < PublicVariables.VarienceHigh And _
                           myArray(3, kpaStep, rpmStep) > PublicVariables.VarienceLow Then
                            SkipCell = True

                        End If
                    End If

                    'Set the new value and backup value
                    '
                    If SkipCell = True Then
                        MakeCell = PublicVariables.VETable(kpaStep, rpmStep)
                        myArray(4, kpaStep, rpmStep) = 0
                        averageWidth = 16
                        adjustmentPadding = adjustmentWidth - 2
                    Else
                        MakeCell = PublicVariables.VETable(kpaStep, rpmStep) + CellAdjust
                        adjustmentPadding = adjustmentWidth - CellAdjust.ToString.Length
                    End If

                    myArray(5, kpaStep, rpmStep) = MakeCell
                    sw2.WriteLine("  " & (kpaStep + 2) * 10 & Space(11 - ((kpaStep + 2) * 10).ToString.Length) & _
                        (rpmStep * 400).ToString & Space(11 - (rpmStep * 400).ToString.Length) & _
                        PublicVariables.VETable(kpaStep, rpmStep).ToString & Space(oldValueWidth - PublicVariables.VETable(kpaStep, rpmStep).ToString.Length) & _
                        myArray(3, kpaStep, rpmStep).ToString & Space(averageWidth - myArray(3, kpaStep, rpmStep).ToString.Length) & _
                        myArray(4, kpaStep, rpmStep).ToString & Space(adjustmentPadding) & _
                        myArray(5, kpaStep, rpmStep).ToString & Space(16 - MakeCell.ToString.Length) & myArray(0, kpaStep, rpmStep).ToString)
                Else
                    'No hits were found for this cell so leave it alone
                    FTave = 10000
                    MakeCell = PublicVariables.VETable(kpaStep, rpmStep)
                    myArray(3, kpaStep, rpmStep) = 0
                    myArray(5, kpaStep, rpmStep) = MakeCell
                End If
                ' 10000 is the marker set for a cell without enough hits; this clears its average
                ' and adjustment and writes "-" to the details row. A cell with hits leaves FTave
                ' at its real average, so this does not fire.
                If FTave = 10000 Then
                    myArray(3, kpaStep, rpmStep) = 0
                    myArray(4, kpaStep, rpmStep) = 0
                    DetailsRowString = DetailsRowString & ",-"
                End If
                ' The CSV gets every cell, changed or not.
                RowString = RowString & "," & MakeCell.ToString
            Next
            If PublicVariables.ShowVEDetails Then debugfile.WriteLine(DetailsRowString)
            sw.WriteLine(RowString)
        Next

        'close the files, providing that the innards are flushed properly...
        sw.Close()
        sw2.Close()

        If PublicVariables.BinaryFileLoaded Then

            ' The new cells go into BinaryFile column by column: for each RPM column its 13 MAP
            ' rows, two bytes each with the first two hex digits first, 17 × 13 × 2 = 442 bytes
            ' from the table's start.
            TableInformation.Get_VE_Table_Info(PublicVariables.Current_OSID)
            Dim VE_Location As Long = Convert.ToInt32(Bin_Mod.Table_Location, 16)

            For rpmStep = 0 To 16
                For kpaStep = 0 To 12
                    hexValue = Bin_Mod.AdjustBinaryValue(myArray(5, kpaStep, rpmStep), False)
                    PublicVariables.BinaryFile(VE_Location) = Convert.ToInt32(hexValue.Substring(0, 2), 16)
                    VE_Location = VE_Location + 1
                    PublicVariables.BinaryFile(VE_Location) = Convert.ToInt32(hexValue.Substring(2, 2), 16)
                    VE_Location = VE_Location + 1
                Next
            Next
            MessageBox.Show("The updates to the VE Table have been stored." & _
                vbCrLf & vbCrLf & "To use the new binary file, be sure to click File -> Save Binary", "Saved", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            PublicVariables.BinaryFileChanged = True
        End If

        If PublicVariables.ShowVEDetails = True Then
            ' Each label line follows the block it names: the average rows were written during the
            ' main loop, and the adjustment rows come before their own label.
            debugfile.WriteLine("Average,Fuel Trim , , , , , , , , , , , , , , , , ")
            debugfile.WriteLine(" , , , , , , , , , , , , , , , , , ")
            For kpaStep = 0 To 12
                RowString = "kPa " & ((kpaStep + 2) * 10)
                For rpmStep = 0 To 16
                    If Not myArray(4, kpaStep, rpmStep) = 0 Then
                        RowString = RowString & "," & myArray(4, kpaStep, rpmStep).ToString
                    Else
                        RowString = RowString & ",-"
                    End If
                Next
                debugfile.WriteLine(RowString)
            Next
            debugfile.WriteLine("Adjustment,Amount , , , , , , , , , , , , , , , , ")
            debugfile.WriteLine(" , , , , , , , , , , , , , , , , , ")
            debugfile.Close()
            ' Appends the old-versus-new comparison to the same details file; with True it first
            ' reloads the new table from NewVEPath.
            SaveVEVariance(debugfilepath, True)
        End If

        blnReturn = True
        If MessageBox.Show("Finished exporting " & vbCrLf & SaveFileAs & vbCrLf & _
                vbCrLf & "An explanation of the changes has been saved as" & _
                vbCrLf & reportPath & vbCrLf & "Do you want to view the report now?", "Open Report?", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Shell("notepad.exe " & reportPath, AppWinStyle.MaximizedFocus)
        End If

        Return blnReturn
    End Function
    ''' <summary>
    ''' Same as ExportVEChanges but for a VE table with 15 MAP rows, 0 to 140 kPa in steps of 10, so
    ''' the row index is the kPa divided by 10 and the binary block is 17 × 15 × 2 = 510 bytes.
    ''' </summary>
    Public Function ExportVEChanges2(ByVal SaveFileAs As String) As Boolean
        Dim n As Integer
        Dim icount As Integer
        Dim blnReturn As Boolean
        Dim FTave As Single
        Dim averageWidth As Integer
        Dim oldValueWidth As Integer
        Dim CellAdjust As Single
        Dim adjustmentWidth As Integer
        Dim adjustmentPadding As Integer
        Dim DetailsRowString As String
        Dim debugfile As StreamWriter
        Dim reportPath As String = SaveFileAs.Substring(0, (SaveFileAs.Length - 3)) & "txt"
        Dim debugfilepath As String = Application.StartupPath & "\tmp.csv"
        Dim RowString As String
        Dim rpmStep As Integer
        Dim kpaStep As Integer
        Dim mapValue As Single
        Dim ltftValue As Single
        Dim rpmValue As Single
        Dim stftValue As Single
        Dim rpmCell As Single
        Dim kpaRow As Integer
        Dim rpmCol As Integer
        Dim nearestKpa As Integer
        Dim nearestRpm As Integer
        Dim ltft As Integer = 0
        Dim maf As Integer = 100
        Dim mapkPa As Integer = 0
        Dim RPM As Integer = 0
        Dim STFT As Integer = 0
        Dim FTC As Integer = 0
        Dim tpCol As Integer = 100
        Dim boost As Integer = 100
        Dim AFR As Integer = 100
        Dim GEAR As Integer = 100
        Dim MakeCell As Single
        Dim inThirdGear As Boolean
        Dim thirdGearOnly As Boolean
        Dim myArray(5, 15, 17) As Single
        Dim PEArray(6, 16) As Single
        Dim hexValue As String
        Dim sw As StreamWriter
        Dim sw2 As StreamWriter

        For n = 0 To PublicVariables.ScanDataColumnCount
            If PublicVariables.ScanData(n, 0).ToUpper = "MAF" Then maf = n
            If PublicVariables.ScanData(n, 0).ToUpper = "LTFT" Then ltft = n
            If PublicVariables.ScanData(n, 0).ToUpper = "MAP(KPA)" Then mapkPa = n
            If PublicVariables.ScanData(n, 0).ToUpper = "RPM" Then RPM = n
            If PublicVariables.ScanData(n, 0).ToUpper = "STFT" Then STFT = n
            If PublicVariables.ScanData(n, 0).ToUpper = "FT CELL" Then FTC = n
            If PublicVariables.ScanData(n, 0).ToUpper = "TP %" Then tpCol = n
            If PublicVariables.ScanData(n, 0).ToUpper = "BOOST" Then boost = n
            If PublicVariables.ScanData(n, 0).ToUpper = "A/F" Then AFR = n
            If PublicVariables.ScanData(n, 0).ToUpper = "GEAR" Then GEAR = n
        Next

        Try
            sw = New StreamWriter(SaveFileAs)
            sw2 = New StreamWriter(reportPath)
            If PublicVariables.ShowVEDetails Then
                debugfile = New StreamWriter(debugfilepath)
                PublicVariables.NewVEPath = SaveFileAs
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        If GEAR < 100 Then
            thirdGearOnly = ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "Use3rdonly", True)
        Else
            thirdGearOnly = False
        End If

        ' Read in the data
        '
        For n = 1 To PublicVariables.ScanDataRowCount - 1
            mapValue = Val(PublicVariables.ScanData(mapkPa, n))
            ltftValue = Val(PublicVariables.ScanData(ltft, n))
            rpmValue = Val(PublicVariables.ScanData(RPM, n))
            kpaRow = 0
            rpmCol = 0

            ' Check 3rd gear
            If thirdGearOnly = True Then
                If PublicVariables.ScanData(GEAR, n) = 3 Then
                    inThirdGear = True
                Else
                    inThirdGear = False
                End If
            Else
                inThirdGear = True
            End If

            ' Find hits on the PE_Enable_TPS table for PE data
            If tpCol < 100 Then
                ' PE statistics are gathered before any filter, as in ExportVEChanges.
                If mapValue > 97 And mapValue < 102 And rpmValue > 600 And inThirdGear Then
                    rpmCell = Cell_Calculations.GetRPMCell(rpmValue, True)
                    If Val(PublicVariables.ScanData(tpCol, n - 1)) <= Val(PublicVariables.ScanData(tpCol, n)) Then
                        PEArray(0, rpmCell) = PEArray(0, rpmCell) + CDbl(PublicVariables.ScanData(tpCol, n))
                        PEArray(1, rpmCell) = PEArray(1, rpmCell) + CDbl(PublicVariables.ScanData(RPM, n))
                        If maf < 100 Then
                            PEArray(2, rpmCell) = PEArray(2, rpmCell) + CDbl(PublicVariables.ScanData(maf, n))
                        End If
                        PEArray(3, rpmCell) = PEArray(3, rpmCell) + 1
                    End If
                    If PEArray(4, rpmCell) < PublicVariables.ScanData(tpCol, n) Then PEArray(4, rpmCell) = PublicVariables.ScanData(tpCol, n)
                    If PEArray(5, rpmCell) = 0 Then PEArray(5, rpmCell) = 100
                    If PEArray(5, rpmCell) > PublicVariables.ScanData(tpCol, n) Then PEArray(5, rpmCell) = PublicVariables.ScanData(tpCol, n)
                End If
            End If

            'Check the FT Cell filter
            If PublicVariables.FuelCellFilterActive = True Then
                If PublicVariables.FTCellRange(CInt(Val(PublicVariables.ScanData(FTC, n)))) = False Then
                    GoTo skiphit
                End If
            End If

            'Check the TPS Filter
            If PublicVariables.TPSFilterEnabled And Not tpCol = 100 Then
                If PublicVariables.ScanData(tpCol, n) < PublicVariables.TPSLowRange Or _
                    PublicVariables.ScanData(tpCol, n) > PublicVariables.TPSHighRange Then
                    GoTo skiphit
                End If
            End If

            If PublicVariables.STFTOptionActive Then stftValue = Val(PublicVariables.ScanData(STFT, n))

            'Check the MAP kPa filter
            If PublicVariables.MafFreqOptionActive = True Then
                ' The frequency range option filters the MAP value here as well.
                If mapValue < PublicVariables.LowFreqRange Or mapValue > PublicVariables.HighFreqRange Then
                    GoTo skiphit
                End If
            End If

            'Check the Advanced Fuel Cell filtering
            If PublicVariables.AdvFuelCellActive = True Then
                If (Val(PublicVariables.ScanData(FTC, n)) = PublicVariables.AdvFuelCell) _
                    AndAlso (PublicVariables.ScanData(tpCol, n) < PublicVariables.AdvTPSLowRange _
                    Or PublicVariables.ScanData(tpCol, n) > PublicVariables.AdvTPSHighRange) Then
                    GoTo skiphit
                End If
            End If

            'Check the A/F Filter
            If PublicVariables.AirFuelFilterActive = True Then
                If Not PublicVariables.ScanData(AFR, n) Is Nothing Then
                    If Val(PublicVariables.ScanData(AFR, n).ToString) < PublicVariables.AirFuelFilterLow _
                        Or Val(PublicVariables.ScanData(AFR, n).ToString) > PublicVariables.AirFuelFilterHigh Then
                        GoTo skiphit
                    End If
                End If
            End If

            ' Find the RPM column
            If rpmValue < 6400 Then
                For rpmStep = 0 To 6400 Step 400
                    If rpmValue - rpmStep >= -199.99 And rpmValue - rpmStep <= 199.99 Then
                        nearestRpm = rpmStep
                        Exit For
                    End If
                    rpmCol = rpmCol + 1
                Next
            Else
                nearestRpm = 6400
                rpmCol = 16
            End If

            ' Find the MAP kPa row
            If mapValue < 140 Then
                For kpaStep = 0 To 140 Step 10
                    If mapValue - kpaStep >= -5 And mapValue - kpaStep <= 5 Then
                        nearestKpa = kpaStep
                        Exit For
                    End If
                    kpaRow = kpaRow + 1
                Next
            Else
                If mapValue >= 140 Then
                    nearestKpa = 140
                    kpaRow = 14
                End If
            End If

            myArray(0, kpaRow, rpmCol) = myArray(0, kpaRow, rpmCol) + 1
            myArray(2, kpaRow, rpmCol) = mapValue
            If PublicVariables.STFTOptionActive Then
                myArray(1, kpaRow, rpmCol) = myArray(1, kpaRow, rpmCol) + (ltftValue + stftValue)
            Else
                myArray(1, kpaRow, rpmCol) = myArray(1, kpaRow, rpmCol) + ltftValue
            End If
skiphit:
        Next

        'write the top section of the ve table
        '
        sw.WriteLine(",RPM 0,RPM 400,RPM 800,RPM 1200,RPM 1600,RPM 2000,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")
        If PublicVariables.ShowVEDetails Then debugfile.WriteLine(",RPM 0,RPM 400,RPM 800,RPM 1200,RPM 1600,RPM 2000,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")
        sw2.WriteLine("This file was generated on " & Date.Today & " at " & Now.ToShortTimeString & vbCrLf)
        sw2.WriteLine("It is a good idea to turn off 'Word Wrap' to view this file if your screen")
        sw2.WriteLine("resolution is less than 1024 X 768 and your using notepad" & vbCrLf)
        sw2.WriteLine("**The changes created by this program are only suggestions based " & _
            "upon the imported scan.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======            File information             =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The path to the scan file that was imported was " & vbCrLf & _
            "     " & PublicVariables.gScanDataPath & vbCrLf)
        If PublicVariables.BinaryFileLoaded Then
            sw2.WriteLine("The VE table was extracted from the binary file located at: " & vbCrLf & _
                "     " & PublicVariables.BinaryFilePath & vbCrLf)
        Else
            sw2.WriteLine("The path to the VE table that was imported was " & vbCrLf & _
                "     " & PublicVariables.gVETablePath & vbCrLf)
        End If
        sw2.WriteLine("The suggested VE table has been generated and was saved to")
        sw2.WriteLine("     " & SaveFileAs & vbCrLf)
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======             Applied Filters             =====  ")
        sw2.WriteLine("  ")
        If PublicVariables.FuelCellFilterActive = True Then
            sw2.WriteLine("Fuel Trim Cell filtering was enabled." & vbCrLf & _
                "The following cells were used in the calculations:")
            Dim strfuelCells As String = "Fuel Trim Cell "
            For icount = 0 To 4
                If PublicVariables.FTCellRange(icount) = True Then
                    strfuelCells = strfuelCells & icount.ToString & "     "
                End If
            Next
            sw2.WriteLine(strfuelCells)
        Else
            sw2.WriteLine("No fuel cell filters were used, all fuel cells (0-5) were " & _
                "used in the calculations")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.STFTOptionActive = True Then
            sw2.WriteLine("The Long Term Fuel Trim (LTFT) and the Short Term " & vbCrLf & _
                "Fuel Trim (STFT) were used to calculate fuel trim")
        Else
            sw2.WriteLine("Only the Long Term Fuel Trim (LTFT) was used to calculate fuel trim")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.MafFreqOptionActive = True Then
            sw2.WriteLine("The MAP kPa Range used was from " & _
                PublicVariables.LowFreqRange & " to " & _
                PublicVariables.HighFreqRange.ToString & " Hertz")
        Else
            sw2.WriteLine("No MAP kPa filtering was used, all MAP ranges were included")
        End If
        sw2.WriteLine("  ")
        If PublicVariables.TPSFilterEnabled = True Then
            sw2.WriteLine("The TPS Range used was from " & _
            PublicVariables.TPSLowRange.ToString & "% to " & _
            PublicVariables.TPSHighRange.ToString & " %")
        Else
            sw2.WriteLine("No TPS filtering was used")
        End If

        If PublicVariables.AdvFuelCellActive = True Then
            sw2.WriteLine("  ")
            sw2.WriteLine("*Advanced Fuel Cell Filtering was used")
            sw2.WriteLine("     The scan data in Fuel Cell " & PublicVariables.AdvFuelCell.ToString & _
               " was filtered by TP ranges between " & _
               PublicVariables.AdvTPSLowRange.ToString & "% to " & _
               PublicVariables.AdvTPSHighRange.ToString & "%")
            sw2.WriteLine("     The lines filtered were not use in the calculations")
        End If

        sw2.WriteLine("  ")
        sw2.WriteLine("The Fuel Trim Modifier was set to " & PublicVariables.ModificationModifier.ToString & "%")
        sw2.WriteLine("  ")
        sw2.WriteLine("The Hit Counter was set to " & PublicVariables.HitCountOption.ToString & _
             ".  This means the fuel trim must" & vbCrLf & "not have been 0 for at least " & _
             PublicVariables.HitCountOption.ToString & " frames within the specified range." & vbCrLf & _
             "For example, this keeps blips of +10 fuel trims from skewing the calculations.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")

        If PublicVariables.UsePESection And Not tpCol = 100 And Not RPM = 100 Then
            sw2.WriteLine("      ======     Boost, TP %, and PE Information     =====  ")
            sw2.WriteLine("  ")
            rpmCell = 0
            For icount = 0 To 16
                If PEArray(3, icount) > 2 Then
                    sw2.WriteLine("RPM Cell: " & rpmCell.ToString & "   Average TPS: " & _
                    Format(PEArray(0, icount) / PEArray(3, icount), "##.####") & "   High TPS: " & _
                    Format(PEArray(4, icount), "##.####") & "   Low TPS: " & _
                    Format(PEArray(5, icount), "##.####"))
                    sw2.WriteLine("  Average MAF: " & (PEArray(2, icount) / PEArray(3, icount)).ToString & _
                    "  Average RPM: " & (PEArray(1, icount) / PEArray(3, icount)).ToString)
                    sw2.WriteLine("  ")
                End If
                rpmCell = rpmCell + 400
            Next
            sw2.WriteLine("  ")
            sw2.WriteLine("This is the AVERAGE TP % when the engine started making boost for each RPM cell")
            sw2.WriteLine("in the PE_Enable_TPS table.  This was figured by averaging the TP% in each row ")
            sw2.WriteLine("where the MAP kPa was between 97 and 102, and the TP% was the same or higher than")
            sw2.WriteLine("the previous scanned row.  Also, there must have been at least 3 rows in each RPM")
            sw2.WriteLine("cell before calculations would have been performed.")
            sw2.WriteLine("These values are averages, check your scan data before making changes to PE_Enable_TPS.")
            sw2.WriteLine("  ")
            sw2.WriteLine("  ")
        End If

        sw2.WriteLine("      ======         Change Table Description        =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The following table explains the suggested changes.  It contains:")
        sw2.WriteLine("MAP kPa - This corresponds to the MAP kPa row in the VE table")
        sw2.WriteLine("RPM Cell - This corresponds to the RPM column in the VE table")
        sw2.WriteLine("Old Value - the value from the imported VE table")
        sw2.WriteLine("Average FT - This is the average Fuel Trim calculated from the imported " & _
                          "scan file")
        sw2.WriteLine("Adjustment Amount - the adjustment amount to be applied to the current VE cell")
        sw2.WriteLine("Suggested Change - This is the new value for the current VE Cell")
        sw2.WriteLine("Hits - This is the number of times a non-zero fuel trim was logged " & _
                          "in this cell")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("      ======     How adjustments were calculated     =====  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("The Adjustment Amount is calculated by figuring the average Fuel Trim " & "for")
        sw2.WriteLine("each cell in the VE table, then applying it as a % to the VE table value." & _
            vbCrLf)
        sw2.WriteLine("  ")
        sw2.WriteLine("The following list shows the suggested changes only." & vbCrLf & _
            "  ** Any cells not listed were left unchanged.")
        sw2.WriteLine("  ")
        sw2.WriteLine("  ")
        sw2.WriteLine("MAP kPa  |  RPM Cell  |  Old Value  |  Average FT  |  Adjustment Amount  |  New Value   |  Hits  ")
        sw2.WriteLine("=======================================================================================================")

        For kpaStep = 0 To 14
            ' Row kpaStep is labelled kpaStep x 10, so row 0 is 0 kPa and row 14 is 140 kPa.
            RowString = "kPa " & (kpaStep * 10)
            If PublicVariables.ShowVEDetails Then DetailsRowString = "kPa " & (kpaStep * 10)
            For rpmStep = 0 To 16
                ' Same hit rule as ExportVEChanges: at least HitCountOption hits and at least one.
                If myArray(0, kpaStep, rpmStep) >= PublicVariables.HitCountOption And myArray(0, kpaStep, rpmStep) > 0 Then
                    FTave = myArray(1, kpaStep, rpmStep) / myArray(0, kpaStep, rpmStep)
                    myArray(3, kpaStep, rpmStep) = FTave
                    DetailsRowString = DetailsRowString & "," & myArray(3, kpaStep, rpmStep).ToString

                    ' An average of -2 on VE 60 with modifier 50 gives -2/100 × 60 × 0.5 = -0.6,
                    ' so the new value is 59.4.
                    CellAdjust = FTave / 100 * PublicVariables.VETable(kpaStep, rpmStep)
                    CellAdjust = CellAdjust * (PublicVariables.ModificationModifier / 100)
                    myArray(4, kpaStep, rpmStep) = CellAdjust

                    averageWidth = 15
                    If FTave < 0 Then
                        oldValueWidth = 14 : adjustmentWidth = 23
                    Else
                        oldValueWidth = 15 : adjustmentWidth = 22
                    End If

                    Dim SkipCell As Boolean

                    SkipCell = False

                    '
                    ' Is this a VarianceScan
                    '
                    If PublicVariables.VarienceEnabled = True Then
                        If myArray(3, kpaStep, rpmStep) < PublicVariables.VarienceHigh And _
                           myArray(3, kpaStep, rpmStep) > PublicVariables.VarienceLow Then
                            SkipCell = True

                        End If
                    End If

                    'Set the new value and backup value
                    '
                    If SkipCell = True Then
                        MakeCell = PublicVariables.VETable(kpaStep, rpmStep)
                        myArray(4, kpaStep, rpmStep) = 0
                        averageWidth = 16
                        adjustmentPadding = adjustmentWidth - 2
                    Else
                        MakeCell = PublicVariables.VETable(kpaStep, rpmStep) + CellAdjust
                        adjustmentPadding = adjustmentWidth - CellAdjust.ToString.Length
                    End If

                    myArray(5, kpaStep, rpmStep) = MakeCell
                    sw2.WriteLine("  " & kpaStep * 10 & Space(11 - (kpaStep * 10).ToString.Length) & _
                        (rpmStep * 400).ToString & Space(11 - (rpmStep * 400).ToString.Length) & _
                        PublicVariables.VETable(kpaStep, rpmStep).ToString & Space(oldValueWidth - PublicVariables.VETable(kpaStep, rpmStep).ToString.Length) & _
                        myArray(3, kpaStep, rpmStep).ToString & Space(averageWidth - myArray(3, kpaStep, rpmStep).ToString.Length) & _
                        myArray(4, kpaStep, rpmStep).ToString & Space(adjustmentPadding) & _
                        myArray(5, kpaStep, rpmStep).ToString & Space(16 - MakeCell.ToString.Length) & myArray(0, kpaStep, rpmStep).ToString)
                Else
                    'No hits were found for this cell so leave it alone
                    FTave = 10000
                    MakeCell = PublicVariables.VETable(kpaStep, rpmStep)
                    myArray(3, kpaStep, rpmStep) = 0
                    myArray(5, kpaStep, rpmStep) = MakeCell
                End If
                ' 10000 marks a cell without enough hits, as in ExportVEChanges.
                If FTave = 10000 Then
                    myArray(3, kpaStep, rpmStep) = 0
                    myArray(4, kpaStep, rpmStep) = 0
                    DetailsRowString = DetailsRowString & ",-"
                End If
                RowString = RowString & "," & MakeCell.ToString
            Next
            If PublicVariables.ShowVEDetails Then debugfile.WriteLine(DetailsRowString)
            sw.WriteLine(RowString)
        Next

        'close the files, providing that the innards are flushed properly...
        sw.Close()
        sw2.Close()

        If PublicVariables.BinaryFileLoaded Then

            ' Written column by column: the 15 MAP rows of each of the 17 RPM columns, two bytes
            ' per cell, first hex pair first.
            TableInformation.Get_VE_Table_Info(PublicVariables.Current_OSID)
            Dim VE_Location As Long = Convert.ToInt32(Bin_Mod.Table_Location, 16)

            For rpmStep = 0 To 16
                For kpaStep = 0 To 14
                    hexValue = Bin_Mod.AdjustBinaryValue(myArray(5, kpaStep, rpmStep), False)
                    PublicVariables.BinaryFile(VE_Location) = Convert.ToInt32(hexValue.Substring(0, 2), 16)
                    VE_Location = VE_Location + 1
                    PublicVariables.BinaryFile(VE_Location) = Convert.ToInt32(hexValue.Substring(2, 2), 16)
                    VE_Location = VE_Location + 1
                Next
            Next
            MessageBox.Show("The updates to the VE Table have been stored." & _
                vbCrLf & vbCrLf & "To use the new binary file, be sure to click File -> Save Binary", "Saved", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            PublicVariables.BinaryFileChanged = True
        End If

        If PublicVariables.ShowVEDetails = True Then
            debugfile.WriteLine("Average,Fuel Trim , , , , , , , , , , , , , , , , , , ")
            debugfile.WriteLine(" , , , , , , , , , , , , , , , , , , , ")
            For kpaStep = 0 To 14
                RowString = "kPa " & (kpaStep * 10)
                For rpmStep = 0 To 16
                    If Not myArray(4, kpaStep, rpmStep) = 0 Then
                        RowString = RowString & "," & myArray(4, kpaStep, rpmStep).ToString
                    Else
                        RowString = RowString & ",-"
                    End If
                Next
                debugfile.WriteLine(RowString)
            Next
            debugfile.WriteLine("Adjustment,Amount , , , , , , , , , , , , , , , , , , ")
            debugfile.WriteLine(" , , , , , , , , , , , , , , , , , , , ")
            debugfile.Close()
            ' Appends the comparison of old and new tables to the details file.
            SaveVEVariance(debugfilepath, True)
        End If

        blnReturn = True
        If MessageBox.Show("Finished exporting " & vbCrLf & SaveFileAs & vbCrLf & _
                vbCrLf & "An explanation of the changes has been saved as" & _
                vbCrLf & reportPath & vbCrLf & "Do you want to view the report now?", "Open Report?", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Shell("notepad.exe " & reportPath, AppWinStyle.MaximizedFocus)
        End If

        Return blnReturn
    End Function
    ''' <summary>
    ''' Writes, for every VE cell, the percent change between VECompareTable and VETable, followed
    ''' by an average over the changed cells. With addtoexisting it appends to SavePath and first
    ''' reloads the table at NewVEPath into VECompareTable; otherwise it starts a new file with the
    ''' RPM header. The row count and labels follow the VE_Start_Value setting: 13 rows from 20 kPa,
    ''' or 15 rows from 0 kPa.
    ''' </summary>
    Public Function SaveVEVariance(ByVal SavePath As String, Optional ByVal addtoexisting As Boolean = False) As Boolean
        PublicVariables.VEDetailsPath = ""
        Dim i As Integer
        Dim blnReturn As Boolean
        Dim FTave As Single
        Dim FTtotal As Single
        Dim icount As Integer
        Dim j As Integer
        Dim tempstr As String
        Dim last_line As Integer
        ' Opening with addtoexisting True appends, so the export's details stay above the
        ' comparison.
        Dim sw As StreamWriter = New StreamWriter(SavePath, addtoexisting)
        If addtoexisting = True Then
            PublicVariables.VEDetailsPath = SavePath
            Call ImportVETable(PublicVariables.NewVEPath, True)
            sw.WriteLine(" , , , , , , , , , , , , , , , , , ")
            sw.WriteLine(" , , , , , , , , , , , , , , , , , ")
        Else
            sw.WriteLine(",RPM 0,RPM 400,RPM 800,RPM 1200,RPM 1600,RPM 2000,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")
        End If

        If ReadINI.sGetINI(PublicVariables.s_File_Path, "Main", "VE_Start_Value", "20") = "20" Then
            last_line = 12
        Else
            last_line = 14
        End If

        For j = 0 To last_line
            If last_line = 12 Then
                tempstr = "kPa " & ((j + 2) * 10)
            Else
                tempstr = "kPa " & (j * 10)
            End If


            For i = 0 To 16
                If (PublicVariables.VECompareTable(j, i) - PublicVariables.VETable(j, i)) = 0 Then
                    FTave = 0
                Else
                    ' The change is a fraction of the old value: old 80 and new 82.4 give 0.03,
                    ' written as 3 after the × 100.
                    FTave = (PublicVariables.VECompareTable(j, i) - PublicVariables.VETable(j, i)) / PublicVariables.VETable(j, i)
                End If

                ' Rounding to five decimals through Format and Val means a change below 0.000005
                ' counts as none and shows "-"; only the others go into the total and the count.
                If Val(Format(FTave, "###.#####")) <> 0 Then
                    FTtotal += FTave
                    icount += 1
                    tempstr = tempstr & "," & Format(FTave * 100, "###.#####")
                Else
                    tempstr = tempstr & ",-"
                End If

            Next i
            sw.WriteLine(tempstr)
        Next j
        ' The average covers changed cells only: changes of 3% and -1% average to 1%.
        sw.WriteLine("Average,Change," & Format(FTtotal / icount * 100, "###.#####") & "% , , , , , , , , , , , , , , , ,")
        sw.Close()

        Return blnReturn
    End Function
    ''' <summary>
    ''' Builds an estimated VE table from MAF, MAP, RPM and IAT and writes it to NewVE.csv in the
    ''' program folder, using the same 13 MAP rows from 20 kPa and 17 RPM columns as
    ''' ExportVEChanges. Each scan row's grams per second comes from a MAF table row near its
    ''' frequency, and Cell_Calculations.EstimatedVE turns that, IAT and RPM into a VE that is
    ''' summed per cell. Cells with more than one row get the average; the rest fall back to VETable
    ''' when it is loaded or to a fixed value.
    ''' </summary>
    Public Function CreateNewVETable()
        Dim mapValue As Single
        Dim rpmValue As Single
        Dim mafValue As Single
        Dim tableHertz As Single
        Dim gramsPerSecond As Single
        Dim estVE As Single
        Dim c As Integer
        Dim n As Integer
        Dim b As Integer
        Dim rpmStep As Integer
        Dim rpmCol As Integer
        Dim nearestRpm As Integer
        Dim kpaRow As Integer
        Dim nearestKpa As Integer
        Dim kpaStep As Integer
        Dim rpmPID As Integer = 1000
        Dim LoadPID As Integer = 1000
        Dim iatpid As Integer = 1000
        Dim mafpid As Integer = 1000
        Dim VE_Total(5, 13, 17) As Single
        Dim RowString As String
        Dim sw As StreamWriter

        For c = 0 To PublicVariables.ScanDataColumnCount

            If PublicVariables.ScanData(c, 0).ToUpper = "MAF" Then
                mafpid = c
            End If
            If PublicVariables.ScanData(c, 0).ToUpper = "MAP(KPA)" Then
                LoadPID = c
            End If
            If PublicVariables.ScanData(c, 0).ToUpper = "RPM" Then
                rpmPID = c
            End If
            If PublicVariables.ScanData(c, 0).ToUpper = "IAT" Then
                iatpid = c
            End If
        Next
        ' All four columns are required; 1000 means not found.
        If mafpid = 1000 Or LoadPID = 1000 Or rpmPID = 1000 Or iatpid = 1000 Then
            MsgBox("Can not create VE table - missing PID(s).")
            Exit Function
        End If

        Try
            sw = New StreamWriter(Application.StartupPath & "\NewVE.csv")
            sw.WriteLine(",RPM 0,RPM 400,RPM 800,RPM 1200,RPM 1600,RPM 2000,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Function
        End Try

        For n = 1 To PublicVariables.ScanDataRowCount - 1
            mapValue = Val(PublicVariables.ScanData(LoadPID, n))
            rpmValue = Val(PublicVariables.ScanData(rpmPID, n))
            kpaRow = 0
            rpmCol = 0

            If rpmValue < 6400 Then
                For rpmStep = 0 To 6400 Step 400
                    If rpmValue - rpmStep >= -199.99 And rpmValue - rpmStep <= 199.99 Then
                        nearestRpm = rpmStep
                        Exit For
                    End If
                    rpmCol = rpmCol + 1
                Next
            Else
                nearestRpm = 6400
                rpmCol = 16
            End If

            If mapValue > 20 And mapValue < 140 Then
                ' Matches a 10 kPa row within 5, as the VE exports do.
                For kpaStep = 20 To 140 Step 10
                    If mapValue - kpaStep >= -5 And mapValue - kpaStep <= 5 Then
                        nearestKpa = kpaStep
                        Exit For
                    End If
                    kpaRow = kpaRow + 1
                Next
            Else
                If mapValue <= 20 Then
                    nearestKpa = 20
                    kpaRow = 0
                End If
                If mapValue >= 140 Then
                    nearestKpa = 140
                    kpaRow = 12
                End If
            End If

            For b = 0 To 80
                mafValue = Val(PublicVariables.ScanData(mafpid, n))
                tableHertz = Val(PublicVariables.MAFTable(0, b))
                ' The loop does not exit on a match, so the last matching MAF row supplies
                ' gramsPerSecond. It is that row's table value, not interpolated. With no match,
                ' gramsPerSecond keeps the previous scan row's value.
                If mafValue - tableHertz >= -62.5 And mafValue - tableHertz <= 62.5 Then gramsPerSecond = PublicVariables.MAFTable(1, b)
            Next
            ' Every row counts toward its cell; no filters apply here.
            VE_Total(0, kpaRow, rpmCol) = VE_Total(0, kpaRow, rpmCol) + 1
            estVE = Cell_Calculations.EstimatedVE(PublicVariables.ScanData(iatpid, n), PublicVariables.ScanData(rpmPID, n), gramsPerSecond)
            ' The estimate is stored divided by 100, so an estimated VE of 84 adds 0.84.
            VE_Total(2, kpaRow, rpmCol) = VE_Total(2, kpaRow, rpmCol) + (estVE / 100)
        Next
        For kpaStep = 0 To 12
            RowString = "kPa " & ((kpaStep + 2) * 10)

            For rpmStep = 0 To 16
                ' A cell needs more than one row: rows estimating 82, 84 and 86 give (0.82 + 0.84
                ' + 0.86) / 3 = 0.84, while a cell with a single row falls back.
                If VE_Total(0, kpaStep, rpmStep) > 1 Then
                    estVE = VE_Total(2, kpaStep, rpmStep) / VE_Total(0, kpaStep, rpmStep)
                Else
                    If PublicVariables.VELoaded = True Then
                        estVE = PublicVariables.VETable(kpaStep, rpmStep)
                    Else
                        ' Fixed fallback used when no VE table is loaded.
                        estVE = 0.80004877!
                    End If
                End If
                RowString = RowString & "," & estVE.ToString
            Next rpmStep
            sw.WriteLine(RowString)
        Next kpaStep
        sw.Close()

    End Function
End Module
