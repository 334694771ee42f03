''' <summary>
''' Asks WriteNewConfigFile whether to import a stock MBTS table: MBTSDiagResult 1 yes, 2 no, 3
''' stop (also when the window is closed).
''' </summary>
Public Class frmMBTSDialog

    Private Sub frmMBTSDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MBTSDiagResult = 3
    End Sub

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        MBTSDiagResult = 1
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        MBTSDiagResult = 2
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
