''' <summary>
''' Chooses the VE table layout: VE_Start_Value "20" for rows from 20 kPa, "0" for the larger
''' table from 0 kPa, stored in section Main of the settings file.
''' </summary>
Public Class frmVESelect

    Private Sub frmVESelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If sGetINI(s_File_Path, "Main", "VE_Start_Value", "20") = "20" Then
            rbStart20.Checked = True
        Else
            rbStart0.Checked = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        writeINI(s_File_Path, "Main", "VE_Start_Value", IIf(rbStart0.Checked, "0", "20"))
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
