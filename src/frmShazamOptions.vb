''' <summary>
''' Asks how many degrees SHAZAM! adds and hands them to RaiseAndLowerTiming, which does the work.
''' </summary>
Public Class frmShazamOptions

    Private Sub frmShazamOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtAmount.Text = "1"
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
        RaiseAndLowerTiming(Val(txtAmount.Text))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
