''' <summary>
''' Closes with Yes when OK is clicked and No when Cancel is clicked, so whoever shows this dialog
''' reads the user's choice from its result.
''' </summary>
Public Class DialogManResync

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        'returns ok

        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        'user canceled

        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()


    End Sub

End Class
