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

    ''' <summary>A fresh settings file for the program.</summary>
    Public Sub FreshSettings()
        Directory.CreateDirectory(Dir)
        PublicVariables.s_File_Path = Path.Combine(Dir, "OpenIndex.tmf")
        File.Delete(PublicVariables.s_File_Path)
    End Sub

    ''' <summary>Opens the main window as Module1.Main does, on fresh settings.</summary>
    Public Function OpenMain() As Form1
        FreshSettings()
        SetRanges()
        Dim f As New Form1
        f.Show()
        Return f
    End Function
End Module
