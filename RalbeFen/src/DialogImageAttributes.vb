''' <summary>
''' A dialog for shifting a raster layer's georeference by an offset and saving the result. Setting
''' RasterLayer stores the layer's origin and resolution as a baseline, shows them, and reloads them
''' from the layer's world file through ReadWorld. ReadWorld reassigns BoundMap, whose setter reads
''' _BoundMap.LinearMeasure, so BoundMap must be set before RasterLayer. The arrow buttons step the
''' two offset spinners. Each spinner change rebuilds the layer extent from the baseline plus both
''' offsets and redraws the map. Apply does the same rebuild, writes the world file, and for TIFF
''' sources also writes the georeference into the image before closing.
''' </summary>
Public Class DialogImageAttributes

    Private WorldFile As String
    ''' <summary>
    ''' Baseline origin and resolution. Offsets are always added to these values, and nudging never
    ''' changes them, so repeated steps do not accumulate.
    ''' </summary>
    Private North As Double
    Private East As Double
    Private xRes As Double
    Private yRes As Double
    Private BandData() As String
    Private BandSelection() As Integer
    Private ReSampleMethod As Integer
    Private Brightness As Single
    Private Equalize As Boolean
    Private bDirty As Boolean = False

    Private _RasterLayer As GK_RasterLayer
    Public Property RasterLayer() As GK_RasterLayer
        Get
            Return _RasterLayer
        End Get
        Set(ByVal value As GK_RasterLayer)
            _RasterLayer = value

            ' saving the original location and resolution
            North = _RasterLayer.UpperLeftY
            East = _RasterLayer.UpperLeftX
            xRes = _RasterLayer.XResolution
            yRes = _RasterLayer.YResolution

            ' Display original image location
            txtEasting.Text = Format$(East, "#,###,###.00")
            txtNorthing.Text = Format$(North, "#,###,###.00")
            txtImageHeight.Text = _RasterLayer.RasterWidth
            txtImageWidth.Text = _RasterLayer.RasterHeight
            txtYRes.Text = Format$(yRes, "##.000")
            txtXRes.Text = Format$(xRes, "##.000")

            ' ReadWorld replaces North, East, xRes and yRes with the world file's values, so the
            ' baseline comes from the file rather than from the layer.
            ReadWorld(_RasterLayer.LayerName, _BoundMap)
        End Set
    End Property

    Private _BoundMap As MapDisplayControl
    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _BoundMap = value
            ComboBoxUnit.SelectedIndex = _BoundMap.LinearMeasure
        End Set
    End Property

    Private Sub btnMoveLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveLeft.Click
        ' Each button passes one meter in one direction. AdjGeoRef converts it to the selected
        ' unit.
        AdjGeoRef(-1, 0)
    End Sub
    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        AdjGeoRef(1, 0)
    End Sub
    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        AdjGeoRef(0, 1)
    End Sub
    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        AdjGeoRef(0, -1)
    End Sub
    Private Sub ButtonApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonApply.Click
        With _RasterLayer
            ' The spinners hold offsets in the unit chosen in ComboBoxUnit. They are converted to
            ' meters before being added to the baseline origin. This repeats the spinner handlers'
            ' rebuild, so Apply still uses both current offsets if neither spinner fired.
            .UpperLeftX = East + UOMConvert.ConvertLinear(CDbl(NUDX.Value), ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)
            .UpperLeftY = North + UOMConvert.ConvertLinear(CDbl(NUDY.Value), ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)

            '  below changes made because some tiff files are a 'Picture' while most are not
            '  if raster is a picture, resolution is not affected by adjust geo x/y
            .XResolution = xRes
            .YResolution = yRes
            Dim NewRWidth As Double = .RasterWidth * xRes
            Dim NewRHeight As Double = .RasterHeight * yRes

            ' create virtual map coords from resized new virtual coords
            .CenterX = .UpperLeftX + (NewRWidth / 2)
            .CenterY = .UpperLeftY - (NewRHeight / 2)
            .LowerRightX = .UpperLeftX + NewRWidth
            .LowerRightY = .UpperLeftY - NewRHeight
        End With
        _BoundMap.DrawMap()
        ' This must follow the With block because WriteWorld reads the updated origin and
        ' resolution from RasterLayer.
        WriteWorld()

        If _RasterLayer.RasterSource = Structures.LayerSource.MB_TIFFile Then
            Dim GDAL_Convert As New GK_GDAL.GDAL_Functions

            ' The wait cursor is set before the zone prompt, so it stays on while the input box is
            ' open.
            Cursor = Cursors.WaitCursor

            ' A PCSType of 0 triggers a prompt for the zone. On OK, PCSType becomes 32600 and the
            ' zone is stored; Convert.ToInt32 throws on non-numeric text. On cancel, PCSType stays
            ' 0.
            If _RasterLayer.PCSType = 0 Then
                Dim f1 As New DialogInputBox
                f1.SetCaptions("Enter the UTM Zone of the Image", "UTM Zone", mUTMZone.ToString, True, False)
                If f1.ShowDialog = DialogResult.OK Then
                    _RasterLayer.PCSType = 32600
                    _RasterLayer.ImgUTMZone = Convert.ToInt32(f1.Value)
                End If
            End If

            Dim rc As Integer
            With _RasterLayer
                ' The last argument is PCSType plus the zone; for example, 32600 + 17 gives 32617.
                rc = ConvertTiff2GeoTiff(.LayerName,
                                         .UpperLeftX, .UpperLeftY, .XResolution, .YResolution,
                                         .PCSType + (.ImgUTMZone))
            End With

            Cursor = Cursors.Default
            ' A nonzero return only shows a message. The dialog still closes.
            If rc <> 0 Then
                MessageBox.Show("Update Geo-Tif Failed")
            End If
        End If

        Me.Close()
    End Sub


    Private Sub AdjGeoRef(ByVal XAmount As Single, ByVal YAmount As Single)

        ' convert x/y amount to selected unit of measure

        NUDX.Value += UOMConvert.ConvertLinear(XAmount, UOM.LinearMeasureUnit.Meter, ComboBoxUnit.SelectedIndex)
        NUDY.Value += UOMConvert.ConvertLinear(YAmount, UOM.LinearMeasureUnit.Meter, ComboBoxUnit.SelectedIndex)

    End Sub


    Sub ReadWorld(ByVal LayerName As String, ByRef BoundMapControl As MapDisplayControl)
        Dim ut As New WorldFileSubs

        ' This setter also selects the map's linear unit in ComboBoxUnit.
        BoundMap = BoundMapControl

        RasterLayer.LayerName = LayerName

        If RasterLayer IsNot Nothing Then
            txtImageHeight.Text = RasterLayer.RasterHeight
            txtImageWidth.Text = RasterLayer.RasterWidth

            WorldFile = ut.GetWorldFileName(LayerName)
            ' WriteWorld passes these same band, equalize, resample and brightness fields to
            ' CreateWorldFile24.
            ut.ReadWorldFile24(WorldFile, North, East, xRes, yRes, BandSelection, BandData, Equalize, ReSampleMethod, Brightness)
            txtNorthing.Text = North.ToString
            txtEasting.Text = East.ToString
            txtXRes.Text = xRes.ToString
            txtYRes.Text = yRes.ToString

        End If

    End Sub

    Private Sub WriteWorld()
        Dim ut As New WorldFileSubs
        WorldFile = ut.GetWorldFileName(_RasterLayer.LayerName)
        With RasterLayer
            ' The current origin and resolution are written together with the band and display
            ' settings held in this dialog's fields.
            ut.CreateWorldFile24(WorldFile, .UpperLeftY, .UpperLeftX, .XResolution, .YResolution, BandSelection, BandData, Equalize, ReSampleMethod, Brightness)
        End With

        'here write graphic adjusted values to world file
    End Sub

    ''' <summary>
    ''' The rebuild uses both spinners, not just this one, so the origin always reflects the full X
    ''' and Y offset. For example, with xRes 0.5, RasterWidth 2000 and UpperLeftX 1000, NewRWidth is
    ''' 1000, CenterX is 1500 and LowerRightX is 2000.
    ''' </summary>
    Private Sub NUDX_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NUDX.ValueChanged
        'Adjust lowerrightY and upperleftY
        With _RasterLayer
            .UpperLeftX = East + UOMConvert.ConvertLinear(CDbl(NUDX.Value), ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)
            .UpperLeftY = North + UOMConvert.ConvertLinear(CDbl(NUDY.Value), ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)

            '  below changes made because some tiff files are a 'Picture' while most are not
            '  if raster is a picture, resolution is not affected by adjust geo x/y
            .XResolution = xRes
            .YResolution = yRes
            Dim NewRWidth As Double = .RasterWidth * xRes
            Dim NewRHeight As Double = .RasterHeight * yRes

            ' create virtual map coords from resized new virtual coords
            .CenterX = .UpperLeftX + (NewRWidth / 2)
            .CenterY = .UpperLeftY - (NewRHeight / 2)
            .LowerRightX = .UpperLeftX + NewRWidth
            .LowerRightY = .UpperLeftY - NewRHeight
        End With
        BoundMap.DrawMap()
    End Sub


    ''' <summary>
    ''' This uses the same rebuild as NUDX_ValueChanged, so changing either spinner gives an
    ''' identical extent for the same pair of offsets.
    ''' </summary>
    Private Sub NUDY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NUDY.ValueChanged
        'Adjust lowerrightY and upperleftY
        With _RasterLayer
            .UpperLeftX = East + UOMConvert.ConvertLinear(CDbl(NUDX.Value), ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)
            .UpperLeftY = North + UOMConvert.ConvertLinear(CDbl(NUDY.Value), ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)

            '  below changes made because some tiff files are a 'Picture' while most are not
            '  if raster is a picture, resolution is not affected by adjust geo x/y
            .XResolution = xRes
            .YResolution = yRes
            Dim NewRWidth As Double = .RasterWidth * xRes
            Dim NewRHeight As Double = .RasterHeight * yRes

            ' create virtual map coords from resized new virtual coords
            .CenterX = .UpperLeftX + (NewRWidth / 2)
            .CenterY = .UpperLeftY - (NewRHeight / 2)
            .LowerRightX = .UpperLeftX + NewRWidth
            .LowerRightY = .UpperLeftY - NewRHeight
        End With
        BoundMap.DrawMap()
    End Sub
End Class
