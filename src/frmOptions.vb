''' <summary>
''' Filters and options for Export MAF Changes (OptionFlag 2) and Export VE Changes (OptionFlag
''' 1). OK stores them in PublicVariables and sets CancelOptions to False.
''' </summary>
Public Class frmOptions

    ''' <summary>The check boxes of fuel trim cells 0 to 4, in the order of FTCellRange.</summary>
    Private ReadOnly Property Cells() As CheckBox()
        Get
            ' The array is rebuilt on every access, and index i pairs with FTCellRange(i). Load
            ' and OK both loop from 0 to 4, so a sixth cell box would have to be added here and to
            ' both loops.
            Return New CheckBox() {chkCell0, chkCell1, chkCell2, chkCell3, chkCell4}
        End Get
    End Property

    ''' <summary>
    ''' Load only copies PublicVariables into the controls and changes no stored value. A filter
    ''' whose data is unavailable is shown disabled and unchecked. If the user then presses OK, the
    ''' unchecked box is written back and its Active flag is stored as False.
    ''' </summary>
    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkMafFreq.Checked = MafFreqOptionActive
        txtLowFreq.Text = LowFreqRange.ToString
        txtHighFreq.Text = HighFreqRange.ToString
        ' Options whose PID the scan lacks stay off.
        chkSTFT.Enabled = STFTOptionEnabled
        chkSTFT.Checked = STFTOptionActive And STFTOptionEnabled
        chkFuelCell.Enabled = FuelCellFilterEnabled
        chkFuelCell.Checked = FuelCellFilterActive And FuelCellFilterEnabled
        For i As Integer = 0 To 4
            ' The cell boxes are disabled along with the fuel cell filter, but they still show
            ' FTCellRange. OK therefore writes the same values back unchanged.
            Cells(i).Enabled = FuelCellFilterEnabled
            Cells(i).Checked = FTCellRange(i)
        Next
        chkTPS.Enabled = TPSFilterAvailable
        chkTPS.Checked = TPSFilterEnabled And TPSFilterAvailable
        txtTPSLow.Text = TPSLowRange.ToString
        txtTPSHigh.Text = TPSHighRange.ToString
        ' The advanced fuel cell option needs both the fuel cell and TPS filters to be available.
        ' The next line reads chkAdvFuelCell.Enabled, so it must stay after this assignment.
        chkAdvFuelCell.Enabled = FuelCellFilterEnabled And TPSFilterAvailable
        chkAdvFuelCell.Checked = AdvFuelCellActive And chkAdvFuelCell.Enabled
        txtAdvFuelCell.Text = AdvFuelCell.ToString
        txtAdvTPSLow.Text = AdvTPSLowRange.ToString
        txtAdvTPSHigh.Text = AdvTPSHighRange.ToString
        chkAirFuel.Enabled = AirFuelFilterAvailable
        chkAirFuel.Checked = AirFuelFilterActive And AirFuelFilterAvailable
        txtAFLow.Text = AirFuelFilterLow.ToString
        txtAFHigh.Text = AirFuelFilterHigh.ToString
        chkVarience.Checked = VarienceEnabled
        txtVarLow.Text = VarienceLow.ToString
        txtVarHigh.Text = VarienceHigh.ToString
        txtHitCount.Text = HitCountOption.ToString
        txtModifier.Text = ModificationModifier.ToString
        chkUsePE.Checked = UsePESection

        ' Visibility depends only on OptionFlag, and every box is still loaded, whether it is
        ' shown or not.
        chkCloseCell.Visible = OptionFlag = 2
        chkBlend.Visible = OptionFlag = 2
        chkContinue.Visible = OptionFlag = 2
        chkVariableTrim.Visible = OptionFlag = 2
        chkCloseCell.Checked = UseCloseCellChecking
        chkBlend.Checked = BlendAdjustment
        chkContinue.Checked = ContinueCorrection
        chkVariableTrim.Checked = VariableTrimAdjustments
        chkShowVEDetails.Visible = OptionFlag = 1
        chkShowVEDetails.Checked = ShowVEDetails
    End Sub

    ''' <summary>
    ''' Each text box is parsed with Val, which reads the leading number and ignores the rest. For
    ''' example, "12.5x" gives 12.5 and "abc" gives 0, so input that is not a number is stored as 0
    ''' rather than rejected.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        MafFreqOptionActive = chkMafFreq.Checked
        LowFreqRange = Val(txtLowFreq.Text)
        HighFreqRange = Val(txtHighFreq.Text)
        STFTOptionActive = chkSTFT.Checked
        FuelCellFilterActive = chkFuelCell.Checked
        For i As Integer = 0 To 4
            FTCellRange(i) = Cells(i).Checked
        Next
        TPSFilterEnabled = chkTPS.Checked
        TPSLowRange = Val(txtTPSLow.Text)
        TPSHighRange = Val(txtTPSHigh.Text)
        AdvFuelCellActive = chkAdvFuelCell.Checked
        AdvFuelCell = Val(txtAdvFuelCell.Text)
        AdvTPSLowRange = Val(txtAdvTPSLow.Text)
        AdvTPSHighRange = Val(txtAdvTPSHigh.Text)
        AirFuelFilterActive = chkAirFuel.Checked
        AirFuelFilterLow = Val(txtAFLow.Text)
        AirFuelFilterHigh = Val(txtAFHigh.Text)
        VarienceEnabled = chkVarience.Checked
        VarienceLow = Val(txtVarLow.Text)
        VarienceHigh = Val(txtVarHigh.Text)
        HitCountOption = Val(txtHitCount.Text)
        ModificationModifier = Val(txtModifier.Text)
        UsePESection = chkUsePE.Checked
        ' Only the group shown for this OptionFlag is saved, so hidden boxes never overwrite their
        ' stored flags. Any OptionFlag other than 2 saves ShowVEDetails.
        If OptionFlag = 2 Then
            UseCloseCellChecking = chkCloseCell.Checked
            BlendAdjustment = chkBlend.Checked
            ContinueCorrection = chkContinue.Checked
            VariableTrimAdjustments = chkVariableTrim.Checked
        Else
            ShowVEDetails = chkShowVEDetails.Checked
        End If

        ' This form only ever sets CancelOptions to False. A caller that tests the flag must set
        ' it to True before showing the form, or a Cancel would read as OK.
        CancelOptions = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel leaves every PublicVariables value as Load found it.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
