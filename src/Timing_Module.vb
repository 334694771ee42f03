' Builds and edits a spark-timing table from logged scan data, keeping every table in the shared
' Spark_Data array, indexed by load row, RPM column and layer. A CSV table is imported into a
' caller-chosen layer and a working copy in layer 4. AddKRData then fills per-cell knock retard,
' spark, throttle and speed figures from ScanData. Remove_Timing and Add_Timing change layer 4
' according to the public option fields, which must be set before they run. ExportTimingChanges or
' the binary writers then send layer 4 out, while a settings file made by WriteNewConfigFile
' stores stock tables, per-cell variance and the running total of timing removed for KR.
Option Strict Off
Option Explicit On

Imports System.IO

Module Timing_Module

    ''' <summary>
    ''' Layers as used in this module: 0 average KR per cell, 1 maximum KR, 2 average logged spark,
    ''' 3 the base table Remove_Timing subtracts from, 4 the working table that is edited and
    ''' exported, 5 average TP %, 6 average MPH. Rows 0-16 are load cells and columns 0-20 RPM
    ''' cells; column 21 is never written here, and Customize_Table can overwrite any layer it is
    ''' given.
    ''' </summary>
    Public Spark_Data(16, 21, 7) As Single
    ''' <summary>
    ''' Read by WriteNewConfigFile after frmMBTSDialog closes: 1 imports an MBTS table, 2 records
    ''' its path as "NA", 3 abandons setup.
    ''' </summary>
    Public MBTSDiagResult As Integer

    Public TimingOption As Integer

    ''' <summary>
    ''' Percentage of a cell's KR that Remove_Timing takes off the table; 50 removes half of the KR
    ''' in degrees.
    ''' </summary>
    Public Percent_To_Remove_For_KR As Single
    Public Add_With_KR As Boolean
    Public Add_With_KR_History As Boolean
    Public Remove_With_No_KR As Boolean
    ''' <summary>
    ''' Chooses which KR layer Remove_Timing uses: True reads the per-cell maximum (layer 1), False
    ''' the average (layer 0).
    ''' </summary>
    Public Use_MAX_KR As Boolean
    ''' <summary>
    ''' When True, Remove_Timing skips cells whose chosen KR is below Selective_KR_Amount.
    ''' </summary>
    Public Selective_KR_Value As Boolean = False
    Public Selective_KR_Amount As Single = 1
    Public Timing_To_Add As Single
    Public Smooth_Surrounding_Cells As Boolean
    ''' <summary>
    ''' When enabled the limiter works in opposite directions: Remove_Timing only touches cells
    ''' whose average logged spark is at least Timing_Limiter_Value, and Add_Timing only those at or
    ''' below it.
    ''' </summary>
    Public Enable_Timing_Limiter As Boolean = True
    ''' <summary>
    ''' Set by AddKRData from a user prompt whenever a TP % column exists; when True, rows with TP
    ''' below the configured Min_KR_TPS add no KR.
    ''' </summary>
    Public spk_SkipLowTP As Boolean = True
    ''' <summary>
    ''' Add_Timing treats a cell with zero average logged spark (layer 2) as not scanned.
    ''' </summary>
    Public Skip_Non_Scanned_Cells As Boolean = True
    ''' <summary>
    ''' Add bounds are mg/cyl and RPM values, turned into cell indexes by get_mgcylcell and
    ''' Get_VE_RPM_Cell, and inclusive at both ends.
    ''' </summary>
    Public Use_Range_To_Add As Boolean
    Public Add_Mg_Sec_Range_Low As Single
    Public Add_Mg_Sec_Range_High As Single
    Public Add_RPM_Range_Low As Single
    Public Add_RPM_Range_High As Single
    ''' <summary>
    ''' Remove bounds; Remove_Timing applies them when either Use_Range_To_Add or
    ''' Use_Range_To_Remove is True.
    ''' </summary>
    Public Use_Range_To_Remove As Boolean
    Public Remove_Mg_Sec_Range_Low As Single
    Public Remove_Mg_Sec_Range_High As Single
    Public Remove_RPM_Range_Low As Single
    Public Remove_RPM_Range_High As Single
    Public Timing_Limiter_Value As Single

    Public strScanFilter As String
    Public strPIDFormat As String

    ''' <summary>
    ''' Reads a CSV table into a new 17 x 22 array and returns it without touching Spark_Data. Each
    ''' row fills columns 0-20 from fields 1-21, ignoring the label in field 0. Reading stops after
    ''' 17 rows, at end of file, or right after the row labelled "Mg/Cylinder 680" has been stored.
    ''' If the file cannot be opened a zeroed array comes back; a parse error shows a message and
    ''' returns whatever rows were read. An empty path returns Nothing.
    ''' </summary>
    Public Function Import_Timing_Table(ByVal PathToTable As String) As Array
        'This import is for the stock 360 Spark table.

        If PathToTable = "" Then Exit Function

        Dim i As Integer
        Dim AddOne As Boolean
        Dim RowString As String
        Dim Rows As Integer
        Dim MySplitArray As Array
        Dim Table_Array(16, 21) As Single
        AddOne = False

        Dim sr As StreamReader
        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import Timing table from:" & vbNewLine & PathToTable & vbNewLine & vbNewLine & ex.Message)
            Return (Table_Array)
        Finally
        End Try

        ' Discards the header line of RPM labels.
        RowString = sr.ReadLine
        Try
            ' At most 17 rows (0-16) are read, matching the table's first dimension.
            For Rows = 0 To 16
                RowString = sr.ReadLine

                If RowString = Nothing Then Exit For
                MySplitArray = RowString.Split(",")
                ' Flags the last load row; the loop still stores this row before exiting below.
                If MySplitArray(0) = "Mg/Cylinder 680" Then AddOne = True
                For i = 0 To 20
                    ' Fields convert to Single implicitly under Option Strict Off, so a
                    ' non-numeric field throws and lands in the Catch below.
                    Table_Array(Rows, i) = MySplitArray(i + 1)
                Next
                'Change when new tables with more Mg/Cyl rows are created.
                If AddOne = True Then Exit For
            Next

        Catch ex As Exception
            MsgBox("There was an error importing the Timing table from:" & vbNewLine & PathToTable & vbNewLine & vbNewLine & ex.Message)
        Finally
        End Try

        sr.Close()
        Return (Table_Array)
    End Function

    ''' <summary>
    ''' Parses like Import_Timing_Table but writes straight into Spark_Data layer Table_Index and,
    ''' when Add4 is True, also into layer 4, so the working table starts as a copy of the import.
    ''' Returns True only if parsing finished. Whether or not the file opened, it then runs
    ''' AddKRData so the KR, spark, TP and MPH layers match the loaded scan; only an empty path
    ''' returns before that.
    ''' </summary>
    Public Function ImportTimingTable(ByVal PathToTable As String, ByVal Table_Index As Integer, Optional ByVal Add4 As Boolean = True) As Boolean

        'This import is for the stock 360 Spark table.

        If PathToTable = "" Then Exit Function

        Dim i As Integer
        Dim rows As Integer
        Dim AddOne As Boolean
        Dim RowString As String
        AddOne = False
        Dim MySplitArray As Array

        Dim sr As StreamReader
        Try
            sr = New StreamReader(PathToTable)
        Catch ex As Exception
            MsgBox("Can not import Timing table from:" & vbNewLine & PathToTable & vbNewLine & vbNewLine & ex.Message)
            ImportTimingTable = False
            ' Skips the parse and the Close, since sr was never opened, but still reaches the KR
            ' refresh.
            GoTo Add_KR_Data
        Finally
        End Try

        RowString = sr.ReadLine
        Try
            For rows = 0 To 16
                RowString = sr.ReadLine

                If RowString = Nothing Then Exit For
                MySplitArray = RowString.Split(",")
                If MySplitArray(0) = "Mg/Cylinder 680" Then AddOne = True
                For i = 0 To 20
                    Spark_Data(rows, i, Table_Index) = MySplitArray(i + 1)
                    If Add4 Then Spark_Data(rows, i, 4) = MySplitArray(i + 1)
                Next
                'Change when new tables with more Mg/Cyl rows are created.
                If AddOne = True Then Exit For
            Next

            ImportTimingTable = True
        Catch ex As Exception
            MsgBox("There was an error importing the Timing table from:" & vbNewLine & PathToTable & vbNewLine & vbNewLine & ex.Message)
            ImportTimingTable = False
        Finally
        End Try

        sr.Close()

