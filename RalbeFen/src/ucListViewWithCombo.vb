' Lets list items be edited in place through a combo box laid over the clicked item's label. A
' mouse-up on an item records it in MyItem and moves, fills and shows the combo. Choosing a value
' writes it back to the recorded item and hides the combo, while Escape hides it without writing.
Imports System.Collections.Generic
Imports System.Windows.Forms
Public Class ucListViewWithCombo
    ' ListView control whose items can be edited in place.
    Private MyItem As ListViewItem

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()

        ' Initialize the ListView.
        listView.GridLines = True
        listView.View = View.List
    End Sub

    Private Sub cmbEdit_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEdit.SelectedValueChanged
        If Not MyItem Is Nothing Then
            MyItem.Text = cmbEdit.Text
        End If
        cmbEdit.Visible = False
    End Sub

    Private Sub listView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listView.MouseUp
        ' See if an item is being selected.
        MyItem = Me.listView.GetItemAt(e.X, e.Y)
        If Not MyItem Is Nothing Then
            ' Move the ComboBox to this item.
            Dim rect As Rectangle = MyItem.GetBounds(ItemBoundsPortion.Label)

            ' Item bounds are relative to the list view, while the combo is placed in this
            ' control's coordinates, so the list view's offset is added.
            rect.X += Me.listView.Left
            rect.Y += Me.listView.Top
            cmbEdit.Bounds = rect
            cmbEdit.Text = MyItem.Text
            cmbEdit.Visible = True
            cmbEdit.BringToFront()
            cmbEdit.Focus()
        End If
    End Sub

    Private Sub cmbEdit_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbEdit.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Hide the ComboBox.
            cmbEdit.Visible = False
        End If
    End Sub


End Class
