Option Compare Text

''' <summary>
''' Asks for an operator (Add, Subtract, Multiply, Divide, Replace) and a value for every cell of
''' a raster. On OK it sets CommonFunctions.CurrentMathOp and CurrentMathOpValue, which the
''' caller then applies (MapDisplayControl.UI_PerformMathOperationToRaster, and through
''' DialogModArea UpdateSurfacePixelsUnderSelectedPolys).
''' </summary>
Public Class DialogIntraLayerMath

    Private Sub DialogIntraLayerMath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list follows Structures.MathOperator, so the picked index is the operator.
        cboOperator.Items.Clear()
        For Each op As String In [Enum].GetNames(GetType(Structures.MathOperator))
            cboOperator.Items.Add(op)
        Next
        cboOperator.SelectedIndex = CInt(CurrentMathOp)
        txtValue.Text = CurrentMathOpValue.ToString(Globalization.CultureInfo.InvariantCulture)
    End Sub

    Private Sub txtValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue.KeyPress
        If InStr("-.1234567890" & Chr(8), e.KeyChar) = 0 And e.KeyChar <> Chr(13) Then e.Handled = True
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Val As Double
        If Not Double.TryParse(txtValue.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Val) Then
            MessageBox.Show("Enter a Number for the Value")
            Exit Sub
        End If
        CurrentMathOp = CType(cboOperator.SelectedIndex, Structures.MathOperator)
        CurrentMathOpValue = Val
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
