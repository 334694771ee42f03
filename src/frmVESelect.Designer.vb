<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVESelect
    Inherits System.Windows.Forms.Form

    Friend WithEvents rbStart20 As System.Windows.Forms.RadioButton
    Friend WithEvents rbStart0 As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbStart20 = New System.Windows.Forms.RadioButton
        Me.rbStart0 = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'rbStart20
        '
        Me.rbStart20.Location = New System.Drawing.Point(8, 8)
        Me.rbStart20.Name = "rbStart20"
        Me.rbStart20.Size = New System.Drawing.Size(330, 23)
        Me.rbStart20.Text = "VE table rows start at 20 kPa"
        '
        'rbStart0
        '
        Me.rbStart0.Location = New System.Drawing.Point(8, 34)
        Me.rbStart0.Name = "rbStart0"
        Me.rbStart0.Size = New System.Drawing.Size(330, 23)
        Me.rbStart0.Text = "VE table rows start at 0 kPa"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(186, 64)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(267, 64)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'frmVESelect
        '
        Me.ClientSize = New System.Drawing.Size(350, 94)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbStart20, Me.rbStart0, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVESelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VE Table kPa Range"
        Me.ResumeLayout(False)

    End Sub
End Class
