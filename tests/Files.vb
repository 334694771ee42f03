''' <summary>Temporary files for a test, with the program's settings files pointed at them.</summary>
Public Module Files
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "zenrovia-tests")

    ''' <summary>Writes the lines to a file in the test folder and returns its path.</summary>
    Public Function Make(name As String, ParamArray lines() As String) As String
        Directory.CreateDirectory(Dir)
        Dim p As String = Path.Combine(Dir, name)
        File.WriteAllLines(p, lines)
        Return p
    End Function

    ''' <summary>The path of an output file in the test folder, removed if an earlier run left it.</summary>
    Public Function Target(name As String) As String
        Directory.CreateDirectory(Dir)
        Dim p As String = Path.Combine(Dir, name)
        File.Delete(p)
        Return p
    End Function

    ''' <summary>A fresh settings file for the program.</summary>
    Public Sub FreshSettings()
        Directory.CreateDirectory(Dir)
        PublicVariables.s_File_Path = Path.Combine(Dir, "OpenIndex.tmf")
        File.Delete(PublicVariables.s_File_Path)
    End Sub

    ''' <summary>Opens the main window as Module1.Main does, on fresh settings.</summary>
    Public Function OpenMain() As Form1
        FreshSettings()
        PublicVariables.BinaryFileLoaded = False
        PublicVariables.BinaryFileChanged = False
        PublicVariables.ScanLoaded = False
        PublicVariables.MAFLoaded = False
        PublicVariables.TimingTableImported = False
        SetRanges()
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    ''' <summary>Imports the files through the main window's buttons as a user does.</summary>
    Public Sub Load(main As Form1, scan As String, Optional maf As String = Nothing, Optional ve As String = Nothing)
        Using d As New Dialogs("OK", Dialogs.Pick(scan))
            main.Button2.PerformClick()
        End Using
        If maf IsNot Nothing Then
            Using d As New Dialogs(Dialogs.Pick(maf))
                main.Button1.PerformClick()
            End Using
        End If
        If ve IsNot Nothing Then
            Using d As New Dialogs(Dialogs.Pick(ve))
                main.Button6.PerformClick()
            End Using
        End If
    End Sub
End Module
