Option Compare Text

Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Imports System.Runtime.Serialization.Formatters.Binary
Imports BitMiracle

Imports DevComponents.DotNetBar

Partial Public Class MapDisplayControl
    Inherits UserControl

    

#Region "Private Global Variables"

    ' ********************************************************************************
    ' WorldFile Representation
    ' A:  ' x-scale; dimension of a pixel in map units in the x direction
    ' D:  ' y-skew; used for aligning the datasets rows with east-west; generally -- zero for most datasets 
    ' B:  ' x-skew; same as D but for the y direction; (commonly -- zero)
    ' E:  ' y-scale; dimension of a pixel in map units in the y direction
    ' C:  ' x-location of the center of the upper left pixel in map units X
    ' F:  ' y-location of the center of the upper left pixel in map units Y
    ' ********************************************************************************


#End Region

    Private Sub SaveGridRasterAsSurferGrid(ByVal Raster As GK_RasterLayer, ByVal RasterVals(,) As Single, Optional OutFileName As String = "NotSet")
        '' ********************************************************************************
        ''' <summary>
        ''' Saves the Raster Data to a Surfer Grid
        ''' </summary>
        ''' <param name="Raster">The Raster that is going to be saved as Surfer Grid</param>
        ''' <param name="RasterVals">Two array containing the values that will be saved to the grid file</param>
        ''' <param name="OutFileName">(optional) Name of the Output File</param>
        ''' <remarks></remarks>
        ''' <history>
        ''' April 12, 2010 Updated to use Surfer 7 Grid 
        ''' </history>
        ''' ********************************************************************************

        Dim m_SurferLib As New Global.RalbeFen.SurferOperations.SurferLib
        Dim m_WorldFileSub As New WorldFileSubs

        Dim RasLayer As GK_RasterLayer = Raster

        If RasLayer IsNot Nothing Then

            Call m_SurferLib.SaveSurfer6Grid(RasLayer, RasterVals, OutFileName)
            Call m_WorldFileSub.CreateWorldFile(Path.ChangeExtension(OutFileName, ".gdw"), RasLayer.UpperLeftY, RasLayer.UpperLeftX, RasLayer.XResolution, RasLayer.YResolution, RasLayer.MinValue, RasLayer.MaxValue, RasLayer.Units, RasLayer.DecimalPrecision)
            Call SaveColorPalette(Path.ChangeExtension(OutFileName, ".COL_TAB"), OutFileName)
            RasLayer.IsDirty = False

        End If
        ' Refresh / update layers
        RaiseEvent LayerAdded(OutFileName)

    End Sub


    Private Sub SaveGridRasterAsSurferGrid(ByVal LayerName As String, ByVal RasterVals(,) As Single, Optional OutFileName As String = "NotSet")
        '' ********************************************************************************
        ''' <summary>
        ''' Saves the Raster Data to a Surfer Grid
        ''' </summary>
        ''' <param name="LayerName">Name of the Raster that is going to be saved as Surfer Grid</param>
        ''' <param name="RasterVals">Two array containing the values that will be saved to the grid file</param>
        ''' <param name="OutFileName">(optional) Name of the Output File</param>
        ''' <remarks></remarks>
        ''' <history>
        ''' April 12, 2010 Updated to use Surfer 7 Grid 
        ''' </history>
        ''' ********************************************************************************

        Dim m_SurferLib As New Global.RalbeFen.SurferOperations.SurferLib
        Dim m_WorldFileSub As New WorldFileSubs

        Dim RasLayer As GK_RasterLayer

        Dim FileName As String

        ' Set up the save dialog to save as grid file if no file path is provided 
        If OutFileName = "NotSet" Then
            ' Set up save dialog
            With SaveFileDlg
                .Filter = "Grid Files (*.grd)|*.grd"
                .FilterIndex = 0
                .Title = "Create a Grid File"
                .OverwritePrompt = True
                .InitialDirectory = System.IO.Path.GetDirectoryName(LayerName)
                .FileName = System.IO.Path.GetFileNameWithoutExtension(LayerName)
            End With

            Dim RetVal As DialogResult
            ' Determine whether the user selected a file name from the saveFileDialog.
            RetVal = SaveFileDlg.ShowDialog()
            FileName = SaveFileDlg.FileName
            If RetVal = DialogResult.OK Then
                If LayerName = "MaskRaster" Then
                    RasLayer = Me._MaskRaster
                Else
                    RasLayer = Me.RasterCollection(LayerName)
                End If

                If RasLayer IsNot Nothing Then
                    ' Set the correct Layer Name
                    Me.RasterCollection.Rename(LayerName, FileName)
                    CommonFunctions.mActiveLayer = FileName

                    Call m_SurferLib.SaveSurfer6Grid(RasLayer, RasterVals, FileName)
                    Call m_WorldFileSub.CreateWorldFile(Path.ChangeExtension(FileName, ".gdw"), RasLayer.UpperLeftY, RasLayer.UpperLeftX, RasLayer.XResolution, RasLayer.YResolution, RasLayer.MinValue, RasLayer.MaxValue, RasLayer.Units, RasLayer.DecimalPrecision)
                    Call SaveColorPalette(Path.ChangeExtension(FileName, ".COL_TAB"), FileName)
                    RasLayer.IsDirty = False

                End If
            End If
        Else
            ' The UI was not in charge. So provide activity for the UI
            FileName = OutFileName
            RasLayer = Me.RasterCollection(LayerName)

            If RasLayer IsNot Nothing Then
                ' Set the correct Layer Name
                Me.RasterCollection.Rename(LayerName, FileName)
                RasLayer.LayerName = FileName
                CommonFunctions.mActiveLayer = FileName
                RaiseEvent ActiveLayerChanged(FileName)
                Call m_SurferLib.SaveSurfer6Grid(RasLayer, RasterVals, FileName)
                Call m_WorldFileSub.CreateWorldFile(Path.ChangeExtension(FileName, ".gdw"), RasLayer.UpperLeftY, RasLayer.UpperLeftX, RasLayer.XResolution, RasLayer.YResolution, RasLayer.MinValue, RasLayer.MaxValue, RasLayer.Units, RasLayer.DecimalPrecision)
                Call SaveColorPalette(Path.ChangeExtension(FileName, ".COL_TAB"), FileName)
                RasLayer.IsDirty = False

            End If

        End If
        ' Refresh / update layers
        RaiseEvent LayerAdded(FileName)

    End Sub


    Private Function GetEncoderInfo(ByVal mimetype As String) As ImageCodecInfo
        ' ********************************************************************************************************************
        '''''' <summary>
        '''''' Retrieves the appropriate image encoder so you can save in your format of choice i.e. JPEG
        '''''' </summary>
        '''''' <param name="mimetype">The mimetype variable tells you what format you want you Image to be saved as</param>
        '''''' <returns>An ImageCodecInfo object containing information regarding the object and what file extension is</returns>
        '''''' <remarks></remarks>
        '''''' <history>
        '''''' Mar 1, 2008     Modified to accept string arguments for CodecName, Extension, and Description
        '''''' </history>
        ' ********************************************************************************************************************
        Dim j As Integer
        Dim encoders As ImageCodecInfo()
        encoders = ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If encoders(j).MimeType = mimetype Then
                Return encoders(j)
            End If
        Next j
        Return Nothing
    End Function 'GetEncoderInfo

    Public Function SaveRasterLayerGeneric(ByVal Ras As GK_RasterLayer) As Integer
        '********************************************************************************************************************
        '''' <summary>
        '''' [WIP] Saves a raster layer to the default file type '.GKT_RAS'. Saves all other file by calling the appropriate file saver API
        '''' </summary>
        '''' <returns></returns>
        '''' <remarks></remarks>
        '''' <history>June 17, 2010 Started</history>
        '********************************************************************************************************************
        Select Case Ras.RasterSource
            Case LayerSource.BMPFile
                SaveSurfaceAsBMP(Ras.LayerName, Ras.LayerName)
            Case LayerSource.JPGFile
                SaveImageAsJPG(Ras.LayerName, Ras.LayerName, Nothing, Nothing)
            Case LayerSource.MB_BMPFile
                SaveImageAsBMP(Ras.LayerName, Ras.LayerName, Nothing, Nothing)
            Case LayerSource.MB_TIFFile
                SaveImageAsTIFW(Ras.LayerName, Ras.LayerName, Nothing, Nothing)
            Case LayerSource.Surfer6Grid
                SaveSurfaceAsSurferGrid(Ras.LayerName, Ras.LayerName)
            Case LayerSource.Surfer7Grid
                SaveSurfaceAsSurferGrid(Ras.LayerName, Ras.LayerName)
            Case LayerSource.TIFFile
                SaveSurfaceAsGeoTiff(Ras.LayerName, 8, True, 32600 + CommonFunctions.mUTMZone, Ras.LayerName)
            Case LayerSource.ECWFile
            Case LayerSource.ERSFile
            Case LayerSource.ESRIFLT
            Case LayerSource.ESRIBIL
            Case LayerSource.MIDTECH_RCDFile
            Case LayerSource.MAPINFOMidMif
            Case LayerSource.MAPINFOTab
            Case LayerSource.DBFFile
            Case LayerSource.GKT_DRW
            Case LayerSource.GKT_GRD
                SaveRasterToGKT_RAS(Ras.LayerName, Ras.LayerName, False)
            Case LayerSource.GKT_MBR
                SaveRasterToGKT_RAS(Ras.LayerName, Ras.LayerName, False)
        End Select

        Return 0
    End Function

    Public Function SaveDrawingLayerGeneric(ByVal Drw As GK_DrawingLayer) As Integer
        '********************************************************************************************************************
        '''' <summary>
        '''' [WIP] Saves a drawing layer to the default file type '.GKT_DRW'. Saves all other file by calling the appropriate file saver API
        '''' </summary>
        '''' <returns></returns>
        '''' <remarks></remarks>
        '''' <history>June 17, 2010 Started</history>
        '********************************************************************************************************************

        Select Case Drw.LayerSource
            Case LayerSource.TXTFile, LayerSource.CSVFile
                SaveLayerToCSV(Drw.LayerName, Drw.LayerName)
            Case LayerSource.SHPFile
                SaveLayerAsSHP(Drw.LayerName, Drw.LayerName, False, False)
            Case LayerSource.MAPINFOMidMif
                System.Windows.Forms.MessageBox.Show("Saving MIF Files Not Supported Yet. Save as SHP or GKT_DRW Files")
            Case LayerSource.MAPINFOTab
                System.Windows.Forms.MessageBox.Show("Saving TAB Files Not Supported Yet. Save as SHP or GKT_DRW Files")
            Case LayerSource.ExcelFile

            Case LayerSource.DBFFile
                SaveLayerToDBF(Drw.LayerName, Drw.LayerName)
            Case Else

        End Select

        Return 0
    End Function

