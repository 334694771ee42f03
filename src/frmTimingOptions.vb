''' <summary>
''' Options for Add Timing (TimingOption 1) and Remove Timing (TimingOption 2). OK stores them in
''' Timing_Module and sets CancelOptions to False. The range always applies and starts at the
''' whole table.
''' </summary>
Public Class frmTimingOptions

    ''' <summary>
    ''' Any TimingOption other than 1 is treated as Remove Timing. It shows the KR removal boxes,
    ''' and OK saves into the Remove_ fields.
    ''' </summary>
    Private Sub frmTimingOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Adding As Boolean = TimingOption = 1

        chkAddWithKR.Visible = Adding
        chkAddWithKRHistory.Visible = Adding
        chkSkipNonScanned.Visible = Adding
        chkUseMaxKR.Visible = Not Adding
        chkSelectiveKR.Visible = Not Adding
        txtSelectiveKR.Visible = Not Adding
        ' The single txtAmount box holds degrees to add in one mode and the percent of KR to
        ' remove in the other. OK reads it back into whichever field matches the mode.
        If Adding Then
            Me.Text = "Add Timing"
            txtAmount.Text = Timing_To_Add.ToString
        Else
            Me.Text = "Remove Timing"
            lblAmount.Text = "Percent of the KR to remove"
            txtAmount.Text = Percent_To_Remove_For_KR.ToString
        End If
        ' Both groups are loaded whatever the mode, but OK stores only the group that matches
        ' TimingOption.
        chkAddWithKR.Checked = Add_With_KR
        chkAddWithKRHistory.Checked = Add_With_KR_History
        chkSkipNonScanned.Checked = Skip_Non_Scanned_Cells
        chkUseMaxKR.Checked = Use_MAX_KR
        chkSelectiveKR.Checked = Selective_KR_Value
        txtSelectiveKR.Text = Selective_KR_Amount.ToString
        chkLimiter.Checked = Enable_Timing_Limiter
        txtLimiter.Text = Timing_Limiter_Value.ToString
        ' These boxes are reset on each Load. Stored Add_ and Remove_ ranges are never read back
        ' into them.
        txtMgLow.Text = "80"
        txtMgHigh.Text = "680"
        txtRPMLow.Text = "400"
        txtRPMHigh.Text = "6400"
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The limiter is saved in both modes.
        Enable_Timing_Limiter = chkLimiter.Checked
        Timing_Limiter_Value = Val(txtLimiter.Text)
        If TimingOption = 1 Then
            Timing_To_Add = Val(txtAmount.Text)
            Add_With_KR = chkAddWithKR.Checked
            Add_With_KR_History = chkAddWithKRHistory.Checked
            Skip_Non_Scanned_Cells = chkSkipNonScanned.Checked
            ' The range flag is set True on every OK. The range boxes go through Val, so
            ' non-numeric text becomes 0.
            Use_Range_To_Add = True
            Add_Mg_Sec_Range_Low = Val(txtMgLow.Text)
            Add_Mg_Sec_Range_High = Val(txtMgHigh.Text)
            Add_RPM_Range_Low = Val(txtRPMLow.Text)
            Add_RPM_Range_High = Val(txtRPMHigh.Text)
        Else
            Percent_To_Remove_For_KR = Val(txtAmount.Text)
            Use_MAX_KR = chkUseMaxKR.Checked
            Selective_KR_Value = chkSelectiveKR.Checked
            Selective_KR_Amount = Val(txtSelectiveKR.Text)
            Use_Range_To_Remove = True
            Remove_Mg_Sec_Range_Low = Val(txtMgLow.Text)
            Remove_Mg_Sec_Range_High = Val(txtMgHigh.Text)
            Remove_RPM_Range_Low = Val(txtRPMLow.Text)
            Remove_RPM_Range_High = Val(txtRPMHigh.Text)
        End If

        ' CancelOptions is only ever set to False here. Cancel leaves it at whatever the caller
        ' set.
        CancelOptions = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
