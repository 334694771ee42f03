<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkMafFreq As System.Windows.Forms.CheckBox
    Friend WithEvents txtLowFreq As System.Windows.Forms.TextBox
    Friend WithEvents txtHighFreq As System.Windows.Forms.TextBox
    Friend WithEvents chkSTFT As System.Windows.Forms.CheckBox
    Friend WithEvents chkFuelCell As System.Windows.Forms.CheckBox
    Friend WithEvents chkCell0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCell1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCell2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCell3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCell4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTPS As System.Windows.Forms.CheckBox
    Friend WithEvents txtTPSLow As System.Windows.Forms.TextBox
    Friend WithEvents txtTPSHigh As System.Windows.Forms.TextBox
    Friend WithEvents chkAdvFuelCell As System.Windows.Forms.CheckBox
    Friend WithEvents txtAdvFuelCell As System.Windows.Forms.TextBox
    Friend WithEvents lblAdvTPS As System.Windows.Forms.Label
    Friend WithEvents txtAdvTPSLow As System.Windows.Forms.TextBox
    Friend WithEvents txtAdvTPSHigh As System.Windows.Forms.TextBox
    Friend WithEvents chkAirFuel As System.Windows.Forms.CheckBox
    Friend WithEvents txtAFLow As System.Windows.Forms.TextBox
    Friend WithEvents txtAFHigh As System.Windows.Forms.TextBox
    Friend WithEvents chkVarience As System.Windows.Forms.CheckBox
    Friend WithEvents txtVarLow As System.Windows.Forms.TextBox
    Friend WithEvents txtVarHigh As System.Windows.Forms.TextBox
    Friend WithEvents lblHitCount As System.Windows.Forms.Label
    Friend WithEvents txtHitCount As System.Windows.Forms.TextBox
    Friend WithEvents lblModifier As System.Windows.Forms.Label
    Friend WithEvents txtModifier As System.Windows.Forms.TextBox
    Friend WithEvents chkUsePE As System.Windows.Forms.CheckBox
    Friend WithEvents chkCloseCell As System.Windows.Forms.CheckBox
    Friend WithEvents chkBlend As System.Windows.Forms.CheckBox
    Friend WithEvents chkContinue As System.Windows.Forms.CheckBox
    Friend WithEvents chkVariableTrim As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowVEDetails As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkMafFreq = New System.Windows.Forms.CheckBox
        Me.txtLowFreq = New System.Windows.Forms.TextBox
        Me.txtHighFreq = New System.Windows.Forms.TextBox
        Me.chkSTFT = New System.Windows.Forms.CheckBox
        Me.chkFuelCell = New System.Windows.Forms.CheckBox
        Me.chkCell0 = New System.Windows.Forms.CheckBox
        Me.chkCell1 = New System.Windows.Forms.CheckBox
        Me.chkCell2 = New System.Windows.Forms.CheckBox
        Me.chkCell3 = New System.Windows.Forms.CheckBox
        Me.chkCell4 = New System.Windows.Forms.CheckBox
        Me.chkTPS = New System.Windows.Forms.CheckBox
        Me.txtTPSLow = New System.Windows.Forms.TextBox
        Me.txtTPSHigh = New System.Windows.Forms.TextBox
        Me.chkAdvFuelCell = New System.Windows.Forms.CheckBox
        Me.txtAdvFuelCell = New System.Windows.Forms.TextBox
        Me.lblAdvTPS = New System.Windows.Forms.Label
        Me.txtAdvTPSLow = New System.Windows.Forms.TextBox
        Me.txtAdvTPSHigh = New System.Windows.Forms.TextBox
        Me.chkAirFuel = New System.Windows.Forms.CheckBox
        Me.txtAFLow = New System.Windows.Forms.TextBox
        Me.txtAFHigh = New System.Windows.Forms.TextBox
        Me.chkVarience = New System.Windows.Forms.CheckBox
        Me.txtVarLow = New System.Windows.Forms.TextBox
        Me.txtVarHigh = New System.Windows.Forms.TextBox
        Me.lblHitCount = New System.Windows.Forms.Label
        Me.txtHitCount = New System.Windows.Forms.TextBox
        Me.lblModifier = New System.Windows.Forms.Label
        Me.txtModifier = New System.Windows.Forms.TextBox
        Me.chkUsePE = New System.Windows.Forms.CheckBox
        Me.chkCloseCell = New System.Windows.Forms.CheckBox
        Me.chkBlend = New System.Windows.Forms.CheckBox
        Me.chkContinue = New System.Windows.Forms.CheckBox
        Me.chkVariableTrim = New System.Windows.Forms.CheckBox
        Me.chkShowVEDetails = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkMafFreq
        '
        Me.chkMafFreq.Location = New System.Drawing.Point(8, 8)
        Me.chkMafFreq.Name = "chkMafFreq"
        Me.chkMafFreq.Size = New System.Drawing.Size(216, 23)
        Me.chkMafFreq.Text = "Use only this MAF range (Hz)"
        '
        'txtLowFreq
        '
        Me.txtLowFreq.Location = New System.Drawing.Point(232, 8)
        Me.txtLowFreq.Name = "txtLowFreq"
        Me.txtLowFreq.Size = New System.Drawing.Size(50, 23)
        '
        'txtHighFreq
        '
        Me.txtHighFreq.Location = New System.Drawing.Point(290, 8)
        Me.txtHighFreq.Name = "txtHighFreq"
        Me.txtHighFreq.Size = New System.Drawing.Size(50, 23)
        '
        'chkSTFT
        '
        Me.chkSTFT.Location = New System.Drawing.Point(8, 34)
        Me.chkSTFT.Name = "chkSTFT"
        Me.chkSTFT.Size = New System.Drawing.Size(300, 23)
        Me.chkSTFT.Text = "Add STFT to LTFT"
        '
        'chkFuelCell
        '
        Me.chkFuelCell.Location = New System.Drawing.Point(8, 60)
        Me.chkFuelCell.Name = "chkFuelCell"
        Me.chkFuelCell.Size = New System.Drawing.Size(216, 23)
        Me.chkFuelCell.Text = "Use only these fuel trim cells"
        '
        'chkCell0
        '
        Me.chkCell0.Location = New System.Drawing.Point(232, 60)
        Me.chkCell0.Name = "chkCell0"
        Me.chkCell0.Size = New System.Drawing.Size(38, 23)
        Me.chkCell0.Text = "0"
        '
        'chkCell1
        '
        Me.chkCell1.Location = New System.Drawing.Point(272, 60)
        Me.chkCell1.Name = "chkCell1"
        Me.chkCell1.Size = New System.Drawing.Size(38, 23)
        Me.chkCell1.Text = "1"
        '
        'chkCell2
        '
        Me.chkCell2.Location = New System.Drawing.Point(312, 60)
        Me.chkCell2.Name = "chkCell2"
        Me.chkCell2.Size = New System.Drawing.Size(38, 23)
        Me.chkCell2.Text = "2"
        '
        'chkCell3
        '
        Me.chkCell3.Location = New System.Drawing.Point(352, 60)
        Me.chkCell3.Name = "chkCell3"
        Me.chkCell3.Size = New System.Drawing.Size(38, 23)
        Me.chkCell3.Text = "3"
        '
        'chkCell4
        '
        Me.chkCell4.Location = New System.Drawing.Point(392, 60)
        Me.chkCell4.Name = "chkCell4"
        Me.chkCell4.Size = New System.Drawing.Size(38, 23)
        Me.chkCell4.Text = "4"
        '
        'chkTPS
        '
        Me.chkTPS.Location = New System.Drawing.Point(8, 86)
        Me.chkTPS.Name = "chkTPS"
        Me.chkTPS.Size = New System.Drawing.Size(216, 23)
        Me.chkTPS.Text = "Use only this TP % range"
        '
        'txtTPSLow
        '
        Me.txtTPSLow.Location = New System.Drawing.Point(232, 86)
        Me.txtTPSLow.Name = "txtTPSLow"
        Me.txtTPSLow.Size = New System.Drawing.Size(50, 23)
        '
        'txtTPSHigh
        '
        Me.txtTPSHigh.Location = New System.Drawing.Point(290, 86)
        Me.txtTPSHigh.Name = "txtTPSHigh"
        Me.txtTPSHigh.Size = New System.Drawing.Size(50, 23)
        '
        'chkAdvFuelCell
        '
        Me.chkAdvFuelCell.Location = New System.Drawing.Point(8, 112)
        Me.chkAdvFuelCell.Name = "chkAdvFuelCell"
        Me.chkAdvFuelCell.Size = New System.Drawing.Size(216, 23)
        Me.chkAdvFuelCell.Text = "Filter one fuel trim cell by TP %"
        '
        'txtAdvFuelCell
        '
        Me.txtAdvFuelCell.Location = New System.Drawing.Point(232, 112)
        Me.txtAdvFuelCell.Name = "txtAdvFuelCell"
        Me.txtAdvFuelCell.Size = New System.Drawing.Size(50, 23)
        '
        'lblAdvTPS
        '
        Me.lblAdvTPS.Location = New System.Drawing.Point(8, 141)
        Me.lblAdvTPS.Name = "lblAdvTPS"
        Me.lblAdvTPS.Size = New System.Drawing.Size(216, 20)
        Me.lblAdvTPS.Text = "     TP % range kept in that cell"
        '
        'txtAdvTPSLow
        '
        Me.txtAdvTPSLow.Location = New System.Drawing.Point(232, 138)
        Me.txtAdvTPSLow.Name = "txtAdvTPSLow"
        Me.txtAdvTPSLow.Size = New System.Drawing.Size(50, 23)
        '
        'txtAdvTPSHigh
        '
        Me.txtAdvTPSHigh.Location = New System.Drawing.Point(290, 138)
        Me.txtAdvTPSHigh.Name = "txtAdvTPSHigh"
        Me.txtAdvTPSHigh.Size = New System.Drawing.Size(50, 23)
        '
        'chkAirFuel
        '
        Me.chkAirFuel.Location = New System.Drawing.Point(8, 164)
        Me.chkAirFuel.Name = "chkAirFuel"
        Me.chkAirFuel.Size = New System.Drawing.Size(216, 23)
        Me.chkAirFuel.Text = "Use only this air/fuel ratio range"
        '
        'txtAFLow
        '
        Me.txtAFLow.Location = New System.Drawing.Point(232, 164)
        Me.txtAFLow.Name = "txtAFLow"
        Me.txtAFLow.Size = New System.Drawing.Size(50, 23)
        '
        'txtAFHigh
        '
        Me.txtAFHigh.Location = New System.Drawing.Point(290, 164)
        Me.txtAFHigh.Name = "txtAFHigh"
        Me.txtAFHigh.Size = New System.Drawing.Size(50, 23)
        '
        'chkVarience
        '
        Me.chkVarience.Location = New System.Drawing.Point(8, 190)
        Me.chkVarience.Name = "chkVarience"
        Me.chkVarience.Size = New System.Drawing.Size(216, 23)
        Me.chkVarience.Text = "Leave cells whose trim is between"
        '
        'txtVarLow
        '
        Me.txtVarLow.Location = New System.Drawing.Point(232, 190)
        Me.txtVarLow.Name = "txtVarLow"
        Me.txtVarLow.Size = New System.Drawing.Size(50, 23)
        '
        'txtVarHigh
        '
        Me.txtVarHigh.Location = New System.Drawing.Point(290, 190)
        Me.txtVarHigh.Name = "txtVarHigh"
        Me.txtVarHigh.Size = New System.Drawing.Size(50, 23)
        '
        'lblHitCount
        '
        Me.lblHitCount.Location = New System.Drawing.Point(8, 219)
        Me.lblHitCount.Name = "lblHitCount"
        Me.lblHitCount.Size = New System.Drawing.Size(216, 20)
        Me.lblHitCount.Text = "Hit count (frames a cell needs)"
        '
        'txtHitCount
        '
        Me.txtHitCount.Location = New System.Drawing.Point(232, 216)
        Me.txtHitCount.Name = "txtHitCount"
        Me.txtHitCount.Size = New System.Drawing.Size(50, 23)
        '
        'lblModifier
        '
        Me.lblModifier.Location = New System.Drawing.Point(8, 245)
        Me.lblModifier.Name = "lblModifier"
        Me.lblModifier.Size = New System.Drawing.Size(216, 20)
        Me.lblModifier.Text = "Fuel trim modifier (%)"
        '
        'txtModifier
        '
        Me.txtModifier.Location = New System.Drawing.Point(232, 242)
        Me.txtModifier.Name = "txtModifier"
        Me.txtModifier.Size = New System.Drawing.Size(50, 23)
        '
        'chkUsePE
        '
        Me.chkUsePE.Location = New System.Drawing.Point(8, 268)
        Me.chkUsePE.Name = "chkUsePE"
        Me.chkUsePE.Size = New System.Drawing.Size(330, 23)
        Me.chkUsePE.Text = "Add the boost, TP % and PE section"
        '
        'chkCloseCell
        '
        Me.chkCloseCell.Location = New System.Drawing.Point(8, 294)
        Me.chkCloseCell.Name = "chkCloseCell"
        Me.chkCloseCell.Size = New System.Drawing.Size(330, 23)
        Me.chkCloseCell.Text = "Use only data within 25% of a table cell"
        '
        'chkBlend
        '
        Me.chkBlend.Location = New System.Drawing.Point(8, 320)
        Me.chkBlend.Name = "chkBlend"
        Me.chkBlend.Size = New System.Drawing.Size(330, 23)
        Me.chkBlend.Text = "Blend cells with too few hits"
        '
        'chkContinue
        '
        Me.chkContinue.Location = New System.Drawing.Point(8, 346)
        Me.chkContinue.Name = "chkContinue"
        Me.chkContinue.Size = New System.Drawing.Size(330, 23)
        Me.chkContinue.Text = "Continue the correction past the last cell"
        '
        'chkVariableTrim
        '
        Me.chkVariableTrim.Location = New System.Drawing.Point(8, 372)
        Me.chkVariableTrim.Name = "chkVariableTrim"
        Me.chkVariableTrim.Size = New System.Drawing.Size(330, 23)
        Me.chkVariableTrim.Text = "Variable fuel trim adjustments"
        '
        'chkShowVEDetails
        '
        Me.chkShowVEDetails.Location = New System.Drawing.Point(8, 294)
        Me.chkShowVEDetails.Name = "chkShowVEDetails"
        Me.chkShowVEDetails.Size = New System.Drawing.Size(330, 23)
        Me.chkShowVEDetails.Text = "Show the VE details"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(276, 402)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(357, 402)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'frmOptions
        '
        Me.ClientSize = New System.Drawing.Size(440, 432)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkMafFreq, Me.txtLowFreq, Me.txtHighFreq, Me.chkSTFT, Me.chkFuelCell, Me.chkCell0, Me.chkCell1, Me.chkCell2, Me.chkCell3, Me.chkCell4, Me.chkTPS, Me.txtTPSLow, Me.txtTPSHigh, Me.chkAdvFuelCell, Me.txtAdvFuelCell, Me.lblAdvTPS, Me.txtAdvTPSLow, Me.txtAdvTPSHigh, Me.chkAirFuel, Me.txtAFLow, Me.txtAFHigh, Me.chkVarience, Me.txtVarLow, Me.txtVarHigh, Me.lblHitCount, Me.txtHitCount, Me.lblModifier, Me.txtModifier, Me.chkUsePE, Me.chkCloseCell, Me.chkBlend, Me.chkContinue, Me.chkVariableTrim, Me.chkShowVEDetails, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.ResumeLayout(False)

    End Sub
End Class
