' Handles the layer toolbar's actions that change how the active raster is drawn and that derive
' new grids from imagery. The interpolation and transparency handlers write per-layer settings
' into the map control and redraw. The band and index handlers share one pipeline. They choose an
' output folder under the field folder and build a .grd name from the source file name. They set
' the control's extraction type, and the band where needed, then call ExtractRasterFromRGBBitmap
' and TrimMinMaxValAt3SD. Some add 5x5 low-pass passes before the grid is saved as a Surfer grid
' to the same path and made the active layer. The view-extent handlers cut the current view out of
' the active image, the web-map handlers first save the raster tagged "BasemapLayer" to a GeoTIFF,
' and Option Compare Text makes this file's string = and Select Case comparisons ignore case.
Option Compare Text
Imports RalbeFen.CommonFunctions
Imports System.Runtime.InteropServices
Imports System.IO
Imports GK_GDAL
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class ucLayerToolBar
    Inherits System.Windows.Forms.UserControl

#Region "Events"

#End Region
#Region "Raster Manipulations "

    ''' <summary>
    ''' Maps the image interpolation combo to a GDI+ InterpolationMode for the active layer: index 0
    ''' is nearest neighbor, 1 is high-quality bilinear and 2 is high-quality bicubic. Each mode
    ''' change is followed by UpdateWorldFile on the same layer with 0 and False, then the shared
    ''' redraw. Any other index, such as -1 when nothing is selected, changes no setting but still
    ''' redraws.
    ''' </summary>
    Private Sub cmbInterp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbInterpImg.SelectedIndexChanged
        Dim intSelectedInterpIndex As Integer
        intSelectedInterpIndex = cmbInterpImg.SelectedIndex

        ' Returns before touching the layer while Loading is true, so filling or setting the combo
        ' then writes no mode and does not redraw.
        If Loading Then Exit Sub

        Select Case intSelectedInterpIndex
            Case 0
                Me.mDestMapControl.RasterInterpolationMode(CommonFunctions.mActiveLayer) = InterpolationMode.NearestNeighbor
                Call mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0, False)
            Case 1
                Me.mDestMapControl.RasterInterpolationMode(CommonFunctions.mActiveLayer) = InterpolationMode.HighQualityBilinear

                Call mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0, False)
            Case 2
                Me.mDestMapControl.RasterInterpolationMode(CommonFunctions.mActiveLayer) = InterpolationMode.HighQualityBicubic

                Call mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0, False)

        End Select


        Call mDestMapControl.DrawMap()
    End Sub
    ''' <summary>
    ''' Uses the same index-to-mode mapping as the image combo, driven by the surface combo. Both
    ''' handlers write the one RasterInterpolationMode entry keyed by the active layer path, so
    ''' whichever combo changed last decides the mode.
    ''' </summary>
    Private Sub cmbInterpSurf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbInterpSurf.SelectedIndexChanged
        Dim intSelectedInterpIndex As Integer
        intSelectedInterpIndex = cmbInterpSurf.SelectedIndex

        If Loading Then Exit Sub

        Select Case intSelectedInterpIndex
            Case 0
                Me.mDestMapControl.RasterInterpolationMode(CommonFunctions.mActiveLayer) = InterpolationMode.NearestNeighbor
                Call mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0, False)
            Case 1
                Me.mDestMapControl.RasterInterpolationMode(CommonFunctions.mActiveLayer) = InterpolationMode.HighQualityBilinear

                Call mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0, False)
            Case 2
                Me.mDestMapControl.RasterInterpolationMode(CommonFunctions.mActiveLayer) = InterpolationMode.HighQualityBicubic

                Call mDestMapControl.UpdateWorldFile(CommonFunctions.mActiveLayer, 0, False)

        End Select


        Call mDestMapControl.DrawMap()
    End Sub
#Region "Transparency Control"
    ''' <summary>
    ''' Sets the alpha scale of the active layer's color matrix from the combo text, read as a
    ''' percentage. Matrix33 is the GDI+ ColorMatrix factor applied to each pixel's alpha, so "40"
    ''' gives 0.4 and pixels draw at 40 percent of their alpha. "100" leaves alpha unchanged and "0"
    ''' makes the layer invisible. Text that is not numeric makes CType throw.
    ''' </summary>
    Private Sub cboTransparencySurf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTransparencySurf.SelectedIndexChanged
        Dim newTransparency As Single
        Dim mTransMatrix As ColorMatrix

        If Loading Then Exit Sub

        mTransMatrix = mDestMapControl.RasterColorMatrix(CommonFunctions.mActiveLayer)
        newTransparency = CType(((cboTransparencySurf).Text), Single) / 100



        ' A layer with no color matrix gets no change, and Nothing is assigned back below.
        If Not mTransMatrix Is Nothing Then
            mTransMatrix.Matrix33 = newTransparency
        End If

        ' The matrix is assigned back through the indexed property, then the map is redrawn so the
        ' new alpha takes effect.
        mDestMapControl.RasterColorMatrix(CommonFunctions.mActiveLayer) = mTransMatrix
        Call mDestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' Identical to the surface transparency handler but driven by the image combo; both edit the
    ''' same matrix entry for the active layer.
    ''' </summary>
    Private Sub cboTransparencyImg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTransparencyImg.SelectedIndexChanged
        Dim newTransparency As Single
        Dim mTransMatrix As ColorMatrix

        If Loading Then Exit Sub

        mTransMatrix = mDestMapControl.RasterColorMatrix(CommonFunctions.mActiveLayer)
        newTransparency = CType(((cboTransparencyImg).Text), Single) / 100



        If Not mTransMatrix Is Nothing Then
            mTransMatrix.Matrix33 = newTransparency
        End If

        mDestMapControl.RasterColorMatrix(CommonFunctions.mActiveLayer) = mTransMatrix
        Call mDestMapControl.DrawMap()
    End Sub


