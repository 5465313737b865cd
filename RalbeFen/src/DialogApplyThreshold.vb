' Collects a threshold value and an upper or lower direction from the user, then passes them with
' the checkbox flag to the bound map control's raster thresholding for the layer given by
' SetInputLayer, which must be called before Apply.
Option Compare Text

Public Class DialogApplyThreshold


    Private LayName As String
    Private BoundMap As MapDisplayControl
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        Dim ThreshDir As Structures.ThresholdSet

        If radUpper.Checked = True Then

            ThreshDir = Structures.ThresholdSet.Upper

        Else

            ThreshDir = Structures.ThresholdSet.Lower

        End If

        ' A blank box becomes "0", so Apply then uses a zero threshold instead of stopping.
        If txtThreshVal.Text = "" Then
            txtThreshVal.Text = 0
        End If


        Dim ThreshVal As Single
        ' The key filter still allows text such as "-" or "1.2.3"; these fail to parse, and the
        ' click then does nothing.
        If Not Single.TryParse(txtThreshVal.Text, ThreshVal) Then Exit Sub


        BoundMap.ApplyThresholdToRaster(LayName, ThreshVal, ThreshDir, CheckBox1.Checked, True)

    End Sub


    Public Sub SetInputLayer(ByVal LayerName As String, ByVal BM As MapDisplayControl)
        BoundMap = BM
        LayName = LayerName
    End Sub


    Private Sub frmApplyThreshold_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Upper is preselected each time the form loads.
        radUpper.Checked = True

    End Sub

    Public Sub NumbersOnlyInTextBoxFocusToNextControl(ByVal txtBoxCtrl As System.Windows.Forms.TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal NextCtrl As System.Windows.Forms.Control)

        ' InStr returns 0 for any key other than a digit, minus, point, Enter or Backspace, so
        ' those keys are discarded.
        If InStr("-.1234567890" & Chr(13) & Chr(8), e.KeyChar) = 0 Then
            e.Handled = True
        End If

        'Focus on the next control


        If e.KeyChar = Chr(13) Then
            ' Enter is consumed after moving focus, so it goes no further to the text box.
            NextCtrl.Focus()
            e.Handled = True
        End If

    End Sub

    Private Sub txtThreshVal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtThreshVal.KeyPress

        NumbersOnlyInTextBoxFocusToNextControl(txtThreshVal, e, btnApply)

    End Sub

End Class
