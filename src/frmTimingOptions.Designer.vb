<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTimingOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAmount As System.Windows.Forms.Label
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents chkUseMaxKR As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelectiveKR As System.Windows.Forms.CheckBox
    Friend WithEvents txtSelectiveKR As System.Windows.Forms.TextBox
    Friend WithEvents chkAddWithKR As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddWithKRHistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipNonScanned As System.Windows.Forms.CheckBox
    Friend WithEvents chkLimiter As System.Windows.Forms.CheckBox
    Friend WithEvents txtLimiter As System.Windows.Forms.TextBox
    Friend WithEvents lblMgCyl As System.Windows.Forms.Label
    Friend WithEvents txtMgLow As System.Windows.Forms.TextBox
    Friend WithEvents txtMgHigh As System.Windows.Forms.TextBox
    Friend WithEvents lblRPM As System.Windows.Forms.Label
    Friend WithEvents txtRPMLow As System.Windows.Forms.TextBox
    Friend WithEvents txtRPMHigh As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblAmount = New System.Windows.Forms.Label
        Me.txtAmount = New System.Windows.Forms.TextBox
        Me.chkUseMaxKR = New System.Windows.Forms.CheckBox
        Me.chkSelectiveKR = New System.Windows.Forms.CheckBox
        Me.txtSelectiveKR = New System.Windows.Forms.TextBox
        Me.chkAddWithKR = New System.Windows.Forms.CheckBox
        Me.chkAddWithKRHistory = New System.Windows.Forms.CheckBox
        Me.chkSkipNonScanned = New System.Windows.Forms.CheckBox
        Me.chkLimiter = New System.Windows.Forms.CheckBox
        Me.txtLimiter = New System.Windows.Forms.TextBox
        Me.lblMgCyl = New System.Windows.Forms.Label
        Me.txtMgLow = New System.Windows.Forms.TextBox
        Me.txtMgHigh = New System.Windows.Forms.TextBox
        Me.lblRPM = New System.Windows.Forms.Label
        Me.txtRPMLow = New System.Windows.Forms.TextBox
        Me.txtRPMHigh = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblAmount
        '
        Me.lblAmount.Location = New System.Drawing.Point(8, 11)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.Size = New System.Drawing.Size(216, 20)
        Me.lblAmount.Text = "Degrees to add"
        '
        'txtAmount
        '
        Me.txtAmount.Location = New System.Drawing.Point(232, 8)
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.Size = New System.Drawing.Size(50, 23)
        '
        'chkUseMaxKR
        '
        Me.chkUseMaxKR.Location = New System.Drawing.Point(8, 34)
        Me.chkUseMaxKR.Name = "chkUseMaxKR"
        Me.chkUseMaxKR.Size = New System.Drawing.Size(330, 23)
        Me.chkUseMaxKR.Text = "Use the MAX KR (else the average KR)"
        '
        'chkSelectiveKR
        '
        Me.chkSelectiveKR.Location = New System.Drawing.Point(8, 60)
        Me.chkSelectiveKR.Name = "chkSelectiveKR"
        Me.chkSelectiveKR.Size = New System.Drawing.Size(216, 23)
        Me.chkSelectiveKR.Text = "Only cells with KR of at least"
        '
        'txtSelectiveKR
        '
        Me.txtSelectiveKR.Location = New System.Drawing.Point(232, 60)
        Me.txtSelectiveKR.Name = "txtSelectiveKR"
        Me.txtSelectiveKR.Size = New System.Drawing.Size(50, 23)
        '
        'chkAddWithKR
        '
        Me.chkAddWithKR.Location = New System.Drawing.Point(8, 34)
        Me.chkAddWithKR.Name = "chkAddWithKR"
        Me.chkAddWithKR.Size = New System.Drawing.Size(330, 23)
        Me.chkAddWithKR.Text = "Also add to cells with KR"
        '
        'chkAddWithKRHistory
        '
        Me.chkAddWithKRHistory.Location = New System.Drawing.Point(8, 60)
        Me.chkAddWithKRHistory.Name = "chkAddWithKRHistory"
        Me.chkAddWithKRHistory.Size = New System.Drawing.Size(330, 23)
        Me.chkAddWithKRHistory.Text = "Also add to cells with KR history"
        '
        'chkSkipNonScanned
        '
        Me.chkSkipNonScanned.Location = New System.Drawing.Point(8, 86)
        Me.chkSkipNonScanned.Name = "chkSkipNonScanned"
        Me.chkSkipNonScanned.Size = New System.Drawing.Size(330, 23)
        Me.chkSkipNonScanned.Text = "Skip cells without scan data"
        '
        'chkLimiter
        '
        Me.chkLimiter.Location = New System.Drawing.Point(8, 112)
        Me.chkLimiter.Name = "chkLimiter"
        Me.chkLimiter.Size = New System.Drawing.Size(216, 23)
        Me.chkLimiter.Text = "Timing limiter (degrees)"
        '
        'txtLimiter
        '
        Me.txtLimiter.Location = New System.Drawing.Point(232, 112)
        Me.txtLimiter.Name = "txtLimiter"
        Me.txtLimiter.Size = New System.Drawing.Size(50, 23)
        '
        'lblMgCyl
        '
        Me.lblMgCyl.Location = New System.Drawing.Point(8, 141)
        Me.lblMgCyl.Name = "lblMgCyl"
        Me.lblMgCyl.Size = New System.Drawing.Size(216, 20)
        Me.lblMgCyl.Text = "Mg/cyl range"
        '
        'txtMgLow
        '
        Me.txtMgLow.Location = New System.Drawing.Point(232, 138)
        Me.txtMgLow.Name = "txtMgLow"
        Me.txtMgLow.Size = New System.Drawing.Size(50, 23)
        '
        'txtMgHigh
        '
        Me.txtMgHigh.Location = New System.Drawing.Point(290, 138)
        Me.txtMgHigh.Name = "txtMgHigh"
        Me.txtMgHigh.Size = New System.Drawing.Size(50, 23)
        '
        'lblRPM
        '
        Me.lblRPM.Location = New System.Drawing.Point(8, 167)
        Me.lblRPM.Name = "lblRPM"
        Me.lblRPM.Size = New System.Drawing.Size(216, 20)
        Me.lblRPM.Text = "RPM range"
        '
        'txtRPMLow
        '
        Me.txtRPMLow.Location = New System.Drawing.Point(232, 164)
        Me.txtRPMLow.Name = "txtRPMLow"
        Me.txtRPMLow.Size = New System.Drawing.Size(50, 23)
        '
        'txtRPMHigh
        '
        Me.txtRPMHigh.Location = New System.Drawing.Point(290, 164)
        Me.txtRPMHigh.Name = "txtRPMHigh"
        Me.txtRPMHigh.Size = New System.Drawing.Size(50, 23)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(186, 194)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(267, 194)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'frmTimingOptions
        '
        Me.ClientSize = New System.Drawing.Size(350, 224)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblAmount, Me.txtAmount, Me.chkUseMaxKR, Me.chkSelectiveKR, Me.txtSelectiveKR, Me.chkAddWithKR, Me.chkAddWithKRHistory, Me.chkSkipNonScanned, Me.chkLimiter, Me.txtLimiter, Me.lblMgCyl, Me.txtMgLow, Me.txtMgHigh, Me.lblRPM, Me.txtRPMLow, Me.txtRPMHigh, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTimingOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Timing Options"
        Me.ResumeLayout(False)

    End Sub
End Class