#End Region
    ''' <summary>
    ''' Extracts one band of the active RGB image into a Surfer grid. The clicked item's text is
    ''' split on '-', and the part after the first dash names the band, e.g. "Band-NIR" gives "NIR".
    ''' Under Option Compare Text the Select Case match ignores case, so "nir" also selects
    ''' BandID.NIR.
    ''' </summary>
    Private Sub tbbExtractSingle_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tbbExtractSingle.DropDownItemClicked
        Dim bandName() As String = e.ClickedItem.Text.Split("-"c)
        Dim bndID As Structures.BandID
        Dim ImageDir As String = mDestMapControl.FieldFolder
        ' If the active layer's path begins with the field folder, the grid goes in that layer's
        ' own folder; otherwise it goes in an Images folder under the field folder. StartsWith is
        ' a String method, so Option Compare Text does not affect it.
        If mActiveLayer.StartsWith(ImageDir) = True Then
            ImageDir = System.IO.Path.GetDirectoryName(mActiveLayer)
        Else
            ImageDir = Path.Combine(ImageDir, "Images")
        End If

        ' DirectoryInfo.Create also creates missing parent folders and does nothing for a folder
        ' that already exists.
        Dim di As New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ExtractXtraImageDir As String = System.IO.Path.Combine(ImageDir, "Xtra Images")
        Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
        If diXtra.Exists = False Then
            diXtra.Create()
        End If

        Select Case bandName(1)
            Case "RED"
                bndID = Structures.BandID.RED
            Case "GREEN"
                bndID = Structures.BandID.GREEN
            Case "BLUE"
                bndID = Structures.BandID.BLUE
            Case "NIR"
                bndID = Structures.BandID.NIR
            Case "MID_IR"
                bndID = Structures.BandID.MID_IR
            Case "FAR_IR"
                bndID = Structures.BandID.FAR_IR
        End Select

        ' Extraction runs only when the map control reports a selection; when GetSelectedObjects
        ' returns Nothing, a message is shown and no file is written.
        If mDestMapControl.GetSelectedObjects IsNot Nothing Then
            ' The new name keeps the first two underscore-separated tokens of the source name. For
            ' example, "Farm_North_2021.tif" with NIR gives "Farm_North_NIR.grd", while a name
            ' with no underscore is kept whole, so "Ortho.tif" gives "Ortho_NIR.grd".
            Dim origFilename As String = System.IO.Path.GetFileNameWithoutExtension(CommonFunctions.mActiveLayer)
            Dim orig As String() = origFilename.Split("_"c)
            Dim ImageFileName As String
            Dim NewFileName As String
            If orig.Length > 1 Then
                ImageFileName = String.Concat(orig(0), "_", orig(1), "_")
                NewFileName = System.IO.Path.Combine(ImageDir, String.Concat(ImageFileName, bandName(1), ".grd"))
            Else
                NewFileName = System.IO.Path.Combine(ImageDir, String.Concat(origFilename, "_", bandName(1), ".grd"))
            End If

            ' ExtractRasterFromRGBBitmap takes no band or extraction type, so these two control
            ' properties must be set before the call. It reads from the active layer path and uses
            ' that layer's current interpolation mode.
            mDestMapControl.SingleBandToExtract = bndID
            mDestMapControl.ImageExtractionType = Structures.ImageExtractionType.SINGLEBAND
            Call mDestMapControl.ExtractRasterFromRGBBitmap(NewFileName, mActiveLayer, mDestMapControl.RasterInterpolationMode(mActiveLayer))
            ' The sequence is extract, trim, save as a Surfer grid to the same path it was
            ' extracted to, activate and draw.
            Call TrimMinMaxValAt3SD(NewFileName)
            Call mDestMapControl.SaveSurfaceAsSurferGrid(NewFileName, NewFileName)
            Call mDestMapControl.SetActiveLayer(NewFileName, Structures.LayerSource.Surfer6Grid)
            Call mDestMapControl.DrawMap()

        Else
            MessageBox.Show("No Boundary Selected")

        End If

    End Sub
    ''' <summary>
    ''' Derives the NDVIR index grid from the active image, with the same folder rule and selection
    ''' check as single-band extraction. The name ends in "NDVIR.grd", so "Farm_North_2021" gives
    ''' "Farm_North_NDVIR.grd" and "Ortho" gives "Ortho_NDVIR.grd".
    ''' </summary>
    Private Sub RedNDVIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RedNDVIToolStripMenuItem.Click
        Dim ImageFileName, NewFileName As String
        If mDestMapControl.GetSelectedObjects IsNot Nothing Then

            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(mActiveLayer)
            Dim orig As String() = fileName.Split("_"c)
            Dim ImageDir As String = mDestMapControl.FieldFolder
            If mActiveLayer.StartsWith(ImageDir) = True Then
                ImageDir = System.IO.Path.GetDirectoryName(mActiveLayer)
            Else
                ImageDir = Path.Combine(ImageDir, "Images")
            End If

            Dim di As New DirectoryInfo(ImageDir)
            If di.Exists = False Then
                di.Create()
            End If
            Dim ExtractXtraImageDir As String = System.IO.Path.Combine(ImageDir, "Xtra Images")
            Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
            If diXtra.Exists = False Then
                diXtra.Create()
            End If
            ' A trailing backslash is added because the name is joined with String.Concat rather
            ' than Path.Combine, e.g. "D:\Field\Images" becomes "D:\Field\Images\".
            If Not ImageDir.EndsWith("\") Then ImageDir = ImageDir & "\"
            If orig.Length > 1 Then
                ImageFileName = String.Concat(orig(0), "_", orig(1), "_")
                NewFileName = String.Concat(ImageDir, ImageFileName, "NDVIR.grd")
            Else
                NewFileName = String.Concat(ImageDir, fileName, "_NDVIR.grd")
            End If
            mDestMapControl.ImageExtractionType = Structures.ImageExtractionType.NDVIR
            mDestMapControl.ExtractRasterFromRGBBitmap(NewFileName, mActiveLayer, mDestMapControl.RasterInterpolationMode(mActiveLayer))

            ' Here trimming comes before one 5x5 low-pass pass, whereas the visible-band index
            ' smooths twice and trims afterwards.
            Call TrimMinMaxValAt3SD(NewFileName)

            ' The smoothed layer is saved and activated only if the control returns a layer for
            ' the new path. Otherwise the extracted file stays as written and only the redraw
            ' runs.
            Dim sg As GK_RasterLayer = mDestMapControl.GetAccessToRaster(NewFileName)
            If sg IsNot Nothing Then
                sg.LowPass5x5()
                mDestMapControl.SaveSurfaceAsSurferGrid(NewFileName, NewFileName)
                mDestMapControl.SetActiveLayer(NewFileName, Structures.LayerSource.Surfer6Grid)

            End If

            mDestMapControl.DrawMap()

        Else
            MessageBox.Show("No Boundary Selected")

        End If
    End Sub
    ''' <summary>
    ''' Derives the green-based NDVIG grid with the same folder and name rules, ending in
    ''' "NDVIG.grd". It trims and saves without any low-pass pass, then activates the grid without
    ''' asking the control for the layer.
    ''' </summary>
    Private Sub GreenNDVIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GreenNDVIToolStripMenuItem.Click
        Dim ImageFileName, NewFileName As String
        If mDestMapControl.GetSelectedObjects IsNot Nothing Then

            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(mActiveLayer)
            Dim orig As String() = fileName.Split("_"c)
            Dim ImageDir As String = mDestMapControl.FieldFolder
            If mActiveLayer.StartsWith(ImageDir) = True Then
                ImageDir = System.IO.Path.GetDirectoryName(mActiveLayer)
            Else
                ImageDir = Path.Combine(ImageDir, "Images")
            End If

            Dim di As New DirectoryInfo(ImageDir)
            If di.Exists = False Then
                di.Create()
            End If
            Dim ExtractXtraImageDir As String = System.IO.Path.Combine(ImageDir, "Xtra Images")
            Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
            If diXtra.Exists = False Then
                diXtra.Create()
            End If
            If Not ImageDir.EndsWith("\") Then ImageDir = ImageDir & "\"
            If orig.Length > 1 Then
                ImageFileName = String.Concat(orig(0), "_", orig(1), "_")
                NewFileName = String.Concat(ImageDir, ImageFileName, "NDVIG.grd")
            Else
                NewFileName = String.Concat(ImageDir, fileName, "_NDVIG.grd")
            End If
            mDestMapControl.ImageExtractionType = Structures.ImageExtractionType.NDVIG
            mDestMapControl.ExtractRasterFromRGBBitmap(NewFileName, mActiveLayer, mDestMapControl.RasterInterpolationMode(mActiveLayer))

            Call TrimMinMaxValAt3SD(NewFileName)

            mDestMapControl.SaveSurfaceAsSurferGrid(NewFileName, NewFileName)
            mDestMapControl.SetActiveLayer(NewFileName, Structures.LayerSource.Surfer6Grid)

            mDestMapControl.DrawMap()

        Else
            MessageBox.Show("No Boundary Selected")

        End If
    End Sub
    ''' <summary>
    ''' Derives the visible-band index (VISVI), written as "…RGBVI.grd", with the same folder, name
    ''' and selection rules as the NDVI handlers.
    ''' </summary>
    Private Sub VisibleVIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VisibleVIToolStripMenuItem.Click
        Dim ImageFileName, NewFileName As String
        If mDestMapControl.GetSelectedObjects IsNot Nothing Then
            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(mActiveLayer)
            Dim orig As String() = fileName.Split("_"c)
            Dim ImageDir As String = mDestMapControl.FieldFolder
            If mActiveLayer.StartsWith(ImageDir) = True Then
                ImageDir = System.IO.Path.GetDirectoryName(mActiveLayer)
            Else
                ImageDir = Path.Combine(ImageDir, "Images")
            End If

            Dim di As New DirectoryInfo(ImageDir)
            If di.Exists = False Then
                di.Create()
            End If
            Dim ExtractXtraImageDir As String = System.IO.Path.Combine(ImageDir, "Xtra Images")
            Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
            If diXtra.Exists = False Then
                diXtra.Create()
            End If
            If Not ImageDir.EndsWith("\") Then ImageDir = ImageDir & "\"
            If orig.Length > 1 Then
                ImageFileName = String.Concat(orig(0), "_", orig(1), "_")
                NewFileName = String.Concat(ImageDir, ImageFileName, "RGBVI.grd")
            Else
                NewFileName = String.Concat(ImageDir, fileName, "_RGBVI.grd")
            End If
            mDestMapControl.ImageExtractionType = Structures.ImageExtractionType.VISVI
            mDestMapControl.ExtractRasterFromRGBBitmap(NewFileName, mActiveLayer, mDestMapControl.RasterInterpolationMode(mActiveLayer))
            Dim sg As GK_RasterLayer = mDestMapControl.GetAccessToRaster(NewFileName)
            ' The extraction leaves no grid when the selection holds no polygon.
            If sg Is Nothing Then Exit Sub

            ' Two 5x5 low-pass passes smooth this index more strongly than the single pass used
            ' for NDVIR, and the trim follows the smoothing.
            sg.LowPass5x5()
            sg.LowPass5x5()
            Call TrimMinMaxValAt3SD(NewFileName)
            mDestMapControl.SaveSurfaceAsSurferGrid(NewFileName, NewFileName)
            mDestMapControl.SetActiveLayer(NewFileName, Structures.LayerSource.Surfer6Grid)

            mDestMapControl.DrawMap()


        Else
            MessageBox.Show("No Boundary Selected")

        End If
    End Sub

    ''' <summary>
    ''' Shifts the active raster's georeference by one step. The two numbers are the x and y offsets
    ''' passed to AdjRasterGeoRef, here -1 on x.
    ''' </summary>
    Private Sub tsbMoveLeft_Click(sender As Object, e As EventArgs)
        Me.mDestMapControl.AdjRasterGeoRef(mActiveLayer, -1, 0)
    End Sub
    ''' <summary>
    ''' Up is +1 on y and down is -1, matching map coordinates that grow northward, as the view
    ''' extent below uses ScaleTop - ScaleHeight for its bottom edge.
    ''' </summary>
    Private Sub tsbMoveUp_Click(sender As Object, e As EventArgs)
        Me.mDestMapControl.AdjRasterGeoRef(mActiveLayer, 0, 1)
    End Sub


    Private Sub tsbMoveDown_Click(sender As Object, e As EventArgs)
        Me.mDestMapControl.AdjRasterGeoRef(mActiveLayer, 0, -1)
    End Sub


    Private Sub tsbMoveRight_Click(sender As Object, e As EventArgs)
        Me.mDestMapControl.AdjRasterGeoRef(mActiveLayer, 1, 0)
    End Sub
    Private Sub tsbDrawProperties_Click(sender As Object, e As EventArgs) Handles tsbDrawProperties.Click

    End Sub

#Region "Extract Image "
    ''' <summary>
    ''' Saves the part of the active image inside the current view as "&lt;name&gt;_RGB.tif" in
    ''' Images\NAIP. It first creates Images, Images\Xtra Images and Images\NAIP under the field
    ''' folder.
    ''' </summary>
    Private Sub ExtractImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExtractRGBImageToolStripMenuItem.Click
        Dim ImageDir As String = Path.Combine(DestMapControl.FieldFolder, "Images")
        Dim di As New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ExtractXtraImageDir As String = Path.Combine(ImageDir, "Xtra Images")
        Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
        If diXtra.Exists = False Then
            diXtra.Create()
        End If
        ImageDir = Path.Combine(DestMapControl.FieldFolder, "Images", "NAIP")
        di = New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        ' A source named Tile12 gives "<field folder>\Images\NAIP\Tile12_RGB.tif".
        Dim ImageFileName As String = Path.Combine(ImageDir, Path.GetFileNameWithoutExtension(mActiveLayer) & "_RGB.tif")
        ' The source path is kept in sID so that the original layer can be found and reactivated
        ' after the extraction.
        Dim sID As String = mActiveLayer
        ' The bounds are the view extent: left, top, right = left + width and bottom = top -
        ' height. With ScaleLeft 500000, ScaleWidth 1000, ScaleTop 4200000 and ScaleHeight 800,
        ' the box runs from (500000, 4200000) to (501000, 4199200).
        With DestMapControl
            .ExtractFromSid(mActiveLayer, ImageFileName, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
        End With
        ' The original layer is made active again with its own raster source, and the layer-added
        ' event is raised for its name rather than for the new file.
        Dim oldLayer As GK_RasterLayer = DestMapControl.GetAccessToRaster(sID)
        DestMapControl.SetActiveLayer(sID, oldLayer.RasterSource)
        DestMapControl.ExtCallToRaiseLayerAddedEvent(oldLayer.LayerName)
    End Sub

    ''' <summary>
    ''' Same as the RGB extraction, with the same bounds and arguments; only the output name
    ''' differs, ending in "_CIR.tif".
    ''' </summary>
    Private Sub ExtractCIRImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExtractCIRImageToolStripMenuItem.Click
        Dim ImageDir As String = Path.Combine(DestMapControl.FieldFolder, "Images")
        Dim di As New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ExtractXtraImageDir As String = Path.Combine(ImageDir, "Xtra Images")
        Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
        If diXtra.Exists = False Then
            diXtra.Create()
        End If
        ImageDir = Path.Combine(DestMapControl.FieldFolder, "Images", "NAIP")
        di = New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ImageFileName As String = Path.Combine(ImageDir, Path.GetFileNameWithoutExtension(mActiveLayer) & "_CIR.tif")
        Dim sID As String = mActiveLayer
        With DestMapControl
            .ExtractFromSid(mActiveLayer, ImageFileName, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
        End With

        Dim oldLayer As GK_RasterLayer = DestMapControl.GetAccessToRaster(sID)
        DestMapControl.SetActiveLayer(sID, oldLayer.RasterSource)
        DestMapControl.ExtCallToRaiseLayerAddedEvent(oldLayer.LayerName)

    End Sub

    ''' <summary>
    ''' Cuts the view extent from the active image into an in-memory layer instead of a file and
    ''' derives a VISVI grid from it through ExtractImage. It then discards the temporary layer and
    ''' restores the original one.
    ''' </summary>
    Private Sub ExtractAndVisVIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExtractVisVIToolStripMenuItem.Click
        Dim ImageDir As String = Path.Combine(DestMapControl.FieldFolder, "Images")
        Dim di As New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ExtractXtraImageDir As String = Path.Combine(ImageDir, "Xtra Images")
        Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
        If diXtra.Exists = False Then
            diXtra.Create()
        End If
        ImageDir = Path.Combine(DestMapControl.FieldFolder, "Images", "NAIP")
        di = New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ImageFileName As String = Path.Combine(ImageDir, Path.GetFileNameWithoutExtension(mActiveLayer) & "_RGB.tif")

        Dim sID As String = mActiveLayer
        Dim newimagerLayer As GK_RasterLayer
        With DestMapControl
            newimagerLayer = .ExtractBitmapFromSid(mActiveLayer, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
        End With

        ' The temporary layer uses the NAIP "_RGB.tif" path only as its name, and nothing is
        ' written to that path here. Adding it and making it active puts it in the control before
        ' ExtractImage runs.
        newimagerLayer.LayerName = ImageFileName
        Call DestMapControl.AddRasterLayer(newimagerLayer)
        DestMapControl.ActiveLayer = newimagerLayer.LayerName
        ' ExtractImage names its grid from mActiveLayer and ExtType. BandID.RED is passed, but
        ' only the single-band types put the band in the name.
        Call ExtractImage(newimagerLayer.BandData, Structures.BandID.RED, Structures.ImageExtractionType.VISVI)
        ' Removing the temporary layer after ExtractImage drops the cut-out bitmap and leaves the
        ' saved .grd file in place.
        DestMapControl.RemoveLayer(newimagerLayer.LayerName)
        DestMapControl.DrawMap()
        Dim oldLayer As GK_RasterLayer = DestMapControl.GetAccessToRaster(sID)
        DestMapControl.SetActiveLayer(sID, oldLayer.RasterSource)
        DestMapControl.ExtCallToRaiseLayerAddedEvent(oldLayer.LayerName)

    End Sub
    ''' <summary>
    ''' NDVIR variant of the in-memory extraction. The temporary layer is named with "_CIR.tif" and
    ''' otherwise follows the same add, extract, remove and restore sequence.
    ''' </summary>
    Private Sub ExtractAndRedNDVIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExtractRedNDVIToolStripMenuItem.Click
        Dim ImageDir As String = Path.Combine(DestMapControl.FieldFolder, "Images")
        Dim di As New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ExtractXtraImageDir As String = Path.Combine(ImageDir, "Xtra Images")
        Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
        If diXtra.Exists = False Then
            diXtra.Create()
        End If
        ImageDir = Path.Combine(DestMapControl.FieldFolder, "Images", "NAIP")
        di = New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If

        Dim ImageFileName As String = Path.Combine(ImageDir, Path.GetFileNameWithoutExtension(mActiveLayer) & "_CIR.tif")

        Dim sID As String = mActiveLayer
        Dim newimagerLayer As GK_RasterLayer
        With DestMapControl
            newimagerLayer = .ExtractBitmapFromSid(mActiveLayer, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
        End With

        newimagerLayer.LayerName = ImageFileName
        Call DestMapControl.AddRasterLayer(newimagerLayer)
        DestMapControl.ActiveLayer = newimagerLayer.LayerName
        Call ExtractImage(newimagerLayer.BandData, Structures.BandID.RED, Structures.ImageExtractionType.NDVIR)
        DestMapControl.RemoveLayer(newimagerLayer.LayerName)
        DestMapControl.DrawMap()
        Dim oldLayer As GK_RasterLayer = DestMapControl.GetAccessToRaster(sID)
        DestMapControl.SetActiveLayer(sID, oldLayer.RasterSource)
        DestMapControl.ExtCallToRaiseLayerAddedEvent(oldLayer.LayerName)


    End Sub
    ''' <summary>
    ''' NDVIG variant of the same sequence, which also names the temporary layer with "_CIR.tif".
    ''' </summary>
    Private Sub ExtractGreenNDVIToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExtractGreenNDVIToolStripMenuItem.Click
        Dim ImageDir As String = Path.Combine(DestMapControl.FieldFolder, "Images")
        Dim di As New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If
        Dim ExtractXtraImageDir As String = Path.Combine(ImageDir, "Xtra Images")
        Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
        If diXtra.Exists = False Then
            diXtra.Create()
        End If
        ImageDir = Path.Combine(DestMapControl.FieldFolder, "Images", "NAIP")
        di = New DirectoryInfo(ImageDir)
        If di.Exists = False Then
            di.Create()
        End If

        Dim ImageFileName As String = Path.Combine(ImageDir, Path.GetFileNameWithoutExtension(mActiveLayer) & "_CIR.tif")

        Dim sID As String = mActiveLayer
        Dim newimagerLayer As GK_RasterLayer
        With DestMapControl
            newimagerLayer = .ExtractBitmapFromSid(mActiveLayer, .ScaleLeft, .ScaleTop, .ScaleLeft + .ScaleWidth, .ScaleTop - .ScaleHeight, 1)
        End With

        newimagerLayer.LayerName = ImageFileName
        Call DestMapControl.AddRasterLayer(newimagerLayer)
        DestMapControl.ActiveLayer = newimagerLayer.LayerName
        Call ExtractImage(newimagerLayer.BandData, Structures.BandID.RED, Structures.ImageExtractionType.NDVIG)
        DestMapControl.RemoveLayer(newimagerLayer.LayerName)
        DestMapControl.DrawMap()
        Dim oldLayer As GK_RasterLayer = DestMapControl.GetAccessToRaster(sID)
        DestMapControl.SetActiveLayer(sID, oldLayer.RasterSource)
        DestMapControl.ExtCallToRaiseLayerAddedEvent(oldLayer.LayerName)

    End Sub
    ''' <summary>
    ''' Derives a grid from the active layer for the given extraction type and returns its path. It
    ''' returns "" when nothing is selected or when the control holds no layer for the new grid.
    ''' </summary>
    Private Function ExtractImage(BandData As String(), SingleBandExtract As Structures.BandID, ExtType As Structures.ImageExtractionType) As String
        Dim ImageFileName As String

        Dim TmpFileName As String
        Dim newFileName As String
        ' SINGLEBAND gives "<name>_<band>.grd", SINGLEBANDINVERT gives "<name>_<band>_Inv.grd" and
        ' any other type gives "<name>_<type>.grd", using the enum names from ToString. For
        ' example, an active "Plot7_CIR.tif" with NDVIR gives "Plot7_CIR_NDVIR.grd".
        If ExtType = Structures.ImageExtractionType.SINGLEBAND Then

            TmpFileName = String.Concat(System.IO.Path.GetFileNameWithoutExtension(mActiveLayer), "_", SingleBandExtract.ToString, ".grd")
        ElseIf ExtType = Structures.ImageExtractionType.SINGLEBANDINVERT Then
            TmpFileName = String.Concat(System.IO.Path.GetFileNameWithoutExtension(mActiveLayer), "_", SingleBandExtract.ToString, "_Inv.grd")

        Else
            TmpFileName = String.Concat(System.IO.Path.GetFileNameWithoutExtension(mActiveLayer), "_", ExtType.ToString, ".grd")
        End If

        Dim DirName As String = System.IO.Path.GetDirectoryName(mActiveLayer)

        If mDestMapControl.GetSelectedObjects IsNot Nothing Then

            Dim ImageSource As String
            With DestMapControl
                ' Path.Combine over a one-element array returns the field folder unchanged.
                Dim orthoDir As String = System.IO.Path.Combine(New String() {mDestMapControl.FieldFolder})

                ImageSource = System.IO.Path.Combine(orthoDir, "Images")
                Dim di As New DirectoryInfo(ImageSource)
                If di.Exists = False Then
                    di.Create()
                End If
                Dim ExtractXtraImageDir As String = System.IO.Path.Combine(ImageSource, "Xtra Images")
                Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
                If diXtra.Exists = False Then
                    diXtra.Create()
                End If
                ' When the active layer already lies under "<field folder>\Images", such as
                ' Images\NAIP\Plot7_CIR.tif, the grid is written to that same folder.
                If mActiveLayer.StartsWith(ImageSource) = True Then
                    ImageSource = System.IO.Path.GetDirectoryName(mActiveLayer)
                Else
                    ImageSource = Path.Combine(ImageSource, "Images")
                End If

                If di.Exists = False Then
                    di.Create()
                End If
            End With


            newFileName = Path.Combine(ImageSource, TmpFileName)
            Dim srcLayerID As String = mActiveLayer
            ' TmpFileName already ends in ".grd", so ChangeExtension leaves the path unchanged.
            Dim destFileName As String = Path.ChangeExtension(newFileName, ".grd")
            Dim srcLayer As GK_RasterLayer = mDestMapControl.GetAccessToRaster(srcLayerID)
            mDestMapControl.SingleBandToExtract = SingleBandExtract
            mDestMapControl.ImageExtractionType = ExtType
            ' The band and extraction type are set on the control first because the extraction
            ' call takes neither.
            Call mDestMapControl.ExtractRasterFromRGBBitmap(destFileName, srcLayerID, mDestMapControl.RasterInterpolationMode(mActiveLayer))
            ' The grid is loaded as a Surfer grid before GetAccessToRaster, so that the next line
            ' can return it as a layer.
            Call mDestMapControl.SetActiveLayer(destFileName, Structures.LayerSource.Surfer6Grid)
            Dim newImageLayer As GK_RasterLayer = mDestMapControl.GetAccessToRaster(destFileName)
            If newImageLayer Is Nothing Then Return ""

            ' Nearest-neighbor display is forced on the derived grid, then two 5x5 low-pass passes
            ' smooth it before TrimMinMaxValAt3SD.
            newImageLayer.InterpolationMode = InterpolationMode.NearestNeighbor
            newImageLayer.LowPass5x5()
            newImageLayer.LowPass5x5()

            Call TrimMinMaxValAt3SD(destFileName)
            ' Inversion maps each value v to (max + min) - v, using the range read from the layer
            ' after trimming, so the range is kept and its ends swap. With min 0.2 and max 0.8,
            ' 0.2 becomes 0.8, 0.8 becomes 0.2 and 0.5 stays 0.5. It is done as a multiply by -1
            ' followed by an add of max + min, and IsDirty marks the change.
            If ExtType = Structures.ImageExtractionType.SINGLEBANDINVERT Then

                Dim minVal As Single
                Dim MaxVal As Single
                Dim tolVal As Single = 0.0001
                With newImageLayer
                    minVal = .MinValue
                    MaxVal = .MaxValue
                End With
                If newImageLayer Is Nothing = False Then
                    With newImageLayer
                        .PerformMathOperationOnLayer(Structures.MathOperator.Multiply, -1)
                        .PerformMathOperationOnLayer(Structures.MathOperator.Add, MaxVal + minVal)

                        .IsDirty = True
                    End With

                End If

            End If

            ' The grid is saved to the same path it was loaded from, then the layer-added event is
            ' raised for that path before the path is returned.
            Call mDestMapControl.SaveSurfaceAsSurferGrid(destFileName, destFileName)
            DestMapControl.ExtCallToRaiseLayerAddedEvent(destFileName)

            ExtractImage = destFileName
        Else
            MessageBox.Show("No Boundary Selected")
            ExtractImage = ""
        End If
    End Function

    ''' <summary>
    ''' Saves the raster tagged "BasemapLayer" to a GeoTIFF through SaveWebmap; the returned file
    ''' name is not kept.
    ''' </summary>
    Private Sub tsWMSExtractRGB_Click(sender As Object, e As EventArgs) Handles tsWMSExtractRGB.Click
        Dim BasemapLayer As GK_RasterLayer
        ' This needs a raster tagged "BasemapLayer". The If returns that lookup either way, and
        ' nothing is saved when no such raster exists.
        BasemapLayer = If(DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing, Nothing, DestMapControl.GetAccessToRasterByTag("BasemapLayer"))
        If BasemapLayer Is Nothing Then Exit Sub
        WebMap.SaveBasemap.SaveWebmap(DestMapControl, BasemapLayer.LayerName, ".tif", False)
    End Sub

    ''' <summary>
    ''' Saves the tagged basemap, loads the saved GeoTIFF into the control and derives a
    ''' visible-band index from it with ExtractRGBVI. It then raises the layer-added event for the
    ''' GeoTIFF.
    ''' </summary>
    Private Sub tsWMSExtractRGBAndVisVI_Click(sender As Object, e As EventArgs) Handles tsWMSExtractRGBAndVisVI.Click
        Dim BasemapLayer As GK_RasterLayer
        BasemapLayer = If(DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing, Nothing, DestMapControl.GetAccessToRasterByTag("BasemapLayer"))
        If BasemapLayer Is Nothing Then Exit Sub
        Dim FileName As String
        FileName = WebMap.SaveBasemap.SaveWebmap(DestMapControl, BasemapLayer.LayerName, ".tif", False)
        DestMapControl.LoadGeoTIF(FileName)
        Call ExtractRGBVI(FileName)
        DestMapControl.ExtCallToRaiseLayerAddedEvent(FileName)
    End Sub

    ''' <summary>
    ''' Performs the same save as tsWMSExtractRGB_Click and derives no grid.
    ''' </summary>
    Private Sub tsWMSExtractNRG_Click(sender As Object, e As EventArgs) Handles tsWMSExtractNRG.Click
        Dim BasemapLayer As GK_RasterLayer
        BasemapLayer = If(DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing, Nothing, DestMapControl.GetAccessToRasterByTag("BasemapLayer"))
        If BasemapLayer Is Nothing Then Exit Sub
        WebMap.SaveBasemap.SaveWebmap(DestMapControl, BasemapLayer.LayerName, ".tif", False)
    End Sub

    ''' <summary>
    ''' Saves the tagged basemap, loads it and passes its path to ExtractNDVIR. Unlike the
    ''' visible-index handler, it raises no layer-added event for the GeoTIFF itself.
    ''' </summary>
    Private Sub tsWMSExtractNRGandNDVIR_Click(sender As Object, e As EventArgs) Handles tsWMSExtractNRGandNDVIR.Click
        Dim BasemapLayer As GK_RasterLayer
        BasemapLayer = If(DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing, Nothing, DestMapControl.GetAccessToRasterByTag("BasemapLayer"))
        If BasemapLayer Is Nothing Then Exit Sub
        Dim FileName As String
        FileName = WebMap.SaveBasemap.SaveWebmap(DestMapControl, BasemapLayer.LayerName, ".tif", False)
        DestMapControl.LoadGeoTIF(FileName)
        Call ExtractNDVIR(FileName)
    End Sub

    ''' <summary>
    ''' NDVIG counterpart, which passes the saved GeoTIFF to ExtractNDVIG.
    ''' </summary>
    Private Sub tsWMSExtractNRGandNDVIG_Click(sender As Object, e As EventArgs) Handles tsWMSExtractNRGandNDVIG.Click
        Dim BasemapLayer As GK_RasterLayer
        BasemapLayer = If(DestMapControl.GetAccessToRasterByTag("BasemapLayer") Is Nothing, Nothing, DestMapControl.GetAccessToRasterByTag("BasemapLayer"))
        If BasemapLayer Is Nothing Then Exit Sub
        Dim FileName As String
        FileName = WebMap.SaveBasemap.SaveWebmap(DestMapControl, BasemapLayer.LayerName, ".tif", False)
        DestMapControl.LoadGeoTIF(FileName)
        Call ExtractNDVIG(FileName)
    End Sub

    ''' <summary>
    ''' Extracts one band from the given file rather than from the active layer. Output always goes
    ''' to "&lt;field folder&gt;\Images", whatever folder the source is in, named from the source's
    ''' tokens plus "_" and the band's enum name. For example, a source "Ortho.tif" with NIR gives
    ''' "Ortho_NIR.grd".
    ''' </summary>
    Private Sub ExtractSingleBand(ByVal SrcTif As String, BandToExtract As Structures.BandID)
        Dim ImageFileName, NewFileName As String
        If DestMapControl.GetSelectedObjects IsNot Nothing Then

            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(SrcTif)
            Dim orig As String() = fileName.Split("_"c)
            Dim ImageDir As String = DestMapControl.FieldFolder
            ImageDir = Path.Combine(ImageDir, "Images")
            Dim di As New DirectoryInfo(ImageDir)
            If di.Exists = False Then
                di.Create()
            End If
            If Not ImageDir.EndsWith("\") Then ImageDir = ImageDir & "\"
            Dim strBand As String = BandToExtract.ToString
            If orig.Length > 1 Then
                ImageFileName = String.Concat(orig(0), "_", orig(1), "_")
                NewFileName = String.Concat(ImageDir, ImageFileName, "_", strBand, ".grd")
            Else
                NewFileName = String.Concat(ImageDir, fileName, "_", strBand, ".grd")
            End If
            ' The control's type and band are set before the extraction, which uses the source
            ' file's own interpolation mode.
            DestMapControl.ImageExtractionType = Structures.ImageExtractionType.SINGLEBAND
            DestMapControl.SingleBandToExtract = BandToExtract
            DestMapControl.ExtractRasterFromRGBBitmap(NewFileName, SrcTif, DestMapControl.RasterInterpolationMode(SrcTif))

            ' The grid is trimmed, then given one low-pass pass. The layer-added event and the
            ' redraw run even when the control has no layer for the new path.
            Call TrimMinMaxValAt3SD(NewFileName)

            Dim sg As GK_RasterLayer = DestMapControl.GetAccessToRaster(NewFileName)
            If sg IsNot Nothing Then
                sg.LowPass5x5()

                DestMapControl.SaveSurfaceAsSurferGrid(NewFileName, NewFileName)
                DestMapControl.SetActiveLayer(NewFileName, Structures.LayerSource.Surfer6Grid)

            End If
            DestMapControl.ExtCallToRaiseLayerAddedEvent(NewFileName)
            DestMapControl.DrawMap()

        Else
            MessageBox.Show("No Boundary Selected")

        End If
    End Sub
    ''' <summary>
    ''' Derives an NDVIR grid from the given file, written to "&lt;field folder&gt;\Images" as
    ''' "&lt;tokens&gt;NDVI_Red.grd". For example, "Farm_North_2021.tif" gives
    ''' "Farm_North_NDVI_Red.grd" and "Ortho.tif" gives "Ortho_NDVI_Red.grd".
    ''' </summary>
    Private Sub ExtractNDVIR(ByVal SrcNRGTif As String)
        Dim ImageFileName, NewFileName As String
        If DestMapControl.GetSelectedObjects IsNot Nothing Then

            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(SrcNRGTif)
            Dim orig As String() = fileName.Split("_"c)
            Dim ImageDir As String = DestMapControl.FieldFolder
            ImageDir = Path.Combine(ImageDir, "Images")
            Dim di As New DirectoryInfo(ImageDir)
            If di.Exists = False Then
                di.Create()
            End If

            Dim ExtractXtraImageDir As String = System.IO.Path.Combine(ImageDir, "Xtra Images")
            Dim diXtra As New DirectoryInfo(ExtractXtraImageDir)
            If diXtra.Exists = False Then
                diXtra.Create()
            End If
            If Not ImageDir.EndsWith("\") Then ImageDir = ImageDir & "\"
            If orig.Length > 1 Then
                ImageFileName = String.Concat(orig(0), "_", orig(1), "_")
                NewFileName = String.Concat(ImageDir, ImageFileName, "NDVI_Red.grd")
            Else
                NewFileName = String.Concat(ImageDir, fileName, "_NDVI_Red.grd")
            End If
            DestMapControl.ImageExtractionType = Structures.ImageExtractionType.NDVIR
            DestMapControl.ExtractRasterFromRGBBitmap(NewFileName, SrcNRGTif, DestMapControl.RasterInterpolationMode(SrcNRGTif))

            Call TrimMinMaxValAt3SD(NewFileName)


            ' The grid is smoothed once, saved, activated and announced only when the control
            ' returns a layer for it, while the redraw runs in every case that has a selection.
            Dim sg As GK_RasterLayer = DestMapControl.GetAccessToRaster(NewFileName)
            If sg IsNot Nothing Then
                sg.LowPass5x5()
                DestMapControl.SaveSurfaceAsSurferGrid(NewFileName, NewFileName)
                DestMapControl.SetActiveLayer(NewFileName, Structures.LayerSource.Surfer6Grid)
                DestMapControl.ExtCallToRaiseLayerAddedEvent(NewFileName)
            End If

            DestMapControl.DrawMap()

        Else
            MessageBox.Show("No Boundary Selected")

        End If
    End Sub
#End Region
#End Region

End Class
