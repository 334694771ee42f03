<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMBTSDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblQuestion = New System.Windows.Forms.Label
        Me.btnYes = New System.Windows.Forms.Button
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(8, 8)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(330, 40)
        Me.lblQuestion.Text = "Do you want to import a stock Mean Best Torque Spark table too?"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(104, 60)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 23)
        Me.btnYes.Text = "Yes"
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(185, 60)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 23)
        Me.btnNo.Text = "No"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(266, 60)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'frmMBTSDialog
        '
        Me.ClientSize = New System.Drawing.Size(350, 94)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblQuestion, Me.btnYes, Me.btnNo, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMBTSDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MBTS Table"
        Me.ResumeLayout(False)

    End Sub
End Class
