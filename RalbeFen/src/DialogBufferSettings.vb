Option Compare Text

''' <summary>
''' Buffer distance and output shapefile for buffering the selected items of a layer
''' (ucDataTree, MapDisplayControl.BufferSelectedItems). The caller sets OutFileName, LabelPath
''' and TextBoxFileName; after OK, OutFileName is the folder in LabelPath joined with the name in
''' TextBoxFileName, and BufferDistance the distance in meters.
''' </summary>
Public Class DialogBufferSettings

    Private _OutFileName As String = ""
    Private _BufferDistance As Double = 10

    Public Property OutFileName() As String
        Get
            Return _OutFileName
        End Get
        Set(ByVal value As String)
            _OutFileName = value
        End Set
    End Property

    Public ReadOnly Property BufferDistance() As Double
        Get
            Return _BufferDistance
        End Get
    End Property

    Private Sub DialogBufferSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' OutFileName may already carry a numbered name that does not overwrite an older buffer,
        ' so its name is the one offered.
        If _OutFileName <> "" Then TextBoxFileName.Text = System.IO.Path.GetFileName(_OutFileName)
        txtBufferDistance.Text = _BufferDistance.ToString(Globalization.CultureInfo.InvariantCulture)
    End Sub

    Private Sub txtBufferDistance_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBufferDistance.KeyPress
        If InStr("-.1234567890" & Chr(8), e.KeyChar) = 0 And e.KeyChar <> Chr(13) Then e.Handled = True
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Dist As Double
        If Not Double.TryParse(txtBufferDistance.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Dist) Then
            MessageBox.Show("Enter a Number for the Buffer Distance")
            Exit Sub
        End If
        If TextBoxFileName.Text.Trim = "" Then
            MessageBox.Show("Enter a File Name")
            Exit Sub
        End If
        _BufferDistance = Dist
        _OutFileName = System.IO.Path.ChangeExtension(System.IO.Path.Combine(LabelPath.Text, TextBoxFileName.Text.Trim), ".shp")
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
