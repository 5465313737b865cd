' Builds gridded surfaces from drawing layers and contour lines from rasters, and exposes the map
' control's settings and interaction modes as properties. Gridding first writes the layer's points
' to a temporary CSV file. It then sizes the grid from the layer or selection extents and passes
' the grid definition to the Surfer wrapper. The resulting file is loaded as a raster layer and
' given a world file. Contouring turns a start level, interval and count into an explicit level
' array for the vectorizer. Most properties read or write backing fields or shared state in
' CommonFunctions, and the mode properties keep the mouse tools exclusive of one another.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports BruTile

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl



#Region "ImportSurferGridTest"


    ''' <summary>
    ''' Grids the point and polygon objects of the named drawing layer into the grid file at
    ''' OutputGridPath, which is a full file path here. The new grid is loaded as a raster, given a
    ''' world file and the default colour table, and announced through LayerAdded. Polygons
    ''' contribute their centre point with the object's Value as elevation.
    ''' </summary>
    <CLSCompliant(False)>
    Public Sub CreateGridWithSurfer(ByVal InputDrawing As String, ByVal OutputGridPath As String,
                                    ByVal OutputResolution As Double, ByVal OutPutField As Integer,
                                    ByVal DecimalPrecision As Integer, ByVal Units As String, ByVal Algorithm As Surfer.SrfGridAlgorithm)

        Dim PointCount As Integer
        Dim iDrawingObject As GK_DrawingObject
        Dim CurrPoint(0) As Structures.PointZ
        Dim SrfLib As New SurferOperations.SurferLib
        Dim targetLayer As GK_DrawingLayer
        ' The scratch file has a fixed name in the user's application data folder, so every
        ' gridding call reuses and overwrites the same file.
        Dim TempPointFile As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp.dat"
        Dim TempPointFileInfo As New IO.FileInfo(TempPointFile)
        Dim drawatts As New DrawingAttributes


        ' Any earlier scratch file must be removed first, because FileMode.CreateNew below throws
        ' an IOException when the file already exists.
        If TempPointFileInfo.Exists = True Then
            TempPointFileInfo.Delete()
        End If

        Dim TempFileStream As New System.IO.FileStream(TempPointFile, IO.FileMode.CreateNew)
        Dim TempStreamWriter As New System.IO.StreamWriter(TempFileStream)
        Dim TmpLib As New SurferOperations.SurferLib
        Dim targetextents As Extents

        Dim NumPtsX, NumPtsY As Integer
        Dim GridStepX, GridStepY As Double
        Dim p As GK_Polygon
        Dim Polys As Boolean



        Dim BuffDist As Double = 50
        Dim IdealFileName As String

        Dim SWF As New WorldFileSubs

        ' Nothing past this lookup runs unless the name matches a loaded drawing layer; otherwise
        ' the else branch reports it and releases the open writer.
        targetLayer = DrawingCollection.Item(InputDrawing)
        If targetLayer IsNot Nothing Then
            ' The attributes are read only to get the thematic column name, which is sanitised
            ' here.
            drawatts.GetFromFile(InputDrawing)
            Dim outputfieldname As String
            outputfieldname = drawatts.ThematicColumn.ToString
            outputfieldname = CommonFunctions.ReplaceIllegalChars(outputfieldname)

            Dim DestFileName As String = OutputGridPath

            Dim tempfileinfo As New System.IO.FileInfo(DestFileName)



            ' An existing grid is replaced only with the user's consent. Yes sends the old grid
            ' set to the recycle bin so Surfer can write a fresh file under the same name.
            If tempfileinfo.Exists = True Then
                Select Case MessageBox.Show("Output File " & System.IO.Path.GetFileName(DestFileName) & " Already Exists, Replace It?", "Replace Existing File?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Yes


                        SendSurferGridSetToRecycleBin(DestFileName)

                    Case Windows.Forms.DialogResult.No
                        ' On No, the writer and stream are closed before leaving. The empty
                        ' scratch file stays until the next call deletes it at the start.
                        TempStreamWriter.Close()
                        TempFileStream.Close()
                        Exit Sub
                End Select
            End If
            CommonFunctions.ShowProgress("Collecting Points", MapPicture)
            Dim divisor As Integer = targetLayer.Count
            ' Header row of the comma-separated point file that Surfer reads; each following row
            ' is X, Y, Z.
            TempStreamWriter.WriteLine("""Easting"",""Northing,"",Elevation")
            ' Point and PointZ objects give their first vertex, and Polygon objects give their
            ' centre point. Every other object type is skipped and adds no row.
            For Each iDrawingObject In targetLayer
                If iDrawingObject.ObjType = Structures.DrawObjectType.Point Or
                    iDrawingObject.ObjType = Structures.DrawObjectType.PointZ Then
                    PointCount += 1
                    ' InvariantCulture keeps the decimal separator a period in every locale, so a
                    ' value such as 1234,5 can never be split into two fields by the comma
                    ' delimiter.
                    TempStreamWriter.WriteLine(Convert.ToString(iDrawingObject.Vertices(0).X, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(iDrawingObject.Vertices(0).Y, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(iDrawingObject.Vertices(0).Z, System.Globalization.CultureInfo.InvariantCulture))
                ElseIf iDrawingObject.ObjType = Structures.DrawObjectType.Polygon Then
                    PointCount += 1
                    Polys = True
                    p = iDrawingObject
                    ' For polygons the Z column comes from the object's Value rather than a
                    ' vertex, so each polygon becomes a single sample at its centre.
                    TempStreamWriter.WriteLine(Convert.ToString(p.CenterPoint.X, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(p.CenterPoint.Y, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(iDrawingObject.Value, System.Globalization.CultureInfo.InvariantCulture))
                End If

            Next

            ' The file must be flushed and closed before CreateGridFromSurfer opens it, or Surfer
            ' could read a partial or locked file.
            TempStreamWriter.Close()
            TempFileStream.Close()


            ' With a selection, the grid covers exactly the selection's bounds with no margin.
            ' Otherwise it covers the whole layer plus a 50-unit margin on every side.
            If SelectedDrawingObjects.Count > 0 Then
                targetextents = GetExtentsOfSelectedObjects()
                BuffDist = 0
            Else
                targetextents = New Extents
                targetextents.UpperLeftX = targetLayer.UpperLeftX
                targetextents.UpperLeftY = targetLayer.UpperLeftY
                targetextents.LowerRightX = targetLayer.LowerRightX
                targetextents.LowerRightY = targetLayer.LowerRightY
            End If

            Dim Interval As Double = ((targetextents.UpperLeftY + BuffDist) - (targetextents.LowerRightY - BuffDist))

            ' Cell counts are the buffered span divided by the resolution, rounded by CInt to the
            ' nearest whole number. Example: layer from X 1000 to 1200 and Y 1800 to 2000, buffer
            ' 50, resolution 7: span 300, 300 / 7 = 42.86, so 43 cells. A resolution of zero gives
            ' an infinite quotient, and CInt then throws an OverflowException.
            NumPtsY = CInt(((targetextents.UpperLeftY + BuffDist) - (targetextents.LowerRightY - BuffDist)) / OutputResolution)
            NumPtsX = CInt(((targetextents.LowerRightX + BuffDist) - (targetextents.UpperLeftX - BuffDist)) / OutputResolution)

            ' The step is recomputed from the rounded cell count so that the cells span the
            ' buffered extent exactly. In the example above, 300 / 43 ≈ 6.977 instead of the
            ' requested 7.
            GridStepX = (((targetextents.LowerRightX + BuffDist) - (targetextents.UpperLeftX - BuffDist)) / NumPtsX)
            GridStepY = (((targetextents.UpperLeftY + BuffDist) - (targetextents.LowerRightY - BuffDist)) / NumPtsY)

            CommonFunctions.prgFrm.Label1.Text = "Surfacing Please Wait"
            ' Lets the progress label repaint before the blocking Surfer call takes over the UI
            ' thread.
            Application.DoEvents()

            ' The grid origin is the buffered upper-left corner, with X moved left and Y moved up
            ' by the buffer; in the example above, (950, 2050). The grid is loaded only when the
            ' wrapper reports success; on failure the progress form is closed and no layer is
            ' added.
            If TmpLib.CreateGridFromSurfer(TempPointFile, DestFileName,
                                           targetextents.UpperLeftX - BuffDist, targetextents.UpperLeftY + BuffDist, NumPtsX, NumPtsY, GridStepX, GridStepY, Algorithm) = True Then

                Dim WorldFileName As String = SWF.GetWorldFileName(DestFileName)

                ' The lookup below finds the new raster by its file path, so the grid has to be
                ' loaded before it can be configured.
                LoadSurferGrid(DestFileName)
                Dim rasterLayer As GK_RasterLayer = RasterCollection.Item(DestFileName)
                rasterLayer.Units = Units
                ' Nearest-neighbour display draws each grid cell as a solid block instead of
                ' blending neighbouring values.
                rasterLayer.InterpolationMode = InterpolationMode.NearestNeighbor

                rasterLayer.DecimalPrecision = DecimalPrecision
                ' The world file is built from the loaded layer's extents, resolution and value
                ' range, so it has to follow LoadSurferGrid. Y comes before X in the argument
                ' order.
                SWF.CreateWorldFile(WorldFileName, rasterLayer.UpperLeftY, rasterLayer.UpperLeftX,
                                    rasterLayer.XResolution, rasterLayer.YResolution, rasterLayer.MinValue,
                                    rasterLayer.MaxValue, Units, DecimalPrecision)
                ' Applies the shared default colour table to the new raster, keyed by its layer
                ' name.
                LoadColorPalette(CommonFunctions.mDefColorTable, rasterLayer.LayerName)

                Me.DrawMap()

                RaiseEvent LayerAdded(DestFileName)
                ' The grid and world file are already on disk, so the layer starts out marked as
                ' unsaved-free.
                rasterLayer.IsDirty = False

            End If
            CommonFunctions.CloseProgress()
        Else
            Windows.Forms.MessageBox.Show("Specified Input Drawing Layer Not Found")
            TempStreamWriter.Close()
            TempFileStream.Close()
            CommonFunctions.CloseProgress()
        End If

        If TempPointFileInfo.Exists = True Then
            TempPointFileInfo.Delete()
        End If
        CommonFunctions.CloseProgress()
    End Sub

    ''' <summary>
    ''' Same gridding flow as the other overload, but OutputGridPath is a folder and the file name
    ''' is built from the input drawing and its thematic column. No colour table is applied after
    ''' loading.
    ''' </summary>
    <CLSCompliant(False)>
    Public Sub CreateGridWithSurfer(ByVal InputDrawing As String, ByVal OutputGridPath As String, ByVal OutputResolution As Double, ByVal OutPutField As Integer, ByVal DecimalPrecision As Integer, ByVal Units As String, ByVal Ext As Extents, ByVal Algorithm As Surfer.SrfGridAlgorithm)

        Dim PointCount As Integer
        Dim iDrawingObject As GK_DrawingObject
        Dim CurrPoint(0) As Structures.PointZ
        Dim SrfLib As New SurferOperations.SurferLib
        Dim targetLayer As GK_DrawingLayer
        Dim TempPointFile As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp.dat"
        Dim TempPointFileInfo As New IO.FileInfo(TempPointFile)
        Dim drawatts As New DrawingAttributes


        If TempPointFileInfo.Exists = True Then
            TempPointFileInfo.Delete()
        End If

        Dim TempFileStream As New System.IO.FileStream(TempPointFile, IO.FileMode.CreateNew)
        Dim TempStreamWriter As New System.IO.StreamWriter(TempFileStream)
        Dim TmpLib As New SurferOperations.SurferLib
        Dim targetextents As Extents

        Dim NumPtsX, NumPtsY As Integer
        Dim GridStepX, GridStepY As Double
        Dim p As GK_Polygon
        Dim Polys As Boolean

        Dim SafeFieldName As String
        Dim Buff As Double = 50
        Dim IdealFileName As String

        Dim SWF As New WorldFileSubs

        targetLayer = DrawingCollection.Item(InputDrawing)
        If targetLayer IsNot Nothing Then
            drawatts.GetFromFile(InputDrawing)
            Dim outputfieldname As String
            outputfieldname = drawatts.ThematicColumn.ToString
            SafeFieldName = CommonFunctions.ReplaceIllegalChars(outputfieldname)

            ' Example: folder C:\Grids, drawing C:\data\Field1.shp and thematic column Yield give
            ' C:\Grids\Field1-Yield.grd. The folder is expected without a trailing backslash,
            ' since one is always inserted.
            Dim DestFileName As String = OutputGridPath & "\" & System.IO.Path.GetFileNameWithoutExtension(InputDrawing) & "-" & SafeFieldName & ".grd"

            Dim tempfileinfo As New System.IO.FileInfo(DestFileName)



            If tempfileinfo.Exists = True Then
                Select Case MessageBox.Show("Output File " & System.IO.Path.GetFileName(DestFileName) & " Already Exists, Replace It?", "Replace Existing File?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Case Windows.Forms.DialogResult.Yes


                        SendSurferGridSetToRecycleBin(DestFileName)

                    Case Windows.Forms.DialogResult.No
                        TempStreamWriter.Close()
                        TempFileStream.Close()
                        Exit Sub
                End Select
            End If
            CommonFunctions.ShowProgress("Collecting Points", MapPicture)
            Dim divisor As Integer = targetLayer.Count
            TempStreamWriter.WriteLine("""Easting"",""Northing,"",Elevation")
            For Each iDrawingObject In targetLayer
                If iDrawingObject.ObjType = Structures.DrawObjectType.Point Or
                    iDrawingObject.ObjType = Structures.DrawObjectType.PointZ Then
                    PointCount += 1
                    TempStreamWriter.WriteLine(Convert.ToString(iDrawingObject.Vertices(0).X, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(iDrawingObject.Vertices(0).Y, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(iDrawingObject.Vertices(0).Z, System.Globalization.CultureInfo.InvariantCulture))
                ElseIf iDrawingObject.ObjType = Structures.DrawObjectType.Polygon Then
                    PointCount += 1
                    Polys = True
                    p = iDrawingObject
                    TempStreamWriter.WriteLine(Convert.ToString(p.CenterPoint.X, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(p.CenterPoint.Y, System.Globalization.CultureInfo.InvariantCulture) & "," & Convert.ToString(iDrawingObject.Value, System.Globalization.CultureInfo.InvariantCulture))
                End If

            Next

            TempStreamWriter.Close()
            TempFileStream.Close()


            ' Same extent rule as the first overload: a selection gives a zero buffer, and
            ' otherwise the layer bounds are padded by 50 units on each side.
            If SelectedDrawingObjects.Count > 0 Then
                targetextents = GetExtentsOfSelectedObjects()
                Buff = 0
            Else
                targetextents = New Extents
                targetextents.UpperLeftX = targetLayer.UpperLeftX
                targetextents.UpperLeftY = targetLayer.UpperLeftY
                targetextents.LowerRightX = targetLayer.LowerRightX
                targetextents.LowerRightY = targetLayer.LowerRightY
            End If

            ' The cell counts and steps follow the same rounding and recomputation as the first
            ' overload, so the cells fill the buffered span exactly.
            NumPtsY = CInt(((targetextents.UpperLeftY + Buff) - (targetextents.LowerRightY - Buff)) / OutputResolution)
            NumPtsX = CInt(((targetextents.LowerRightX + Buff) - (targetextents.UpperLeftX - Buff)) / OutputResolution)

            GridStepX = (((targetextents.LowerRightX + Buff) - (targetextents.UpperLeftX - Buff)) / NumPtsX)
            GridStepY = (((targetextents.UpperLeftY + Buff) - (targetextents.LowerRightY - Buff)) / NumPtsY)

            CommonFunctions.prgFrm.Label1.Text = "Surfacing Please Wait"
            Application.DoEvents()

            If TmpLib.CreateGridFromSurfer(TempPointFile, DestFileName,
                                           targetextents.UpperLeftX - Buff, targetextents.UpperLeftY + Buff, NumPtsX, NumPtsY, GridStepX, GridStepY, Algorithm) = True Then


                Dim WorldFileName As String = SWF.GetWorldFileName(DestFileName)

                LoadSurferGrid(DestFileName)
                Dim rasterLayer As GK_RasterLayer = RasterCollection.Item(DestFileName)
                rasterLayer.Units = Units
                rasterLayer.InterpolationMode = InterpolationMode.NearestNeighbor

                rasterLayer.DecimalPrecision = DecimalPrecision
                SWF.CreateWorldFile(WorldFileName, rasterLayer.UpperLeftY, rasterLayer.UpperLeftX, _
                                    rasterLayer.XResolution, rasterLayer.YResolution, rasterLayer.MinValue, _
                                    rasterLayer.MaxValue, Units, DecimalPrecision)

                Me.DrawMap()

                RaiseEvent LayerAdded(DestFileName)
                rasterLayer.IsDirty = False


            End If
            CommonFunctions.CloseProgress()
        Else
            Windows.Forms.MessageBox.Show("Specified Input Drawing Layer Not Found")
            TempStreamWriter.Close()
            TempFileStream.Close()
            CommonFunctions.CloseProgress()
        End If

        If TempPointFileInfo.Exists = True Then
            TempPointFileInfo.Delete()
        End If
        CommonFunctions.CloseProgress()
    End Sub

#End Region


#Region "Public Properties and Control Variables"

    ''' <summary>
    ''' Asks for the contour interval, offering a round number near a tenth of the raster's range, and
    ''' builds the contour lines from the first multiple of it above the minimum up to the maximum.
    ''' </summary>
    Public Sub UI_CreateContourLines(ByVal InputRaster As String)
        ' A raster that can't be accessed, or one whose values are all equal, ends the command
        ' without showing the dialog.
        Dim Ras As GK_RasterLayer = GetAccessToRaster(InputRaster)
        If Ras Is Nothing Then Exit Sub
        Dim MinV As Double = Ras.MinValue, MaxV As Double = Ras.MaxValue
        If Not MaxV > MinV Then Exit Sub
        ' Step10 is the power of ten at or below a tenth of the range. Example: Min 3.2, Max 187.6
        ' give a range of 184.4; 18.44 has log10 1.27, which floors to 1, so Step10 is 10.
        Dim Step10 As Double = Math.Pow(10, Math.Floor(Math.Log10((MaxV - MinV) / 10)))
        ' The default interval is a tenth of the range rounded to a whole multiple of Step10:
        ' 18.44 / 10 = 1.844 rounds to 2, giving an interval of 20.
        Dim DefInterval As Double = Math.Round((MaxV - MinV) / 10 / Step10) * Step10
        Dim dlg As New DialogInputBox
        dlg.SetCaptions("Contour Interval (range " & MinV.ToString("0.###") & " to " & MaxV.ToString("0.###") & ")", "Create Contours", DefInterval.ToString(Globalization.CultureInfo.InvariantCulture), True, False)
        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim Interval As Double
        ' Input is parsed with InvariantCulture, matching how the default was formatted. Text that
        ' won't parse, zero and negative values all end the command silently.
        If Not Double.TryParse(dlg.Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Interval) OrElse Interval <= 0 Then Exit Sub
        ' The first level is the lowest multiple of the interval at or above the minimum. With Min
        ' 3.2 and interval 20, ceil(0.16) = 1, so contours start at 20; a minimum that is already
        ' a multiple, such as 40, starts at itself.
        Dim StartLevel As Double = Math.Ceiling(MinV / Interval) * Interval
        ' The count runs from the start level up to the maximum: floor((187.6 − 20) / 20) + 1 = 9
        ' levels, 20 through 180. An interval larger than the span, such as 20 on a range of 3 to
        ' 10, gives floor(−0.5) + 1 = 0 levels.
        Dim Levels As Integer = CInt(Math.Floor((MaxV - StartLevel) / Interval)) + 1
        CreateContourLines(InputRaster, CSng(StartLevel), CSng(Interval), Levels)
    End Sub

    ''' <summary>
    ''' Expands StartLevel, Interval and NumberOfLevels into an explicit level array, and traces
    ''' those levels on the raster registered under InputRaster. The lines go into a new drawing
    ''' layer named after the raster with a -Contours.shp suffix, in the raster's folder.
    ''' </summary>
    Public Sub CreateContourLines(ByVal InputRaster As String, ByVal StartLevel As Single, ByVal Interval As Single, ByVal NumberOfLevels As Integer)
        Dim V As New Vectorize
        Dim Dir As String = System.IO.Path.GetDirectoryName(InputRaster)
        Dim ContDrawing As GK_DrawingLayer
        ' The output name is fixed per raster, so running contours again on the same raster
        ' replaces the earlier layer instead of adding a second one.
        Dim ContName As String = System.IO.Path.GetFileNameWithoutExtension(InputRaster) & "-Contours.shp"
        If Not Dir.EndsWith("\") Then
            Dir = Dir & "\"
        End If
        ContName = Dir & ContName
        Dim ContLevels() As Single
        ' ReDim with NumberOfLevels − 1 sizes the array to exactly NumberOfLevels entries; a count
        ' of zero yields an empty array.
        ReDim ContLevels(NumberOfLevels - 1)
        Dim RasterLayer As GK_RasterLayer = RasterCollection(InputRaster)
        For i As Integer = 0 To (NumberOfLevels - 1)
            ' Level i is StartLevel + i × Interval; for example, start 20 and interval 20 give 20,
            ' 40, 60 and so on.
            ContLevels(i) = StartLevel + (i * Interval)
        Next

        ' The old contour layer is removed before the raster is checked, so it is dropped even
        ' when InputRaster is not found in the collection.
        If DrawingCollection(ContName) IsNot Nothing Then
            RemoveLayer(ContName)
        End If

        If RasterLayer IsNot Nothing Then
            ContDrawing = V.CreateContours(RasterLayer, ContName, NumberOfLevels, ContLevels)
            ContDrawing.LayerName = ContName
            DrawingCollection.Add(ContDrawing)
            RaiseEvent LayerAdded(ContDrawing.LayerName)
            ' The contours exist only in memory at this point, so the layer is flagged as having
            ' unsaved changes.
            ContDrawing.IsDirty = True
            DrawMap()
        End If
    End Sub

#Region "Draw Line Objects on Control"


    Public Property CallingApp() As String
        Get
            Return aCallingApp
        End Get
        Set(ByVal value As String)

            aCallingApp = value
        End Set
    End Property


    Public ReadOnly Property Image() As System.Drawing.Bitmap
        Get

            Return MapPicture.Image
        End Get
    End Property


#End Region

    Public Property IsConsultantPackage() As Boolean
        Get
            Return _IsConsultantPackage
        End Get
        Set(ByVal value As Boolean)
            _IsConsultantPackage = value
        End Set
    End Property

    Public Property IgnoreUnsavedChanges() As Boolean
        Get
            Return mIgnoreUnsavedChanges
        End Get
        Set(ByVal value As Boolean)
            mIgnoreUnsavedChanges = value
        End Set
    End Property

#Region "Public Properties and Control Variables"

    ''' <summary>
    ''' Setting Nothing is ignored entirely. Any other value becomes the shared active layer and
    ''' raises ActiveLayerChanged, whether or not it names a loaded layer.
    ''' </summary>
    Public Property ActiveLayer() As String
        Get
            Return CommonFunctions.mActiveLayer
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing Then
                CommonFunctions.mActiveLayer = value
                ' The external data grid and editor are rebound only when external binding is on
                ' and the name resolves to a loaded drawing layer, so raster names never reach
                ' them.
                If _UseExternalDBGrid = True Then
                    If GetAccessToDrawing(CommonFunctions.mActiveLayer) IsNot Nothing Then

                        If _ExternalDBGrid IsNot Nothing Then
                            _ExternalDBGrid.BoundLayer = value
                        End If
                        If _DBEditUserControl IsNot Nothing Then
                            _DBEditUserControl.BoundLayer = value
                        End If
                    End If
                End If

                RaiseEvent ActiveLayerChanged(CommonFunctions.mActiveLayer)
            End If
        End Set
    End Property


    ''' <summary>
    ''' Rebuilds the shared LayerPathInfo from the active layer on every read, so the text always
    ''' reflects the current layer.
    ''' </summary>
    Public ReadOnly Property CurrentLayerInfo() As String
        Get
            LPI = New LayerPathInfo
            LPI.GetInfo(CommonFunctions.mActiveLayer)
            _CurrLayerText = "Field: " & LPI.Field & "  Layer: " & LPI.Layer
            Return _CurrLayerText
        End Get
    End Property

    Public Property BoundaryBufferDistance() As Single
        Get
            Return _BoundaryBufferDistance
        End Get
        Set(ByVal value As Single)
            ' The value is rounded to a whole number before storing: 12.4 is read back as 12, and
            ' halves go to the even neighbour, so 12.5 becomes 12 and 13.5 becomes 14.
            _BoundaryBufferDistance = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' A trailing backslash is added when missing so that palette file names can be appended
    ''' directly; Nothing leaves the shared path unchanged.
    ''' </summary>
    Public Property PalettePath() As String
        Get
            Return CommonFunctions.mPalPath
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing Then
                If Not value.EndsWith("\") Then
                    value = value & "\"
                End If
                CommonFunctions.mPalPath = value
            End If
        End Set
    End Property

    Public Property MapBackColor() As System.Drawing.Color
        Get
            Dim ReturnVal As Color
            ' An unset shared colour reads as white without touching the control. A set colour is
            ' also pushed onto the control's BackColor as a side effect of reading.
            If CommonFunctions.mDefBackColor.Equals(Color.Empty) Then
                ReturnVal = Color.White
            Else
                Me.BackColor = CommonFunctions.mDefBackColor
                ReturnVal = CommonFunctions.mDefBackColor
            End If
            Return ReturnVal
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Only the red channel chooses the outcome: any colour with red 0, such as pure blue,
            ' gives a black map, and every other colour gives white. The shared foreground becomes
            ' red either way.
            Select Case value.R
                Case 0
                    CommonFunctions.mDefBackColor = Color.Black
                    CommonFunctions.mDefForeColor = Color.Red
                    MapPicture.BackColor = Color.Black

                Case Else
                    CommonFunctions.mDefBackColor = Color.White
                    CommonFunctions.mDefForeColor = Color.Red
                    MapPicture.BackColor = Color.White

            End Select
        End Set
    End Property

    Public Property LicenseString() As String
        Get
            Return mLicenseString
        End Get
        Set(ByVal value As String)
            mLicenseString = value
        End Set
    End Property

    Public Property LookForNewNullVal() As Boolean
        Get
            Return mLookForNewNullVal
        End Get
        Set(ByVal value As Boolean)
            mLookForNewNullVal = value
        End Set
    End Property


    Public Property TargetImage() As String
        Get
            Return mTargetImage
        End Get
        Set(ByVal value As String)
            mTargetImage = value
        End Set
    End Property

    Public Property ImageExtractionType() As Structures.ImageExtractionType
        Get
            Return _ImageExtractionType
        End Get
        Set(ByVal value As Structures.ImageExtractionType)
            _ImageExtractionType = value
        End Set
    End Property

    Public Property ImageExtractionResolution() As Double
        Get
            Return _ImageExtractionResolution
        End Get
        Set(ByVal value As Double)
            _ImageExtractionResolution = value
        End Set
    End Property

    Public Property ExtractionPolygon() As GK_DrawingObject
        Get
            Return _ImageExtractPolygon
        End Get
        Set(ByVal value As GK_DrawingObject)
            _ImageExtractPolygon = value
        End Set
    End Property

    Public Property SingleBandToExtract() As Structures.BandID
        Get
            Return _SingleBandToExtract
        End Get
        Set(ByVal value As Structures.BandID)
            _SingleBandToExtract = value
        End Set
    End Property

    Public Property AreaMeasure() As UOM.AreaMeasureUnit
        Get
            Return CommonFunctions.mAreaMeasureUnit
        End Get
        Set(ByVal value As UOM.AreaMeasureUnit)
            CommonFunctions.mAreaMeasureUnit = value
        End Set
    End Property

    Public Property LinearMeasure() As UOM.LinearMeasureUnit
        Get
            Return CommonFunctions.mLinearMeasureUnit
        End Get
        Set(ByVal value As UOM.LinearMeasureUnit)
            CommonFunctions.mLinearMeasureUnit = value
        End Set
    End Property

    Public Property GPSIsRunning() As Boolean
        Get
            Return _GPSIsRunning
        End Get
        Set(ByVal value As Boolean)
            _GPSIsRunning = value
        End Set
    End Property

    Public Property HelperLine() As String
        Get
            Return _HelperLine
        End Get
        Set(ByVal value As String)
            _HelperLine = value
        End Set
    End Property

    Public Property ShowToolTips() As Boolean
        Get
            Return mShowToolTips
        End Get
        Set(ByVal value As Boolean)
            mShowToolTips = value
        End Set
    End Property

    Public Property CursorCoord() As Structures.CursorCoordType
        Get
            Return mCursorCoord
        End Get
        Set(ByVal value As Structures.CursorCoordType)
            mCursorCoord = value
        End Set
    End Property

    Public Property SetFindDrawing() As Boolean
        Get
            Return mFindDrawingOn
        End Get
        Set(ByVal value As Boolean)
            mFindDrawingOn = value

        End Set
    End Property

    Public Property MoveSelectedObjectWithMouse() As Boolean
        Get
            Return _MoveSelectedObjectWithMouse
        End Get
        Set(ByVal value As Boolean)
            ' Turning this on has no effect while nothing is selected. When there is a selection,
            ' the current selected objects become the set that follows the mouse.
            If value = True Then
                If SelectedDrawingObjects.Count > 0 Then
                    _MoveSelectedObjectWithMouse = True
                    ObjectsToMoveWithMouse = SelectedDrawingObjects
                End If
            Else
                _MoveSelectedObjectWithMouse = False
                ObjectsToMoveWithMouse = Nothing
            End If
        End Set
    End Property


    ''' <summary>
    ''' The scale and resolution properties below are read-only views of the current drawing
    ''' parameters.
    ''' </summary>
    Public ReadOnly Property ScaleWidth() As Double
        Get
            Return DrawParam.grScaleWidth
        End Get
    End Property

    Public ReadOnly Property ScaleHeight() As Double
        Get
            Return DrawParam.grScaleHeight
        End Get
    End Property


    Public ReadOnly Property ScaleLeft() As Double
        Get
            Return DrawParam.grScaleLeft
        End Get
    End Property

    Public ReadOnly Property ScaleTop() As Double
        Get
            Return DrawParam.grScaleTop
        End Get
    End Property

    Public ReadOnly Property ScaledXResolution() As Double
        Get
            Return DrawParam.MetersPerGraphicsPixX
        End Get
    End Property

    Public ReadOnly Property ScaledYResolution() As Double
        Get
            Return DrawParam.MetersPerGraphicsPixY
        End Get
    End Property

    Public ReadOnly Property IsMapScaled() As Boolean
        Get
            Return mIsMapScaled
        End Get
    End Property

    Public ReadOnly Property GraphicsHeight() As Integer
        Get
            Return MapPicture.Height
        End Get
    End Property

    Public ReadOnly Property GraphicsWidth() As Integer
        Get
            Return MapPicture.Width
        End Get
    End Property

    Public Property UTMZone() As Integer
        Get
            Return CommonFunctions.mUTMZone
        End Get
        Set(ByVal value As Integer)
            CommonFunctions.mUTMZone = value
        End Set
    End Property

    ''' <summary>
    ''' Each mouse-mode setter, when set true, sets the other modes false through their own setters.
    ''' False branches never turn another mode on, so these calls can't loop.
    ''' </summary>
    Public Property ZoomRectangle() As Boolean
        Get
            Return ZoomToRectangle
        End Get
        Set(ByVal value As Boolean)
            ZoomToRectangle = value
            If value Then
                Measure = False
                Profile = False
                ZoomInOnClick = False
                ZoomOutOnClick = False
                PanOnClick = False
                SetFindDrawing = False

                _HelperLine = "Zoom Rectangle Set, Left Click and Hold, Drag Cursor to form a box, then release."
                RaiseEvent HelperLineChanged()
                MapPicture.Cursor = Cursors.Cross
            Else
                _HelperLine = ""
                RaiseEvent HelperLineChanged()
                ' Clearing the zoom rectangle re-enables find-drawing. Any mode that clears
                ' ZoomRectangle must therefore set SetFindDrawing to False after that call, as
                ' every setter here does.
                SetFindDrawing = True
                MapPicture.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End Set
    End Property

    Public Property ImageExtractSource() As String
        Get
            Return IESource
        End Get
        Set(ByVal value As String)
            IESource = value
        End Set
    End Property

    ''' <summary>
    ''' Enables rectangle-based image extraction. This setter sets no cursor of its own; the
    ''' ZoomRectangle = False call inside it leaves the cursor at Default.
    ''' </summary>
    Public Property ImageExtractRectangle() As Boolean
        Get
            Return IERect
        End Get
        Set(ByVal value As Boolean)
            IERect = value
            If value Then
                Measure = False
                Profile = False
                ZoomInOnClick = False
                ZoomOutOnClick = False
                ' This call also resets the cursor and the helper line, which is why the helper
                ' text is assigned after it.
                ZoomRectangle = False
                PanOnClick = False
                SetFindDrawing = False
                _HelperLine = "Image Extract By Rectangle Set, Left Click and Hold, Drag Cursor to form a box, then release."
                RaiseEvent HelperLineChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turning rectangle selection on clears the other modes and shows a crosshair; turning it off
    ''' only restores the default cursor.
    ''' </summary>
    Public Property SelectByRectangle() As Boolean
        Get
            Return mSelectRect
        End Get
        Set(ByVal value As Boolean)
            mSelectRect = value
            If value Then
                Measure = False
                Profile = False
                ZoomInOnClick = False
                ZoomOutOnClick = False
                ZoomRectangle = False
                PanOnClick = False
                SetFindDrawing = False
                _HelperLine = "Select By Rectangle Set, Left Click and Hold, Drag Cursor to form a box, then release."
                RaiseEvent HelperLineChanged()
                MapPicture.Cursor = Cursors.Cross

            Else
                MapPicture.Cursor = Cursors.Default
            End If
        End Set
    End Property

    Public Property SelectByPolygon() As Boolean
        Get
            Return mSelectPoly
        End Get
        Set(ByVal value As Boolean)
            mSelectPoly = value
            If value Then
                Measure = False
                Profile = False
                ZoomInOnClick = False
                ZoomOutOnClick = False
                ZoomRectangle = False
                PanOnClick = False
                SetFindDrawing = False
                _HelperLine = "Select By Polygon Set, Left Click Points to form a polygon, Right Click to finish"
                RaiseEvent HelperLineChanged()
                MapPicture.Cursor = Cursors.Cross
            Else
                MapPicture.Cursor = Cursors.Default
            End If
        End Set
    End Property

    ''' <summary>
    ''' The hand cursor is set last, because the ZoomRectangle = False call above resets the cursor
    ''' to Default.
    ''' </summary>
    Public Property PanOnClick() As Boolean
        Get
            Return POC
        End Get
        Set(ByVal value As Boolean)
            POC = value
            If value Then
                Measure = False
                Profile = False
                ZoomOutOnClick = False
                ZoomInOnClick = False
                ZoomRectangle = False
                SetFindDrawing = False
                _HelperLine = "Slide Map Set, Left Click and Hold, Drag Cursor in the direction you want to slide the map, then Release."
                RaiseEvent HelperLineChanged()
                MapPicture.Cursor = Cursors.Hand
            Else
                MapPicture.Cursor = Cursors.Default
            End If
        End Set
    End Property

    Public Property ZoomInOnClick() As Boolean
        Get
            Return ZIOC
        End Get
        Set(ByVal value As Boolean)
            ZIOC = value
            If value Then
                Measure = False
                Profile = False
                ZoomOutOnClick = False
                PanOnClick = False
                ZoomRectangle = False
                SetFindDrawing = False
                _HelperLine = "Zoom In Set, Left Click on the the map where you want the new center"
                RaiseEvent HelperLineChanged()
                MapPicture.Cursor = Cursors.Cross
            Else
                MapPicture.Cursor = Cursors.Default
            End If
        End Set
    End Property


    Public Property ZoomOutOnClick() As Boolean
        Get
            Return ZOOC
        End Get
        Set(ByVal value As Boolean)
            ZOOC = value
            If value Then
                Measure = False
                Profile = False
                ZoomInOnClick = False
                PanOnClick = False
                ZoomRectangle = False
                SetFindDrawing = False
                _HelperLine = "Zoom Out Set, Left Click on the the map where you want the new center"
                RaiseEvent HelperLineChanged()
                MapPicture.Cursor = Cursors.Cross
            Else
                MapPicture.Cursor = Cursors.Default
            End If
        End Set
    End Property

    Public Property MarkPaused() As Boolean
        Get
            Return mMarkPaused
        End Get
        Set(ByVal value As Boolean)
            mMarkPaused = value
        End Set
    End Property

    ''' <summary>
    ''' Turning measuring on switches off the zoom, pan, find and profile modes and shows the
    ''' measuring instructions.
    ''' </summary>
    Public Property Measure() As Boolean
        Get
            Return mMeasure
        End Get
        Set(ByVal value As Boolean)
            mMeasure = value
            If value Then
                ZoomOutOnClick = False
                ZoomInOnClick = False
                PanOnClick = False
                ZoomRectangle = False
                SetFindDrawing = False
                Profile = False
                _HelperLine = "Measure Tool Selected, Left Click Points and Move the mouse and View the Measurements. Right Click to Quit."
                RaiseEvent HelperLineChanged()
                MapPicture.Cursor = Cursors.Cross
            Else
                ' Measuring state is cleared only if a measure line exists. Invalidate then
                ' repaints the picture so the temporary line disappears.
                If MeasureLine IsNot Nothing Then
                    MapPicture.Cursor = Cursors.Default
                    MeasureFirstPoint = False
                    MeasureLine = Nothing
                    CurrTempObj = Nothing
                    MapPicture.Invalidate()
                End If
            End If
        End Set
    End Property

#End Region

#Region "Swath"

    Public Property SwathPolyValue() As Double
        Get
            Return mSwathPolyValue
        End Get
        Set(ByVal value As Double)
            mSwathPolyValue = value
        End Set
    End Property

    Public Property SwathLogPaused() As Boolean
        Get
            Return mSwathLogPaused
        End Get
        Set(ByVal value As Boolean)
            mSwathLogPaused = value
        End Set
    End Property

    Public Property DrawSwathPoly() As Boolean
        Get
            Return mDrawSwathPoly
        End Get
        Set(ByVal value As Boolean)
            mDrawSwathPoly = value
        End Set
    End Property

#End Region

#Region "MultiPoint"
    ''' <summary>
    ''' Turning multipoint drawing on targets the active drawing layer, styles it for fixed-size
    ''' black points, and takes values from the topmost visible data raster. Turning it off saves
    ''' the active layer as a shapefile.
    ''' </summary>
    Public Property DrawMultiPoint() As Boolean
        Get
            Return mDrawMultiPoint
        End Get
        Set(ByVal value As Boolean)
            mDrawMultiPoint = value
            If value Then
                MultiPointDrawingDestLayer = CommonFunctions.mActiveLayer
                MultiPointValueSourceLayer = RasterCollection.TopMostVisibleDataRaster
                Dim targetDrawingLayer As GK_DrawingLayer = DrawingCollection(MultiPointDrawingDestLayer)
                If targetDrawingLayer IsNot Nothing Then
                    targetDrawingLayer.DefaultLineColor = Color.Black
                    targetDrawingLayer.DefaultFillColor = Color.Black
                    targetDrawingLayer.FillPolys = True
                    targetDrawingLayer.DrawWithWorldSize = False
                    targetDrawingLayer.PointFixedSize = 5

                    ' The multipoint columns are added only when the layer's table has no rows,
                    ' and only the ones not already present, so repeated toggling keeps an
                    ' existing schema.
                    If targetDrawingLayer.LayerDataTable.Rows.Count = 0 Then
                        If targetDrawingLayer.LayerDataTable.Columns.Contains("Latitude") = False Then targetDrawingLayer.LayerDataTable.Columns.Add("Latitude", Type.GetType("System.Double"))
                        If targetDrawingLayer.LayerDataTable.Columns.Contains("Longitude") = False Then targetDrawingLayer.LayerDataTable.Columns.Add("Longitude", Type.GetType("System.Double"))
                        If targetDrawingLayer.LayerDataTable.Columns.Contains("MPVal") = False Then targetDrawingLayer.LayerDataTable.Columns.Add("MPVal", Type.GetType("System.Single"))
                        If targetDrawingLayer.LayerDataTable.Columns.Contains("MPColor") = False Then targetDrawingLayer.LayerDataTable.Columns.Add("MPColor", Type.GetType("System.Int32"))
                        If targetDrawingLayer.LayerDataTable.Columns.Contains("MPColorText") = False Then targetDrawingLayer.LayerDataTable.Columns.Add("MPColorText", Type.GetType("System.String"))
                    End If
                Else
                    ' When the target layer is missing, the flag is reset so the property reads
                    ' false and no drawing mode is left half-enabled.
                    MessageBox.Show("Somehow, you chose to draw MultiPoint Points on a Layer that isn't loaded, or cannot be found , Please choose another layer.")
                    mDrawMultiPoint = False
                    Exit Property
                End If

            Else
                ' The destination is re-read from the current active layer, so the layer that gets
                ' saved is whichever one is active when drawing is turned off.
                MultiPointDrawingDestLayer = CommonFunctions.mActiveLayer
                MultiPointValueSourceLayer = RasterCollection.TopMostVisibleDataRaster
                Dim DrawingToSave As GK_DrawingLayer = DrawingCollection(MultiPointDrawingDestLayer)
                If DrawingToSave IsNot Nothing Then
                    ' The layer name is passed as both the layer key and the output path, so the
                    ' shapefile is written where the layer was loaded from.
                    SaveLayerAsSHP(MultiPointDrawingDestLayer, MultiPointDrawingDestLayer, False, True)
                End If
            End If
        End Set
    End Property
#End Region


#End Region

End Class
