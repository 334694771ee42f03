''' <summary>
''' The tests build a 512 KB image and a matching PCM settings file with MakeImage. They then check
''' reading the OSID, loading the MAF, VE, GFS and additional tables onto the main form, writing
''' edited cells back, handling an unknown OSID, and the checksum written on save. Every test calls
''' MakeImage first, because it also points TableInformation.PCM_File_Path at the new settings file.
''' The tests share PublicVariables and the open forms, and Dialogs answers each window in the order
''' it appears.
''' </summary>
Public Class BinaryImageTests
    Const OSID As Integer = 1234567

    ''' <summary>
    ''' A 512 KB image with its OSID five bytes from the end, a MAF table (cell i is i + 1 g/s), a
    ''' VE table (every cell 1.0), a GFS table (every cell 22.5 but the first, one step below 0)
    ''' and one additional table of 2 rows by 3 cells, its fifth cell -1, at the addresses of the
    ''' test's data file.
    ''' </summary>
    Public Shared Function MakeImage() As String
        ' The array starts all zero, so every byte not set below is 0 and adds nothing to the
        ' checksum.
        Dim b(512 * 1024 - 1) As Byte
        b(b.Length - 5) = &H12 : b(b.Length - 4) = &HD6 : b(b.Length - 3) = &H87
        ' Word stores big-endian at 128 per g/s. For example, i = 80 gives 10368, bytes &H28 &H80,
        ' which the test reads back as 81 g/s.
        For i As Integer = 0 To 80
            Word(b, &H21000 + 2 * i, (i + 1) * 128)
        Next
        For i As Integer = 0 To 13 * 17
            Word(b, &H22000 + 2 * i, 4096)
        Next
        ' Each GFS word is 1024, which the test expects to load as 22.5.
        For i As Integer = 0 To 16 * 21
            Word(b, &H20000 + 2 * i, 1024)
        Next
        ' The first GFS word is then overwritten with &HFFFF. It is expected to load as -0.022 and
        ' to be written back unchanged.
        Word(b, &H20000, &HFFFF)
        ' The additional table holds words 10 to 60. With Factor 0.5 the grid shows 5 to 30.
        For i As Integer = 0 To 5
            Word(b, &H23000 + 2 * i, 10 * (i + 1))
        Next
        ' Offset 8 is the fifth word. &HFFFE is -2 as a signed word, and with AllowNegative and
        ' Factor 0.5 it shows as -1.
        Word(b, &H23008, &HFFFE)
        ' These bytes lie in words that the checksum counts, so the expected sum is not zero. Byte
        ' 2 is checked again after the save.
        b(2) = 7 : b(&H9000) = 1 : b(&H50001) = 3
        Dim p As String = Files.Target("image.bin")
        Directory.CreateDirectory(Files.Dir)
        File.WriteAllBytes(p, b)
        ' Addresses in the settings file are hexadecimal text without a prefix; ret_MAFLoc=21000
        ' matches &H21000. The section named OSID.1 describes additional table 1.
        TableInformation.PCM_File_Path = Files.Make("pcm.ini",
            "[" & OSID & "]", "ret_FlashCRC=10000", "ret_OSIDLoc=70000", "ret_YearModel=2002",
            "ret_GFSLoc=20000", "ret_MAFLoc=21000", "ret_VELoc=22000", "ret_VERowCount=13",
            "[" & OSID & ".1]", "Table_Name=Idle Airflow", "Start_Position=23000", "Element_Size=2",
            "Factor=0.5", "Column_Count=2", "Row_Count=3", "Row_Header_Step=400",
            "Row_Header_Start=800", "AllowNegative=True", "Table_Description=Idle air per RPM")
        Return p
    End Function

    ''' <summary>
    ''' High byte first. A value above 65535 would overflow CByte.
    ''' </summary>
    Private Shared Sub Word(b() As Byte, at As Integer, value As Integer)
        b(at) = CByte(value >> 8) : b(at + 1) = CByte(value And &HFF)
    End Sub

    <Fact>
    Public Sub OsidIsReadFromTheImage()
        Assert.Equal(OSID.ToString, Get_OSID(MakeImage()))
    End Sub

    <Fact>
    Public Sub ReadBinaryFileLoadsTheTablesOfItsOsid()
        Dim image As String = MakeImage()
        Using main As Form1 = OpenMain()
            ' The scan must be loaded before the image. The first window gets "OK" and the file
            ' picker gets the scan path.
            Using d As New Dialogs("OK", Dialogs.Pick(ScanAndSettingsTests.PowrTunerScan("scan.csv")))
                main.Button2.PerformClick()
            End Using
            Assert.True(PublicVariables.ScanLoaded)
            ' The answers are consumed in order: the file picker, then "No", then two "OK" for the
            ' windows that follow.
            Using d2 As New Dialogs(Dialogs.Pick(image), "No", "OK", "OK")
                main.MenuItem52.PerformClick()
            End Using
            Assert.True(PublicVariables.MAFLoaded)
            Assert.Equal(main.Button1.BackColor, Drawing.Color.Lime)
            Assert.Equal("1500", PublicVariables.MAFTable(0, 0).ToString)
            Assert.Equal(81.0, Val(PublicVariables.MAFTable(1, 80)), 3)
            Assert.True(PublicVariables.VELoaded)
            Assert.Equal(1.0, PublicVariables.VETable(12, 16), 3)
            Assert.True(PublicVariables.TimingTableImported)
            Assert.Equal(22.5, Spark_Data(15, 20, 3), 3)
            Assert.Equal(22.5, Spark_Data(15, 20, 4), 3)
            Assert.Equal(-0.022, Spark_Data(0, 0, 3), 3)
            ' Saving the New Table writes the negative cell back as the same word.
            main.TabControl1.SelectedIndex = 3
            main.TabControl2.SelectedTab = main.TabPage9
            Using d As New Dialogs(Dialogs.Pick(Files.Target("image-gfs.csv")), "OK")
                main.Button14.PerformClick()
            End Using
            Assert.Equal({&HFF, &HFF, &H4, &H0}, PublicVariables.BinaryFile.Skip(&H20000).Take(4).Select(Function(x) CInt(x)))

            ' The Additional Stuff tab lists the table; Save Table writes the grid back.
            main.TabControl1.SelectedTab = main.TabPage12
            Assert.Equal("Idle Airflow", main.ListBox1.Items(0))
            main.ListBox1.SelectedIndex = 0
            Assert.Equal(5.0!, CSng(main.DataGrid10.Item(0, 0)))
            Assert.Equal(30.0!, CSng(main.DataGrid10.Item(1, 2)))
            Assert.Equal(-1.0!, CSng(main.DataGrid10.Item(1, 1)))
            ' Row 1, column 2 is word 5 of the table. 40 / 0.5 = 80 is stored, so its low byte at
            ' offset 11 becomes 80, while the -1 cell keeps FF FE.
            CType(main.DataGrid10.DataSource, DataTable).Rows(1)(2) = 40.0!
            main.Button18.PerformClick()
            Assert.Equal(80, CInt(PublicVariables.BinaryFile(&H23000 + 11)))
            Assert.Equal({&HFF, &HFE}, {PublicVariables.BinaryFile(&H23008), PublicVariables.BinaryFile(&H23009)}.Select(Function(x) CInt(x)))
            Assert.True(PublicVariables.BinaryFileChanged)

            ' Opening another image and cancelling keeps the tables loaded.
            Using d3 As New Dialogs("")
                main.MenuItem52.PerformClick()
            End Using
            Assert.True(PublicVariables.MAFLoaded And PublicVariables.VELoaded And PublicVariables.TimingTableImported)
            Using d4 As New Dialogs("No")
                Assert.True(Auto_Fill_Tables(image))
            End Using
            main.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub UnknownOsidGivesNothingAndLoadsNothing()
        MakeImage()
        ' An OSID with no section gives an empty string.
        Assert.Equal("", GetParameters("999", RT.ret_MAFLoc))
        ' GetTables is expected to clear earlier entries, not only to add new ones.
        TableInformation.Table_Information(1, 1) = "left over"
        GetTables(999)
        Assert.Equal("", TableInformation.Table_Information(1, 1))
        PublicVariables.Current_OSID = "999"
        ' With no answers, every window is closed, and only its caption is recorded.
        Using d As New Dialogs()
            Assert.False(Auto_Fill_Tables("image.bin"))
            Assert.Contains("PCM not in file", d.Seen)
        End Using
        Assert.False(PublicVariables.MAFLoaded)
        Assert.False(PublicVariables.VELoaded)
    End Sub

    <Fact>
    Public Sub GetTablesFillsTheEntriesOfTheOsid()
        MakeImage()
        GetTables(OSID)
        ' Entries are indexed by field and by table number from 1, and hold the settings text as
        ' written. Tables 2 and 40 stay empty because only one table section exists.
        Assert.Equal("Idle Airflow", Table_Information(TP.Table_Name, 1))
        Assert.Equal("23000", Table_Information(TP.Start_Position, 1))
        Assert.Equal("3", Table_Information(TP.Row_Count, 1))
        Assert.Equal("", Table_Information(TP.Table_Name, 2))
        Assert.Equal("", Table_Information(TP.Table_Name, 40))
    End Sub

    <Fact>
    Public Sub SavedImageCarriesTheChecksumOfTheWordsOutsideTheSkippedRanges()
        Dim image As String = MakeImage()
        ImportBinaryFile(image)
        PublicVariables.Current_OSID = OSID.ToString
        Dim b() As Byte = PublicVariables.BinaryFile
        Dim sum As Long = 0
        ' The sum covers every big-endian word at an even offset. It skips &H4000 to &H7FFE, and
        ' the four bytes at each of the ret_FlashCRC and ret_OSIDLoc addresses.
        For pc As Integer = 0 To b.Length - 2 Step 2
            Dim skipped As Boolean = (pc > &H3FFE And pc < &H8000) OrElse (pc >= &H10000 And pc < &H10004) OrElse (pc >= &H70000 And pc < &H70004)
            If Not skipped Then sum += b(pc) * 256 + b(pc + 1)
        Next
        Assert.Equal(Hex(sum), GenerateChecksum())

        Dim saved As String = Files.Target("saved.bin")
        Using d As New Dialogs(Dialogs.Pick(saved), "OK")
            Save_Binary_File()
        End Using
        Dim written() As Byte = File.ReadAllBytes(saved)
        ' The save writes the sum as four bytes at &H10000. For example, a sum of &H1A2B3 becomes
        ' 00 01 A2 B3.
        Dim expected As String = Hex(sum).PadLeft(8, "0"c)
        Assert.Equal(expected, String.Concat(written.Skip(&H10000).Take(4).Select(Function(x) x.ToString("X2"))))
        Assert.Equal(7, written(2))

        ' Without a checksum segment for the OSID the image is saved as it is.
        ImportBinaryFile(image)
        PublicVariables.Current_OSID = "999"
        Dim asIs As String = Files.Target("saved-as-is.bin")
        ' The extra "OK" answers one more window than the save above.
        Using d As New Dialogs(Dialogs.Pick(asIs), "OK", "OK")
            Save_Binary_File()
        End Using
        Assert.Equal(File.ReadAllBytes(image), File.ReadAllBytes(asIs))
    End Sub
End Class
