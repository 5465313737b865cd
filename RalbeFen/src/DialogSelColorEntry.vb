''' <summary>
''' Edits one colour-range row of a ListView. InitDialog must run first to keep the item and load
''' its back colour and sub-items 1 and 2 into the form. btnApply then writes the edited values back
''' to that same item and closes.
''' </summary>
Public Class DialogSelColorEntry
    Dim LVItemTemp As ListViewItem
    Private Sub frmSelColorEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub lblColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblColor.Click
        With Me.ColorDialog1
            .FullOpen = True
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                lblColor.BackColor = .Color
            End If
        End With

    End Sub
    Sub InitDialog(ByVal lvItem As ListViewItem)
        ' The item is held by reference, so btnApply changes the row shown in the caller's
        ' ListView directly.
        LVItemTemp = lvItem
        lblColor.BackColor = lvItem.BackColor
        txtMinRangeVal.Text = lvItem.SubItems(1).Text
        txtMaxRangeVal.Text = lvItem.SubItems(2).Text
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        LVItemTemp.BackColor = lblColor.BackColor
        LVItemTemp.SubItems(1).Text = txtMinRangeVal.Text
        LVItemTemp.SubItems(2).Text = txtMaxRangeVal.Text
        Me.Close()
    End Sub
End Class
