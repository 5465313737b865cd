' A dialog edits the label settings of one map layer. SetInputLayer must run first: it reads the
' layer's stored drawing attributes into TempDrwAtts, lists the layer table's columns, and loads
' the controls and sample label from those values. Each handler then copies its control's new
' value into TempDrwAtts and updates the sample. Nothing is saved until Apply writes the
' attributes back to the layer's file and redraws the map. Option Compare Text makes the string
' comparisons below case-insensitive.
Option Compare Text
Public Class DialogSetLabels
    Private LayName As String
    Private bDirty As Boolean = False
    Private TempDrwAtts As DrawingAttributes
    Private BoundMap As RalbeFen.MapDisplayControl
    Private DT As DataTable
    Private DC As DataColumn

    Public Sub SetInputLayer(ByVal LayerName As String, ByVal BM As RalbeFen.MapDisplayControl)
        TempDrwAtts = New DrawingAttributes
        BoundMap = BM
        LayName = LayerName
        cmbDBFields.Items.Clear()

        TempDrwAtts.GetFromFile(LayerName)
        DT = BoundMap.GetAccessToLayerDataTable(LayerName)
        For Each DC In DT.Columns

            cmbDBFields.Items.Add(DC.ColumnName)
        Next
        ' Combos are set only after the field list is filled and TempDrwAtts exists, because
        ' selection handlers write into TempDrwAtts.
        SetComboFromValue(cmbLabelHeight, TempDrwAtts.LabelSize)
        SetComboFromValue(cmbDBFields, TempDrwAtts.LabelField)
        chkLabelVis.Checked = TempDrwAtts.DrawLabels
        SetComboFromValue(ComboBoxLabelPrecision, TempDrwAtts.LabelPrecision)
        ' A stored font name of "Notta" or Nothing falls back to Arial. The sample is always built
        ' at 10 points.
        If TempDrwAtts.LabelFont = "Notta" Then TempDrwAtts.LabelFont = "Arial"
        If TempDrwAtts.LabelFont Is Nothing Then TempDrwAtts.LabelFont = "Arial"
        Me.lblExample.Font = New System.Drawing.Font(TempDrwAtts.LabelFont, 10.0!, System.Drawing.FontStyle.Regular)
        With TempDrwAtts
            Me.lblExample.ForeColor = WinAPI.RGBQuadToColor(.LabelColor)
        End With
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Apply is the only place edits are saved. Closing the dialog any other way discards them.
        TempDrwAtts.WriteToFile(LayName)
        BoundMap.DrawMap()
        Me.Close()
    End Sub


    Private Sub cmbLabelHeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLabelHeight.TextChanged

        bDirty = True
    End Sub


    Private Sub chkLabelVis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLabelVis.CheckedChanged
        bDirty = True
        TempDrwAtts.DrawLabels = chkLabelVis.Checked
    End Sub

    Private Sub cmbDBFields_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDBFields.SelectedIndexChanged
        Dim DR As DataRow
        TempDrwAtts.LabelField = cmbDBFields.Text
        ' The field choice is stored even when the table is empty. The sample text comes from the
        ' first row's value in the chosen column.
        If DT.Rows.Count = 0 Then Exit Sub
        DR = DT.Rows(0)
        If TempDrwAtts.LabelField <> "" Then
            lblExample.Text = Convert.ToString(DR.Item(TempDrwAtts.LabelField))
        End If
    End Sub

    Private Sub cmbLabelHeight_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLabelHeight.SelectedIndexChanged
        ' The text must parse as a 16-bit integer, so "12" gives 12.
        TempDrwAtts.LabelSize = Convert.ToInt16(cmbLabelHeight.Text)
    End Sub

    Private Sub btnSelFont_Click(sender As Object, e As EventArgs) Handles btnSelFont.Click
        If FontDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        If FontDialog1.Font IsNot Nothing Then
            ' Only the font name is stored, though the sample also shows the chosen size and
            ' style.
            TempDrwAtts.LabelFont = FontDialog1.Font.Name
            Me.lblExample.Font = FontDialog1.Font
        End If
    End Sub

    Private Sub btnSelectColor_Click(sender As Object, e As EventArgs) Handles btnSelectColor.Click
        Dim result As DialogResult

        result = ColorDialog1.ShowDialog
        If result = System.Windows.Forms.DialogResult.OK Then
            ' The colour is stored in RGBQuad form, while the sample label uses the Color
            ' directly.
            TempDrwAtts.LabelColor = WinAPI.ColorToRGBQuad(ColorDialog1.Color)
            lblExample.ForeColor = ColorDialog1.Color
        End If
    End Sub

    Private Sub ComboBoxLabelPrecision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxLabelPrecision.SelectedIndexChanged
        TempDrwAtts.LabelPrecision = ComboBoxLabelPrecision.Text
    End Sub
End Class
