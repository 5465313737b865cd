''' <summary>
''' A short notice that closes itself after the given time (band extraction and basemap saves).
''' It is shown modeless with Show, so the work goes on behind it.
''' </summary>
Public Class frmDisappearingDialog

    Public Sub New(ByVal Message As String, ByVal Milliseconds As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        LabelMessage.Text = Message
        TimerClose.Interval = Math.Max(1, Milliseconds)
    End Sub

    Private Sub frmDisappearingDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TimerClose.Start()
    End Sub

    Private Sub TimerClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerClose.Tick
        TimerClose.Stop()
        Me.Close()
    End Sub

    Private Sub LabelMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelMessage.Click
        Me.Close()
    End Sub

End Class
