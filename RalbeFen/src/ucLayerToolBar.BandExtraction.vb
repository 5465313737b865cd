' Builds vegetation-index grids and single-band images from imagery for the field shown in the
' destination map control, writing results under the field folder's Images directory. The two
' index routines share one pipeline: they derive an output grid path from the source file name and
' run the RGB bitmap extraction on the control with the extraction type set first. They then clamp
' values at three standard deviations, smooth with a 5x5 low pass, save the grid back over itself
' and add it as the active layer. The band-1 handlers extract from the active SID layer over the
' visible extent into a temporary layer, process it, then remove it and restore the original
' layer.
Imports RalbeFen.Structures
Imports System.IO
Partial Public Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

    Private Sub ExtractNDVIG(ByVal SrcNRGTif As String)
        Dim strAOIName As String
        ' Extraction proceeds only when the control returns a selection object; otherwise the user
        ' is told no boundary is selected and nothing is written.
        If Me.DestMapControl.GetSelectedObjects() Is Nothing = False Then
            Dim strFileName = System.IO.Path.GetFileNameWithoutExtension(SrcNRGTif)
            Dim TokenParts() As String = strFileName.Split("_")
            Dim strNDVICGRID As String
            Dim NDVI_ImageFolder As String = Me.DestMapControl.FieldFolder
            NDVI_ImageFolder = IO.Path.Combine(NDVI_ImageFolder, "Images")
            Dim NDVIFolder As New DirectoryInfo(NDVI_ImageFolder)
            If NDVIFolder.Exists = False Then NDVIFolder.Create()
            'Create a Sub Folder called Xtra Images
            Dim XtraImagesFolder As New DirectoryInfo(IO.Path.Combine(NDVI_ImageFolder, "Xtra Images"))
            If XtraImagesFolder.Exists = False Then XtraImagesFolder.Create()

            ' The output path is built by string concatenation rather than Path.Combine, so the
            ' folder must end in a backslash.
            If NDVI_ImageFolder.EndsWith("\") = False Then
                NDVI_ImageFolder &= "\"
            End If

            ' Only the first two underscore tokens are kept, so "North_F7_nrg.tif" gives
            ' "North_F7_NDVI_Green.grd"; a name with no underscore, such as "scene", gives
            ' "scene_NDVI_Green.grd".
            If TokenParts.Length > 1 Then
                'Naming convention
                strAOIName = TokenParts(0) & "_" & TokenParts(1) & "_"
                strNDVICGRID = NDVI_ImageFolder & strAOIName & "NDVI_Green.grd"
            Else
                strNDVICGRID = NDVI_ImageFolder & strFileName & "_NDVI_Green.grd"
            End If

            ' The extraction type is set on the control before the extraction call, so it is
            ' already in place when that call runs.
            Me.DestMapControl.ImageExtractionType = ImageExtractionType.NDVIG

            Me.DestMapControl.ExtractRasterFromRGBBitmap(strNDVICGRID, SrcNRGTif, Me.DestMapControl.RasterInterpolationMode(SrcNRGTif))

            ' Trimming happens on the freshly written grid before smoothing, so outliers are
            ' clamped before they can spread into neighbouring cells through the filter.
            Call TrimMinMaxValAt3SD(strNDVICGRID)

            Dim NDVIRas = Me.DestMapControl.GetAccessToRaster(strNDVICGRID)
            If NDVIRas Is Nothing = False Then
                NDVIRas.LowPass5x5()
                ' The smoothed surface overwrites the grid file at the same path, so the saved
                ' layer holds the filtered values.
                Me.DestMapControl.SaveSurfaceAsSurferGrid(strNDVICGRID, strNDVICGRID)
                Me.DestMapControl.SetActiveLayer(strNDVICGRID, LayerSource.Surfer6Grid)
                Me.DestMapControl.ExtCallToRaiseLayerAddedEvent(strNDVICGRID)
            End If
            Me.DestMapControl.DrawMap()

        Else
            MessageBox.Show("No Boundary Selected")
        End If
    End Sub
    ''' <summary>
    ''' Same pipeline as ExtractNDVIG, but with the VISVI extraction type, an "RGB_VI.grd" suffix
    ''' and two low-pass passes instead of one.
    ''' </summary>
    Private Sub ExtractRGBVI(ByVal SrcRGBTif As String)
        Dim strAOIName As String
        If Me.DestMapControl.GetSelectedObjects() Is Nothing = False Then
            Dim strFileName = System.IO.Path.GetFileNameWithoutExtension(SrcRGBTif)
            Dim TokenParts() As String = strFileName.Split("_")
            Dim strRGBVIGrid As String
            Dim RGBVI_ImageFolder As String = Me.DestMapControl.FieldFolder
            RGBVI_ImageFolder = IO.Path.Combine(RGBVI_ImageFolder, "Images")
            Dim RGBVIIFolder As New DirectoryInfo(RGBVI_ImageFolder)
            If RGBVIIFolder.Exists = False Then RGBVIIFolder.Create()
            'Create a Sub Folder called Xtra Images
            Dim XtraImagesFolder As New DirectoryInfo(IO.Path.Combine(RGBVI_ImageFolder, "Xtra Images"))
            If XtraImagesFolder.Exists = False Then XtraImagesFolder.Create()
            If RGBVI_ImageFolder.EndsWith("\") = False Then
                RGBVI_ImageFolder &= "\"
            End If

            If TokenParts.Length > 1 Then
                'Naming convention
                strAOIName = TokenParts(0) & "_" & TokenParts(1) & "_"
                strRGBVIGrid = RGBVI_ImageFolder & strAOIName & "RGB_VI.grd"
            Else
                strRGBVIGrid = RGBVI_ImageFolder & strFileName & "_RGB_VI.grd"
            End If

            Me.DestMapControl.ImageExtractionType = ImageExtractionType.VISVI

            Me.DestMapControl.ExtractRasterFromRGBBitmap(strRGBVIGrid, SrcRGBTif, Me.DestMapControl.RasterInterpolationMode(SrcRGBTif))

            Call TrimMinMaxValAt3SD(strRGBVIGrid)
            Dim RGBVIRas = Me.DestMapControl.GetAccessToRaster(strRGBVIGrid)
            If RGBVIRas Is Nothing = False Then
                'Provide double-low pass filtering for smoothing.
                RGBVIRas.LowPass5x5()
                RGBVIRas.LowPass5x5()
                Me.DestMapControl.SaveSurfaceAsSurferGrid(strRGBVIGrid, strRGBVIGrid)
                Me.DestMapControl.SetActiveLayer(strRGBVIGrid, LayerSource.Surfer6Grid)
                Me.DestMapControl.ExtCallToRaiseLayerAddedEvent(strRGBVIGrid)
            End If
            Me.DestMapControl.DrawMap()
        Else
            MessageBox.Show("No Boundary Selected")
        End If
    End Sub


    ''' <summary>
    ''' The output file name is the active layer's name with "_ext.tif" appended, placed in
    ''' Images\NAIP.
    ''' </summary>
    Private Sub ExtractBand1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtractBand1ToolStripMenuItem.Click
        'Prepare the output folder
        Dim NAIP_ImageFolder As String = Path.Combine(Me.DestMapControl.FieldFolder, "Images", "NAIP")
        Dim NAIPFolder As New DirectoryInfo(NAIP_ImageFolder)
        If NAIPFolder.Exists = False Then NAIPFolder.Create()

        Dim OutTifFile = Path.Combine(NAIP_ImageFolder, Path.GetFileNameWithoutExtension(mActiveLayer) & "_ext.tif")

        'Create a Sub Folder called Xtra Images
        Dim XtraImagesFolder As New DirectoryInfo(Path.Combine(NAIP_ImageFolder, "Xtra Images"))
        If XtraImagesFolder.Exists = False Then XtraImagesFolder.Create()
        'open the sid file so that it can be multiplied to get RGBN grids and bitmaps

        Dim Ras As GK_RasterLayer
        ' The SID layer name is captured before the extracted layer is made active, so the
        ' original layer can be restored at the end.
        Dim strActiveSID_Layer As String = mActiveLayer
        With Me.DestMapControl
            ' The extent is the current view: left to left plus width, and top down to top minus
            ' height.
            Ras = .ExtractBitmapFromSid(mActiveLayer, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
            ' Renaming the layer to the output path gives it a name that AddRasterLayer,
            ' ActiveLayer and RemoveLayer can all refer to.
            Ras.LayerName = OutTifFile
            .AddRasterLayer(Ras)
            .ActiveLayer = Ras.LayerName
        End With

        ExtractImage(Ras.BandData, BandID.RED, ImageExtractionType.SINGLEBAND)
        ' The extracted layer is only a working copy; it is removed once ExtractImage has used its
        ' band data.
        Me.DestMapControl.RemoveLayer(Ras.LayerName)
        Me.DestMapControl.DrawMap()
        Dim actRas As GK_RasterLayer = Me.DestMapControl.GetAccessToRaster(strActiveSID_Layer)
        Me.DestMapControl.SetActiveLayer(strActiveSID_Layer, actRas.RasterSource)
    End Sub

    ''' <summary>
    ''' Identical to the band-1 handler except that ExtractImage is asked for the SINGLEBANDINVERT
    ''' type.
    ''' </summary>
    Private Sub ExtractBand1AndInvertToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtractBand1AndInvertToolStripMenuItem.Click
        'Prepare the output folder
        Dim NAIP_ImageFolder As String = Path.Combine(Me.DestMapControl.FieldFolder, "Images", "NAIP")
        Dim NAIPFolder As New DirectoryInfo(NAIP_ImageFolder)
        If NAIPFolder.Exists = False Then NAIPFolder.Create()
        'Create a Sub Folder called Xtra Images
        Dim XtraImagesFolder As New DirectoryInfo(Path.Combine(NAIP_ImageFolder, "Xtra Images"))
        If XtraImagesFolder.Exists = False Then XtraImagesFolder.Create()


        Dim OutTifFile = Path.Combine(NAIP_ImageFolder, Path.GetFileNameWithoutExtension(mActiveLayer) & "_ext.tif")

        'open the sid file so that it can be multiplied to get RGBN grids and bitmaps

        Dim Ras As GK_RasterLayer
        Dim strActiveSID_Layer As String = mActiveLayer
        With Me.DestMapControl
            Ras = .ExtractBitmapFromSid(mActiveLayer, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
            Ras.LayerName = OutTifFile
            .AddRasterLayer(Ras)
            .ActiveLayer = Ras.LayerName
        End With

        ExtractImage(Ras.BandData, BandID.RED, ImageExtractionType.SINGLEBANDINVERT)
        Me.DestMapControl.RemoveLayer(Ras.LayerName)
        Me.DestMapControl.DrawMap()
        Dim actRas As GK_RasterLayer = Me.DestMapControl.GetAccessToRaster(strActiveSID_Layer)
        Me.DestMapControl.SetActiveLayer(strActiveSID_Layer, actRas.RasterSource)
    End Sub
    Private Sub ToolStripButtonMoveSelectedObjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonMoveSelectedObjects.Click
        ' Only sets the flag on the map control; the move itself is handled by the control's mouse
        ' handling.
        Me.DestMapControl.MoveSelectedObjectWithMouse = True
    End Sub

    ''' <summary>
    ''' Clamps the values of a grid layer to its mean plus or minus three standard deviations (over
    ''' the non-null cells), so a few outliers don't stretch the colour range; null cells stay
    ''' null. The data tree trims its extracted bands the same way.
    ''' </summary>
    Private Sub TrimMinMaxValAt3SD(ByVal LayerName As String)
        ' Uses the mDestMapControl field, while the other routines go through DestMapControl.
        CommonFunctions.TrimMinMaxValAt3SD(mDestMapControl, LayerName)
    End Sub

End Class
