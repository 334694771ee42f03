''' <summary>
''' Holds the program's shared state as module-level globals that any form or class can read and
''' write directly. This state covers the loaded binary and scan data, the fuel and timing tables,
''' filter settings, file paths and the flags that record what is loaded. Imported scan data sits in
''' ScanData, indexed by column and then row. GetHeaderIndex finds a column by matching names
''' against row 0 of that array. The arrays are fixed in size, so the count variables such as
''' ScanDataColumnCount are the only record of how much of each is in use.
''' </summary>
Module PublicVariables

    Public BinaryFile() As Byte

    Public CancelOptions As Boolean = False
    Public OpenFileOnStart As String = ""


    'Config file location and open scan file
    Public Config_File_Path As String
    Public Config_File_Exists As Boolean

    ''' <summary>
    ''' Built once when the module initializes, from the executable's folder, so it points to
    ''' OpenIndex.tmf beside the program whatever the current directory is.
    ''' </summary>
    Public s_File_Path As String = Application.StartupPath() & "\OpenIndex.tmf"

    Public BinaryFileLoaded As Boolean = False

    ''' <summary>
    ''' This is the upper bound of the row dimension of ScanData and GridData, so each has rows 0 to
    ''' 50000; with row 0 as ScanData's header row, that leaves 50000 data rows.
    ''' </summary>
    Public Const MaxRecordCount As Integer = 50000

    'General purpose variables
    Public BinaryFilePath As String = ""
    Public BinaryFileChanged As Boolean = False
    Public Current_OSID As String = ""
    Public New_GFS_Saved As Boolean = False

    Public MaxFuelCellNumber As Integer = 4

    'Booleans to prevent massive errors! 
    Public ScanLoaded As Boolean = False
    Public MAFLoaded As Boolean = False
    Public VELoaded As Boolean = False
    Public IFRLoaded As Boolean = False
    Public SparkDataEnabled As Boolean = False
    Public LS1MLog As Boolean = False
    Public AutotapLog As Boolean = False
    Public VEEnabled As Boolean = False
    Public MAFEnabled As Boolean = False

    Public ModificationModifier As Integer = 100

    'MAF options
    Public MafFreqOptionActive As Boolean = False
    Public HighFreqRange As Single = 0
    Public LowFreqRange As Single = 0
    Public STFTOptionEnabled As Boolean = False
    Public STFTOptionActive As Boolean = False
    Public FuelCellFilterEnabled As Boolean = False
    Public FuelCellFilterActive As Boolean = False

    Public FTCellRange(5) As Boolean

    Public HitCountOption As Integer = 0

    Public gScanDataPath As String
    Public gMafTablePath As String
    Public gVETablePath As String
    Public gTimingTablePath As String

    Public ScanDataPath As String
    Public NewDataPath As String

    Public SaveFileName As String

    'Load location variables
    Public LastScanLocation As String
    Public LastMafLocation As String
    Public LastVELocation As String
    Public LastExportLocation As String
    Public LastBinLocation As String

    Public NewVEPath As String
    Public VEDetailsPath As String


    ''' <summary>
    ''' VB declares upper bounds, so each table is 16 by 18 cells (0–15, 0–17), and VECompareTable
    ''' matches VETable cell for cell.
    ''' </summary>
    Public VETable(15, 17) As Single
    Public VECompareTable(15, 17) As Single

    Public MAFTable(2, 82) As String

    ''' <summary>
    ''' The first index is the column (0–50) and the second is the row; GetHeaderIndex treats row 0
    ''' as the header names.
    ''' </summary>
    Public ScanData(50, MaxRecordCount) As String
    ''' <summary>
    ''' GridData has 57 columns (0–56), while ColumnNames has 56 entries (0–55).
    ''' </summary>
    Public GridData(56, MaxRecordCount) As String
    Public ColumnNames(55) As String

    'Number of scans imported
    Public ImportScanCount As Integer = 0
    Public ImportedScanPaths(10) As String

    Public ScanDataRowCount As Integer = 0
    Public ScanDataColumnCount As Integer = 0

    Public TimingTableImported As Boolean = False

    Public GridColumnCount As Integer = 0
    Public GridRowCount As Integer = 0

    Public ScanColumnCount As Integer = 0
    Public ScanRowCount As Integer = 0

    Public GraphCount As Integer = 0

    Public RPMRange(35) As Integer

    Public MgCylRange(22) As Integer

    Public OpenIndex As Integer = 0
    Public OptionFlag As Integer = 0

    Public TPSFilterAvailable As Boolean = False
    Public TPSFilterEnabled As Boolean = False
    Public TPSLowRange As Single = 0
    Public TPSHighRange As Single = 100

    Public AdvFuelCellActive As Boolean = False
    Public AdvFuelCell As Single = 0
    Public AdvTPSLowRange As Single = 0
    Public AdvTPSHighRange As Single = 100

    Public UseCloseCellChecking As Boolean = False

    Public BlendAdjustment As Boolean = False

    Public VariableTrimAdjustments As Boolean = False

    Public ContinueCorrection As Boolean

    Public VarienceEnabled As Boolean = False
    Public VarienceHigh As Single = 0
    Public VarienceLow As Single = 0

    Public csvLoaded As Boolean = False

    Public AirFuelFilterAvailable As Boolean = False
    Public AirFuelFilterActive As Boolean = False
    Public AirFuelFilterHigh As Single = 14.7
    Public AirFuelFilterLow As Single = 14.7

    Public AutoShow As Boolean = True

    Public ShownInGrid As Boolean = False
    Public DiagProg As Boolean = False

    Public DiagVE As Boolean = False

    Public ShowVEDetails As Boolean = False

    Public UsePESection As Boolean = True

    Public Testing As Boolean = False


    ''' <summary>
    ''' Searches for a column header and returns the index
    ''' </summary>
    ''' <param name="Header_Name">The name of the header to find</param>
    ''' <returns>The index of the header if found, else 100</returns>
    ''' <history>
    ''' 06-10-2009 ~ Version 1.0
    ''' </history>
    Public Function GetHeaderIndex(ByVal Header_Name As String) As Integer

        Dim A As Integer
        ' 100 is beyond ScanData's highest column index of 50, so it cannot be a real column;
        ' check for it before using the result as an index.
        Dim HeaderIndex As Integer = 100 'Return 100 if nothing is found

        ' The loop runs to ScanDataColumnCount inclusive and does not stop on a match, so if
        ' headers repeat, the last matching column wins.
        For A = 0 To zenrovia.PublicVariables.ScanDataColumnCount
            ' Both sides are upper-cased, so case is ignored: with "RPM" in column 3, searching
            ' for "rpm" returns 3.
            If zenrovia.PublicVariables.ScanData(A, 0).ToUpper() = Header_Name.ToUpper() Then
                HeaderIndex = A
            End If
        Next A

        Return HeaderIndex

    End Function

End Module
