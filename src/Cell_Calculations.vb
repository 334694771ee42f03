Module Cell_Calculations

    ''' <summary>
    ''' Maps RPM to the VE axis: 400 to 2400 in steps of 200, then 2800 to 6400 in steps of 400. The
    ''' index counts the cells passed: 400 is 0, 2400 is 10, 2800 is 11 and 6400 is 20. For example,
    ''' 1750 gives 1800 with index 7, and 2550 gives 2400 because that cell accepts up to +200.
    ''' </summary>
    Public Function Get_VE_RPM_Cell(ByVal RPMValue As Single, Optional ByVal ReturnIndex As Boolean = False) As Single
        Dim cnt As Integer = 0
        Dim Counter As Integer
        Dim LowNum As Integer = -100
        Dim HighNum As Integer = 100
        Dim VE_RPM_Cell As Single = Nothing

        If RPMValue > 3000 Then
            HighNum = 100
        End If

        If RPMValue < 6300 Then
            For Counter = 400 To 2400 Step 200
                If Counter = 2400 Then HighNum = 200
                If (RPMValue - Counter >= LowNum) And (RPMValue - Counter <= HighNum) Then
                    VE_RPM_Cell = Counter
                    GoTo Done
                End If
                cnt += 1
            Next Counter

            HighNum = 200
            ' ±200 covers half the 400 spacing. RPM under 300 matches no cell and returns 0 with
            ' index 21.
            LowNum = -200


            For Counter = 2800 To 6400 Step 400
                If (RPMValue - Counter >= LowNum) And (RPMValue - Counter <= HighNum) Then
                    VE_RPM_Cell = Counter
                    Exit For
                End If
                cnt += 1
            Next Counter

        Else
            VE_RPM_Cell = 6400
            cnt = 20
        End If

Done:
        If ReturnIndex Then Return cnt
        Return VE_RPM_Cell
    End Function

    Public Function EstimatedVE(ByVal IAT As Single, ByVal RPM As Single, ByVal MAF As Single) As Single

        Dim CalcA As Single
        Dim CalcB As Single
        Dim CalcC As Single
        Dim CalcD As Single
        Dim CalcE As Single

        ' IAT arrives in Celsius. The result is a percentage. Zero RPM makes CalcC zero, and
        ' Single division then yields infinity or NaN rather than an exception.
        IAT = (1.8 * IAT) + 32
        CalcA = (IAT + 459.67) / 491.67 * 0.0808 'convert IAT from C to F and calculate intermediate
        CalcE = MAF * 0.1322775
        CalcB = CalcE / CalcA
        CalcC = 231 * RPM / 3456
        CalcD = CalcB / CalcC * 100

        Return CalcD

    End Function

    Public Function GetRPMCell(ByVal CurrentRPM As Single, Optional ByVal ReturnIndex As Boolean = False) As Single
        Dim Counter As Single
        Dim RPM_Cell As Single
        Dim iCounter As Integer

        ' Rounds to the nearest 400 cell, so 1850 gives 2000 with index 5. Anything at 6400 or
        ' above returns 6400 with index 16.
        If CurrentRPM < 6400 Then
            For Counter = 0 To 6400 Step 400
                If (CurrentRPM - Counter >= -200) And (CurrentRPM - Counter <= 200) Then
                    RPM_Cell = Counter
                    Exit For
                End If
                iCounter += 1
            Next

        Else
            RPM_Cell = 6400
            iCounter = 16
        End If

        If ReturnIndex Then Return iCounter
        Return RPM_Cell

    End Function

    Public Function GetVECell(ByVal CurrentkPa As Single) As Single
        Dim Counter As Single
        Dim kPa_Value As Single

        ' Rounds to the nearest 10 kPa cell, so 57 gives 60 and 25 gives 20, as the VE exports
        ' do. 20 and below give 20, and 140 and above give 140.
        If CurrentkPa > 20 And CurrentkPa < 140 Then

            For Counter = 20 To 140 Step 10

                If (CurrentkPa - Counter >= -5) And (CurrentkPa - Counter <= 5) Then
                    kPa_Value = Counter

                    Exit For
                End If
            Next
        Else
            If CurrentkPa <= 20 Then kPa_Value = 20
            If CurrentkPa >= 140 Then kPa_Value = 140
        End If

        Return kPa_Value

    End Function

    ''' <summary>
    ''' Writes one line per hertz from StartCell to EndCell into HertzPerCell.txt in the program
    ''' folder, replacing any earlier file. StartValue 10 and EndValue 136 give a step of (136 - 1 -
    ''' 10) / 125 = 1 g/sec per hertz.
    ''' </summary>
    Public Function WriteHertsPerCell(ByVal StartCell As Single, ByVal EndCell As Single, ByVal StartValue As Single, ByVal EndValue As Single)
        Dim w As New IO.StreamWriter(Application.StartupPath & "\HertzPerCell.txt")

        Dim GPerSec As Single
        Dim Counter2 As Single
        Dim Counter1 As Single

        GPerSec = (EndValue - 1 - StartValue) / 125
        Counter2 = StartValue
        Counter1 = StartCell
        ' there are specific reasons why we subtract 1
        ' because of the 1 extra value that exists in the MafTable
        ' you should see this: 1500 resides in the table, but will
        ' not be the same value for the end point. If we start at 1375
        ' then add the Gpersec to it, our value is 1.63.. etc... the next
        ' value is 1500... when we split the difference between, the
        ' starting point of 1375 starts at .43 or 43 grams per second

        For Counter As Integer = StartCell To EndCell

            w.WriteLine(Counter1.ToString & " Hertz = " & Counter2.ToString & " g/sec")
            Counter1 += 1
            Counter2 += GPerSec
        Next
        w.Close()

        MsgBox("Saved as " & vbNewLine & Application.StartupPath & "\HertzPerCell.txt")

    End Function

    ''' <summary>
    ''' Location is the hertz offset from MAF axis row icounter. Below 1 the value steps down from
    ''' row icounter toward the row before it; row 0 has none, so a reading below it gives row 0.
    ''' </summary>
    Public Function GetActualGramsPerSecond(ByVal icounter As Integer, ByVal Location As Single) As Single

        Dim LowCellValue As Single
        Dim HighCellValue As Single
        Dim DivideBy As Single
        Dim Counter As Integer
        Dim Result As Single
        Dim MultiBy As Single

        If Location < 1 And icounter > 0 Then
            LowCellValue = CSng(MAFTable(1, icounter - 1))
            HighCellValue = CSng(MAFTable(1, icounter))
            MultiBy = -1
        Else
            LowCellValue = CSng(MAFTable(1, icounter))
            HighCellValue = CSng(MAFTable(1, icounter + 1))
            MultiBy = 1
        End If

        ' The loop passes once per whole hertz of Location, none for 0. Cells 20 and 45 give a
        ' step of 0.2, and Location 10 then gives 20 + 10 × 0.2 = 22.
        DivideBy = (HighCellValue - LowCellValue) / 125
        Result = If(MultiBy > 0, LowCellValue, HighCellValue)

        For Counter = MultiBy To Location Step MultiBy
            If MultiBy > 0 Then
                Result += DivideBy
            Else
                Result -= DivideBy
            End If
        Next

        Return Result

    End Function


    Public Function GetSparkMgCylCell(ByVal s_RPM As Single, ByVal s_MAF As Single, ByVal r_ReturnIndex As Integer) As Integer

        Dim icounter As Integer
        Dim jCounter As Integer
        Dim gpersec As Single
        Dim HzCylsperSec As Single
        Dim New_MAF As Single
        Dim MgCylRange As Single
        Dim MAF_Cell As Single

        ' Below 1440, every return kind is 0.
        If s_MAF < 1440 Then Return 0
        'Determine the correct MAF range
        'We determine this by choosing the lowest MAF cell and then the
        'GperSec difference between the next MAF cell. This difference becomes the
        'Range. Since our S_MAF should be between these two cells, we take the
        'Difference between the S_MAF and the low MAF cell and use the GetActual
        'GramsPerSec to determine the actual value between the two cells
        For icounter = 0 To 80
            New_MAF = Val(MAFTable(0, icounter))
            ' ±62.5 is half the 125 Hz row spacing, so at most one row matches.
            If s_MAF - New_MAF >= -62.5 And s_MAF - New_MAF <= 62.5 Then
                'take s_maf, find current cell 
                'take next cell
                'common range = c1-c2/125
                'perform a gpersec function

                gpersec = GetActualGramsPerSecond(icounter, s_MAF - New_MAF)
                ' From here gpersec holds milligrams per second, which is what case 1 returns.
                gpersec = gpersec * 1000

                ' At 3000 rpm this gives 3000 / 60 / 2 * 6 = 150, so 30 g/sec (30000 mg) works out
                ' to 200.
                HzCylsperSec = s_RPM / 60 / 2 * 6
                MgCylRange = gpersec / HzCylsperSec
                Exit For
            End If
        Next icounter

        ' find the correct difference between these two numbers,
        ' range these values and choose a range

        If MgCylRange < 680 Then
            ' Each bin accepts ±20 around its value. With no match, jCounter ends at 16 and
            ' MAF_Cell stays 0.
            For jCounter = 0 To 15

                If MgCylRange - PublicVariables.MgCylRange(jCounter) >= -20 And MgCylRange - PublicVariables.MgCylRange(jCounter) <= 20 Then

                    MAF_Cell = PublicVariables.MgCylRange(jCounter)
                    Exit For
                End If
            Next
        Else
            ' in this case, our final value should be 680
            ' counters being the index while values are the size
            ' of the variables..
            MAF_Cell = 680
            jCounter = 15

        End If
        ' Any r_ReturnIndex outside 1 to 5 returns 0, the Integer default.
        Select Case r_ReturnIndex
            Case 1
                Return CInt(gpersec)
            Case 2
                Return CInt(MgCylRange)
            Case 3
                Return icounter
            Case 4
                Return jCounter
            Case 5
                Return CInt(MAF_Cell)
        End Select
    End Function

End Module
