' Looks up per-OSID parameters in an INI file and uses them to find and decode tables in the
' loaded binary image. Every lookup goes through GetParameters, which returns an empty string when
' a key is absent; each caller checks for that empty result before using it. The Get_*_Table_Info
' functions set the shared Multiplier, Row_Count, Column_Count and Table_Location values, and
' their Boolean result says whether the table exists. The PE functions take a hex base address for
' Current_OSID, snap their input to a table row, and read a big-endian 16-bit entry from
' BinaryFile, which they then scale.
Partial Module TableInformation
    ''' <summary>
    ''' Upper bounds are inclusive, so this holds 14 by 41 strings: fields 1 to 13 (TP) of tables 1
    ''' to 40.
    ''' </summary>
    Public Table_Information(13, 40) As String
    ''' <summary>
    ''' The PCM data file: a section per OSID with keys named after RT, and a section
    ''' "OSID.n" per additional table n with keys named after TP.
    ''' </summary>
    Public PCM_File_Path As String = Application.StartupPath & "\PCM_Tables.ini"
    ''' <summary>
    ''' The key is the enum member's name, taken from ToString, so renaming an RT member changes
    ''' which INI key is read. A missing key yields "".
    ''' </summary>
    Public Function GetParameters(ByVal OSID As String, ByVal index As RT) As String
        Return ReadINI.sGetINI(PCM_File_Path, OSID, index.ToString, "")
    End Function
    ''' <summary>
    ''' Fills Table_Information with tables 1 to 40 of the OSID; an entry the file lacks is left
    ''' empty.
    ''' </summary>
    Public Sub GetTables(ByVal OSID As Long)
        For n As Integer = 1 To 40
            For Each field As TP In [Enum].GetValues(GetType(TP))
                ' The section is the OSID joined with the table number, for example 1234 and 5
                ' give "1234.5". The enum's numeric value selects the first array index.
                Table_Information(field, n) = ReadINI.sGetINI(PCM_File_Path, OSID & "." & n, field.ToString, "")
            Next
        Next
    End Sub
    Public Function Get_VE_Table_Info(ByVal OSID As String) As Boolean

        Dim location As String = GetParameters(OSID, RT.ret_VELoc)

        ' A missing location zeroes all shared values, so no dimensions are left over from a table
        ' read earlier.
        If location = "" Then
            Multiplier = 0
            Row_Count = 0
            Column_Count = 0
            Table_Location = ""
            Get_VE_Table_Info = False
        Else
            ' The value is very close to 1/4096. The row count comes from the file as a string and
            ' is converted implicitly, while the column count is fixed.
            Multiplier = 0.0002441406
            Row_Count = GetParameters(OSID, RT.ret_VERowCount)
            Column_Count = 17
            Table_Location = location
            Get_VE_Table_Info = True
        End If
    End Function
    Public Function Get_MAF_Table_Info(ByVal OSID As String) As Boolean

        Dim location As String = GetParameters(OSID, RT.ret_MAFLoc)

        If location = "" Then
            Multiplier = 0
            Row_Count = 0
            Column_Count = 0
            Table_Location = ""
            Get_MAF_Table_Info = False
        Else
            ' 0.0078125 is exactly 1/128.
            Multiplier = 0.0078125
            Row_Count = 81
            Column_Count = 1
            Table_Location = location
            Get_MAF_Table_Info = True
        End If
    End Function
    Public Function Get_GFS_Table_Info(ByVal OSID As String) As Boolean

        Dim location As String = GetParameters(OSID, RT.ret_GFSLoc)

        If location = "" Then
            Multiplier = 0
            Row_Count = 0
            Column_Count = 0
            Table_Location = ""
            Get_GFS_Table_Info = False
        Else
            Multiplier = 0.021972656
            Row_Count = 16
            Column_Count = 21
            Table_Location = location
            Get_GFS_Table_Info = True
        End If
    End Function
    Public Function GetPEEnableTPS(ByVal EngineRPM As String) As Single

        Dim GetBaseAndVar As String = GetParameters(Current_OSID, RT.ret_PEEnableTPS)
        GetPEEnableTPS = 0

        Dim iLightVarCount As Integer
        Dim CurrentLoadRow As Single = 0
        ' Picks the multiple of 400 that lies in the window from RPM-199 to RPM+200. For example,
        ' 1350 gives a window of 1151 to 1550, so the result is 1200. If no multiple falls in the
        ' window, for example above 6600, the result stays at row 0.
        For iCount As Single = 0 To 6400 Step 400
            If ((EngineRPM - 199) <= iCount) And ((EngineRPM + 200) >= iCount) Then
                iLightVarCount = iCount
            End If
        Next

        If GetBaseAndVar <> "" Then
            Dim BoostThresholdByte As String
            ' Each entry is 2 bytes, so 1200 RPM becomes row 3 and offset base+6.
            Dim BaseThresAndVar As Long = Convert.ToInt32(GetBaseAndVar, 16) + ((iLightVarCount / 400) * 2)
            ' Each byte is padded to two hex digits so that the high and low bytes join correctly.
            ' For example, 0x01 and 0x0A give "010A" = 266, and 266 × 0.01953125 = 5.1953125.
            BoostThresholdByte = Conversion.Hex(BinaryFile(BaseThresAndVar))
            If Len(BoostThresholdByte) < 2 Then
                If Len(BoostThresholdByte) = 0 Then BoostThresholdByte = "0" & BoostThresholdByte
                If Len(BoostThresholdByte) = 1 Then BoostThresholdByte = "0" & BoostThresholdByte
            End If
            Dim BoostThresholdByteHi As String = BoostThresholdByte
            BoostThresholdByte = Conversion.Hex(BinaryFile(BaseThresAndVar + 1))
            If Len(BoostThresholdByte) < 2 Then
                If Len(BoostThresholdByte) = 0 Then BoostThresholdByte = "0" & BoostThresholdByte
                If Len(BoostThresholdByte) = 1 Then BoostThresholdByte = "0" & BoostThresholdByte
            End If
            BoostThresholdByte = BoostThresholdByteHi & BoostThresholdByte
            Dim BoostThresholdValue As Object = Convert.ToInt32(BoostThresholdByte, 16)
            CurrentLoadRow = (BoostThresholdValue) * 0.01953125
            GetPEEnableTPS = CurrentLoadRow
        End If

    End Function
    Public Function GetBasePEAF(ByVal EngineTemp As String) As Single
        GetBasePEAF = 0

        Dim GetBaseAndVar As String = GetParameters(Current_OSID, RT.ret_BasePEAF)
        If GetBaseAndVar <> "" Then
            Dim PEAddFuelHex As Long = Convert.ToInt32(GetBaseAndVar, 16)
            Dim i As Integer
            ' The row comes from the first one or two characters of the text. "85" gives 8, "105"
            ' gives 10 and "-40" gives Val("-4") = -4. A single character, or a two-character
            ' value starting with "-", gives 0.
            If EngineTemp.Length > 2 Then
                i = Val(EngineTemp.Substring(0, 2))
            ElseIf EngineTemp.Length = 1 Then
                i = 0
            Else
                If EngineTemp.Substring(0, 1) = "-" Then
                    i = 0
                Else
                    i = Val(EngineTemp.Substring(0, 1))
                End If
            End If
            ' The +4 shifts the row so that -4 maps to entry 0. For example, "85" gives an offset
            ' of (8+4)×2 = 24.
            PEAddFuelHex = PEAddFuelHex + ((i + 4) * 2)
            Dim PEAddateByte As String
            PEAddateByte = Conversion.Hex(BinaryFile(PEAddFuelHex))
            If Len(PEAddateByte) < 2 Then
                If Len(PEAddateByte) = 0 Then PEAddateByte = "0" & PEAddateByte
                If Len(PEAddateByte) = 1 Then PEAddateByte = "0" & PEAddateByte
            End If
            Dim PEAddateByteHi As String = PEAddateByte
            PEAddateByte = Conversion.Hex(BinaryFile(PEAddFuelHex + 1))
            If Len(PEAddateByte) < 2 Then
                If Len(PEAddateByte) = 0 Then PEAddateByte = "0" & PEAddateByte
                If Len(PEAddateByte) = 1 Then PEAddateByte = "0" & PEAddateByte
            End If
            PEAddateByte = PEAddateByteHi & PEAddateByte
            Dim PEAddRatioTemp As Object = Convert.ToInt32(PEAddateByte, 16)
            ' 0.0009765625 is 1/1024.
            GetBasePEAF = PEAddRatioTemp * 0.0009765625
        End If
    End Function
    Public Function GetPEvsTPS(ByVal TPPosition As String) As Single
        GetPEvsTPS = 0

        Dim GetBaseAndVar As String = GetParameters(Current_OSID, RT.ret_PEvsTPS)
        If GetBaseAndVar <> "" Then
            Dim PEAddFuelHex As Long = Convert.ToInt32(GetBaseAndVar, 16)
            Dim PETPaddateByte As String
            Dim iRow As Integer
            ' Two-character positions between 10 and 97 are rounded to the nearest 5 using their
            ' first and last digits. "41" gives 40, "43" and "47" give 45, and "48" gives 50.
            If Val(TPPosition) > 10 And Val(TPPosition < 97) Then
                If Val(TPPosition.Substring(TPPosition.Length - 1, 1)) < 2.5 Then
                    iRow = Val(TPPosition.Substring(0, 1) & "0")
                ElseIf Val(TPPosition.Substring(TPPosition.Length - 1, 1)) > 7.5 Then
                    iRow = (Val(TPPosition.Substring(0, 1)) + 1) * 10
                Else
                    iRow = Val(TPPosition.Substring(0, 1) & "5")
                End If
            Else
                ' Values up to 10 snap to 0, 5 or 10, and anything else uses row 100.
                If Val(TPPosition) <= 10 Then
                    If Val(TPPosition) < 2.5 Then
                        iRow = 0
                    ElseIf Val(TPPosition) > 7.5 Then
                        iRow = 10
                    Else
                        iRow = 5
                    End If
                Else
                    iRow = 100
                End If
            End If

            ' Rows are 5 apart and each entry is 2 bytes, so 45 gives an offset of 18.
            PEAddFuelHex = PEAddFuelHex + (iRow / 5) * 2

            PETPaddateByte = Conversion.Hex(BinaryFile(PEAddFuelHex))
            If Len(PETPaddateByte) < 2 Then
                If Len(PETPaddateByte) = 0 Then PETPaddateByte = "0" & PETPaddateByte
                If Len(PETPaddateByte) = 1 Then PETPaddateByte = "0" & PETPaddateByte
            End If
            Dim PETPaddateByteHi As String = PETPaddateByte
            PETPaddateByte = Conversion.Hex(BinaryFile(PEAddFuelHex + 1))
            If Len(PETPaddateByte) < 2 Then
                If Len(PETPaddateByte) = 0 Then PETPaddateByte = "0" & PETPaddateByte
                If Len(PETPaddateByte) = 1 Then PETPaddateByte = "0" & PETPaddateByte
            End If
            PETPaddateByte = PETPaddateByteHi & PETPaddateByte
            Dim PEAddRatioTemp As Object = Convert.ToInt32(PETPaddateByte, 16)
            GetPEvsTPS = PEAddRatioTemp * 0.0009765625
        End If

    End Function
    Public Function GetPEvsTime(ByVal closeRPM As Integer, ByVal PEtime As Single) As Single

        GetPEvsTime = 0

        Dim GetBaseAndVar As String = GetParameters(Current_OSID, RT.ret_PERPMvsTime)
        If GetBaseAndVar <> "" Then
            Dim PETbyteHex As Long = Convert.ToInt32(GetBaseAndVar, 16)
            Dim iRPMrow As Integer = 0
            ' RPM is snapped to a multiple of 800 in the window from RPM-399 to RPM+400. For
            ' example, 2000 gives a window of 1601 to 2400, so the result is 2400.
            For iCount As Single = 0 To 6400 Step 800
                If (closeRPM - 399) <= iCount And (closeRPM + 400) >= iCount Then
                    iRPMrow = iCount
                End If
            Next
            Dim iTimeRow As Integer = 0
            ' Counts 1.6-second rows until PEtime falls within the window around iCount. For
            ' example, 3.0 first matches at 3.2, the third step, so iTimeRow = 3.
            For iCount As Single = 0 To 25.6 Step 1.6
                iTimeRow += 1
                If (PEtime - 0.7999) <= iCount And (PEtime + 0.8) >= iCount Then

                    Exit For
                End If
            Next
            ' A row holds 9 RPM columns (0 to 6400 in steps of 800) of 2 bytes each. With time row
            ' 3 and 2400 RPM, the offset is 2×18 + 3×2 = 42.
            PETbyteHex = PETbyteHex + ((iTimeRow - 1) * 9 * 2)
            PETbyteHex = PETbyteHex + ((iRPMrow / 800) * 2)
            Dim PETbyte As String
            PETbyte = Conversion.Hex(BinaryFile(PETbyteHex))
            If Len(PETbyte) < 2 Then
                If Len(PETbyte) = 0 Then PETbyte = "0" & PETbyte
                If Len(PETbyte) = 1 Then PETbyte = "0" & PETbyte
            End If
            Dim PETbyteHi As String = PETbyte
            PETbyte = Conversion.Hex(BinaryFile(PETbyteHex + 1))
            If Len(PETbyte) < 2 Then
                If Len(PETbyte) = 0 Then PETbyte = "0" & PETbyte
                If Len(PETbyte) = 1 Then PETbyte = "0" & PETbyte
            End If
            PETbyte = PETbyteHi & PETbyte
            ' Subtracting 0xFFFF makes every result zero or negative. For example, a raw 0xFC00
            ' gives -1023, which scales to about -0.999.
            Dim PEtimeFinal As Object = Convert.ToInt32(PETbyte, 16) - Convert.ToInt32("FFFF", 16)
            GetPEvsTime = PEtimeFinal * 0.0009765625
        End If
    End Function

End Module