#Region "Color Palette Function"


    Public Function GetPalette(ByVal LayerName As String) As ColorPalette
        '' ********************************************************************************************************************
        ''' <summary>
        ''' [Easy] Gets the palette of being used by the rasterLayer.
        ''' </summary>
        ''' <param name="LayerName">String name of the rasterLayer to get the palette from</param>
        ''' <returns>Colored Palette in use by the Bitmap</returns>
        ''' <remarks>This function can be useful for obtaining palettes of imported Image Files (That can be saved for later on). Also you can adjust this palette and use it to reload into the command.</remarks>
        ''' <history>Nov 11, 2008       Added error handling to the function</history>
        '' ********************************************************************************************************************
        Dim RasLayer As GK_RasterLayer

        RasLayer = Me.RasterCollection(LayerName)
        If Not RasLayer Is Nothing Then
            Return RasLayer.Palette
        Else
            MessageBox.Show("Failed to get a copy of the palette from " & LayerName)
        End If

        Return Nothing
    End Function

    Public Sub UI_SetColorPalette(ByVal TargetRaster As String)
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Shows the palette selection dialog for the target raster
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>August 20, 2010      Completed</history>
        '' ********************************************************************************************************************
        Dim SetPaletteDlg As New DialogSelPalette
        SetPaletteDlg.InitMapLink(Me, TargetRaster)
        SetPaletteDlg.Show()
    End Sub
      

#End Region


    Public Function GetCopyOfRaster(ByVal LayerName As String) As GK_RasterLayer
        '********************************************************************************************************************
        '''' <summary>
        '''' Given the layer name gets a cloned copy of the rasterLayer
        '''' </summary>
        '''' <param name="LayerName">Name of the layer to operate on</param>
        '''' <returns>RasterLayer object (clone) matching LayerName</returns>
        '''' <remarks>The returned layer can be saved using CommonFunctions.SaveLayerAs(NewFileName, LayerObject)</remarks>
        '''' <history>
        '''' Dec 14, 2010      Completed
        '''' </history>
        '********************************************************************************************************************
        Dim CopyRaster As New GK_RasterLayer
        Dim RasLayer As GK_RasterLayer

        RasLayer = Me.RasterCollection(LayerName)
        If RasLayer IsNot Nothing Then
            Return DirectCast(RasLayer.Clone, GK_RasterLayer)
        Else
            MessageBox.Show("Failed to Copy to the Raster-" & LayerName)
        End If

        Return Nothing

    End Function

    Public Function GetRasterValue(ByVal RasterName As String, ByVal Northing As Double, ByVal Easting As Double, ByRef Units As String) As Double
        '********************************************************************************************************************
        '''' <summary>
        '''' Given the X,Y, Layer Name returns the raster value from the given layer. 
        '''' </summary>
        '''' <param name="RasterName">Name of the layer matching a raster object</param>
        '''' <param name="Northing">Northing(Y) point of interest</param>
        '''' <param name="Easting">Easting(X) point of interest</param>
        '''' <param name="Units">[Optional] Gets the units of the layer </param>
        '''' <returns>RasterValue at the given location</returns>
        '''' <remarks></remarks>
        '''' <history>Aug 5, 2011     Completed the function</history>
        '********************************************************************************************************************
        Dim TempVal As Double
        Dim DP_OUT As String = ""
        Dim PF As PixelFormat
        Dim TempObj(0) As Single
        Dim AnyRasterLayer As GK_RasterLayer
        AnyRasterLayer = Me.RasterCollection.Item(RasterName)
        If AnyRasterLayer IsNot Nothing Then
            ' Get the current value of pixel 
            If AnyRasterLayer.CanGetValue Then
                TempVal = AnyRasterLayer.GetRasterValue(Easting, Northing, DP_OUT, Units, PF, TempObj)
                Units = AnyRasterLayer.Units
                Return TempVal
            Else
                Return SingleNullVal ' Return Nodata value
            End If
        Else
            Return SingleNullVal ' Return Nodata value
        End If
    End Function


    Public Function GetAccessToRaster(ByVal LayerName As String) As GK_RasterLayer
        '********************************************************************************************************************
        '''' <summary>
        '''' Very Powerful Function to gain access to the Raster Object from the rasterCollection
        '''' </summary>
        '''' <param name="LayerName">LayerName/TagName string we are trying to access</param>
        '''' <returns>RasterLayer object associated with the layerName</returns>
        '''' <remarks></remarks>
        '''' <history>
        '''' March 14, 2010
        '''' </history>
        '********************************************************************************************************************
        ' Cycle through the layer names to find the name of the layer we want to ID
        Dim AnyRasterLayer As GK_RasterLayer
        AnyRasterLayer = Me.RasterCollection.Item(LayerName)
        If AnyRasterLayer IsNot Nothing Then
            Return AnyRasterLayer
        End If
        Return Nothing
    End Function

    Public Function GetAccessToRasterByTag(ByVal TagName As String) As GK_RasterLayer
        '********************************************************************************************************************
        '''' <summary>
        '''' Very Powerful Function to gain access to the Raster Object from the rasterCollection by the tag name
        '''' </summary>
        '''' <param name="TagName">The layer tag we are trying to change</param>
        '''' <returns>Returns rasterLayer maching the ItemTag</returns>
        '''' <remarks>This should only be used by a function that knows the tagName</remarks>
        '''' <history>March 18, 2010     Function completed</history>
        '********************************************************************************************************************
        Dim AnyRasterLayer As GK_RasterLayer
        AnyRasterLayer = Me.RasterCollection.ItemTag(TagName)
        If AnyRasterLayer IsNot Nothing Then
            Return AnyRasterLayer
        End If
        Return Nothing
    End Function

    Public Function GetAccessToDrawing(ByVal LayerName As String) As GK_DrawingLayer
        '********************************************************************************************************************
        '''' <summary>
        '''' Very Powerful Function to gain access to the Drawing Objects in the drawingCollection
        '''' </summary>
        '''' <param name="LayerName">Name of the Layer we are trying to access</param>
        '''' <returns>drawingLayer Object</returns>
        '''' <remarks></remarks>
        '''' <history>March 14, 2010</history>
        '********************************************************************************************************************

        ' Cycle through the layer names to find the name of the layer we want to ID
        Dim AnyDrawingLayer As GK_DrawingLayer
        AnyDrawingLayer = Me.DrawingCollection(LayerName)
        If AnyDrawingLayer IsNot Nothing Then
            Return AnyDrawingLayer
        End If
        Return Nothing

    End Function

#Region "Load/Save Color Palette Functions"

    Public Sub LoadColorPaletteFromResource(ByVal PaletteFile As String, ByVal LayerName As String)
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Loads the palette file into the rasterLayer name
        ''' </summary>
        ''' <param name="PaletteFile">String name of the file containing the palette information</param>
        ''' <param name="LayerName">String name of the Layer we want to modify the palette</param>
        ''' <remarks>If you wish to use your own file a complete filename must be provided otherwise a palette from the RESX file will be loaded.</remarks>
        ''' <history>Jan 12, 2011         Started. Had to Rewrite the function to get something functional</history>
        '' ********************************************************************************************************************

        Dim RasLayer As GK_RasterLayer

        RasLayer = Me.RasterCollection(LayerName)
        If RasLayer IsNot Nothing Then
            RasLayer.LoadColorPalFromFile(PaletteFile & ".COL_TAB")
            RasLayer.DrawRaster(Me.DrawParam)

            ' Redraw the Image
            MapPicture.Image = Me.OSB


            If Path.GetExtension(LayerName).ToUpper = ".GRD" Then
                ' Check if a COL_TAB exists
                Dim TestFile As New FileInfo(Path.ChangeExtension(LayerName, ".COL_TAB"))
                If TestFile.Exists = True Then
                    TestFile.Delete()
                End If
                TestFile = Nothing

                ' Save the updated Color Palette
                TestFile = New FileInfo(PaletteFile & ".COL_TAB")

                If TestFile.Exists Then
                    TestFile.CopyTo(Path.ChangeExtension(LayerName, ".COL_TAB"))

                End If

                TestFile = Nothing

            End If
        End If
    End Sub

    Public Sub LoadColorPalette(ByVal PaletteFile As String, ByVal LayerName As String)
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Loads the palette file into the rasterLayer name
        ''' </summary>
        ''' <param name="PaletteFile">String filename of the custom Color palette file</param>
        ''' <param name="LayerName">String name of the Layer we want to modify the palette</param>
        ''' <remarks></remarks>
        ''' <history>
        ''' Feb 21, 2011   Did some cleanup. 
        ''' </history>
        '' ********************************************************************************************************************
        Dim RasLayer As GK_RasterLayer

        ' Check for File firstly 
        ' LoadColorPalette
        If PaletteFile.Contains("\\") Then
            PaletteFile.Replace("\\", "\")
            Dim pindex As Integer = PaletteFile.IndexOf("\\")
            PaletteFile.Remove(pindex)
        End If

        If New FileInfo(PaletteFile).Exists = False Then
            Dim FullPath As String = CommonFunctions.mPalPath & PaletteFile
            If New FileInfo(FullPath).Exists Then
                ' Found it 
                PaletteFile = FullPath
            Else
                Dim FullPath2 As String = CommonFunctions.mPalPath & Path.GetFileName(PaletteFile)
                If New FileInfo(FullPath2).Exists Then
                    PaletteFile = FullPath2
                Else
                    ' Not successful 
                    MessageBox.Show("Unable to find Palette '" & PaletteFile, "PaletteChange Failed!")
                    Exit Sub
                End If
            End If

        End If

        RasLayer = Me.RasterCollection(LayerName)
        If RasLayer IsNot Nothing Then
            RasLayer.LoadColorPalFromFile(PaletteFile)
            RasLayer.DrawRaster(Me.DrawParam)

            ' Redraw the Image
            MapPicture.Image = Me.OSB

            If Path.GetExtension(LayerName).ToUpper = ".GRD" Then
                ' Check if a COL_TAB exists
                Dim TestFile As New FileInfo(Path.ChangeExtension(LayerName, ".COL_TAB"))
                If TestFile.Exists = True Then
                    TestFile.Delete()
                End If
                TestFile = Nothing

                ' Save the updated Color Palette
                TestFile = New FileInfo(PaletteFile)

                If TestFile.Exists Then
                    TestFile.CopyTo(Path.ChangeExtension(LayerName, ".COL_TAB"))

                End If

                TestFile = Nothing

            End If
        End If
    End Sub

    Public Sub SaveColorPalette(ByVal InPalette As String, ByVal LayerName As String)
        '' ********************************************************************************************************************
        ''' <summary>
        ''' 'Saves the color palette of the rasterLayer to the inPalette string
        ''' </summary>
        ''' <param name="InPalette">String containing the pallete data</param>
        ''' <param name="LayerName">Name of layer that will provide the palette</param>
        ''' <remarks></remarks>
        ''' <history>September 29, 2010   Started</history>
        '' ********************************************************************************************************************
        Dim RasLayer As GK_RasterLayer

        RasLayer = Me.RasterCollection(LayerName)
        If RasLayer IsNot Nothing Then
            RasLayer.SaveColorPalToFile(InPalette)
        End If
    End Sub


