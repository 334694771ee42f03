''' <summary>
''' Dialog that lets the user choose a minimum TP% from 1 to 30 and stores it as Min_KR_TPS in the
''' Main section of the config INI. It loads the saved value on open.
''' </summary>
Public Class SetMinKRTPS


  Private Sub SetMinKRTPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    For A As Integer = 1 To 30
      ComboBox1.Items.Add(A.ToString())
    Next A

    ' Item n sits at index n−1, so a saved 12 selects index 11; zero or less falls back to the
    ' first item.
    If CDbl(ReadINI.sGetINI(PublicVariables.Config_File_Path, "Main", "Min_KR_TPS", "1")) > 0 Then
      ComboBox1.SelectedIndex = CInt(CDbl(ReadINI.sGetINI(PublicVariables.Config_File_Path, "Main", "Min_KR_TPS", "1")) - 1)
    Else
      ComboBox1.SelectedIndex = 0
    End If

    Label1.Text = "Set Minimum TP% for adding KR data" & vbCrLf & vbCrLf & "When calculating KR per cell, any scan lines with the TP% below this number will be excluded."

  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    ' The chosen item's text is saved as-is and read back as a number on the next load.
    ReadINI.writeINI(PublicVariables.Config_File_Path, "Main", "Min_KR_TPS", ComboBox1.Text)


    Me.Close()

  End Sub

End Class
