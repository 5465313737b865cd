''' <summary>
''' Asks whether a layer with unsaved changes is saved before it is removed from the map
''' (MapDisplayControl.RemoveLayer). Yes means save, then remove; No or closing the form removes
''' the layer and drops the changes. Built as DialogManResync: a Yes/No form.
''' </summary>
Public Class DialogNotSaved

    Public Sub New(ByVal LayerName As String, ByVal CallingApp As String)

        ' This call is required by the designer.
        InitializeComponent()

        LabelQuestion.Text = "The Layer " & System.IO.Path.GetFileName(LayerName) & " has Unsaved Changes." & vbCrLf & "Save it before it is Removed?"
        If CallingApp <> "" Then Me.Text = CallingApp & " - Layer Not Saved"
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        'returns yes: save the layer

        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        'user does not want to save

        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()

    End Sub

End Class