#End Region

    Public Sub UI_SetRasterColorByValues(ByVal LayerName As String)
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Provides the User Interface for Thematic Change
        ''' </summary>
        ''' <param name="LayerName"></param>
        ''' <remarks></remarks>
        ''' <history>
        ''' Nov 20, 2012      Added support to display data according to classes
        ''' Nov 20, 2012      Completed the function
        ''' </history>
        '' ********************************************************************************************************************
        Dim RasLayer As GK_RasterLayer

        Dim RangeDlg As New DialogThematicRasterNew

        ' Begin running stuff
        RasLayer = Me.RasterCollection(LayerName)

        ' Set the Prevent Function
        Me._PreventFocusChangeAndMouseScollZoom = True

        If Not RasLayer Is Nothing Then
            ' Set Raster 
            Call RangeDlg.SetSourceRaster(RasLayer, Me)
            Call RangeDlg.ShowDialog()
        End If

        ' Release the prevent 
        Me._PreventFocusChangeAndMouseScollZoom = False

    End Sub

    Public Sub UI_SetDrawingColorByValues(ByVal LayerName As String)


        Dim DrawLayer As GK_DrawingLayer

        ' Begin running stuff
        DrawLayer = Me.DrawingCollection(LayerName)

        ' Set the Prevent Function
        Me._PreventFocusChangeAndMouseScollZoom = True

        If Not DrawLayer Is Nothing Then
            ' Set Drawing 
            Dim ThematicDlg As New DialogThematicDrawing
            ThematicDlg.TopMost = True
            ThematicDlg.SetInputLayer(DrawLayer, Me)
            ThematicDlg.ShowDialog()
        End If

        ' Release the prevent 
        Me._PreventFocusChangeAndMouseScollZoom = False
    End Sub

    Public Function GetThematicRangesFromRaster(ByVal SourceRas As GK_RasterLayer) As ThematicRanges
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Given the SourceRaster Layer it will return the structure helps to provide histogram data for theamtic layers
        ''' </summary>
        ''' <param name="SourceRas"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' December 13, 2012     Completed
        ''' </history>
        '' ********************************************************************************************************************

        Dim RasterPal As ColorPalette = SourceRas.emBitmap.Palette
        Dim LimitCount As Integer = (RasterPal.Entries.Length - 2)
        Dim SingleUnitArea As Double = SourceRas.XResolution * SourceRas.YResolution
        Dim histo As New ThematicRanges
        histo.Ranges = New List(Of ThemeRange)

        Dim HistogramData1 As HistogramData

        ' Compute the histogram 
        If SourceRas.HistogramData.Classes Is Nothing Then
            ' NOT CLASSIFIED DATA 
            SourceRas.IsDirty = True
            HistogramData1 = SourceRas.HistogramData
            SourceRas.HistogramData = HistogramData1
            SourceRas.IsDirty = False
        Else
            HistogramData1 = SourceRas.HistogramData
        End If

        For n As Integer = 0 To LimitCount

            histo.AddData(RasterPal.Entries(n), SourceRas.ImageValues(n), SingleUnitArea, HistogramData1.Classes(n))

        Next

        Return histo
    End Function

    Public Function GetThematicRangesFromDrawing(ByVal SourceDraw As GK_DrawingLayer) As ThematicRanges
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Provides a step towards re-classification of the Drawing/Vector Layer
        ''' </summary>
        ''' <param name="SourceDraw"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>December 13, 2012   Completed the function</history>
        '' ********************************************************************************************************************
        Dim SingleUnitArea As Double = 1

        Dim histo As New ThematicRanges
        histo.Ranges = New List(Of ThemeRange)

        For Each m_DrawingObject As GK_DrawingObject In SourceDraw
            histo.AddData(m_DrawingObject.FillColor, m_DrawingObject.Value, SingleUnitArea, 1)
        Next

        Return histo
    End Function

    Public Function ReadThematicRangeFromFile(ByVal FileName As String) As ThematicRanges
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Reads the thematic ranges from a file
        ''' </summary>
        ''' <param name="FileName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' December 13, 2012     Completed the function
        ''' </history>
        '' ********************************************************************************************************************
        Dim fs As New FileStream(FileName, FileMode.Open)
        Dim rf As New BinaryFormatter()
        rf.Binder = New SavedFileBinder(GetType(ThematicRanges), GetType(List(Of ThemeRange)), GetType(ThemeRange), GetType(Stats))
        Dim HistData As ThematicRanges

        fs.Position = 0
        Try
            HistData = DirectCast(rf.Deserialize(fs), ThematicRanges)
        Finally
            fs.Close()
        End Try
        Return HistData
    End Function

    Public Function CountThematicRangesFromRaster(ByVal SourceRaster As String) As Single
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Computes the total amount of thematic ranges [etc: from area data]
        ''' </summary>
        ''' <param name="SourceRaster"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>December 13, 2012      Updated and Completed</history>
        '' ********************************************************************************************************************
        Dim CountVal As Single = 0
        Dim RasterMatch As GK_RasterLayer = Me.RasterCollection.Item(SourceRaster)
        If RasterMatch IsNot Nothing Then
            Dim Data As ThematicRanges = Me.GetThematicRangesFromRaster(RasterMatch)
            For Each pal As ThemeRange In Data.Ranges
                CountVal = CountVal + 1
            Next
        End If

        Return CountVal

    End Function

    Public Sub SaveThematicRangeToFile(ByVal FileName As String, ByVal TRS As ThematicRanges)
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Saves the thematic ranges to a file
        ''' </summary>
        ''' <param name="FileName"></param>
        ''' <param name="TRS"></param>
        ''' <remarks></remarks>
        ''' <history>
        ''' December 13, 2013     Completed
        ''' </history>
        '' ********************************************************************************************************************
        Dim fs As New FileStream(FileName, FileMode.Create)
        Dim wf As New BinaryFormatter()
        fs.Position = 0
        wf.Serialize(fs, TRS)
        fs.Close()
    End Sub

    ''' <summary>
    ''' This functions saves the tagName/LayerName drawing to the specified file. 
    ''' </summary>
    ''' <param name="FileName">Name of the Output file</param>
    ''' <param name="LayerName">LayerName to be saved. File extension must be a *.GKT_GRD or it must be a Drawing Layer. NOT the TagName</param>
    ''' <param name="CompressBytes">(Default: false) Boolean determines whether to use compression</param>
    Public Function SaveDrawingToGKT_DRW(ByVal FileName As String, ByVal LayerName As String, ByVal CompressBytes As Boolean) As Integer
        '********************************************************************************************************************
        '''' <summary>
        '''' This functions saves the tagName/layerName drawing to the specified file. 
        '''' </summary>
        '''' <param name="FileName">Name of the output file</param>
        '''' <param name="LayerName">LayerName to be saved. File extension must be a *.GKT_GRD or it must be a Drawing Layer(not the TagName)</param>
        '''' <param name="CompressBytes">(Default:false) Boolean determines whether to use compression</param>
        '''' <returns>Returns an integer value of successful save of the raster file</returns>
        '''' <remarks></remarks>
        '''' <history>Oct 1, 2009 Added basic documentation to the function.</history>
        '********************************************************************************************************************

        Dim XMLDrwFile As FileStream
        Dim memstream As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        Dim TargetDrawing As GK_DrawingLayer

        Dim ByteVals() As Byte = Nothing

        ' Get the raw data 
        Me.GetDrawingAsByteArray(LayerName, False, ByteVals)
        XMLDrwFile = New FileStream(FileName, FileMode.Create)

        ' Write the data to the output 
        XMLDrwFile.Write(ByteVals, 0, ByteVals.Length)
        XMLDrwFile.Close()

        ' Reset the isDirty flag
        TargetDrawing = Me.GetAccessToDrawing(LayerName)
        TargetDrawing.IsDirty = False

        Return 1

    End Function

    Public Function SaveRasterToGKT_RAS(ByVal FileName As String, ByVal LayerName As String, ByVal CompressBytes As Boolean) As Integer
        '********************************************************************************************************************
        '''' <summary>
        '''' This functions saves the tagName/LayerNaem Raster to the specified file. 
        '''' </summary>
        '''' <param name="FileName">Name of the Output file</param>
        ''''<param name="LayerName">LayerName to be saved. File extension must be a *.GKT_RAS.</param>
        '''' <param name="CompressBytes">(Default: false) Boolean determines whether to use compression</param>
        '''' <returns></returns>
        '''' <remarks></remarks>
        '''' <history>Oct 1, 2009 Added basic documentation to the function</history>
        '********************************************************************************************************************

        Dim XMLDrwFile As New FileStream(FileName, FileMode.Create)
        Dim memstream As New MemoryStream()
        Dim formatter As New BinaryFormatter()

        Dim ByteVals() As Byte = Nothing

        ' Get the raw data 
        Me.GetRasterAsByteArray(LayerName, False, ByteVals)

        ' Write the data to the output 
        XMLDrwFile.Write(ByteVals, 0, ByteVals.Length)
        XMLDrwFile.Close()

        Return 1

    End Function

    ''' <summary>
    '''Converts the Drawing Layer and returns it as a byte array
    ''' </summary>
    ''' <param name="LayerName">LayerName to be saved</param>
    ''' <param name="CompressBytes">(Default: false) Boolean determines whether to use compression</param>
    ''' <param name="ReturnedBytes">Returns the byte array for the object provided by the LayerName</param>
    Public Function GetDrawingAsByteArray(ByVal LayerName As String, ByVal CompressBytes As Boolean, ByRef ReturnedBytes() As Byte) As Integer
        '********************************************************************************************************************
        '''' <summary>
        '''' Converts the drawingLayer matching the LayerName to a byte array and returns it byte array
        '''' </summary>
        '''' <param name="LayerName">LayerName to be saved</param>
        '''' <param name="CompressBytes">(Default:false) Boolean determines whether to use compression</param>
        '''' <param name="ReturnedBytes">Returns the byte array for the object provided by the LayerName</param>
        '''' <returns>Returns an integer value of successful save of the Drawing file.</returns>
        '''' <remarks></remarks>
        '''' <history>Nov 20, 2008 Function completed as an extension to Save Drawing.</history>
        '********************************************************************************************************************
        Dim memstream As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        Dim TargetDrawing As GK_DrawingLayer

        TargetDrawing = Me.DrawingCollection(LayerName)

        formatter.AssemblyFormat = Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple

        memstream.Position = 0
        formatter.Serialize(memstream, TargetDrawing)

        ReturnedBytes = memstream.ToArray()

        Return 0

    End Function


    ''' <summary>
    ''' Convert a Raster object to an array of bytes. Be wary the output of this function is not compressed. 
    ''' </summary>
    ''' <param name="LayerName">LayerName of the object to convert</param>
    ''' <param name="CompressBytes">(Default: false) Tells whether to compress the output</param>
    ''' <param name="ReturnedBytes">Returns the byte array for the object provided by the LayerName</param>
    ''' <returns>Returns the decimal number of bytes used to create Returned Byes</returns>
    ''' <remarks>This function uses serialization to perform the task Therefore any changes to the struct will invalidate old format check each file for application version</remarks>
    Public Function GetRasterAsByteArray(ByVal LayerName As String, ByVal CompressBytes As Boolean, ByRef ReturnedBytes() As Byte) As Integer
        '********************************************************************************************************************
        '''' <summary>
        '''' Converts a Raster object to an array of bytes. Keep in mind the output of this function is not compressed. 
        '''' </summary>
        '''' <param name="LayerName">LayerName of the object to convert</param>
        '''' <param name="CompressBytes">(Default: false) Tells whether to compress the output</param>
        '''' <param name="ReturnedBytes">Returns the byte array for the object provided by the LayerName</param>
        '''' <returns>Returns the decimal number of bytes used to create ReturnedBytes</returns>
        '''' <remarks>This function may use serialization to perform the task therefore any version change 
        '''' to the rasterLayer may invalidate old format check each file for application version. Compression Not Yet implemented</remarks>
        '''' <history>Nov 20, 2008     Function completed as an extension to Save Raster Layer</history>
        '********************************************************************************************************************
        Dim memstream As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        Dim TargetRaster As GK_RasterLayer

        TargetRaster = Me.RasterCollection(LayerName)

        formatter.AssemblyFormat = Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple

        memstream.Position = 0
        formatter.Serialize(memstream, TargetRaster)

        ReturnedBytes = memstream.ToArray()

        Return 0
    End Function

    ''' <summary>
    ''' Loads a Drawing Layer from an array of bytes 
    ''' </summary>
    ''' <param name="NewLayerName">Name of the Layer when loaded</param>
    ''' <param name="BytesIn">Byte array <see cref="System.ArgumentException"/></param>
    ''' <remarks>See Also GetDrawingAsByteArray() to generate a corresponding Input from a drawing layer</remarks>
    Public Sub LoadDrawingFromByteArray(ByVal NewLayerName As String, ByVal BytesIn() As Byte)
        '********************************************************************************************************************
        '''' <summary>
        '''' Loads a Drawing Layer from an array of bytes 
        '''' </summary>
        '''' <param name="NewLayerName">Name of the Layer when loaded</param>
        '''' <param name="BytesIn">Byte array </param>
        '''' <remarks>See Also GetDrawingAsByteArray() to generate a corresponding Input from a drawing layer</remarks>
        '''' <history>Nov 20, 2008     Function completed as an extension to Load Functions</history>
        '********************************************************************************************************************

        Dim DrawLayer As GK_DrawingLayer
        Dim Deformat As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim MemStr As New MemoryStream(BytesIn)

        DrawLayer = DirectCast(Deformat.Deserialize(MemStr), GK_DrawingLayer)

        DrawLayer.LayerName = NewLayerName
        Me.DrawingCollection.Add(DrawLayer)
        RaiseEvent LayerAdded(DrawLayer.LayerName)

    End Sub

    ''' <summary>
    ''' Loads a raster object from an Array of bytes
    ''' </summary>
    ''' <param name="NewLayerName">Name of when the layer when loaded</param>
    ''' <param name="BytesIn">Byte Array</param>
    ''' <remarks>See Also GetRasterAsByteArray() to generate a corresponding Input from a raster layer</remarks>
    Public Sub LoadRasterFromByteArray(ByVal NewLayerName As String, ByVal BytesIn() As Byte)
        '********************************************************************************************************************
        '''' <summary>
        '''' Loads a raster object from an Array of bytes
        '''' </summary>
        '''' <param name="NewLayerName">Name of when the layer when loaded</param>
        '''' <param name="BytesIn">Byte Array</param>
        '''' <remarks>See Also GetRasterAsByteArray() to generate a corresponding Input from a raster layer</remarks>
        '''' <history>Nov 20, 2008     Function completed as an extension to Load Functions</history>
        '********************************************************************************************************************

        Dim RastLayer As GK_RasterLayer
        Dim Deformat As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim MemStr As New MemoryStream(BytesIn)

        Deformat.AssemblyFormat = Runtime.Serialization.Formatters.FormatterAssemblyStyle.Full ' Issue with assembly type 
        RastLayer = DirectCast(Deformat.Deserialize(MemStr), GK_RasterLayer)
        RastLayer.LayerName = NewLayerName

        RasterCollection.Add(RastLayer)
        RaiseEvent LayerAdded(RastLayer.LayerName)

    End Sub

    ''' <summary>
    ''' Developed to Create a Bitmap of the Palette
    ''' </summary>
    ''' <param name="SourceRaster"></param>
    ''' <param name="Width"></param>
    ''' <param name="Height"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function BuildColorChipRange(ByVal SourceRaster As String, ByVal Width As Integer, ByVal Height As Integer) As Bitmap
        '' ********************************************************************************************************************
        ''' <summary>
        ''' Builds a palette of the LayerName Rather than just the thematic ranges
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' January 20, 2013      Create the bitmap directly from the output 
        ''' January 1, 2010      Fixed a few issues 
        ''' </history>
        '' ********************************************************************************************************************

        Dim ChipRange As New Bitmap(Width, Height)
        Dim DrawRanges As Graphics = Graphics.FromImage(ChipRange)
        Dim ColorHolder As Color
        Dim TypeFont As Font = Nothing
        Dim SubRectangle As New Rectangle
        Dim RasterPalette As ThematicRanges ' Holds the current colors / values
        Dim xpos, ypos As Integer
        Dim RectHeight As Integer
        Dim RectWidth As Integer

        Dim StartPosition As Integer = 40
        Dim PaletteDescription As String
        Dim PaletteThematicBrush As SolidBrush
        Dim TextPrinter As New SolidBrush(Color.Black)
        Dim PaletteFormat As New StringFormat
        Dim DivisorVal As Single


        ' ------------------------- TEXT SIZING MANIPULATION NEEDED PARAMETERS -------------------------
        Dim FontSize As SizeF ' Holds dimensions of last string
        Dim sizingNum As Integer = 8 ' Default size for text formatting
        Dim SizingOK As Boolean


        ' Make all white [This is the background to the Legend that we need]
        DrawRanges.FillRectangle(Brushes.White, New Rectangle(0, 0, Width, Height))
        ' -----------------------END OF TEXT SIZING MANIPULATION NEEDED PARAMETERS --------------------


        ' Compute the total count of the palettes
        DivisorVal = Me.CountThematicRangesFromRaster(SourceRaster)
        Dim RasterLayer As GK_RasterLayer = Me.RasterCollection.Item(SourceRaster)

        TypeFont = New Font("Arial", CSng(Height / 25.0), FontStyle.Regular, GraphicsUnit.Pixel)

        Dim AreaFont As Font = Nothing
        AreaFont = New Font("Arial", CSng(Width / 15.0), FontStyle.Bold, GraphicsUnit.Pixel)

        '' Loop here 
        If RasterLayer IsNot Nothing Then

            RasterPalette = Me.GetThematicRangesFromRaster(RasterLayer)

            If DivisorVal <= 20 Then
                '' Do it normally 
                Dim tempDescription As String

                ' Do everything normal 
                For Each Pallet As ThemeRange In RasterPalette.Ranges
                    Dim tempVam As Double = Math.Round(Pallet.RangeStats.WeightedAverage, RasterLayer.DecimalPrecision)
                    tempDescription = tempVam.ToString & Chr(9) & _
                            (Math.Round(CommonFunctions.UOMConvert.ConvertArea(Pallet.RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, CommonFunctions.mAreaMeasureUnit), 1)).ToString & " " & CommonFunctions.mAreaMeasureUnit.ToString

                    ColorHolder = WinAPI.IntegerToColor(Pallet.ThemeColor)
                    PaletteThematicBrush = New SolidBrush(ColorHolder)

                    xpos = 10
                    ypos = 80 + StartPosition
                    RectWidth = CInt(Height / 25.0)
                    RectHeight = RectWidth
                    '-----

                    If SizingOK = False Then
                        Do Until FontSize.Height >= (RectHeight * 0.9)
                            TypeFont.Dispose()
                            TypeFont = New Font("Arial", CSng(sizingNum), FontStyle.Regular, GraphicsUnit.Pixel)
                            FontSize = DrawRanges.MeasureString(tempDescription, TypeFont)
                            sizingNum += 1
                        Loop
                        SizingOK = True
                    End If

                    SubRectangle = New Rectangle(xpos, ypos, RectHeight, RectWidth)


                    DrawRanges.DrawString(tempDescription, TypeFont, TextPrinter, CSng(RectWidth + (RectHeight / 2) + RectHeight * 0.1), CSng(ypos))

                    DrawRanges.FillRectangle(PaletteThematicBrush, SubRectangle)
                    PaletteThematicBrush.Dispose()
                    StartPosition = CInt(StartPosition + (Height / 20))
                Next

                ' Do an extra band
                For Each Pallet As ThemeRange In RasterPalette.Ranges

                    Dim MinVal As Single = RasterLayer.MinValue
                    Dim MaxVal As Single = RasterLayer.MaxValue

                    xpos = 10
                    ypos = 100 + StartPosition
                    RectWidth = CInt(Height / 25.0)
                    RectHeight = RectWidth

                    SubRectangle = New Rectangle(xpos, ypos, RectHeight, RectWidth)
                Next


            Else
                '  The loop that relates to the newer raster files which have higher color counts (bad form)
                Dim DivisorUp As Integer = CInt(DivisorVal)
                Dim DivisorDown As Integer = CInt(DivisorVal / 20.0F)
                Dim RecordCount As Integer
                Dim PaletteMerge As ThemeRange
                Dim AreaTotal As Double


                For A As Integer = 0 To DivisorUp - 1 ' This is the number of themeRanges that were created

                    PaletteMerge = RasterPalette.Ranges(A)
                    If RecordCount = DivisorDown Then
                        '
                        AreaTotal = AreaTotal + PaletteMerge.RangeStats.Area
                        Dim tempVam As Double = Math.Round(PaletteMerge.RangeStats.WeightedAverage, RasterLayer.DecimalPrecision)

                        PaletteDescription = tempVam.ToString & Chr(9) & (Math.Round(CommonFunctions.UOMConvert.ConvertArea(AreaTotal, UOM.AreaMeasureUnit.SquareMeters, CommonFunctions.mAreaMeasureUnit), 1)).ToString & " " & CommonFunctions.mAreaMeasureUnit.ToString


                        ColorHolder = WinAPI.IntegerToColor(PaletteMerge.ThemeColor)
                        PaletteThematicBrush = New SolidBrush(ColorHolder)


                        ' #######################################################################
                        ' ########################### Code needed to create a Rectangle    #############################
                        ' #############################################################################
                        xpos = 10
                        ypos = 100 + StartPosition
                        RectWidth = CInt(Height / 25.0)
                        RectHeight = RectWidth

                        SubRectangle = New Rectangle(xpos, ypos, RectHeight, RectWidth)

                        Dim TextExtent As Single = CSng(RectWidth + (RectHeight * 0.5))

                        ' END Code to Create a Rectangle

                        '-----

                        If SizingOK = False Then
                            Do Until FontSize.Height >= (RectHeight * 0.9)
                                TypeFont.Dispose()
                                TypeFont = New Font("Arial", CSng(sizingNum), FontStyle.Regular, GraphicsUnit.Pixel)
                                FontSize = DrawRanges.MeasureString(PaletteDescription, TypeFont)
                                sizingNum += 1
                            Loop
                            SizingOK = True
                        End If

                        DrawRanges.DrawString(PaletteDescription, TypeFont, TextPrinter, TextExtent, CSng(ypos))
                        DrawRanges.FillRectangle(PaletteThematicBrush, SubRectangle)
                        PaletteThematicBrush.Dispose()

                        StartPosition = CInt(StartPosition + (Height / 20))
                        RecordCount = 0
                        AreaTotal = 0
                    Else
                        AreaTotal = AreaTotal + PaletteMerge.RangeStats.Area
                        RecordCount += 1
                    End If
                Next

                For B As Integer = 0 To DivisorUp - 1 Step DivisorDown

                    Dim MinVal As Single = RasterLayer.MinValue
                    Dim MaxVal As Single = RasterLayer.MaxValue

                    ' #######################################################################
                    ' ########################### Code needed to create a Rectangle    #############################
                    ' #############################################################################
                    xpos = 10
                    ypos = 100 + StartPosition
                    RectWidth = CInt(Height / 25.0)
                    RectHeight = RectWidth

                    SubRectangle = New Rectangle(xpos, ypos, RectHeight, RectWidth)
                Next
            End If

            ' Formatting the current RasterAlias we are displaying. 
            PaletteFormat.FormatFlags = StringFormatFlags.DirectionVertical
            PaletteFormat.Alignment = StringAlignment.Center

            Dim DescriptionCode As String = RasterLayer.Units
            Dim AreaFontSize As SizeF = DrawRanges.MeasureString(DescriptionCode, AreaFont)

            DrawRanges.DrawString(DescriptionCode, AreaFont, TextPrinter, Convert.ToSingle(Width - (AreaFontSize.Height) - 160), CSng(Height / 2.0), PaletteFormat)

        End If

        TypeFont.Dispose()
        AreaFont.Dispose()
        TextPrinter.Dispose()
        PaletteFormat.Dispose()
        DrawRanges.Dispose()

        Return ChipRange

    End Function

End Class