Add_KR_Data:
        ' AddKRData returns False both when a guard flag is off and when required PIDs are
        ' missing, so this message can appear even when the table itself imported correctly.
        If AddKRData() = False Then
            MsgBox("Could not add KR data for spark table")
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the per-cell scan statistics from ScanData, whose row 0 holds PID names and whose
    ''' later rows hold samples, addressed as ScanData(column, row). Each usable row is placed in a
    ''' load cell and an RPM cell; KR, spark, MPH and TP are summed and counted per cell, then
    ''' averaged. Results go to layers 0 (average KR), 1 (maximum KR), 2 (spark), 5 (TP) and 6
    ''' (MPH), and cells with no samples become 0. It returns False without changing Spark_Data when
    ''' a guard flag is off or a required column is missing.
    ''' </summary>
    Public Function AddKRData() As Boolean
        If ScanLoaded = False Then Exit Function
        If MAFLoaded = False Then Exit Function
        If SparkDataEnabled = False Then Exit Function

        Dim RowCount As Integer
        Dim mprow As Integer
        Dim mprpm As Single
        Dim mpmaf As Single
        Dim CellCount As Integer
        Dim RECount As Integer
        Dim KRCell As Single
        Dim STFTCell As Single
        Dim LTFTCell As Single
        Dim LoadCell As Single
        Dim RPMCell As Single
        Dim KRCount(16, 20, 2) As Single
        Dim SparkCount(16, 20, 2) As Single
        Dim TPsCount(16, 20, 2) As Single
        Dim MPHCount(16, 20, 2) As Single
        ' 1000 marks a column as not found; later tests use < 100 or > 100 to tell found from
        ' missing.
        Dim MafColumn As Integer = 1000
        Dim RpmColumn As Integer = 1000
        Dim SparkColumn As Integer = 1000
        Dim KRColumn As Integer = 1000
        Dim ColumnCount As Integer
        Dim ColumnNumber As Integer
        Dim Result As DialogResult
        Dim TpsColumn As Integer = 1000
        Dim STFTColumn As Integer = 1000
        Dim mphColumn As Integer = 1000
        Dim LTFTColumn As Integer = 1000
        Dim RowNumber As Integer
        Dim ColVal As Integer
        ' Minimum TP % for counting KR, read from the settings file's Main section with a default
        ' of 1.
        Dim MinKRTPS As Single = Val(ReadINI.sGetINI(Config_File_Path, "Main", "Min_KR_TPS", "1"))

        ' Checks every header cell; if a name repeats, the last matching column wins.
        For ColumnCount = 0 To ScanDataColumnCount
            'Determine the column number for the RPM values
            If ScanData(ColumnCount, 0) = "RPM" Then
                RpmColumn = ColumnCount
            End If
            'Determine the column number for the MAF values
            If ScanData(ColumnCount, 0) = "MAF" Then
                MafColumn = ColumnCount
            End If
            'Determine the column number for the Spark values
            If ScanData(ColumnCount, 0) = "Spark" Then
                SparkColumn = ColumnCount
            End If
            'Determine the column number for the KR values
            If ScanData(ColumnCount, 0) = "KR" Then
                KRColumn = ColumnCount
            End If
            'Determine the column number for the TPS values
            If ScanData(ColumnCount, 0) = "TP %" Then
                TpsColumn = ColumnCount
            End If
            'Determine the column number for the MPH values
            If ScanData(ColumnCount, 0) = "MPH" Then
                mphColumn = ColumnCount
            End If
            'Determine the column number for the LTFT/STFT values
            If ScanData(ColumnCount, 0).ToUpper = "LTFT" Then
                LTFTColumn = ColumnCount
            End If
            If ScanData(ColumnCount, 0).ToUpper = "STFT" Then
                STFTColumn = ColumnCount
            End If
        Next

        'Check to see if the required values are present:
        If MafColumn = 1000 Or RpmColumn = 1000 Or SparkColumn = 1000 Or KRColumn = 1000 Then
            If RpmColumn = 1000 Then
                MessageBox.Show("The RPM PID was not included in the imported scan." & vbNewLine & vbNewLine & "No calculations can be made...", "Missing PID", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            If MafColumn = 1000 Then
                MessageBox.Show("The MAF PID was not included in the imported scan." & vbNewLine & vbNewLine & "No calculations can be made...", "Missing PID", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return False 'These columns are needed to collect the KR Value correctly
        End If

        ' The TP filter question is only asked when a TP % column exists; otherwise spk_SkipLowTP
        ' keeps its previous value but has no effect, because the filter below also requires the
        ' column.
        If TpsColumn < 100 Then
            Result = MessageBox.Show("When calculating KR per cell, do you want to exclude cell from" & vbNewLine & "the scan data where the TP is less than " & MinKRTPS & "%?" & vbNewLine & vbNewLine & "This could help reduce unwanted adjustments for KR during decell.", "KR Filter", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Result = Windows.Forms.DialogResult.Yes Then
                spk_SkipLowTP = True
            Else
                spk_SkipLowTP = False
            End If
        End If

        Dim i As Integer
        Dim j As Integer
        ' Layer 1 holds a running maximum, so it must start at zero before the scan pass; the
        ' other layers are overwritten wholesale after it.
        For i = 0 To 16
            For j = 0 To 20
                Spark_Data(i, j, 1) = 0
            Next
        Next

        RowCount = 1
        ' Row 0 holds headers, so samples start at row 1.
        For RowNumber = RowCount To ScanDataRowCount - 1
            MPMAF = Val(ScanData(MafColumn, RowNumber))
            MPRPM = Val(ScanData(RpmColumn, RowNumber))
            ' Rows below 300 RPM or with MAF below 1440 are left out of KR and all averages.
            If MPRPM < 300 Or MPMAF < 1440 Then
                Continue For
            End If
            CellCount = GetSparkMgCylCell(MPRPM, MPMAF, 4)
            RECount = Get_VE_RPM_Cell(MPRPM, True)
            ' A row is kept out of KR only when the filter is on, a TP column exists and its TP is
            ' below MinKRTPS. With MinKRTPS 1, a row at 0.5% TP adds no KR but still adds to the
            ' spark, MPH and TP averages below.
            If Not (spk_SkipLowTP = True And TpsColumn < 100 AndAlso Val(ScanData(TpsColumn, RowNumber)) < MinKRTPS) Then
                ' Zero-KR rows are not counted, so layer 0 averages knock events only: rows of 2
                ' and 4 degrees plus ten rows of 0 give 6 / 2 = 3, not 0.5.
                If Not Val(ScanData(KRColumn, RowNumber)) = 0 Then

                    KRCount(CellCount, RECount, 0) = KRCount(CellCount, RECount, 0) + Val(ScanData(KRColumn, RowNumber))
                    KRCount(CellCount, RECount, 1) = KRCount(CellCount, RECount, 1) + 1
                    ' Keeps the largest KR seen in this cell.
                    If Spark_Data(CellCount, RECount, 1) < Val(ScanData(KRColumn, RowNumber)) Then Spark_Data(CellCount, RECount, 1) = Val(ScanData(KRColumn, RowNumber))

                End If
            End If

            'Spark from scan data
            If SparkColumn < 100 Then
                SparkCount(CellCount, RECount, 0) = SparkCount(CellCount, RECount, 0) + Val(ScanData(SparkColumn, RowNumber))
                SparkCount(CellCount, RECount, 1) = SparkCount(CellCount, RECount, 1) + 1
            End If

            'MPH from scan data
            If mphColumn < 100 Then
                MPHCount(CellCount, RECount, 0) = MPHCount(CellCount, RECount, 0) + Val(ScanData(mphColumn, RowNumber))
                MPHCount(CellCount, RECount, 1) = MPHCount(CellCount, RECount, 1) + 1
            End If

            'TP %
            If TpsColumn < 100 Then
                TpsCount(CellCount, RECount, 0) = TpsCount(CellCount, RECount, 0) + Val(ScanData(TpsColumn, RowNumber))
                TpsCount(CellCount, RECount, 1) = TpsCount(CellCount, RECount, 1) + 1
            End If

        Next

        ' Turns the sums into averages; a cell with no samples gets 0 instead of a division by
        ' zero.
        For CellCount = 0 To 16
            For RECount = 0 To 20
                If KRCount(CellCount, RECount, 1) > 0 Then
                    Spark_Data(CellCount, RECount, 0) = KRCount(CellCount, RECount, 0) / KRCount(CellCount, RECount, 1)
                Else
                    Spark_Data(CellCount, RECount, 0) = 0
                End If
                If SparkCount(CellCount, RECount, 1) > 0 Then
                    Spark_Data(CellCount, RECount, 2) = SparkCount(CellCount, RECount, 0) / SparkCount(CellCount, RECount, 1)
                Else
                    Spark_Data(CellCount, RECount, 2) = 0
                End If
                If TPsCount(CellCount, RECount, 1) > 0 Then
                    Spark_Data(CellCount, RECount, 5) = TPsCount(CellCount, RECount, 0) / TPsCount(CellCount, RECount, 1)
                Else
                    Spark_Data(CellCount, RECount, 5) = 0
                End If
                If MPHCount(CellCount, RECount, 1) > 0 Then
                    Spark_Data(CellCount, RECount, 6) = MPHCount(CellCount, RECount, 0) / MPHCount(CellCount, RECount, 1)
                Else
                    Spark_Data(CellCount, RECount, 6) = 0
                End If
            Next
        Next

        Return True

    End Function

    Public huh As Boolean

    ''' <summary>
    ''' Fills Spark_Data layer Array_Table with one logged PID per cell, matching header names
    ''' without regard to case. Rows are filtered by ScanDataToUse and placed in cells as in
    ''' AddKRData. They are combined according to PIDDataFormat: 1 maximum, 2 minimum, 3 average, 4
    ''' sum; any other value leaves the layer at zero. Returns False when the PID column is absent.
    ''' </summary>
    Public Function Customize_Table(ByVal Array_Table As Integer, ByVal PID As String) As Boolean
        If ScanLoaded = False Then Exit Function
        If MAFLoaded = False Then Exit Function


        Dim NewValue As Single
        Dim i As Integer
        Dim j As Integer

        Dim PIDCount(16, 20, 2) As Single
        Dim RowCount As Integer
        Dim mprow As Integer
        Dim mprpm As Single
        Dim mpmaf As Single
        Dim CellCount As Integer
        Dim PIDCell As Single
        Dim LoadCell As Single
        Dim RPMCell As Single
        Dim MafColumn As Integer = 1000
        Dim RpmColumn As Integer = 1000
        Dim PIDColumn As Integer = 1000
        Dim KRColumn As Integer = 1000
        Dim ColumnCount As Integer
        Dim ColumnNumber As Integer
        Dim RowNumber As Integer
        Dim ColVal As Integer

        For ColumnCount = 0 To ScanDataColumnCount
            'Determine the column number for the PID
            If ScanData(ColumnCount, 0).ToUpper = PID.ToUpper Then
                PIDColumn = ColumnCount
            End If
            'Determine the column number for the RPM values
            If ScanData(ColumnCount, 0).ToUpper = "RPM" Then
                RpmColumn = ColumnCount
            End If
            'Determine the column number for the MAF values
            If ScanData(ColumnCount, 0).ToUpper = "MAF" Then
                MafColumn = ColumnCount
            End If
            'Determine the column number for the KR values
            If ScanData(ColumnCount, 0).ToUpper = "KR" Then
                KRColumn = ColumnCount
            End If
        Next
        'Check to see if the required values are present:
        If PIDColumn > 100 Then MsgBox("Unable to add this PID to the table") : Return False

        Dim RECount As Integer
        For i = 0 To 16
            For j = 0 To 20
                Spark_Data(i, j, Array_Table) = 0
            Next
        Next

        RowCount = 1
        For RowNumber = RowCount To ScanDataRowCount - 1
            MPMAF = Val(ScanData(MafColumn, RowNumber))
            mprpm = Val(ScanData(RpmColumn, RowNumber))
            ' Rows without RPM or MAF are skipped; unlike AddKRData there are no 300 RPM or 1440
            ' MAF thresholds.
            If mprpm = 0 Or MPMAF = 0 Then Continue For
            ' ScanDataToUse 2 keeps only rows with KR and 3 keeps only rows without KR. Any other
            ' value uses every row. A scan without a KR column (1000) has no rows with KR.
            If ScanDataToUse = 2 And (KRColumn > 100 OrElse Val(ScanData(KRColumn, RowNumber)) = 0) Then Continue For
            If ScanDataToUse = 3 And KRColumn < 100 AndAlso Val(ScanData(KRColumn, RowNumber)) > 0 Then Continue For
            CellCount = GetSparkMgCylCell(mprpm, MPMAF, 4)
            RECount = Get_VE_RPM_Cell(mprpm, True)

            Select Case PIDDataFormat
                Case 1
                    If Val(ScanData(PIDColumn, RowNumber)) > PIDCount(CellCount, RECount, 0) Then PIDCount(CellCount, RECount, 0) = Val(ScanData(PIDColumn, RowNumber))
                Case 2
                    ' A stored 0 counts as no value yet, so the first row sets the starting
                    ' minimum; values 5, 3, 4 leave 3.
                    If PIDCount(CellCount, RECount, 0) = 0 Then PIDCount(CellCount, RECount, 0) = Val(ScanData(PIDColumn, RowNumber))
                    If Val(ScanData(PIDColumn, RowNumber)) < PIDCount(CellCount, RECount, 0) Then PIDCount(CellCount, RECount, 0) = Val(ScanData(PIDColumn, RowNumber))
                Case 3
                    ' Format 3 keeps a sum and a count and divides after the pass; format 4 keeps
                    ' only the sum, so its result grows with the number of rows.
                    PIDCount(CellCount, RECount, 0) = PIDCount(CellCount, RECount, 0) + Val(ScanData(PIDColumn, RowNumber))
                    PIDCount(CellCount, RECount, 1) = PIDCount(CellCount, RECount, 1) + 1
                Case 4
                    PIDCount(CellCount, RECount, 0) = PIDCount(CellCount, RECount, 0) + Val(ScanData(PIDColumn, RowNumber))
            End Select

        Next

        For CellCount = 0 To 16
            For RECount = 0 To 20
                If PIDDataFormat = 3 Then
                    If PIDCount(CellCount, RECount, 1) <> 0 Then
                        ' A count of 0 means no rows landed in the cell, so it stays 0.
                        Spark_Data(CellCount, RECount, Array_Table) = PIDCount(CellCount, RECount, 0) / PIDCount(CellCount, RECount, 1)
                    Else
                        Spark_Data(CellCount, RECount, Array_Table) = 0
                    End If
                Else
                    Spark_Data(CellCount, RECount, Array_Table) = PIDCount(CellCount, RECount, 0)
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Converts a mg/cyl value to a load row index by returning the first of MgCylRange(0..15)
    ''' lying within 20 of it, so if two entries are both within 20 the lower index wins. Values of
    ''' 680 or more always map to row 15. When no entry is close enough the loop runs to completion
    ''' and the result is 16.
    ''' </summary>
    Public Function get_mgcylcell(ByVal mgcyl As Single) As Integer
        Dim x As Integer
        If mgcyl < 680 Then
            For x = 0 To 15
                If mgcyl - MgCylRange(x) >= -20 And mgcyl - MgCylRange(x) <= 20 Then
                    Exit For
                End If
            Next
        Else
            x = 15
        End If
        Return x
    End Function

    ''' <summary>
    ''' Lowers the working table in cells that show knock. For each cell that passes the range,
    ''' selective-KR and limiter tests, the new layer 4 value is the layer 3 value minus
    ''' Percent_To_Remove_For_KR percent of the chosen KR. Example: layer 3 holds 24, maximum KR is
    ''' 3 and the percentage is 50, so 1.5 is removed and layer 4 becomes 22.5. Because it starts
    ''' from layer 3, running it twice yields the same table, while the settings-file history grows
    ''' by 1.5 each time.
    ''' </summary>
    Public Function Remove_Timing(ByVal SaveAs As String) As Boolean
        Dim mgcylcell As Integer
        Dim recell As Integer
        Dim KR As Single
        Dim AtThisTiming As Single
        Dim SparkTo As Single
        Dim PercentToRemove As Single = Percent_To_Remove_For_KR / 100
        Dim BegMgCyl As Integer = get_mgcylcell(Remove_Mg_Sec_Range_Low)
        Dim BegRPM As Integer = Get_VE_RPM_Cell(Remove_RPM_Range_Low, True)
        Dim EndMgCyl As Integer = get_mgcylcell(Remove_Mg_Sec_Range_High)
        Dim EndRPM As Integer = Get_VE_RPM_Cell(Remove_RPM_Range_High, True)
        Dim TotalTimingRemoved As Single
        Dim MaxKRColumn As Integer
        Dim make_sure_is_in_range As Boolean
        ' MaxKRColumn stays 0 when Use_MAX_KR is False, selecting the average-KR layer.
        If Use_MAX_KR = True Then MaxKRColumn = 1
        For mgcylcell = 0 To 16
            For recell = 0 To 20
                ' The in-range test runs when either range option is on, but always uses the
                ' Remove bounds.
                If Use_Range_To_Add = True Or Use_Range_To_Remove = True Then
                    make_sure_is_in_range = False
                    If BegRPM <= recell And EndRPM >= recell Then
                        If BegMgCyl <= mgcylcell And EndMgCyl >= mgcylcell Then
                            make_sure_is_in_range = True
                        End If
                    End If
                End If
                ' Uses the same KR layer as the removal, so the threshold compares like with like.
                If Selective_KR_Value = True And Spark_Data(mgcylcell, recell, MaxKRColumn) < Selective_KR_Amount Then
                    make_sure_is_in_range = False
                End If
                If Enable_Timing_Limiter = True Then
                    ' Cells whose average logged spark is below the limit are left alone;
                    ' RaiseAndLowerTiming sets the limit to 2 for this call.
                    If Spark_Data(mgcylcell, recell, 2) < Timing_Limiter_Value Then make_sure_is_in_range = False
                End If
                If make_sure_is_in_range = False Then Continue For

                ' Cells with no recorded KR keep their current layer 4 value.
                If Not Spark_Data(mgcylcell, recell, MaxKRColumn) = 0 Then
                    AtThisTiming = Spark_Data(mgcylcell, recell, 3)
                    KR = Spark_Data(mgcylcell, recell, MaxKRColumn)
                    KR = KR * PercentToRemove
                    SparkTo = AtThisTiming - KR

                    If Config_File_Exists = True Then
                        ' The settings file keeps a running total per cell under keys such as
                        ' "3-7" (load row, RPM column); Add_Timing reads it to withhold timing
                        ' from cells that have had timing removed.
                        TotalTimingRemoved = Val(ReadINI.sGetINI(Config_File_Path, "Timing_Removed_For_KR", mgcylcell.ToString & "-" & recell.ToString, "0")) + KR
                        ReadINI.writeINI(Config_File_Path, "Timing_Removed_For_KR", mgcylcell.ToString & "-" & recell.ToString, TotalTimingRemoved.ToString)
                    End If

                    Spark_Data(mgcylcell, recell, 4) = SparkTo
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Adds Timing_To_Add degrees to layer 4 in every cell that passes the range, KR-history,
    ''' limiter and scanned-cell tests. Unlike Remove_Timing it adds to the current layer 4 value,
    ''' so calls stack: two calls with 1 degree raise a cell by 2. Cells with KR in layer 1 only
    ''' receive timing when Add_With_KR is True.
    ''' </summary>
    Public Function Add_Timing() As Boolean
        Dim mgcylcell As Integer
        Dim recell As Integer
        Dim BegMgCyl As Integer = get_mgcylcell(Add_Mg_Sec_Range_Low)
        Dim BegRPM As Integer = Get_VE_RPM_Cell(Add_RPM_Range_Low, True)
        Dim EndMgCyl As Integer = get_mgcylcell(Add_Mg_Sec_Range_High)
        Dim EndRPM As Integer = Get_VE_RPM_Cell(Add_RPM_Range_High, True)
        Dim make_sure_is_in_range As Boolean
        For mgcylcell = 0 To 16
            For recell = 0 To 20
                If Use_Range_To_Add = True Then
                    make_sure_is_in_range = False
                    If BegRPM <= recell And EndRPM >= recell Then
                        If BegMgCyl <= mgcylcell And EndMgCyl >= mgcylcell Then
                            make_sure_is_in_range = True
                        End If
                    End If
                End If

                'Select that will not add timing to a cell if KR was removed previously for this cell
                If Config_File_Exists = True Then
                    ' With history blocking on, any cell whose settings-file total of removed
                    ' timing is above 0 is skipped even if the current scan shows no KR there;
                    ' ClearKRHistory resets these totals.
                    If Add_With_KR_History = False Then
                        If Val(ReadINI.sGetINI(Config_File_Path, "Timing_Removed_For_KR", mgcylcell.ToString & "-" & recell.ToString, "0")) > 0 Then
                            make_sure_is_in_range = False
                        End If
                    End If
                End If

                'New timing limiter code
                If Enable_Timing_Limiter = True Then
                    ' Cells whose average logged spark already exceeds the limit get nothing; a
                    ' cell exactly at the limit still qualifies.
                    If Spark_Data(mgcylcell, recell, 2) > Timing_Limiter_Value Then
                        make_sure_is_in_range = False
                    End If
                End If

                'Skip non scanned cells - enabled
                If Skip_Non_Scanned_Cells = True Then
                    ' Layer 2 is 0 when AddKRData found no spark samples for the cell, or when its
                    ' samples averaged 0.
                    If Spark_Data(mgcylcell, recell, 2) = 0 Then
                        make_sure_is_in_range = False
                    End If
                End If

                If make_sure_is_in_range = False Then Continue For

                ' Always tests the maximum-KR layer, whatever Use_MAX_KR says.
                If Not Spark_Data(mgcylcell, recell, 1) = 0 Then

                    If Add_With_KR = True Then
                        Spark_Data(mgcylcell, recell, 4) = Spark_Data(mgcylcell, recell, 4) + Timing_To_Add
                    End If
                Else
                    Spark_Data(mgcylcell, recell, 4) = Spark_Data(mgcylcell, recell, 4) + Timing_To_Add
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes layer 4 as a CSV in the shape Import_Timing_Table reads: a header of 21 RPM labels,
    ''' then 16 rows labelled "Mg/Cylinder" 80 to 680 in steps of 40. Row 16 of Spark_Data is not
    ''' written, and an existing file at SaveAs is replaced.
    ''' </summary>
    Public Function ExportTimingChanges(ByVal SaveAs As String) As Boolean
        Dim mgcylcell As Integer
        Dim recell As Integer
        Dim mgcyl As Integer
        Dim oRow As String
        Dim sw As New StreamWriter(SaveAs)
        ' These 21 labels name columns 0-20; the steps widen from 200 to 400 RPM after 2400.
        sw.WriteLine(",RPM 400,RPM 600,RPM 800,RPM 1000,RPM 1200,RPM 1400,RPM 1600,RPM 1800,RPM 2000,RPM 2200,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")
        mgcyl = 80
        For mgcylcell = 0 To 15
            oRow = "Mg/Cylinder " & mgcyl.ToString
            For recell = 0 To 20
                oRow = oRow & "," & Spark_Data(mgcylcell, recell, 4)
            Next
            sw.WriteLine(oRow)
            ' The label for row n is 80 + 40n, so row 15 is labelled 680, the label
            ' Import_Timing_Table stops at.
            mgcyl = mgcyl + 40
        Next
        sw.Close()
        MessageBox.Show("Finished exporting the new spark table to" & vbNewLine & vbNewLine & SaveAs, "Finished Export", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function

    ''' <summary>
    ''' Guides the user through building a settings file. The stock GFS table is imported and saved
    ''' row by row under Stock_GFS, then frmMBTSDialog decides whether a stock MBTS table is also
    ''' imported. With both tables, each cell's variance (MBTS - GFS) / GFS is saved under
    ''' Table_Varience for Create_MBTS_Table to apply to the edited table. On success the file
    ''' becomes the active Config_File_Path. Cancelling returns False and leaves the active settings
    ''' file unchanged, though keys written before the cancel stay in the file.
    ''' </summary>
    Public Function WriteNewConfigFile(ByVal Config_File_Name As String) As Boolean
        Dim ImportFile As OpenFileDialog
        Dim ImportedTable(16, 21) As Single
        Dim Mgcyl As Integer = 80
        Dim MGCylCell As Integer
        Dim REcell As Integer
        Dim Result As MsgBoxResult
        Dim Stock_Spark_Timing_Array(16, 20, 3) As Single
        Dim Displayed_Msg As String

        Result = MessageBox.Show("First, select the stock Good Fuel Spark table from your current bin.", "Import GFS Table", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        ' Result holds a DialogResult in a MsgBoxResult variable; OK and Cancel have the same
        ' numeric values in both enumerations, so the comparisons here and below line up.
        If Result = MsgBoxResult.Cancel Then Exit Function

        ImportFile = New OpenFileDialog
        ImportFile.Title = "Import Stock Good Fuel Spark Table"
        ImportFile.Filter = "*.csv|*.csv"
        ImportFile.InitialDirectory = LastMafLocation
        If ImportFile.ShowDialog = DialogResult.Cancel Then Exit Function

        If ImportFile.FileName = "" Then Exit Function

        ImportedTable = Import_Timing_Table(ImportFile.FileName)
        ReadINI.writeINI(Config_File_Name, "Data_Paths", "GFS_Table", ImportFile.FileName)

        ' Always True here, since Cancel has already exited.
        If Result = DialogResult.OK Then
            Mgcyl = 80
            For MGCylCell = 0 To 15
                Displayed_Msg = ImportedTable(MGCylCell, 0).ToString
                Stock_Spark_Timing_Array(MGCylCell, 0, 0) = ImportedTable(MGCylCell, 0)
                For REcell = 1 To 20
                    Displayed_Msg = Displayed_Msg & "," & ImportedTable(MGCylCell, REcell)
                    Stock_Spark_Timing_Array(MGCylCell, REcell, 0) = ImportedTable(MGCylCell, REcell)
                Next
                ' Keys are the load labels 80, 120, ... 680, matching ExportTimingChanges; each
                ' value is the cells of that row joined by commas.
                ReadINI.writeINI(Config_File_Name, "Stock_GFS", Mgcyl, Displayed_Msg)
                Mgcyl = Mgcyl + 40
            Next
            Dim MBTSDiag As frmMBTSDialog = New frmMBTSDialog()
            MBTSDiag.ShowDialog()
            ' Choice 3 stops before the settings file is made active, though the GFS keys already
            ' written remain.
            If MBTSDiagResult = 3 Then Exit Function
            If MBTSDiagResult = 2 Then ReadINI.writeINI(Config_File_Name, "Data_Paths", "MBTS_Table", "NA")

            If MBTSDiagResult = 1 Then
                ImportFile = New OpenFileDialog
                ImportFile.Title = "Import Stock Mean Best Torque Spark Table"
                ImportFile.Filter = "*.csv|*.csv"
                ImportFile.InitialDirectory = LastMafLocation
                If ImportFile.ShowDialog = DialogResult.Cancel Then Exit Function

                If ImportFile.FileName = "" Then Exit Function

                ImportedTable = Import_Timing_Table(ImportFile.FileName)
                ReadINI.writeINI(Config_File_Name, "Data_Paths", "MBTS_Table", ImportFile.FileName)
                Mgcyl = 80
                For MGCylCell = 0 To 15
                    Displayed_Msg = ImportedTable(MGCylCell, 0).ToString
                    Stock_Spark_Timing_Array(MGCylCell, 0, 1) = ImportedTable(MGCylCell, 0)
                    For REcell = 1 To 20
                        Displayed_Msg = Displayed_Msg & "," & ImportedTable(MGCylCell, REcell)
                        Stock_Spark_Timing_Array(MGCylCell, REcell, 1) = ImportedTable(MGCylCell, REcell)
                    Next
                    ReadINI.writeINI(Config_File_Name, "Stock_MBTS", Mgcyl, Displayed_Msg)
                    Mgcyl = Mgcyl + 40
                Next
                Dim Diffrence As Single
                Dim Varience As Single
                Mgcyl = 80
                Dim total As String
                For MGCylCell = 0 To 15
                    For REcell = 0 To 20
                        ' Example: GFS 20 and MBTS 25 give 5 / 20 = 0.25; equal values give 0
                        ' without dividing.
                        Diffrence = Stock_Spark_Timing_Array(MGCylCell, REcell, 1) - Stock_Spark_Timing_Array(MGCylCell, REcell, 0)
                        If Diffrence = 0 Then
                            Varience = 0
                        Else
                            Varience = Diffrence / Stock_Spark_Timing_Array(MGCylCell, REcell, 0)
                        End If

                        total = total & Varience.ToString & ","
                    Next
                    ' Drops the trailing comma so the stored row holds exactly 21 values, enough
                    ' for the more-than-20-fields test in Create_MBTS_Table.
                    total = total.Remove(total.Length - 1, 1)
                    ReadINI.writeINI(Config_File_Name, "Table_Varience", Mgcyl.ToString, total)
                    total = ""
                    Mgcyl = Mgcyl + 40
                Next
            End If
            ' From here on Remove_Timing and Add_Timing read and write this file's KR history.
            Config_File_Path = Config_File_Name
            Config_File_Exists = True
            If MBTSDiagResult = 1 Then
                MessageBox.Show("OK, that's it.  The default Spark Table Variance file will be" & vbNewLine & vbNewLine & Config_File_Path & vbNewLine & vbNewLine & "When you make changes to your spark table, the KR History will saved in this file," & vbNewLine & "and the information from the 2 tables you imported can be used to create a new " & vbNewLine & "Mean Best Torque Spark table.", "Configuration Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("OK, that's it.  The default Spark Table Variance file will be" & vbNewLine & vbNewLine & Config_File_Path & vbNewLine & vbNewLine & "When you make changes to your spark table, the KR History will saved in this file.", "Configuration Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Return True

        End If
    End Function

    ''' <summary>
    ''' Asks for a name and builds "&lt;startup folder&gt;\name.stv". It then writes a new settings
    ''' file, loads an existing one, or deletes and rewrites it, looping back to the name prompt
    ''' when the user declines both. An empty name, including a cancelled InputBox, returns False.
    ''' </summary>
    Public Function m_Create_Config_File() As Boolean
        m_Create_Config_File = False
        Dim OverwriteFile As Boolean
        Dim Response As MsgBoxResult
        Dim Config_File_Name As String
        Dim SaveFile As SaveFileDialog

        Response = MessageBox.Show("To create a new Spark Table Variance file, we need to import the stock" & vbNewLine & "Good Fuel Spark and Mean Best Torque Spark tables for the bin file you" & vbNewLine & "are working with.  This information will allow the program to calculate" & vbNewLine & "a new Mean Best Torque Spark table after you have made your timing changes." & vbNewLine & vbNewLine & "Are you ready to continue?", "Create New Configuration File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If Response = MsgBoxResult.No Or Response = MsgBoxResult.Cancel Then
            Exit Function
        End If

Create_Config_File_Start:
        Config_File_Name = InputBox("Enter a name for the new Spark Table Variance file", "Configuration File Setup", "Config1")
        If Config_File_Name = "" Then
            Exit Function
        End If
        ' Only the bare name is asked for; the folder and .stv extension are always added here.
        Config_File_Name = Application.StartupPath & "\" & Config_File_Name & ".stv"
        If File.Exists(Config_File_Name) = False Then
            GoTo Create_Config_File_Continue
        Else
            Response = MessageBox.Show("This file already exists, do you want to use it as your default configuration?", "File Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Response = DialogResult.Yes Then
                Load_Config_File(Config_File_Name)
                GoTo Create_Config_File_End
            Else
                Response = MessageBox.Show("Do you want to overwrite this file?", "Overwrite File", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Response = DialogResult.Yes Then 'Yes remove the file and start the calculations
                    GoTo Create_Config_File_Remove
                Else
                    MessageBox.Show("You will have to choose another name to create a new Spark Table Variance file.", "File Exists", MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    GoTo Create_Config_File_Start
                End If
            End If
        End If

Create_Config_File_Remove:

        ' The old file is removed so keys from the earlier setup do not remain alongside the new
        ' ones.
        File.Delete(Config_File_Name)

Create_Config_File_Continue:

        WriteNewConfigFile(Config_File_Name)

Create_Config_File_End:
        m_Create_Config_File = True

    End Function

    ''' <summary>
    ''' Makes an existing file the active settings file for KR history and MBTS work; it does not
    ''' read or check the file.
    ''' </summary>
    Public Function Load_Config_File(ByVal Config_File_Name As String) As Boolean

        Config_File_Path = Config_File_Name
        Config_File_Exists = True
        MessageBox.Show("The default Spark Table Variance file will be" & vbNewLine & Config_File_Path & vbNewLine & vbNewLine & "When you make modifications to your spark tables, the changes will be saved in this file," & vbNewLine & "and the information from the 2 tables you imported can be used to create a new " & vbNewLine & "Mean Best Torque Spark  table.", "Configuration Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Function

    ''' <summary>
    ''' Scales each cell of the edited table (layer 4) by the stored GFS-to-MBTS variance: new MBTS
    ''' = value + value × variance. Example: layer 4 holds 22 and the variance is 0.25, giving 27.5.
    ''' Rows 0-15 are written to a CSV at SaveAs and, when a binary is loaded and every row
    ''' succeeded, into the binary's MBTS table. A settings file without Table_Varience rows, such
    ''' as one made when the MBTS import was skipped, stops at the first row with a message and
    ''' skips the binary update.
    ''' </summary>
    Public Function Create_MBTS_Table(ByVal SaveAs As String) As Boolean
        If Config_File_Exists = False Then
            Dim Response As DialogResult
            Response = MessageBox.Show("You have to create a Spark Table Variance file before you can create a new MBTS table." & vbNewLine & vbNewLine & "Would you like to create one now?", "Create Config File", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If Response = DialogResult.Yes Then m_Create_Config_File() Else Exit Function
        End If

        Dim Mgcyl As Integer = 80
        Dim MGCylCell As Integer
        Dim REcell As Integer
        Dim ErrorEncountered As Boolean = False
        Dim Array_Line As String
        Dim ResultMessage As String
        Dim sw As StreamWriter
        Dim MyKRCorrectionRanges As Array
        Dim MBTSCorrection As Single
        Dim myNewMBTSValue As String
        Dim Bin_Value As String
        Dim Byte_Location As Long

        Try
            sw = New StreamWriter(SaveAs)
        Catch ex As Exception
            MessageBox.Show("Can not access " & SaveAs & vbNewLine & vbNewLine & ex.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Function
        End Try

        sw.WriteLine(",RPM 400,RPM 600,RPM 800,RPM 1000,RPM 1200,RPM 1400,RPM 1600,RPM 1800,RPM 2000,RPM 2200,RPM 2400,RPM 2800,RPM 3200,RPM 3600,RPM 4000,RPM 4400,RPM 4800,RPM 5200,RPM 5600,RPM 6000,RPM 6400")

        'Calculate the Mean Best Torque Spark
        Dim ArtificialKRTimingCorrection(15, 20) As Single
        Mgcyl = 80
        For MGCylCell = 0 To 15
            Array_Line = "Mg/Cylinder " & Mgcyl.ToString
            MyKRCorrectionRanges = ReadINI.sGetINI(Config_File_Path, "Table_Varience", Mgcyl, 0).Split(",")
            ' A row with 20 or fewer fields cannot supply all 21 RPM columns, so the build stops
            ' here.
            If MyKRCorrectionRanges.Length > 20 Then
                For REcell = 0 To 20
                    MBTSCorrection = Spark_Data(MGCylCell, REcell, 4) + (Spark_Data(MGCylCell, REcell, 4) * Val(MyKRCorrectionRanges(REcell)))
                    ' Rounded to at most five decimals through Format before being stored back as
                    ' Single, so the CSV and the binary get the same value.
                    ArtificialKRTimingCorrection(MGCylCell, REcell) = CStr(Format(MBTSCorrection, "###.#####"))
                    myNewMBTSValue = Format(MBTSCorrection, "###.#####")
                    Array_Line = Array_Line & "," & myNewMBTSValue
                Next
                sw.WriteLine(Array_Line)
                Mgcyl = Mgcyl + 40
            Else
                MsgBox("Can not create a new MBTS table - the spark variance file contains no MBTS data.")
                ErrorEncountered = True
                Exit For
            End If
        Next

        sw.Close()

        'Update the MBTS table in the bin file
        If ErrorEncountered = False And BinaryFileLoaded = True Then
            Get_GFS_Table_Info(Current_OSID)
            ' The MBTS table address comes back as a hex string and is converted to a byte offset
            ' into BinaryFile.
            Byte_Location = System.Convert.ToInt32(GetParameters(CLng(Current_OSID), RT.ret_MBTSLoc), 16)
            ' Writes column by column: for each of the 21 RPM columns, the 16 load rows, each as
            ' two bytes taken from the first four hex digits returned by AdjustBinaryValue, first
            ' pair first. That is 21 × 16 × 2 = 672 bytes from the start offset.
            For REcell = 0 To 20
                For MGCylCell = 0 To 15
                    Bin_Value = AdjustBinaryValue(ArtificialKRTimingCorrection(MGCylCell, REcell), False)
                    BinaryFile(Byte_Location) = System.Convert.ToInt32(Bin_Value.Substring(0, 2), 16)
                    Byte_Location = Byte_Location + 1
                    BinaryFile(Byte_Location) = System.Convert.ToInt32(Bin_Value.Substring(2, 2), 16)
                    Byte_Location = Byte_Location + 1
                Next
            Next
        End If

        If ErrorEncountered = False Then
            If BinaryFileLoaded = True Then
                ResultMessage = "Your new MBTS Table has been exported." & vbNewLine & vbNewLine & "The new MBTS table has also been saved to the bin file in memory." & vbNewLine & "To create a new binfile with these changes, click 'File' and 'Save Binary File'."
                ' Marks the in-memory binary as modified.
                BinaryFileChanged = True
            Else
                ResultMessage = "Your new MBTS Table has been exported."
            End If
            MessageBox.Show(ResultMessage, "Finished", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Function

    ''' <summary>
    ''' Runs a fixed preset: sets the option fields, asks for confirmation, removes 50% of each
    ''' cell's maximum KR, then adds AmountToAdd degrees, and optionally copies layer 4 into the
    ''' in-memory binary's GFS table. Both passes are limited to 80-680 mg/cyl and 1200-6400 RPM.
    ''' Enable_Timing_Limiter and Skip_Non_Scanned_Cells are not set here, so their current values
    ''' apply, and the option fields stay changed after it returns.
    ''' </summary>
    Public Function RaiseAndLowerTiming(ByVal AmountToAdd As Integer) As Boolean
        huh = False
        Use_MAX_KR = True
        Percent_To_Remove_For_KR = 50
        Add_With_KR = False
        Add_With_KR_History = False
        Smooth_Surrounding_Cells = False
        Selective_KR_Value = False
        Selective_KR_Amount = 0.1
        Timing_To_Add = AmountToAdd
        Use_Range_To_Add = True
        Use_Range_To_Remove = False
        Add_Mg_Sec_Range_Low = 80
        Add_Mg_Sec_Range_High = 680
        Add_RPM_Range_Low = 1200
        Add_RPM_Range_High = 6400
        Remove_Mg_Sec_Range_Low = 80
        Remove_Mg_Sec_Range_High = 680
        Remove_RPM_Range_Low = 1200
        Remove_RPM_Range_High = 6400
        Use_MAX_KR = True


        Dim ReturnValue As MsgBoxResult
        ReturnValue = MessageBox.Show("You have clicked SHAZAM!" & vbNewLine & vbNewLine & "This option will:" & vbNewLine & "1. Remove 50% of MAX KR value from all cells that have KR unless the value is less then 2 degrees" & vbNewLine & "2. Add " & Timing_To_Add.ToString & " degree(s) of timing in cells from 1200 RPM to 6400 RPM without current or history KR" & vbNewLine & "          and with the current cell's timing is less than 51 degrees" & vbNewLine & vbNewLine & "These adjustments will only be applied to cells with corresponding scan data" & vbNewLine & vbNewLine & "Are you sure you want to continue?", "Continue with Shazam", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ReturnValue = MsgBoxResult.Yes Then
            ' With the limiter enabled, a limit of 2 makes removal skip cells whose average logged
            ' spark is below 2 degrees; the limit is then raised to 50 so adding skips cells
            ' averaging more than 50.
            Timing_Limiter_Value = 2
            If Remove_Timing("none") = True Then
                Timing_Limiter_Value = 50
                Add_Timing()
            End If
        Else
            Exit Function
        End If

        If BinaryFileLoaded = True Then
            Dim ResultMessage2 As MsgBoxResult
            ResultMessage2 = MessageBox.Show("Do you want to apply the new GFS Table changes to the binary in memory?", "Apply Changes", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            If ResultMessage2 = MsgBoxResult.Yes Then
                Get_GFS_Table_Info(Current_OSID)

                'Write Table Information to Binary File in memory
                Dim Bin_Value As String
                ' Table_Location is read as a hex offset after Get_GFS_Table_Info; the write uses
                ' the same column-major, two-bytes-per-cell layout as Create_MBTS_Table.
                Dim Byte_Location As Long = System.Convert.ToInt32(Table_Location, 16)
                Dim ColumnCounter As Integer
                Dim RowCount As Integer
                For ColumnCounter = 0 To 20
                    For RowCount = 0 To 15
                        Bin_Value = AdjustBinaryValue(Spark_Data(RowCount, ColumnCounter, 4), False)
                        BinaryFile(Byte_Location) = System.Convert.ToInt32(Bin_Value.Substring(0, 2), 16)
                        Byte_Location = Byte_Location + 1
                        BinaryFile(Byte_Location) = System.Convert.ToInt32(Bin_Value.Substring(2, 2), 16)
                        Byte_Location = Byte_Location + 1
                    Next
                Next
                BinaryFileChanged = True
            End If

        End If

        MsgBox("Shazam!")
    End Function

    ''' <summary>
    ''' Resets every per-cell total of timing removed for KR to 0 in the active settings file,
    ''' covering load rows 0-16 and RPM columns 0-20, so Add_Timing no longer withholds timing from
    ''' those cells. Keys already at 0 are not rewritten. Does nothing when no settings file is
    ''' active, but still returns True.
    ''' </summary>
    Public Function ClearKRHistory() As Boolean
        Dim Mgcyl As Integer
        For Mgcyl = 0 To 16
            For ColumnCounter As Integer = 0 To 20
                If Config_File_Exists = True Then
                    If Val(ReadINI.sGetINI(Config_File_Path, "Timing_Removed_For_KR", Mgcyl.ToString & "-" & ColumnCounter.ToString, "0")) <> 0 Then
                        ReadINI.writeINI(Config_File_Path, "Timing_Removed_For_KR", Mgcyl.ToString & "-" & ColumnCounter.ToString, "0")
                    End If
                End If
            Next
        Next
        Return True
    End Function

    Public CancelCustomUpdate As Boolean = False
    ''' <summary>
    ''' Row filter for Customize_Table; the default 1 keeps every row.
    ''' </summary>
    Public ScanDataToUse As Short = 1
    ''' <summary>
    ''' Combination mode for Customize_Table: 1 maximum, 2 minimum, 3 average (the default), 4 sum.
    ''' </summary>
    Public PIDDataFormat As Short = 3

End Module
