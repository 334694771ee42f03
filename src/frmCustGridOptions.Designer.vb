<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustGridOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents grpFormat As System.Windows.Forms.GroupBox
    Friend WithEvents rbFormat1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFormat2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFormat3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFormat4 As System.Windows.Forms.RadioButton
    Friend WithEvents grpFilter As System.Windows.Forms.GroupBox
    Friend WithEvents rbFilter1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFilter2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFilter3 As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpFormat = New System.Windows.Forms.GroupBox
        Me.rbFormat1 = New System.Windows.Forms.RadioButton
        Me.rbFormat2 = New System.Windows.Forms.RadioButton
        Me.rbFormat3 = New System.Windows.Forms.RadioButton
        Me.rbFormat4 = New System.Windows.Forms.RadioButton
        Me.grpFilter = New System.Windows.Forms.GroupBox
        Me.rbFilter1 = New System.Windows.Forms.RadioButton
        Me.rbFilter2 = New System.Windows.Forms.RadioButton
        Me.rbFilter3 = New System.Windows.Forms.RadioButton
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.grpFormat.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbFormat1, Me.rbFormat2, Me.rbFormat3, Me.rbFormat4})
        Me.grpFilter.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbFilter1, Me.rbFilter2, Me.rbFilter3})
        '
        'grpFormat
        '
        Me.grpFormat.Location = New System.Drawing.Point(8, 8)
        Me.grpFormat.Name = "grpFormat"
        Me.grpFormat.Size = New System.Drawing.Size(160, 130)
        Me.grpFormat.Text = "Show the PID per cell as"
        '
        'rbFormat1
        '
        Me.rbFormat1.Location = New System.Drawing.Point(8, 20)
        Me.rbFormat1.Name = "rbFormat1"
        Me.rbFormat1.Size = New System.Drawing.Size(140, 23)
        Me.rbFormat1.Text = "Maximum"
        '
        'rbFormat2
        '
        Me.rbFormat2.Location = New System.Drawing.Point(8, 46)
        Me.rbFormat2.Name = "rbFormat2"
        Me.rbFormat2.Size = New System.Drawing.Size(140, 23)
        Me.rbFormat2.Text = "Minimum"
        '
        'rbFormat3
        '
        Me.rbFormat3.Location = New System.Drawing.Point(8, 72)
        Me.rbFormat3.Name = "rbFormat3"
        Me.rbFormat3.Size = New System.Drawing.Size(140, 23)
        Me.rbFormat3.Text = "Average"
        '
        'rbFormat4
        '
        Me.rbFormat4.Location = New System.Drawing.Point(8, 98)
        Me.rbFormat4.Name = "rbFormat4"
        Me.rbFormat4.Size = New System.Drawing.Size(140, 23)
        Me.rbFormat4.Text = "Sum"
        '
        'grpFilter
        '
        Me.grpFilter.Location = New System.Drawing.Point(180, 8)
        Me.grpFilter.Name = "grpFilter"
        Me.grpFilter.Size = New System.Drawing.Size(160, 130)
        Me.grpFilter.Text = "Using the scan"
        '
        'rbFilter1
        '
        Me.rbFilter1.Location = New System.Drawing.Point(8, 20)
        Me.rbFilter1.Name = "rbFilter1"
        Me.rbFilter1.Size = New System.Drawing.Size(140, 23)
        Me.rbFilter1.Text = "all rows"
        '
        'rbFilter2
        '
        Me.rbFilter2.Location = New System.Drawing.Point(8, 46)
        Me.rbFilter2.Name = "rbFilter2"
        Me.rbFilter2.Size = New System.Drawing.Size(140, 23)
        Me.rbFilter2.Text = "rows with KR"
        '
        'rbFilter3
        '
        Me.rbFilter3.Location = New System.Drawing.Point(8, 72)
        Me.rbFilter3.Name = "rbFilter3"
        Me.rbFilter3.Size = New System.Drawing.Size(140, 23)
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
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpFormat, Me.grpFilter, Me.btnOK, Me.btnCancel})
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
