Option Compare Text

''' <summary>
''' Chooses the UTM projection, cell size and output name for a GeoTIFF that is not in the map's
''' UTM zone (GDALRasterDataSet.OpenDataset). The caller sets TIFFileName; after OK it reads
''' OutFileName (a name in the same folder), OutputResolution (0 keeps the cell count) and
''' OutputEPSG (32600 + zone for WGS 84, 26900 + zone for NAD 83) and runs
''' GdalRaster.ReprojectRaster.
''' </summary>
Public Class DialogReProjectRaster

    Private _TIFFileName As String = ""
    Private _OutputResolution As Single = 0

    Public Property TIFFileName() As String
        Get
            Return _TIFFileName
        End Get
        Set(ByVal value As String)
            _TIFFileName = value
        End Set
    End Property

    Public ReadOnly Property OutFileName() As String
        Get
            Return txtOutFileName.Text.Trim
        End Get
    End Property

    Public ReadOnly Property OutputResolution() As Single
        Get
            Return _OutputResolution
        End Get
    End Property

    Public ReadOnly Property OutputEPSG() As Integer
        Get
            If radNAD83.Checked Then Return 26900 + CInt(nudZone.Value)
            Return 32600 + CInt(nudZone.Value)
        End Get
    End Property

    Private Sub DialogReProjectRaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mUTMZone >= 1 And mUTMZone <= 60 Then nudZone.Value = mUTMZone
        LabelFile.Text = System.IO.Path.GetFileName(_TIFFileName) & " is not in the Map's UTM Projection. Re-Project it to:"
        SetOutName()
    End Sub

    ''' <summary>
    ''' The output name follows the chosen projection, e.g. field.tif becomes field_32614.tif.
    ''' </summary>
    Private Sub SetOutName()
        txtOutFileName.Text = System.IO.Path.GetFileNameWithoutExtension(_TIFFileName) & "_" & OutputEPSG.ToString & ".tif"
    End Sub

    Private Sub Projection_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudZone.ValueChanged, radWGS84.CheckedChanged, radNAD83.CheckedChanged
        SetOutName()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Res As Single
        If Not Single.TryParse(txtResolution.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Res) OrElse Res < 0 Then
            MessageBox.Show("Enter a Cell Size of 0 or more")
            Exit Sub
        End If
        If OutFileName = "" Then
            MessageBox.Show("Enter an Output File Name")
            Exit Sub
        End If
        _OutputResolution = Res
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
