''' <summary>
''' Table_Location, Multiplier, Row_Count and Column_Count are shared by every table. Each
''' Get_*_Info lookup overwrites them, so a loader or AdjustBinaryValue must run right after the
''' lookup for its own table.
''' </summary>
Module Bin_Mod

    ''' <summary>
    ''' This is the location of where the table data begins in the eprom. This is set by each subroutine.
    ''' </summary>
    ''' <remarks></remarks>
    Public Table_Location As String

    ''' <summary>
    ''' This is the multiplier needed to convert raw table data into the scaled table data. This is set by each subroutine.
    ''' </summary>
    ''' <remarks></remarks>
    Public Multiplier As Single

    ''' <summary>
    ''' The number of rows in the table. Set to 20 for VE and MAF tables
    ''' </summary>
    ''' <remarks></remarks>
    Public Row_Count As Integer

    ''' <summary>
    ''' The number of columns for the current table
    ''' </summary>
    ''' <remarks></remarks>
    Public Column_Count As Integer

    Private GotIt As Boolean = False

    ''' <param name="File_Name">This is the file we are going to check</param>
    ''' <remarks></remarks>
    Public Function Get_OSID(ByVal File_Name As String) As String
        ' The identifier is three bytes near the end of the file, returned as a decimal string.
        ' The last two bytes of the file decide which three are used.
        Dim MyFileStream As New IO.FileStream(File_Name, IO.FileMode.Open, IO.FileAccess.Read)
        Dim MyReader As New IO.BinaryReader(MyFileStream)
        Dim FD As New IO.FileInfo(File_Name)
        Dim hexValue As String
        Dim Hex1996 As String = ""
        Dim Hex2002 As String = ""
        Dim hex1997 As String = ""
        Dim tempHex As String = ""
        Dim G1 As Integer
        Dim G2 As Integer

        hexValue = ""

        For i As Integer = 0 To FD.Length - 1
            tempHex = hexValue
            ' Hex gives no leading zero, so single-digit bytes are padded to keep every byte two
            ' characters wide.
            hexValue = Hex(MyReader.ReadByte)
            If hexValue.Length() < 2 Then
                hexValue = "0" & hexValue
            End If
            ' When the loop ends, tempHex holds only the last two bytes of the file: the previous
            ' byte plus the current one.
            tempHex &= hexValue
            ' i runs from Length-5 to Length-3 here. For a 1 MB file (1048576 bytes) that is
            ' offsets 1048571 to 1048573.
            If i > FD.Length - 6 And G1 < 3 Then
                Hex1996 &= hexValue
                G1 += 1
            End If
            ' Same idea, three bytes starting seven from the end.
            If i > FD.Length - 8 And G2 < 3 Then
                'this is for all of the 1997 files
                Hex2002 &= hexValue
                G2 += 1
            End If
        Next

        MyFileStream.Close()
        MyReader.Close()

        ' Hex returns upper case, so this matches an image ending in two 0xFF bytes. That case
        ' uses the window seven bytes from the end; anything else uses the one five from the end.
        If tempHex = "FFFF" Then
            Return CStr(Convert.ToInt32(Hex2002, 16))
        Else
            Return CStr(Convert.ToInt32(Hex1996, 16))
        End If

    End Function

    ''' <param name="Binary_Path">This is the file we are going to parse for table data. It is expected to have already been loaded into the BinaryFiles structure</param>
    ''' <returns>Returns false if none of the tables could be loaded from this data</returns>
    ''' <remarks>This method will automatically try to determine which PCM is in the file, and then load the needed PCM info. This should be used for generic importing of the file.</remarks>
    Public Function Auto_Fill_Tables(ByVal Binary_Path As String) As Boolean

        ' Each loader runs its own info lookup before reading, which reloads the shared location
        ' and multiplier, so keep every lookup and its read together. A failure in one table does
        ' not stop the others.
        MAFLoaded = Fill_MAF_Table(Binary_Path)
        VELoaded = Fill_VE_Table(Binary_Path)

        TimingTableImported = Fill_GFS_Table(Binary_Path, True)

        ' The message appears only when all three tables fail.
        If MAFLoaded = False And VELoaded = False And TimingTableImported = False Then
            MessageBox.Show("The tables for this PCM have not been added to this program." & vbNewLine & vbNewLine & _
            "Please import the tables using the csv files exported from PowrTuner.", "PCM not in file", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        Return MAFLoaded Or VELoaded Or TimingTableImported

    End Function

    ''' <param name="File_Name">This is the location of the file that is to be loaded</param>
    ''' <returns>Will return False if there was a problem loading the complete file</returns>
    ''' <remarks>Function will read a complete binary file and store each byte in the BinaryFile structure. 
    ''' These bytes are not translated, each byte is converted into it's decimal value.</remarks>
    Public Function ImportBinaryFile(ByVal File_Name As String) As Boolean

        Dim MyFileStream As New IO.FileStream(File_Name, IO.FileMode.Open, IO.FileAccess.Read)
        Dim MyReader As New IO.BinaryReader(MyFileStream)
        Dim FD As New IO.FileInfo(File_Name)

        BinaryFileLoaded = False

        'set the dimensions for the BinaryFile structure
        ReDim BinaryFile(FD.Length - 1)

        Dim Status As Boolean = True

        'this is going to store the binary scaled file into the variable
        'changed the file read to read the binary hex file and translate the hex file to decimal format
        Try
            For x As Integer = 0 To FD.Length - 1
                BinaryFile(x) = MyReader.ReadByte
            Next
        Catch ex As Exception
            Status = False
            MsgBox(ex.Message)
        End Try
        MyReader.Close()
        ' Marks the freshly loaded image as unedited even when the read failed.
        BinaryFileChanged = False

        Return Status

    End Function

    ''' <param name="Source_File">The source from which we are going to import the File</param>
    ''' <returns>False if there was a problem loading the table from this file</returns>
    ''' <remarks>This function will load the MAF table into MAFTable structure</remarks>
    Private Function Fill_MAF_Table(ByVal Source_File As String) As Boolean

        Dim Status As Boolean = False

        If Get_MAF_Table_Info(Current_OSID) Then
            ' Each value is a big-endian 16-bit word: bytes 01 2C give 0x012C = 300, which is then
            ' scaled by Multiplier.
            Dim tempLocation As Integer = Convert.ToInt32(Table_Location, 16)
            Dim Counter As Integer
            Dim tempHex As String
            Dim hexValue As String = ""
            Dim Row_Results As String
            Dim RPM As Long
            Dim StartCol As Integer = 1500

            Try

                For RPM = 0 To Row_Count - 1

                    For Counter = 1 To 2
                        tempHex = Hex(BinaryFile(tempLocation))
                        tempLocation += 1
                        If tempHex.Length < 2 Then
                            hexValue &= "0" & tempHex
                        Else
                            hexValue &= tempHex
                        End If
                    Next Counter
                    '-- Conversion takes place here
                    Row_Results = Convert.ToInt32(hexValue, 16) * Multiplier
                    ' Column 0 is the frequency axis, 1500 plus 125 per row: row 0 = 1500, row 4 =
                    ' 2000.
                    MAFTable(0, RPM) = StartCol

                    StartCol += 125
                    MAFTable(1, RPM) = Row_Results
                    Row_Results = 0

                    hexValue = ""
                Next RPM

                Status = True
            Catch ex As Exception
                MsgBox("There was an error importing the MAF table from:" & vbNewLine & Source_File & vbNewLine & vbNewLine & ex.Message)
                Status = False
            End Try
        End If

        Return Status

    End Function

    ''' <param name="Source_File">The source from which we are going to import the File</param>
    ''' <returns>False if there was a problem loading the table from this file</returns>
    ''' <remarks>This function will load the VE table into VETable structure</remarks>
    Private Function Fill_VE_Table(ByVal Source_File As String) As Boolean

        Dim Status As Boolean = False

        If Get_VE_Table_Info(Current_OSID) Then
            ' An empty location means no table is known for this OSID.
            If Table_Location = "" Then
                Return False
            End If
            Dim tempLocation As Integer = Convert.ToInt32(Table_Location, 16)
            Dim Counter As Integer
            Dim tempHex As String
            Dim hexValue As String = ""
            Dim Row_Results As String
            Dim RPM As Long

            Try
                Dim x As Integer = 0
                Dim Column As Integer = 0
                ' Words are stored column by column. x walks the rows and wraps into the next
                ' column after Row_Count words. The bound is inclusive, so Row_Count *
                ' Column_Count + 1 words are read.
                For RPM = 0 To (Row_Count * Column_Count)
                    For Counter = 1 To 2
                        tempHex = Hex(BinaryFile(tempLocation))
                        tempLocation += 1
                        If tempHex.Length < 2 Then
                            hexValue &= "0" & tempHex
                        Else
                            hexValue &= tempHex
                        End If
                    Next Counter
                    '-- Conversion takes place here
                    Row_Results = Convert.ToInt32(hexValue, 16) * Multiplier
                    ' Rows 17 and up are still read, keeping the position in step, but they are
                    ' not stored.
                    If x < 17 Then VETable(x, Column) = Row_Results
                    Row_Results = 0

                    hexValue = ""

                    x += 1
                    If x = Row_Count Then
                        Column += 1
                        x = 0
                    End If
                Next RPM
                Status = True
            Catch ex As Exception
                MsgBox("There was an error importing the VE table from:" & vbNewLine & Source_File & vbNewLine & vbNewLine & ex.Message)
                Status = False
            End Try
        End If

        Return Status

    End Function

    ''' <param name="Source_File">The source from which we are going to import the File</param>
    ''' <returns>False if there was a problem loading the table from this file</returns>
    ''' <remarks>This function will attempt to load the timing table from the file that is to be loaded.
    ''' If successful, this information is added to SparkData(x, x, 3) overwriting any data that is held there.</remarks>
    Private Function Fill_GFS_Table(ByVal Source_File As String, Optional ByVal FillTable4 As Boolean = True) As Boolean

        Dim Status As Boolean = False

        If Get_GFS_Table_Info(Current_OSID) Then
            If Table_Location = "" Then
                Return False
            End If
            Dim tempLocation As Integer = Convert.ToInt32(Table_Location, 16)
            Dim Counter As Integer
            Dim tempHex As String
            Dim hexValue As String = ""
            Dim Row_Results As String
            Dim RPM As Long

            Try
                Dim x As Integer = 0
                Dim Column As Integer = 0
                For RPM = 0 To (Row_Count * Column_Count)
                    For Counter = 1 To 2
                        tempHex = Hex(BinaryFile(tempLocation))
                        tempLocation += 1
                        If tempHex.Length < 2 Then
                            hexValue &= "0" & tempHex
                        Else
                            hexValue &= tempHex
                        End If
                    Next Counter
                    '-- Conversion takes place here

                    If Convert.ToInt32(hexValue, 16) < 32768 Then
                        ' Raw words from 32768 up are two's complement negatives, so 65532 becomes
                        ' -4 before scaling. AdjustBinaryValue applies the reverse.
                        Row_Results = Convert.ToInt32(hexValue, 16) * Multiplier
                    Else
                        Row_Results = (Convert.ToInt32(hexValue, 16) - 65536) * Multiplier
                    End If

                    'row = x, column = Column, layer = 3
                    Spark_Data(x, Column, 3) = Row_Results
                    ' Layer 3 is always written; layer 4 gets the same value only when FillTable4
                    ' is set.
                    If FillTable4 Then Spark_Data(x, Column, 4) = Row_Results
                    Row_Results = 0

                    hexValue = ""

                    x += 1
                    ' Rows wrap at 16 regardless of Row_Count.
                    If x = 16 Then
                        Column += 1
                        x = 0
                    End If
                Next RPM
                Status = True
            Catch ex As Exception
                MsgBox("There was an error importing the GFS table from:" & vbNewLine & Source_File & vbNewLine & vbNewLine & ex.Message)
                Status = False
            End Try
        End If

        ' This runs even when the lookup or the read failed.
        If Not AddKRData() Then
            MsgBox("Could not add KR data for spark table")
        End If

        Return Status

    End Function

    ''' <summary>
    ''' Reverses the GFS decoding using the current shared Multiplier. With Multiplier 0.5 and
    ''' bValue -2, the result is -4 + 65536 = 65532, returned as "FFFC". Only negative values get
    ''' the offset. Hex rounds the Single to a whole number.
    ''' </summary>
    Public Function AdjustBinaryValue(ByVal bValue As Single, Optional ByVal PossibleNegative As Boolean = False) As String

        Dim ParameterMulti As Single = Multiplier
        Dim BinFieldData As String = ""
        Dim PlusOne As Boolean = False
        Dim Data As Single = 0

        Dim Negative As Boolean = False

        Data = bValue
        ' Hex rounds, so a value that rounds to 0 is not stored as a negative.
        If Math.Round(Data / ParameterMulti) < 0 Then Negative = True
        Data = Data / ParameterMulti
        If Negative Then Data += 65536
        BinFieldData = Hex(Data)
        ' Pads to four hex digits; longer results are returned as they are.
        If BinFieldData.Length = 3 Then
            BinFieldData = "0" & BinFieldData
        ElseIf BinFieldData.Length = 2 Then
            BinFieldData = "00" & BinFieldData
        ElseIf BinFieldData.Length = 1 Then
            BinFieldData = "000" & BinFieldData
        End If

        Return BinFieldData

    End Function

    ''' <summary>
    ''' Sums the image as big-endian 16-bit words. It skips the four bytes at the segment start,
    ''' where Save_Binary_File writes the result, so the stored checksum never feeds into itself. It
    ''' also skips the gap between LowEnd and HighStart and the four bytes at segend. Returns ""
    ''' when the OSID has no segment addresses, so Save_Binary_File writes no checksum.
    ''' </summary>
    Public Function GenerateChecksum() As String

        Dim tempbin As String
        Dim segstart As Long
        Dim segend As Long
        Dim PC As Integer
        Dim sum As Long
        Dim MyOSID As String = Current_OSID
        Dim Cs As String = ""
        Dim hexcs As String
        Dim PCMYear As String
        Dim Internal1 As Boolean
        Dim LowEnd As Integer
        Dim HighStart As Integer

        hexcs = GetParameters(MyOSID, RT.ret_FlashCRC)
        If hexcs <> "" Then
            segstart = Convert.ToInt32(hexcs, 16)
            hexcs = GetParameters(MyOSID, RT.ret_OSIDLoc)
            If hexcs <> "" Then
                segend = Convert.ToInt32(hexcs, 16)
            Else
                MsgBox("Can not generate checksum!" & vbNewLine & vbNewLine & "Open this file in PowrTuner and then save it." & vbNewLine & _
                       "Powrtuner will generate the new checksum for the modified file", MsgBoxStyle.Critical)
                Return Cs
            End If
        Else
            MsgBox("Can not generate checksum!" & vbNewLine & vbNewLine & "Open this file in PowrTuner and then save it." & vbNewLine & _
                   "Powrtuner will generate the new checksum for the modified file", MsgBoxStyle.Critical)
            Return Cs
        End If

        If segstart = 0 Or segend = 0 Then
            Return Cs
        End If

        PCMYear = GetParameters(MyOSID, RT.ret_YearModel)

        Internal1 = False

        'make sure that we do not sum the area between address 0 = the highest possibe address in the file
        'make sure that we do not sum the area between 010000 and 7fffff
        If BinaryFile.Length = 1024 * 1024 Then 'this is for 1mb binary
            ' A 1 MB image sums bytes 0x0000 to 0x3FFF, then resumes at 0x10000. A 512 KB image
            ' resumes at 0x8000. Any other size leaves both bounds at 0.
            LowEnd = 16383
            HighStart = 65536
        ElseIf BinaryFile.Length = 512 * 1024 Then 'this is for a 512 k binary
            LowEnd = 16383
            HighStart = 32768
        End If
        ' For these years HighStart follows LowEnd directly, so no gap is skipped.
        If PCMYear = "1996" Or PCMYear = "1997" Then
            HighStart = 16384
        End If

        sum = 0

        'this routine will sum all data from address 0 to the highest possible address in a given file
        For PC = 0 To LowEnd Step 2
            ' Bytes 12 34 add 0x1234 = 4660.
            sum += BinaryFile(PC) * 256 + BinaryFile(PC + 1)
        Next

        'this routine will add all data from address 010000 to segment start
        If Internal1 = False Then
            For PC = HighStart To segstart - 2 Step 2
                sum += BinaryFile(PC) * 256 + BinaryFile(PC + 1)
            Next
        End If

        'this routine will add all data from segment start + 4 to segment end
        For PC = segstart + 4 To segend - 2 Step 2
            sum += BinaryFile(PC) * 256 + BinaryFile(PC + 1)
        Next

        'this routine will add all data from segment end to end of file
        If segend + 4 < BinaryFile.Length - 1 Then
            For PC = segend + 4 To BinaryFile.Length - 1 Step 2
                sum += BinaryFile(PC) * 256 + BinaryFile(PC + 1)
            Next
        End If

        ' The Long holds the full total; only its last eight hex digits (the low 32 bits) are
        ' kept, so 0x123456789 gives "23456789".
        tempbin = Hex(sum)
        If tempbin.Length > 8 Then
            tempbin = tempbin.Remove(0, tempbin.Length - 8)
        End If

        Return tempbin

    End Function

    Public Sub Save_Binary_File()

        Dim SF As New SaveFileDialog
        SF.Filter = "Binary Files (*.bin)|*.bin"
        SF.InitialDirectory = LastBinLocation
        SF.OverwritePrompt = True
        SF.ShowDialog()

        Dim NewFile As String
        Dim StopFlag As Boolean = True

        ' An empty name means the dialog was cancelled.
        If SF.FileName = "" Then Exit Sub

        NewFile = SF.FileName

        'Does the file exist from the Save_File dialog?
        If IO.File.Exists(NewFile) Then
            'kill it if it exists.  We are replacing it
            Try
                ' The old file is removed first because the stream below opens with CreateNew,
                ' which fails if the file exists.
                IO.File.Delete(NewFile)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error Saving", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        Dim MyFileStream As New IO.FileStream(NewFile, IO.FileMode.CreateNew, IO.FileAccess.Write)
        Dim MyWriter As New IO.BinaryWriter(MyFileStream)
        Dim counter As Integer

        Try
            ' The checksum is written into the in-memory image before the bytes are saved. Its
            ' four bytes lie inside the range the sum skips, so writing them does not change the
            ' sum.
            Dim cs As String = GenerateChecksum()
            If cs <> "" Then
                Dim tempstring As String = CStr(Convert.ToInt32(GetParameters(Current_OSID, RT.ret_FlashCRC), 16))

                If cs.Length > 8 Then
                    cs = cs.Substring(cs.Length - 8, 8)
                End If
                cs = cs.PadLeft(8, "0"c)

                ' The checksum is stored most significant byte first, starting at the
                ' segment-start address.
                BinaryFile(CInt(CDbl(tempstring) + 0)) = Convert.ToInt32(cs.Substring(0, 2), 16)
                BinaryFile(CInt(CDbl(tempstring) + 1)) = Convert.ToInt32(cs.Substring(2, 2), 16)
                BinaryFile(CInt(CDbl(tempstring) + 2)) = Convert.ToInt32(cs.Substring(4, 2), 16)
                BinaryFile(CInt(CDbl(tempstring) + 3)) = Convert.ToInt32(cs.Substring(6, 2), 16)

            End If

            'Save the changes already made to the binary file
            For counter = 0 To BinaryFile.Length - 1
                MyWriter.Write(BinaryFile(counter))
            Next

            'set this here as we are setting the bin file to be saved when requested
            BinaryFileChanged = False

        Catch ex As Exception
            MessageBox.Show("There was an error saving the new binary file." & vbNewLine & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            StopFlag = False
        End Try

        MyWriter.Close()

        ' Shown only when nothing threw while building or writing the file.
        If StopFlag Then MsgBox("Finished saving file.")

    End Sub

End Module
