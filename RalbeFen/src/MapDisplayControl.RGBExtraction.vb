Option Compare Text
Option Strict Off
Option Explicit On

Imports GKGraphics.Drawing2D
Imports GKCompressedImage
Imports Microsoft.VisualBasic.Compatibility
Imports RalbeFen.Structures
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports RalbeFen.CommonFunctions
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports ConcaveHull
Imports DocumentFormat.OpenXml.Presentation
Imports System.Diagnostics


Partial Public Class MapDisplayControl

    Inherits System.Windows.Forms.UserControl


#Region "Variant Declarations"

#End Region

#Region "Events"

    'adds the supplied layer name to the layerlistbox of all registered standard map display controls

    'Event to be raised new a new temporary image is created that will be used to draw or extract regions from.
    'This event will be raised when regions are extracted from the main raster that might be transformed by NDVI or other process, etc...  and the new image is to be brought to the top of the display order list

#End Region

#Region "Highly Experiemntal - Not Yet Rigorously Tested"

    'Extracts the raster layer from the current RGB image and performs the processing
    'specified by the ImageExtractionType Property, clipped to all the currently selected 
    'drawing polygons.   This method returns the LayerName of the raster layer just created
    'or "Extract Failed" in the case that the extraction and processing failed for some reason.
    '(The extracted region becomes a member of the raster layer collection.)
    Public Function ExtractRasterFromRGBBitmap(ByVal NewLayerName As String, ByVal SrcRaster As String, ByVal ResampleMode As InterpolationMode) As String
        'Whenever possible all the processing is done on cloned copies to prevent the MAIN IMAGE FROM BEING MANIPULATED
        'It should only be manipulated by setting its LUT to a new LUT and having it redrawn with the new LUT to show the user an enhanced version
        'of the main image

        'In order to extract regions of the current image, the user must have selected or drawn 1 or more regions, using 
        'the drawing tool.

        Dim NewTempImage As Bitmap
        Dim TempImgGraphics As Graphics
        Dim MaskImage As Bitmap
        Dim RedIndex As Integer, GreenIndex As Integer, BlueIndex As Integer
        Dim NewWidth As Integer, NewHeight As Integer
        Dim NewUpperLeftX As Double, NewLowerRightX As Double, NewUpperLeftY As Double, NewLowerRightY As Double
        Dim WindowRect As Rectangle = New Rectangle()
        Dim NewBandIndex As Integer, ExtractBandIndex As Integer
        Dim TempDrawingLayer As GK_DrawingLayer = New GK_DrawingLayer
        Dim SelectedDrawingObj As KeyValuePair(Of Integer, SelectedDrawingObject)
        Dim DrawingLayer As GK_DrawingLayer
        Dim DrawingObj As GK_DrawingObject
        Dim BackSpBrushColor As Color
        Dim ThisPoly As GK_Polygon
        Dim ThisPolyPoly As GK_PolyPolygon
        Dim XResConvertFactor As Double, YResConvertFactor As Double
        Dim NewImageWidth As Integer, NewImageHeight As Integer
        Dim ThisSrcRaster As GK_RasterLayer
        Dim SrcImgStartX As Integer, SrcImgStartY As Integer
        Dim NewRaster As GK_RasterLayer
        Dim SrcLowerRightX As Double, SrcLowerRightY As Double
        Dim FillPolys As Boolean
        Dim FillColor As Color
        Dim PenWidth As Single
        Dim PLColor As Color
        Dim TmpFloatArr(,) As Single
        Dim LabelWasVisible As Boolean
        Dim WasSelected As Boolean
        Dim LocalDrawParams As drawParameters = New drawParameters
        Dim lowValue As Single, highValue As Single

        ' Returns the new layer name, or a string starting with "Extract Failed" that callers must
        ' test for. Only selected Polygon and PolyPolygon objects are used; other selected types
        ' are skipped without a message. They are cloned, so the restyling below never touches the
        ' objects shown on the map. If the source raster is not in the collection, nothing is
        ' built and the function returns Nothing.
        TempDrawingLayer.LayerSource = LayerSource.SHPFile
        LocalDrawParams = CType(DrawParam.Clone, drawParameters)

        ThisSrcRaster = RasterCollection(SrcRaster)

        'extract the selected region if any
        If SelectedDrawingObjects.Count > 0 Then
            'put the selected objects into the clip polygon collection
            For Each SelectedDrawingObj In SelectedDrawingObjects
                ' Reset on each pass, so a missing layer leaves Nothing rather than the previous
                ' object.
                DrawingObj = Nothing
                DrawingLayer = DrawingCollection(SelectedDrawingObj.Value.LayerName)
                If DrawingLayer IsNot Nothing Then
                    DrawingObj = DrawingLayer(SelectedDrawingObj.Value.DrawingIndex)
                End If
                If DrawingObj IsNot Nothing Then
                    If DrawingObj.ObjType = DrawObjectType.Polygon Then
                        ThisPoly = DirectCast(DrawingObj, GK_Polygon).Clone
                        TempDrawingLayer.Add(ThisPoly)
                    End If
                    If DrawingObj.ObjType = DrawObjectType.PolyPolygon Then
                        ThisPolyPoly = DirectCast(DrawingObj, GK_PolyPolygon).Clone
                        TempDrawingLayer.Add(ThisPolyPoly)
                    End If
                Else
                    ' A missing object is reported, but the loop continues and the remaining
                    ' selections are still used.
                    MessageBox.Show("Selected Polygon Not Found from Layer: " & SelectedDrawingObj.Value.LayerName)
                End If
            Next

            If TempDrawingLayer.Count = 0 Then
                MessageBox.Show("No Polygons Selected")
                Return "Extract Failed, No Polygons Selected"
            End If

            If ThisSrcRaster IsNot Nothing Then
                'Compute the resolution of the new source raster image
                XResConvertFactor = ThisSrcRaster.XResolution / _ImageExtractionResolution
                YResConvertFactor = ThisSrcRaster.YResolution / _ImageExtractionResolution

                'determine the bounds of the window which will hold the polygon being extracted
                If TempDrawingLayer IsNot Nothing Then
                    With TempDrawingLayer
                        ' Pads the combined clip bounds by two source pixels on every side. World
                        ' Y grows upward, so the upper Y is raised and the lower Y lowered. For
                        ' example, X from 1000 to 1100 at resolution 0.5 becomes 999 to 1101, and
                        ' the width is (1101 - 999) / 0.5 = 204 pixels.
                        NewUpperLeftX = .UpperLeftX - ThisSrcRaster.XResolution * 2
                        NewUpperLeftY = .UpperLeftY + ThisSrcRaster.YResolution * 2
                        NewLowerRightX = .LowerRightX + ThisSrcRaster.XResolution * 2
                        NewLowerRightY = .LowerRightY - ThisSrcRaster.YResolution * 2
                    End With
                End If

                'calculate the dimensions of the new image
                NewImageWidth = CInt((NewLowerRightX - NewUpperLeftX) / ThisSrcRaster.XResolution)
                NewImageHeight = CInt((NewUpperLeftY - NewLowerRightY) / ThisSrcRaster.YResolution)
                Dim TempImage As New Bitmap(NewImageWidth, NewImageHeight, PixelFormat.Format24bppRgb)

                'convert into pixels in the source image
                SrcImgStartX = ThisSrcRaster.XPixLocFromWorldCoord(NewUpperLeftX)
                SrcImgStartY = ThisSrcRaster.YPixLocFromWorldCoord(NewUpperLeftY)
                SrcLowerRightX = ThisSrcRaster.XPixLocFromWorldCoord(NewLowerRightX)
                SrcLowerRightY = ThisSrcRaster.YPixLocFromWorldCoord(NewLowerRightY)

                'draw the image to be extracted to the new image
                Dim gp As Graphics = Graphics.FromImage(TempImage)
                WindowRect.X = 0
                WindowRect.Y = 0
                WindowRect.Width = NewImageWidth
                WindowRect.Height = NewImageHeight
                gp.InterpolationMode = InterpolationMode.NearestNeighbor
                ' This first pass copies at source resolution with nearest neighbour, so source
                ' pixel values are not blended. Changing resolution is left to the separate
                ' bicubic pass below.
                gp.DrawImage(ThisSrcRaster.emBitmap, WindowRect, SrcImgStartX, SrcImgStartY, NewImageWidth, NewImageHeight, GraphicsUnit.Pixel)

                'create another new temp image that is NewImageWidth*XResConvertFactor, so that the orginal can be extracted
                NewWidth = CInt(NewImageWidth * XResConvertFactor)
                NewHeight = CInt(NewImageHeight * YResConvertFactor)

                WindowRect.X = 0
                WindowRect.Y = 0
                WindowRect.Width = NewWidth
                WindowRect.Height = NewHeight
                'create to new temporary image to hold the newly generated image
                ' and a temporary image to me used to mask / extract a region from it
                NewTempImage = New Bitmap(NewWidth, NewHeight, ThisSrcRaster.emBitmap.PixelFormat)

                MaskImage = New Bitmap(NewWidth, NewHeight, PixelFormat.Format24bppRgb)
                TempImgGraphics = Graphics.FromImage(MaskImage)

                'convert, zoom in or out needs to be done for all channels
                Dim NewImgGraphics As Graphics = Graphics.FromImage(NewTempImage)
                NewImgGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic
                ' This is the only step that changes resolution, scaling the window to NewWidth by
                ' NewHeight. NewTempImage keeps the source pixel format, so the band layout stays
                ' the same as the source.
                NewImgGraphics.DrawImage(TempImage, WindowRect, 0, 0, NewImageWidth, NewImageHeight, GraphicsUnit.Pixel)
                NewImgGraphics.Dispose()
                gp.Dispose()
                TempImage.Dispose()

                'create a new raster layer with the same size, resolution, location, etc... as the orginal source raster        
                NewRaster = New GK_RasterLayer

                'Populate the data for the new raster layer that will display the single band of interest
                With NewRaster
                    ' The origin comes from the whole source pixel start, not from NewUpperLeftX,
                    ' so the new raster lines up with the source pixel grid. For example, a source
                    ' origin X of 900 with resolution 0.5 and start pixel 198 gives 999.
                    .UpperLeftX = ThisSrcRaster.UpperLeftX + (SrcImgStartX * ThisSrcRaster.XResolution)
                    .UpperLeftY = ThisSrcRaster.UpperLeftY - (SrcImgStartY * ThisSrcRaster.YResolution)
                    ' This equals _ImageExtractionResolution, for example 0.5 / 2 = 0.25.
                    .XResolution = ThisSrcRaster.XResolution / XResConvertFactor
                    .YResolution = ThisSrcRaster.YResolution / YResConvertFactor
                    ' The extents follow the scaled size. For example, 408 pixels at 0.25 spans
                    ' 102 world units from the origin.
                    .LowerRightX = .UpperLeftX + (NewWidth * .XResolution)
                    .LowerRightY = .UpperLeftY - (NewHeight * .YResolution)
                    .CenterX = .UpperLeftX + ((.LowerRightX - .UpperLeftX) / 2)
                    .CenterY = .UpperLeftY - ((.UpperLeftY - .LowerRightY) / 2)
                    .ImgUTMZone = Convert.ToInt16(mUTMZone)
                    .RasterSource = LayerSource.Surfer6Grid
                    .PCSType = ThisSrcRaster.PCSType
                    .Visible = True
                    .IsDirty = True
                    .LayerName = NewLayerName
                End With

                'Fill the region with black, so it can be drawn to iteratively for multiple drawing polygons
                TempImgGraphics.FillRectangle(Brushes.Black, WindowRect)

                'create a draw parameters object for the new temp image so that it can be drawn to, etc...
                Dim TempImgDrawParam As New drawParameters
                With TempImgDrawParam
                    .DestGraphics = TempImgGraphics
                    ' The mask is mapped to the same world window and pixel size as NewTempImage,
                    ' so mask pixel (x, y) matches image pixel (x, y).
                    .CalcDrawParameters(NewWidth, NewHeight, NewRaster.UpperLeftX, NewRaster.UpperLeftY, NewRaster.XResolution * NewWidth, NewRaster.YResolution * NewHeight)
                End With

                'temporarily set all of the polygons to be filled with white
                For Each DrawingObj In TempDrawingLayer
                    'Save the old settings
                    WasSelected = DrawingObj.Selected
                    FillPolys = DrawingObj.FillPolys
                    FillColor = DrawingObj.FillColor
                    PenWidth = DrawingObj.PenWidth
                    PLColor = DrawingObj.LineColor
                    If DrawingObj.ObjType = DrawObjectType.PolyPolygon Then
                        Dim PolyPoly As GK_PolyPolygon = New GK_PolyPolygon
                        PolyPoly = DirectCast(DrawingObj, GK_PolyPolygon)
                        'filled with whatever is in the background behind the polygon
                        BackSpBrushColor = PolyPoly.IslandBrushColor
                        ' Islands are drawn black so that holes inside a poly-polygon stay out of
                        ' the mask.
                        PolyPoly.IslandBrushColor = Color.Black
                    End If
                    With DrawingObj
                        .FillPolys = True
                        .FillColor = Color.White
                        .PenWidth = 1
                        .LineColor = Color.White
                        LabelWasVisible = .Label.Visible
                        ' The label is hidden and the selection cleared so that only the white
                        ' filled shape is drawn into the mask.
                        .Label.Visible = False
                        .Selected = False
                        .Draw(TempImgDrawParam)
                        .Label.Visible = LabelWasVisible
                        .Selected = WasSelected
                        .FillPolys = FillPolys
                        .FillColor = FillColor
                        .PenWidth = PenWidth
                        .LineColor = PLColor
                        If LabelWasVisible Then
                            .Label.Visible = True
                        End If
                        If .ObjType = DrawObjectType.PolyPolygon Then
                            Dim PolyPoly As GK_PolyPolygon = New GK_PolyPolygon
                            PolyPoly = DirectCast(DrawingObj, GK_PolyPolygon)
                            ' BackSpBrushColor is set only for poly-polygons earlier in the same
                            ' pass, so it is restored under the same test.
                            PolyPoly.IslandBrushColor = BackSpBrushColor
                        End If
                    End With
                Next

                TempImgGraphics.Dispose()
                ' Puts back the copy of the control's draw parameters taken at the start.
                DrawParam = LocalDrawParams

                ' Holds one Single per output pixel, indexed (x, y). The conversion call fills it
                ' and it then becomes the layer's value array.
                ReDim TmpFloatArr(NewWidth - 1, NewHeight - 1)
                Try

                'convert the extracted image 
                Select Case _ImageExtractionType
                    Case ImageExtractionType.NDVIR
                        ' The band position is mirrored as 2 minus its index, so positions 0, 1
                        ' and 2 become 2, 1 and 0. A name missing from BandData gives IndexOf -1
                        ' and so 3, which the check below rejects. For example, with BandData NIR,
                        ' RED, GREEN, NIR maps to 2 and RED to 1. GreenIndex carries the NIR band
                        ' here and is passed to NDVICreate before RedIndex.
                        GreenIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "NIR")
                        RedIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "RED")

                        If GreenIndex = -1 Or RedIndex = -1 Or GreenIndex > 2 Or RedIndex > 2 Then
                            MessageBox.Show("Extract Failed NDVI RED Requires a RED and an NIR Channel")
                            Return "Extract Failed"
                        End If

                        NewRaster.Units = "Red-NDVI"
                        NewRaster.CanGetValue = True 'can get original pixel value
                        ' MaskImage holds the white-on-black mask and goes to the conversion call
                        ' with NewTempImage. lowValue and highValue are then handed to
                        ' CalcImageValueArray.
                        NewRaster.emBitmap = NDVICreate(NewTempImage, lowValue, highValue, GreenIndex, RedIndex, TmpFloatArr, MaskImage)
                        NewRaster.RasterVals = TmpFloatArr  'populate single band image values

                        NewRaster.RasterHeight = NewRaster.emBitmap.Height
                        NewRaster.RasterWidth = NewRaster.emBitmap.Width
                        NewRaster.DecimalPrecision = 4
                        ' Set to the position the layer takes once added, one past the current
                        ' count. For example, with 3 layers already present this is 4.
                        NewRaster.Index = RasterCollection.Count + 1
                        NewRaster.LayerName = NewLayerName
                        NewRaster.RasterSource = LayerSource.Surfer6Grid
                        NewRaster.BandCount = 1
                        With NewRaster
                            ' Single-band results use BandCount 1 with BandOrder 1, 0, 0.
                            .BandOrder(0) = 1
                            .BandOrder(1) = 0
                            .BandOrder(2) = 0
                        End With

                        NewRaster.CalcImageValueArray(lowValue, highValue)

                        NewRaster.Visible = True 'to be able to see this layer
                        NewRaster.IsDirty = True 'to make it draw visible
                        'Add the template raster layer the_raster collection,
                        'The new raster layer will be drawn in on the next redraw
                        RasterCollection.Add(NewRaster)

                        ' The palette is loaded after the layer is in the collection and before
                        ' LayerAdded is raised.
                        NewRaster.LoadColorPalFromFile(mDefColorTable)
                        RaiseEvent LayerAdded(NewRaster.LayerName)

                        Return NewRaster.LayerName

                    Case ImageExtractionType.NDVIG
                        'determine the index of the band that is to be transformed
                        '2 green and 2 IR only

                        GreenIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "NIR")
                        ' Same mapping as the red NDVI case, but RedIndex carries the GREEN band
                        ' and GreenIndex the NIR band. They are passed in the same order.
                        RedIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "GREEN")

                        If GreenIndex = -1 Or RedIndex = -1 Or GreenIndex > 2 Or RedIndex > 2 Then
                            MessageBox.Show("Extract Failed NDVI Green Requires a Green and an NIR Channel")
                            Return "Extract Failed"
                        End If

                        'set the flag to complete the NDVI transform
                        NewRaster.Units = "Green NDVI"
                        NewRaster.CanGetValue = True 'can get original pixel value
                        NewRaster.emBitmap = NDVICreate(NewTempImage, lowValue, highValue, GreenIndex, RedIndex, TmpFloatArr, MaskImage)
                        NewRaster.RasterVals = TmpFloatArr  'populate single band image values
                        NewRaster.RasterSource = LayerSource.Surfer6Grid
                        NewRaster.RasterHeight = NewRaster.emBitmap.Height
                        NewRaster.RasterWidth = NewRaster.emBitmap.Width
                        NewRaster.DecimalPrecision = 4
                        NewRaster.Index = RasterCollection.Count + 1
                        NewRaster.LayerName = NewLayerName
                        NewRaster.RasterSource = LayerSource.Surfer6Grid
                        NewRaster.BandCount = 1
                        With NewRaster
                            .BandOrder(0) = 1
                            .BandOrder(1) = 0
                            .BandOrder(2) = 0
                        End With
                        NewRaster.CalcImageValueArray(lowValue, highValue)

                        NewRaster.Visible = True 'to be able to see this layer
                        NewRaster.IsDirty = True 'to make it draw visible
                        'Add the template raster layer the_raster collection,
                        'The new raster layer will be drawn in on the next redraw
                        RasterCollection.Add(NewRaster)

                        NewRaster.LoadColorPalFromFile(mDefColorTable)
                        RaiseEvent LayerAdded(NewRaster.LayerName)
                        Return NewRaster.LayerName


                    Case ImageExtractionType.AUTOZONE
                        GreenIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "NIR")
                        RedIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "RED")
                        If GreenIndex = -1 Or RedIndex = -1 Or GreenIndex > 2 Or RedIndex > 2 Then
                            MessageBox.Show("Extract Failed NDVI RED Requires a RED and an NIR Channel")
                            Return "Extract Failed"
                        End If

                        NewRaster.Units = "vi unit"
                        NewRaster.CanGetValue = True 'can get original pixel value
                        NewRaster.emBitmap = NDVICreate(NewTempImage, lowValue, highValue, GreenIndex, RedIndex, TmpFloatArr, MaskImage)
                        NewRaster.RasterVals = TmpFloatArr  'populate single band image values

                        NewRaster.RasterHeight = NewRaster.emBitmap.Height
                        NewRaster.RasterWidth = NewRaster.emBitmap.Width
                        NewRaster.DecimalPrecision = 4
                        NewRaster.Index = RasterCollection.Count + 1
                        NewRaster.LayerName = NewLayerName
                        NewRaster.RasterSource = LayerSource.Surfer6Grid
                        NewRaster.BandCount = 1
                        With NewRaster
                            .BandOrder(0) = 1
                            .BandOrder(1) = 0
                            .BandOrder(2) = 0
                        End With
                        NewRaster.CalcImageValueArray(lowValue, highValue)

                        NewRaster.Visible = True 'to be able to see this layer
                        NewRaster.IsDirty = True 'to make it draw visible
                        'Add the template raster layer the_raster collection,
                        'The new raster layer will be drawn in on the next redraw
                        RasterCollection.Add(NewRaster)

                        NewRaster.LoadColorPalFromFile(mDefColorTable)
                        RaiseEvent LayerAdded(NewRaster.LayerName)

                        Return NewRaster.LayerName

                    Case ImageExtractionType.SINGLEBAND, ImageExtractionType.SINGLEBANDINVERT
                        'determine the index of the band that is to be transformed
                        Select Case _SingleBandToExtract
                            Case BandID.NIR
                                NewBandIndex = System.Array.IndexOf(ThisSrcRaster.BandData, "NIR")
                                ' Same mirrored mapping as the index cases: position 0 gives 2,
                                ' position 2 gives 0.
                                ExtractBandIndex = 2 - NewBandIndex
                                NewRaster.Units = "NIR"
                            Case BandID.RED
                                NewBandIndex = System.Array.IndexOf(ThisSrcRaster.BandData, "RED")
                                ExtractBandIndex = 2 - NewBandIndex
                                NewRaster.Units = "RED"
                            Case BandID.GREEN
                                NewBandIndex = System.Array.IndexOf(ThisSrcRaster.BandData, "GREEN")
                                ExtractBandIndex = 2 - NewBandIndex
                                NewRaster.Units = "GREEN"
                            Case BandID.BLUE
                                NewBandIndex = System.Array.IndexOf(ThisSrcRaster.BandData, "BLUE")
                                ExtractBandIndex = 2 - NewBandIndex
                                NewRaster.Units = "BLUE"
                            Case BandID.MID_IR
                                NewBandIndex = System.Array.IndexOf(ThisSrcRaster.BandData, "MID_IR")
                                ExtractBandIndex = 2 - NewBandIndex
                                NewRaster.Units = "MID-IR"
                            Case BandID.FAR_IR
                                NewBandIndex = System.Array.IndexOf(ThisSrcRaster.BandData, "FAR_IR")
                                ExtractBandIndex = 2 - NewBandIndex
                                NewRaster.Units = "FAR-IR"
                        End Select

                        If ExtractBandIndex = -1 Or ExtractBandIndex > 2 Then
                            MessageBox.Show("Extract Failed Single Band Requires the Selected Channel")
                            Return "Extract Failed"
                        End If


                        NewRaster.CanGetValue = True 'can get original pixel value
                        NewRaster.emBitmap = SingleBandCreate(NewTempImage, lowValue, highValue, ExtractBandIndex, TmpFloatArr, MaskImage)
                        NewRaster.RasterVals = TmpFloatArr  'populate single band image values

                        NewRaster.RasterHeight = NewRaster.emBitmap.Height
                        NewRaster.RasterWidth = NewRaster.emBitmap.Width
                        NewRaster.DecimalPrecision = 4
                        NewRaster.Index = RasterCollection.Count + 1
                        NewRaster.LayerName = NewLayerName
                        NewRaster.RasterSource = LayerSource.Surfer6Grid
                        NewRaster.BandCount = 1
                        With NewRaster
                            .BandOrder(0) = 1
                            .BandOrder(1) = 0
                            .BandOrder(2) = 0
                        End With
                        NewRaster.CalcImageValueArray(lowValue, highValue)

                        NewRaster.Visible = True 'to be able to see this layer
                        NewRaster.IsDirty = True 'to make it draw visible
                        'Add the template raster layer the_raster collection,
                        'The new raster layer will be drawn in on the next redraw
                        RasterCollection.Add(NewRaster)

                        NewRaster.LoadColorPalFromFile(mDefColorTable)
                        RaiseEvent LayerAdded(NewRaster.LayerName)

                        Return NewRaster.LayerName

                    Case ImageExtractionType.RGB
                        NewRaster.Units = "RGB"
                        ' The copy stays a multiband bitmap, so there is no per-pixel value array.
                        ' The source band order is copied so colours display the same way as in
                        ' the source.
                        NewRaster.CanGetValue = False 'cannot get original pixel value
                        ' NewTempImage itself becomes the layer bitmap.
                        NewRaster.emBitmap = NewTempImage
                        NewRaster.RasterSource = LayerSource.MB_TIFFile
                        NewRaster.RasterHeight = NewRaster.emBitmap.Height
                        NewRaster.RasterWidth = NewRaster.emBitmap.Width
                        NewRaster.DecimalPrecision = 0
                        NewRaster.Index = RasterCollection.Count + 1
                        NewRaster.LayerName = NewLayerName
                        NewRaster.BandCount = 3
                        With NewRaster
                            .BandOrder(0) = ThisSrcRaster.BandOrder(0)
                            .BandOrder(1) = ThisSrcRaster.BandOrder(1)
                            .BandOrder(2) = ThisSrcRaster.BandOrder(2)
                        End With

                        NewRaster.Visible = True 'to be able to see this layer
                        NewRaster.IsDirty = True 'to make it draw visible
                        'Add the template raster layer the_raster collection,
                        'The new raster layer will be drawn in on the next redraw
                        RasterCollection.Add(NewRaster)

                        RaiseEvent LayerAdded(NewRaster.LayerName)
                        ' In this overload, only the RGB case raises NewTempImageCreated.
                        RaiseEvent NewTempImageCreated(NewRaster.LayerName)

                        Return NewRaster.LayerName

                    Case ImageExtractionType.VISVI
                        'VI = 2 - R - G - B
                        'determine the index of the RGB bands 
                        'NOTE: this is trickyl, verify that this is a RGB image, before computing the index of the Red  Green and Blue bands in the bands data array belonging to the raster layer
                        RedIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "RED")
                        GreenIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "GREEN")
                        BlueIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "BLUE")

                        If RedIndex > 2 Or GreenIndex > 2 Or BlueIndex > 2 Then
                            MessageBox.Show("Extract Failed Visible VI Requires a Red, Green, and Blue Channel")
                            Return "Extract Failed"
                        End If

                        NewRaster.Units = "Visible_VI"
                        NewRaster.CanGetValue = True 'can get original pixel value
                        NewRaster.emBitmap = VVICreate(NewTempImage, lowValue, highValue, RedIndex, GreenIndex, BlueIndex, TmpFloatArr, MaskImage)
                        NewRaster.RasterVals = TmpFloatArr  'populate single band image value
                        NewRaster.RasterSource = LayerSource.Surfer6Grid
                        NewRaster.RasterHeight = NewRaster.emBitmap.Height
                        NewRaster.RasterWidth = NewRaster.emBitmap.Width
                        NewRaster.DecimalPrecision = 4
                        NewRaster.Index = RasterCollection.Count + 1
                        NewRaster.LayerName = NewLayerName
                        NewRaster.InterpolationMode = InterpolationMode.NearestNeighbor
                        NewRaster.RasterSource = LayerSource.Surfer6Grid
                        NewRaster.BandCount = 1
                        With NewRaster
                            .BandOrder(0) = 1
                            .BandOrder(1) = 0
                            .BandOrder(2) = 0
                        End With
                        NewRaster.CalcImageValueArray(lowValue, highValue)

                        NewRaster.Visible = True 'to be able to see this layer
                        NewRaster.IsDirty = True 'to make it draw visible
                        'Add the template raster layer the_raster collection,
                        'The new raster layer will be drawn in on the next redraw
                        RasterCollection.Add(NewRaster)

                        NewRaster.LoadColorPalFromFile(mDefColorTable)

                        RaiseEvent LayerAdded(NewRaster.LayerName)
                        Return NewRaster.LayerName
                End Select
                Finally
                    If NewRaster.emBitmap IsNot MaskImage Then MaskImage.Dispose()
                End Try
            End If
        Else
            MessageBox.Show("No Polygons Selected")
            Return "Extract Failed, No Polygons Selected"
        End If

        'end of the extract image raster function
        MapPicture.Invalidate()

    End Function
    ''' <summary>
    ''' Clips to the supplied objects instead of the current selection. These are added without
    ''' cloning, so they are the caller's own objects; they are restyled for the mask draw and then
    ''' restored. Only NDVIR, NDVIG and RGB are handled. Other extraction types, or a missing source
    ''' raster, return Nothing. The new layer is also drawn at once.
    ''' </summary>
    Public Function ExtractRasterFromRGBBitmap(ByVal NewLayerName As String, ByVal SrcRaster As String, ByVal ResampleMode As InterpolationMode, ByVal ClipPolygons() As GK_DrawingObject) As String
        'Whenever possible all the processing is done on cloned copies to prevent the MAIN IMAGE FROM BEING MANIPULATED
        'It should only be manipulated by setting its LUT to a new LUT and having it redrawn with the new LUT to show the user an enhanced version
        'of the main image

        'The regions to extract are the supplied clip polygons.

        Dim NewTempImage As Bitmap
        Dim TempImgGraphics As Graphics
        Dim MaskImage As Bitmap
        Dim VisIndex As Integer, NirIndex As Integer
        Dim NewWidth As Integer, NewHeight As Integer
        Dim NewUpperLeftX As Double, NewLowerRightX As Double, NewUpperLeftY As Double, NewLowerRightY As Double
        Dim WindowRect As Rectangle = New Rectangle()
        Dim TempDrawingLayer As GK_DrawingLayer = New GK_DrawingLayer
        Dim DrawingObj As GK_DrawingObject
        Dim BackSpBrushColor As Color
        Dim XResConvertFactor As Double, YResConvertFactor As Double
        Dim NewImageWidth As Integer, NewImageHeight As Integer
        Dim ThisSrcRaster As GK_RasterLayer
        Dim SrcImgStartX As Integer, SrcImgStartY As Integer
        Dim NewRaster As GK_RasterLayer
        Dim SrcLowerRightX As Double, SrcLowerRightY As Double
        Dim FillPolys As Boolean
        Dim FillColor As Color
        Dim PenWidth As Single
        Dim PLColor As Color
        Dim TmpFloatArr(,) As Single
        Dim LabelWasVisible As Boolean
        Dim WasSelected As Boolean
        Dim LocalDrawParams As drawParameters = New drawParameters
        Dim lowValue As Single, highValue As Single

        TempDrawingLayer.LayerSource = LayerSource.SHPFile

        If NewLayerName = "" Then
            ' The name is built from seconds since system start, for example TickCount 123456
            ' gives "Temp-123.456". The decimal separator follows the current culture, and two
            ' calls within the same millisecond produce the same name.
            NewLayerName = "Temp-" & Convert.ToString((System.Environment.TickCount / 1000))
        End If

        'put the clip polygon into a polygon layer
        If ClipPolygons IsNot Nothing Then
            ' A Nothing array leaves the layer empty, which leads to the "No Polygons Selected"
            ' branch.
            For Each DrawingObj In ClipPolygons
                TempDrawingLayer.Add(DrawingObj)
            Next
        End If

        LocalDrawParams = CType(DrawParam.Clone, drawParameters)

        ThisSrcRaster = RasterCollection(SrcRaster)

        'extract the clip region if any
        If TempDrawingLayer.Count > 0 Then
            ' Exit Function here returns Nothing.
            If ThisSrcRaster Is Nothing Then
                Exit Function
            Else
                'Compute the resolution of the new source raster image
                XResConvertFactor = ThisSrcRaster.XResolution / _ImageExtractionResolution
                YResConvertFactor = ThisSrcRaster.YResolution / _ImageExtractionResolution
            End If

            'determine the bounds of the window which will hold the polygon being extracted
            With TempDrawingLayer
                NewUpperLeftX = .UpperLeftX - ThisSrcRaster.XResolution * 2
                NewUpperLeftY = .UpperLeftY + ThisSrcRaster.YResolution * 2
                NewLowerRightX = .LowerRightX + ThisSrcRaster.XResolution * 2
                NewLowerRightY = .LowerRightY - ThisSrcRaster.YResolution * 2
            End With

            'calculate the dimensions of the new image
            NewImageWidth = CInt((NewLowerRightX - NewUpperLeftX) / ThisSrcRaster.XResolution)
            NewImageHeight = CInt((NewUpperLeftY - NewLowerRightY) / ThisSrcRaster.YResolution)
            ' Unlike the selection overload, the source is scaled in one bicubic draw, straight
            ' from source pixels to the target size.
            NewWidth = CInt(NewImageWidth * XResConvertFactor)
            NewHeight = CInt(NewImageHeight * YResConvertFactor)

            WindowRect.X = 0
            WindowRect.Y = 0
            WindowRect.Width = NewWidth
            WindowRect.Height = NewHeight

            'create the new image and fill it with the content of the original source image
            NewTempImage = New Bitmap(NewWidth, NewHeight, ThisSrcRaster.emBitmap.PixelFormat)

            MaskImage = New Bitmap(NewWidth, NewHeight, PixelFormat.Format24bppRgb)
            Dim gp As Graphics = Graphics.FromImage(NewTempImage)
            gp.InterpolationMode = InterpolationMode.Bicubic
            TempImgGraphics = Graphics.FromImage(MaskImage)

            'convert into pixels in the source image
            SrcImgStartX = ThisSrcRaster.XPixLocFromWorldCoord(NewUpperLeftX)
            SrcImgStartY = ThisSrcRaster.YPixLocFromWorldCoord(NewUpperLeftY)
            SrcLowerRightX = ThisSrcRaster.XPixLocFromWorldCoord(NewLowerRightX)
            SrcLowerRightY = ThisSrcRaster.YPixLocFromWorldCoord(NewLowerRightY)

            'create a new raster layer with the same size, resolution, location, etc... as the orginal source raster
            NewRaster = New GK_RasterLayer

            With NewRaster
                .UpperLeftX = ThisSrcRaster.UpperLeftX + (SrcImgStartX * ThisSrcRaster.XResolution)
                .UpperLeftY = ThisSrcRaster.UpperLeftY - (SrcImgStartY * ThisSrcRaster.YResolution)
                .XResolution = ThisSrcRaster.XResolution / XResConvertFactor
                .YResolution = ThisSrcRaster.YResolution / YResConvertFactor
                .LowerRightX = .UpperLeftX + (NewWidth * .XResolution)
                .LowerRightY = .UpperLeftY - (NewHeight * .YResolution)
                .CenterX = .UpperLeftX + ((.LowerRightX - .UpperLeftX) / 2)
                .CenterY = .UpperLeftY - ((.UpperLeftY - .LowerRightY) / 2)
                .ImgUTMZone = Convert.ToInt16(mUTMZone)
                .RasterSource = LayerSource.Surfer6Grid
                .PCSType = ThisSrcRaster.PCSType
                .Visible = True
                .IsDirty = True
                .DecimalPrecision = 4
            End With

            gp.DrawImage(ThisSrcRaster.emBitmap, WindowRect, SrcImgStartX, SrcImgStartY, NewImageWidth, NewImageHeight, GraphicsUnit.Pixel)
            gp.Dispose()

            'Fill the region with black, so it can be drawn to iteratively for multiple drawing polygons
            TempImgGraphics.FillRectangle(Brushes.Black, WindowRect)

            'create a draw parameters object for the new temp image so that it can be drawn to, etc...
            Dim TempImgDrawParam As New drawParameters
            With TempImgDrawParam
                .DestGraphics = TempImgGraphics
                .CalcDrawParameters(NewWidth, NewHeight, NewRaster.UpperLeftX, NewRaster.UpperLeftY, NewRaster.XResolution * NewWidth, NewRaster.YResolution * NewHeight)
            End With

            'temporarily set all of the polygons to be filled with white
            For Each DrawingObj In TempDrawingLayer
                'Save the old settings
                WasSelected = DrawingObj.Selected
                FillPolys = DrawingObj.FillPolys
                FillColor = DrawingObj.FillColor
                PenWidth = DrawingObj.PenWidth
                PLColor = DrawingObj.LineColor
                If DrawingObj.ObjType = DrawObjectType.PolyPolygon Then
                    Dim PolyPoly As GK_PolyPolygon = New GK_PolyPolygon
                    PolyPoly = DirectCast(DrawingObj, GK_PolyPolygon)
                    'filled with whatever is in the background behind the polygon
                    BackSpBrushColor = PolyPoly.IslandBrushColor
                    PolyPoly.IslandBrushColor = Color.Black

                End If
                With DrawingObj
                    .FillPolys = True
                    .FillColor = Color.White
                    .PenWidth = 1
                    .LineColor = Color.White
                    LabelWasVisible = .Label.Visible
                    .Label.Visible = False
                    .Selected = False
                    .Draw(TempImgDrawParam)
                    .Label.Visible = LabelWasVisible
                    .Selected = WasSelected
                    .FillPolys = FillPolys
                    .FillColor = FillColor
                    .PenWidth = PenWidth
                    .LineColor = PLColor
                    If LabelWasVisible Then
                        .Label.Visible = True
                    End If
                    If DrawingObj.ObjType = DrawObjectType.PolyPolygon Then
                        Dim PolyPoly As GK_PolyPolygon = New GK_PolyPolygon
                        PolyPoly = DirectCast(DrawingObj, GK_PolyPolygon)
                        PolyPoly.IslandBrushColor = BackSpBrushColor
                    End If
                End With
            Next

            TempImgGraphics.Dispose()
            DrawParam = LocalDrawParams

            ReDim TmpFloatArr(NewWidth - 1, NewHeight - 1)
            Try

            'convert the extracted image 
            Select Case _ImageExtractionType
                Case ImageExtractionType.NDVIR
                    'convert the extracted image 
                    NirIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "NIR")
                    VisIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "RED")

                    If NirIndex = -1 Or VisIndex = -1 Or NirIndex > 2 Or VisIndex > 2 Then
                        Return "Extract Failed Improper Channel Selection For NDVI RED"
                    End If

                    NewRaster.Units = "Red-NDVI"
                    NewRaster.CanGetValue = True 'can get original pixel value
                    NewRaster.emBitmap = NDVICreate(NewTempImage, lowValue, highValue, NirIndex, VisIndex, TmpFloatArr, MaskImage)
                    NewRaster.RasterVals = TmpFloatArr  'populate single band image values

                    NewRaster.RasterHeight = NewRaster.emBitmap.Height
                    NewRaster.RasterWidth = NewRaster.emBitmap.Width
                    NewRaster.DecimalPrecision = 4
                    NewRaster.Index = RasterCollection.Count + 1
                    NewRaster.LayerName = NewLayerName
                    NewRaster.RasterSource = LayerSource.Surfer6Grid
                    NewRaster.BandCount = 1
                    With NewRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                    End With
                    NewRaster.CalcImageValueArray(lowValue, highValue)

                    NewRaster.Visible = True 'to be able to see this layer
                    NewRaster.IsDirty = True 'to make it draw visible
                    'Add the template raster layer the_raster collection,
                    'The new raster layer will be drawn in on the next redraw
                    RasterCollection.Add(NewRaster)

                    NewRaster.LoadColorPalFromFile(mDefColorTable)
                    RaiseEvent LayerAdded(NewRaster.LayerName)
                    RaiseEvent NewTempImageCreated(NewRaster.LayerName)

                    ' Draws the layer immediately with the control's draw parameters, in addition
                    ' to the next redraw.
                    NewRaster.DrawRaster(DrawParam)

                    Return NewRaster.LayerName

                Case ImageExtractionType.NDVIG
                    'convert the extracted image 
                    'determine the index of the band that is to be transformed
                    NirIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "NIR")
                    VisIndex = 2 - System.Array.IndexOf(ThisSrcRaster.BandData, "GREEN")

                    If NirIndex = -1 Or VisIndex = -1 Or NirIndex > 2 Or VisIndex > 2 Then
                        Return "Extract Failed Improper Channel Selection For NDVI RED"
                    End If

                    'set the flag to complete the NDVI transform
                    NewRaster.Units = "Green NDVI"
                    NewRaster.CanGetValue = True 'can get original pixel value
                    NewRaster.emBitmap = NDVICreate(NewTempImage, lowValue, highValue, NirIndex, VisIndex, TmpFloatArr, MaskImage)
                    NewRaster.RasterVals = TmpFloatArr  'populate single band image values
                    NewRaster.RasterSource = LayerSource.Surfer6Grid
                    NewRaster.RasterHeight = NewRaster.emBitmap.Height
                    NewRaster.RasterWidth = NewRaster.emBitmap.Width
                    NewRaster.DecimalPrecision = 4
                    NewRaster.Index = RasterCollection.Count + 1
                    NewRaster.LayerName = NewLayerName
                    NewRaster.RasterSource = LayerSource.Surfer6Grid
                    NewRaster.BandCount = 1
                    With NewRaster
                        .BandOrder(0) = 1
                        .BandOrder(1) = 0
                        .BandOrder(2) = 0
                    End With
                    NewRaster.CalcImageValueArray(lowValue, highValue)

                    NewRaster.Visible = True 'to be able to see this layer
                    NewRaster.IsDirty = True 'to make it draw visible
                    'Add the template raster layer the_raster collection,
                    'The new raster layer will be drawn in on the next redraw
                    RasterCollection.Add(NewRaster)

                    NewRaster.LoadColorPalFromFile(mDefColorTable)
                    RaiseEvent LayerAdded(NewRaster.LayerName)
                    RaiseEvent NewTempImageCreated(NewRaster.LayerName)

                    NewRaster.DrawRaster(DrawParam)
                    Return NewRaster.LayerName

                Case ImageExtractionType.RGB
                    'convert the extracted image 
                    NewRaster.Units = ""
                    NewRaster.CanGetValue = False 'cannot get original pixel value
                    NewRaster.emBitmap = NewTempImage
                    NewRaster.RasterSource = LayerSource.MB_TIFFile
                    NewRaster.RasterHeight = NewRaster.emBitmap.Height
                    NewRaster.RasterWidth = NewRaster.emBitmap.Width
                    NewRaster.DecimalPrecision = 0
                    NewRaster.Index = RasterCollection.Count + 1
                    NewRaster.LayerName = NewLayerName
                    NewRaster.BandCount = 3
                    'Set the band order in the newly created raster layer to be the same as that in the orignal source image layer
                    With NewRaster
                        .BandOrder(0) = ThisSrcRaster.BandOrder(0)
                        .BandOrder(1) = ThisSrcRaster.BandOrder(1)
                        .BandOrder(2) = ThisSrcRaster.BandOrder(2)
                    End With

                    NewRaster.Visible = True 'to be able to see this layer
                    NewRaster.IsDirty = True 'to make it draw visible
                    NewRaster.LowPass5x5OnGridData(False, True)
                    RasterCollection.Add(NewRaster)

                    RaiseEvent LayerAdded(NewRaster.LayerName)
                    RaiseEvent NewTempImageCreated(NewRaster.LayerName)

                    NewRaster.DrawRaster(DrawParam)
                    MapPicture.Invalidate()
                    Return NewRaster.LayerName

            End Select
            Finally
                If NewRaster.emBitmap IsNot MaskImage Then MaskImage.Dispose()
            End Try

        Else
            MessageBox.Show("No Polygons Selected")
            Return "Extract Failed, No Polygons Selected"
        End If

    End Function


#End Region

End Class
