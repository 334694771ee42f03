''' <summary>
''' Chooses how Customize_Table sums the PID per cell (PIDDataFormat) and which scan rows it uses
''' (ScanDataToUse). Cancel sets CancelCustomUpdate.
''' </summary>
Public Class frmCustGridOptions

    ''' <summary>The choices of PIDDataFormat 1 to 4 and of ScanDataToUse 1 to 3.</summary>
    Private ReadOnly Property Formats() As RadioButton()
        Get
            Return New RadioButton() {rbFormat1, rbFormat2, rbFormat3, rbFormat4}
        End Get
    End Property
    Private ReadOnly Property Filters() As RadioButton()
        Get
            Return New RadioButton() {rbFilter1, rbFilter2, rbFilter3}
        End Get
    End Property

    Private Sub frmCustGridOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Formats(PIDDataFormat - 1).Checked = True
        Filters(ScanDataToUse - 1).Checked = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For i As Integer = 0 To 3
            If Formats(i).Checked Then PIDDataFormat = i + 1 : strPIDFormat = Formats(i).Text
        Next
        For i As Integer = 0 To 2
            If Filters(i).Checked Then ScanDataToUse = i + 1 : strScanFilter = Filters(i).Text
        Next
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        CancelCustomUpdate = True
        Me.Close()
    End Sub

End Class
