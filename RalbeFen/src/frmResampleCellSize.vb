''' <summary>
''' Asks the cell size of a basemap saved from a web map (SaveBasemap). OKClick tells whether
''' the user pressed OK, and CellSize holds the size in map units (meters).
''' </summary>
Public Class frmResampleCellSize

    Private _OKClick As Boolean = False
    ''' <summary>
    ''' Starts at 1, and only OK or the CellSize setter changes it, so Cancel leaves the last value.
    ''' </summary>
    Private _CellSize As Double = 1

    Public ReadOnly Property OKClick() As Boolean
        Get
            Return _OKClick
        End Get
    End Property

    Public Property CellSize() As Double
        Get
            Return _CellSize
        End Get
        Set(ByVal value As Double)
            _CellSize = value
            ' The size is written in invariant culture so the OK parse reads it back, e.g. 0.5
            ' shows as "0.5" under any regional setting.
            txtCellSize.Text = value.ToString(Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    Private Sub txtCellSize_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCellSize.KeyPress
        ' Typing is limited to digits, the period, backspace and Enter, but text like "1..2" can
        ' still be typed, so OK parses again.
        If InStr(".1234567890" & Chr(8), e.KeyChar) = 0 And e.KeyChar <> Chr(13) Then e.Handled = True
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Size As Double
        ' Text that fails to parse, or a size of zero or less, keeps the dialog open.
        If Not Double.TryParse(txtCellSize.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Size) OrElse Size <= 0 Then
            MessageBox.Show("Enter a Cell Size greater than 0")
            Exit Sub
        End If
        _CellSize = Size
        _OKClick = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        _OKClick = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
