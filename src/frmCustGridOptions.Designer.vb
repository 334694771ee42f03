<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustGridOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblFormat As System.Windows.Forms.Label
    Friend WithEvents rbFormat1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFormat2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFormat3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFormat4 As System.Windows.Forms.RadioButton
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents rbFilter1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFilter2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFilter3 As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFormat = New System.Windows.Forms.Label
        Me.rbFormat1 = New System.Windows.Forms.RadioButton
        Me.rbFormat2 = New System.Windows.Forms.RadioButton
        Me.rbFormat3 = New System.Windows.Forms.RadioButton
        Me.rbFormat4 = New System.Windows.Forms.RadioButton
        Me.lblFilter = New System.Windows.Forms.Label
        Me.rbFilter1 = New System.Windows.Forms.RadioButton
        Me.rbFilter2 = New System.Windows.Forms.RadioButton
        Me.rbFilter3 = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFormat
        '
        Me.lblFormat.Location = New System.Drawing.Point(8, 11)
        Me.lblFormat.Name = "lblFormat"
        Me.lblFormat.Size = New System.Drawing.Size(216, 20)
        Me.lblFormat.Text = "Show the PID per cell as"
        '
        'rbFormat1
        '
        Me.rbFormat1.Location = New System.Drawing.Point(8, 34)
        Me.rbFormat1.Name = "rbFormat1"
        Me.rbFormat1.Size = New System.Drawing.Size(150, 23)
        Me.rbFormat1.Text = "Maximum"
        '
        'rbFormat2
        '
        Me.rbFormat2.Location = New System.Drawing.Point(8, 60)
        Me.rbFormat2.Name = "rbFormat2"
        Me.rbFormat2.Size = New System.Drawing.Size(150, 23)
        Me.rbFormat2.Text = "Minimum"
        '
        'rbFormat3
        '
        Me.rbFormat3.Location = New System.Drawing.Point(8, 86)
        Me.rbFormat3.Name = "rbFormat3"
        Me.rbFormat3.Size = New System.Drawing.Size(150, 23)
        Me.rbFormat3.Text = "Average"
        '
        'rbFormat4
        '
        Me.rbFormat4.Location = New System.Drawing.Point(8, 112)
        Me.rbFormat4.Name = "rbFormat4"
        Me.rbFormat4.Size = New System.Drawing.Size(150, 23)
        Me.rbFormat4.Text = "Sum"
        '
        'lblFilter
        '
        Me.lblFilter.Location = New System.Drawing.Point(180, 11)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(160, 20)
        Me.lblFilter.Text = "Using"
        '
        'rbFilter1
        '
        Me.rbFilter1.Location = New System.Drawing.Point(180, 34)
        Me.rbFilter1.Name = "rbFilter1"
        Me.rbFilter1.Size = New System.Drawing.Size(160, 23)
        Me.rbFilter1.Text = "all rows"
        '
        'rbFilter2
        '
        Me.rbFilter2.Location = New System.Drawing.Point(180, 60)
        Me.rbFilter2.Name = "rbFilter2"
        Me.rbFilter2.Size = New System.Drawing.Size(160, 23)
        Me.rbFilter2.Text = "rows with KR"
        '
        'rbFilter3
        '
        Me.rbFilter3.Location = New System.Drawing.Point(180, 86)
        Me.rbFilter3.Name = "rbFilter3"
        Me.rbFilter3.Size = New System.Drawing.Size(160, 23)
        Me.rbFilter3.Text = "rows without KR"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(186, 142)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(267, 142)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        '
        'frmCustGridOptions
        '
        Me.ClientSize = New System.Drawing.Size(350, 172)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblFormat, Me.rbFormat1, Me.rbFormat2, Me.rbFormat3, Me.rbFormat4, Me.lblFilter, Me.rbFilter1, Me.rbFilter2, Me.rbFilter3, Me.btnOK, Me.btnCancel})
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustGridOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Customize Grid"
        Me.ResumeLayout(False)

    End Sub
End Class
