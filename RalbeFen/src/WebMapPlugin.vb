' Keeps a background basemap raster on a MapDisplayControl in step with the chosen web map service
' and the current view. When a provider is picked, it gets a TileManager and, if the map is
' unscaled, an initial view. A single BackgroundWorker then reads the screen extents, fetches and
' stitches tiles, and warps them through GDAL temp files into the UTM zone in
' CommonFunctions.mUTMZone. The result is left in _baseMapLayer, which the completion handler adds
' to the map. A view change while the basemap is displayed removes it and starts or cancels the
' worker, and a cancelled run restarts itself. Option Compare Text makes every string = and <>
' here case-insensitive, including provider names, CRS texts and the temp folder check.
Option Compare Text

Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.IO
Imports RalbeFen.WebMap
Imports RalbeFen.WebMap.Tiling
Imports RalbeFen.WebMap.WMS
Imports RalbeFen.WebMap.Topology


#If Not TOOLBOX Then
''' <summary>
''' Compiled only when the TOOLBOX symbol is not defined.
''' </summary>
Public Class WebMapPlugin

#Region "Fields"

    ''' <summary>
    ''' Name given to the last dropdown entry, which ServiceProviderFactory.Create builds with no
    ''' data.
    ''' </summary>
    Private Const Other As String = "Other"
    ''' <summary>
    ''' The one worker for all fetches; RunOrCancelBW starts or cancels it and BwRunWorkerCompleted
    ''' restarts it after a cancellation, so at most one fetch runs at a time.
    ''' </summary>
    Private _bw As BackgroundWorker
    ''' <summary>
    ''' The None entry placed first in the dropdown, which Activate selects at index 0.
    ''' </summary>
    Private _emptyProvider As ServiceProvider
    ''' <summary>
    ''' Opacity handed to TileCalculator.StitchTiles on the WMS path; the geographic path passes a
    ''' fixed 100.
    ''' </summary>
    Private _opacity As Int16 = 100
    Private _tileManager As TileManager
    Private _busySet As Boolean
    Private _Map As MapDisplayControl
    Private _serviceDropDown As ComboBox = New ComboBox
    ''' <summary>
    ''' Built on the worker thread by StitchBasemapWMS or StitchBasemapGeo, added to the map by the
    ''' completion handler and checked by MapFrameExtentsChanged; only DisableBasemapLayer sets it
    ''' back to Nothing.
    ''' </summary>
    Private _baseMapLayer As GK_RasterLayer
    Private _currentProvider As ServiceProvider
    ''' <summary>
    ''' Screen extents saved by MapFrameExtentsChanged just before a refetch; the completion handler
    ''' scales to them when the map reports it is not scaled.
    ''' </summary>
    Private _MapExtents As drawParameters
    Private _countyDataPath As String
    ''' <summary>
    ''' Held in a field so EnableBasemapLayer and DisableBasemapLayer add and remove one and the
    ''' same delegate on ViewExtentsChanged.
    ''' </summary>
    Private OnMapFrameExtentsChanged As MapDisplayControl.ViewExtentsChangedEventHandler = AddressOf MapFrameExtentsChanged

#End Region

#Region "Constructors"

    Private Event AddBaseMap(ByVal basemap As GK_RasterLayer)

    Private Sub OnAddBaseMap(ByVal basemap As GK_RasterLayer) Handles Me.AddBaseMap
        Me.Map.AddRasterLayer(basemap)
    End Sub


    ''' <summary>
    ''' _countyDataPath must be stored before Activate runs, because AddServiceDropDown passes it to
    ''' ServiceProviderFactory.CreateWMS while filling the dropdown given here.
    ''' </summary>
    Public Sub New(ByVal map As MapDisplayControl, ByRef serviceDropDown As ComboBox, ByVal CountyDataPath As String)

        Me._Map = map
        Me._busySet = False
        Me._serviceDropDown = serviceDropDown
        Me._countyDataPath = CountyDataPath
        Activate()
        InitBW()
    End Sub

#End Region

#Region "Methods"


    ''' <summary>
    ''' Selects the first dropdown entry, which is the None provider added by AddServiceDropDown;
    ''' fetching starts here only if that provider exposes a Configure function and it returns True.
    ''' </summary>
    Private Sub Activate()

        AddServiceDropDown()
        _serviceDropDown.SelectedIndex = 0
        Me.CurrentProvider = DirectCast(_serviceDropDown.SelectedItem, ServiceProvider)

        Dim provider As ServiceProvider = Me.CurrentProvider
        If provider IsNot Nothing Then
            Dim configure As Func(Of Boolean) = provider.Configure
            If configure IsNot Nothing AndAlso configure() Then
                EnableBasemapFetching(provider)
            End If
        End If
    End Sub


    ''' <summary>
    ''' BackgroundWorker throws InvalidOperationException on CancelAsync or ReportProgress when the
    ''' matching flag is off, so both are needed for RunOrCancelBW and the report closures.
    ''' </summary>
    Private Sub InitBW()
        Me._bw = New BackgroundWorker With {.WorkerSupportsCancellation = True, .WorkerReportsProgress = True}

        AddHandler Me._bw.DoWork, AddressOf BwDoWork
        AddHandler Me._bw.RunWorkerCompleted, AddressOf BwRunWorkerCompleted
        AddHandler Me._bw.ProgressChanged, AddressOf BwProgressChanged
    End Sub


    Public Property Map() As MapDisplayControl
        Get
            Return _Map
        End Get
        Set(ByVal value As MapDisplayControl)
            _Map = value
        End Set
    End Property


    ''' <summary>
    ''' Assigning Nothing is ignored, so once set the provider can be replaced but not cleared;
    ''' ServiceSelected's Nothing test only matters before the first assignment.
    ''' </summary>
    Public Property CurrentProvider() As ServiceProvider
        Get
            Return _currentProvider
        End Get
        Set(ByVal value As ServiceProvider)
            If Not value Is Nothing Then
                Me._currentProvider = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Nothing is ignored. The path is read only when AddServiceDropDown builds the WMS entry
    ''' during construction, so setting it later leaves that entry unchanged.
    ''' </summary>
    Public Property CountyPath As String
        Get
            Return _countyDataPath
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing Then
                _countyDataPath = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' Replaces the map, builds a provider from the WMS description read out of xmlDoc and makes it
    ''' current before calling ServiceSelected, which ignores its argument and works on
    ''' CurrentProvider; that order is what makes the new provider take effect.
    ''' </summary>
    Public Sub LoadWMSLayer(ByVal map As MapDisplayControl, ByVal xmlDoc As String)
        Me._Map = map

        Dim wmsInfo As WmsInfo = SaveAndLoadWMS.ReadWMSservers(xmlDoc)
        Dim provider As WmsServiceProvider = ServiceProviderFactory.GetSavedtWMSServiceProviders("WMS", wmsInfo)
        CurrentProvider = provider
        ServiceSelected(provider)
    End Sub

    ''' <summary>
    ''' Item order is relied on: None at index 0 for Activate, then the factory defaults, the WMS
    ''' entry built from the county data path, and Other last. Width is in pixels.
    ''' </summary>
    Private Sub AddServiceDropDown()
        _serviceDropDown.Width = 145
        _emptyProvider = New ServiceProvider(WebMap.Resources.WMResources.None)
        _serviceDropDown.Items.Add(_emptyProvider)
        _serviceDropDown.Items.AddRange(ServiceProviderFactory.GetDefaultServiceProviders.ToArray)
        _serviceDropDown.Items.Add(ServiceProviderFactory.CreateWMS(WebMap.Resources.WMResources.WMSMap, Me._countyDataPath))
        _serviceDropDown.Items.Add(ServiceProviderFactory.Create(Other, Nothing))
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. Cancellation is checked before and after the fetch, and
    ''' setting e.Cancel is what makes the completion handler see Cancelled and start over. A sender
    ''' that is not a BackgroundWorker does nothing and completes normally; exceptions reach the
    ''' completion handler as e.Error.
    ''' </summary>
    Private Sub BwDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim bw As BackgroundWorker = TryCast(sender, BackgroundWorker)

        If Not Me.Map Is Nothing AndAlso Not _busySet Then
            _busySet = True
        End If

        If bw IsNot Nothing Then
            If bw.CancellationPending Then
                e.Cancel = True
            Else
                UpdateStichedBasemap(e)
                If bw.CancellationPending Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When no progress form exists, as at the first report after a previous run closed it, a
    ''' report only opens the form. Later reports relabel it by percentage, and any value other than
    ''' 25, 40 or 70, such as 50, 90 or 99, gets the generic label.
    ''' </summary>
    Private Sub BwProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        If CommonFunctions.prgFrm Is Nothing Then
            CommonFunctions.ShowProgress("Loading Map...", Me.Map)
        Else
            Select Case e.ProgressPercentage
                Case 25
                    CommonFunctions.UpdateProgress("Clipping to extents", e.ProgressPercentage)
                Case 40
                    CommonFunctions.UpdateProgress("Getting Tiles...", e.ProgressPercentage)
                Case 70
                    CommonFunctions.UpdateProgress("Reprojecting...", e.ProgressPercentage)
                Case Else
                    CommonFunctions.UpdateProgress("Loading Map...", e.ProgressPercentage)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' On an error or a normal finish the progress form is closed; after a cancellation it stays
    ''' open for the restarted run. A normal finish adds _baseMapLayer, scales an unscaled map to
    ''' the saved extents or else the current ones, and calls RasterSendToBack on the layer.
    ''' </summary>
    Private Sub BwRunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

        ' Cancelled is True when cancellation was pending as BwDoWork began or ended. A
        ' new run is then started, and it reads the current ScreenExtents.
        If e.Cancelled Then
            _bw.RunWorkerAsync()
        ElseIf e.Error IsNot Nothing Then
            CommonFunctions.CloseProgress()
            ' _baseMapLayer is left as it was when the run failed.
            MessageBox.Show(e.Error.Message)
        Else
            CommonFunctions.CloseProgress()
            If _baseMapLayer IsNot Nothing Then
                _busySet = False
                Me.Map.AddRasterLayer(_baseMapLayer)
                If Not Me.Map.IsMapScaled Then
                    If _MapExtents IsNot Nothing Then
                        Me.Map.ScaleMapToRectangle(_MapExtents.grScaleLeft, _MapExtents.grScaleTop, _MapExtents.grScaleRight, _MapExtents.grScaleBottom, False, False)
                    Else
                        Me.Map.ScaleMapToRectangle(Me.Map.ScreenExtents.grScaleLeft, Me.Map.ScreenExtents.grScaleTop, Me.Map.ScreenExtents.grScaleRight, Me.Map.ScreenExtents.grScaleBottom, False, True)

                    End If

                End If
                Me.Map.RasterSendToBack(_baseMapLayer.LayerName)
            End If
        End If
    End Sub

    Private Sub ChangeBasemapOpacity()


    End Sub

    ''' <summary>
    ''' Detaches the extents handler first so later view changes stop triggering fetches, then
    ''' removes the tagged basemap if present and forgets the layer. Nothing is removed when no
    ''' layer was ever built.
    ''' </summary>
    Private Sub DisableBasemapLayer()

        RemoveHandler Me.Map.ViewExtentsChanged, OnMapFrameExtentsChanged

        If Not Me._baseMapLayer Is Nothing Then

            If Me.Map.GetTagRasterList.Contains("BasemapLayer") Then
                Dim layername As String = Map.GetAccessToRasterByTag("BasemapLayer").LayerName
                RemoveBasemapLayer(layername)
            End If
            _baseMapLayer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Attaches the extents handler, replaces the TileManager with one for this provider, sets an
    ''' initial view when the map has none, then starts a fetch or cancels the running one. In both
    ''' callers provider is the same object as CurrentProvider, which the bounding-box code reads.
    ''' </summary>
    Private Sub EnableBasemapFetching(ByVal provider As ServiceProvider)


        EnableBasemapLayer()

        Me._tileManager = New TileManager(provider)
        'first scale
        With Me.Map.ScreenExtents
            ' A left edge of 0 or NaN is taken to mean the map has not been scaled yet; otherwise
            ' the current view is kept.
            If .grScaleLeft = 0 OrElse Double.IsNaN(.grScaleLeft) Then
                If provider.Data IsNot Nothing Then
                    'scale to bounding box
                    Dim bb As BruTile.Web.Wms.BoundingBox = Nothing
                    ' The loop keeps the last box whose CRS text matches the service CRS; with no
                    ' match the first box is used, and an empty list makes BoundingBox(0) throw.
                    Dim boundingboxes As List(Of BruTile.Web.Wms.BoundingBox) = Me.CurrentProvider.Data.Layer.BoundingBox
                    For Each c As BruTile.Web.Wms.BoundingBox In boundingboxes
                        If c.CRS = CurrentProvider.Data.CRS Then
                            bb = c
                        End If
                    Next
                    If bb Is Nothing Then
                        bb = CurrentProvider.Data.Layer.BoundingBox(0)
                    End If

                    ' Takes the text after the first colon and converts it implicitly, so "CRS:84"
                    ' gives 84; a CRS with no colon throws IndexOutOfRangeException.
                    Dim srid As Integer = bb.CRS.Split(":")(1)
                    Dim ResultExtents As New Extents
                    ' The zone is added to 26900, e.g. zone 17 gives
                    ' 26917. This is compared with the code parsed from the service CRS.
                    Dim utmProjection As Integer = 26900 + CommonFunctions.mUTMZone

                    ' A box in another code is reprojected corner by corner, top-left from (MinX,
                    ' MaxY) and bottom-right from (MaxX, MinY); a box already in the zone code is
                    ' used as is.
                    If srid <> utmProjection Then
                        If srid = 84 Then
                            srid = 4326
                        End If
                        Dim UpperLeft() As Double = GK_GDAL.GdalVector.ReprojectPoints(bb.MinX, bb.MaxY, srid, utmProjection)


                        Dim LowerRight() As Double = GK_GDAL.GdalVector.ReprojectPoints(bb.MaxX, bb.MinY, srid, utmProjection)
                        ResultExtents = New Extents(UpperLeft(0), UpperLeft(1), LowerRight(0), LowerRight(1))
                    Else
                        ResultExtents = New Extents(bb.MinX, bb.MaxY, bb.MaxX, bb.MinY)
                    End If
                    Me.Map.ScaleMapToRectangle(ResultExtents.UpperLeftX, ResultExtents.UpperLeftY, ResultExtents.LowerRightX, ResultExtents.LowerRightY, True, True)
                Else
                    ' Without service data the start view is a fixed window around the zone: zone
                    ' 17 gives x from -102 to -54 and y from 65 to 20, and both corners are then
                    ' converted to UTM.
                    Dim Ex As New Extents
                    Ex = New Extents(-180 + (CommonFunctions.mUTMZone - 4) * 6, 65, -180 + (CommonFunctions.mUTMZone + 4) * 6, 20)

                    'reproject to UTM
                    Dim x As Double, y As Double


                    x = Ex.UpperLeftX
                    y = Ex.UpperLeftY
                    ' The converted values are read back from x and y and copied into the extents.
                    CommonFunctions.ConvertGeotoUTM(x, y, CommonFunctions.mUTMZone)
                    Ex.UpperLeftY = y
                    Ex.UpperLeftX = x

                    x = Ex.LowerRightX
                    y = Ex.LowerRightY
                    CommonFunctions.ConvertGeotoUTM(x, y, CommonFunctions.mUTMZone)
                    Ex.LowerRightY = y
                    Ex.LowerRightX = x

                    Me.Map.ScaleMapToRectangle(Ex.UpperLeftX, Ex.UpperLeftY, Ex.LowerRightX, Ex.LowerRightY, True, True)
                End If


            End If


        End With

        RunOrCancelBW()

    End Sub

    ''' <summary>
    ''' Removing before adding keeps at most one subscription, since RemoveHandler does nothing when
    ''' the delegate is not attached.
    ''' </summary>
    Private Sub EnableBasemapLayer()

        RemoveHandler Me.Map.ViewExtentsChanged, OnMapFrameExtentsChanged
        AddHandler Me.Map.ViewExtentsChanged, OnMapFrameExtentsChanged

    End Sub


    ''' <summary>
    ''' A busy worker cannot be restarted, so it is asked to cancel instead; the completion handler
    ''' then starts a new run that reads the latest view, so several calls during one run end in a
    ''' single fresh fetch.
    ''' </summary>
    Private Sub RunOrCancelBW()

        If Not _bw.IsBusy Then
            _bw.RunWorkerAsync()
        Else
            _bw.CancelAsync()
        End If

    End Sub

    ''' <summary>
    ''' Acts only while the basemap is in the display list: it saves the new view, removes the stale
    ''' image and refetches. A view change while the layer is out of the list, such as during the
    ''' fetch this starts, triggers nothing.
    ''' </summary>
    Private Sub MapFrameExtentsChanged()

        If Not Me._baseMapLayer Is Nothing Then
            If Me.Map.GetDisplayRasterList.Contains(Me._baseMapLayer.LayerName) Then
                _MapExtents = Me.Map.ScreenExtents()
                RemoveBasemapLayer(Me._baseMapLayer.LayerName)
                RunOrCancelBW()
            End If
        Else
            'no basemap was loaded
        End If
    End Sub
    ''' <summary>
    ''' Redraws at once so the removed image disappears from the view.
    ''' </summary>
    Private Sub RemoveBasemapLayer(Layername As String)
        Me.Map.RemoveLayer(Layername)
        Me.Map.DrawMap()
    End Sub

    ''' <summary>
    ''' The sender is not used; the provider comes from CurrentProvider. Any tagged basemap is
    ''' removed, then a missing or None provider turns fetching off. Otherwise a provider needing
    ''' configuration runs Configure, and success with data registers the file through AddedWMS;
    ''' fetching starts whether or not configuration was needed or succeeded.
    ''' </summary>
    Public Sub ServiceSelected(ByVal sender As Object)

        If Me.Map IsNot Nothing Then
            If Me.Map.GetTagRasterList.Contains("BasemapLayer") Then
                Dim layername As String = Map.GetAccessToRasterByTag("BasemapLayer").LayerName
                RemoveBasemapLayer(layername)
            End If


            Dim provider As ServiceProvider = Me.CurrentProvider
            If provider Is Nothing OrElse provider.Name = WebMap.Resources.WMResources.None Then
                DisableBasemapLayer()
            Else

                If provider.NeedConfigure Then
                    If Not provider.Configure Is Nothing AndAlso provider.Configure() Then
                        If Not provider.Data Is Nothing Then
                            Me.Map.AddedWMS(provider.Data.Filename)
                        End If
                    End If
                End If
                EnableBasemapFetching(provider)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and reads the map's pixel bounds and screen extents at the start
    ''' of each run, which is how a restarted run picks up the newest view. A provider named WMS, in
    ''' any case, takes the WMS path; all others take the geographic path.
    ''' </summary>
    Private Sub UpdateStichedBasemap(ByVal e As DoWorkEventArgs)


        If Not Me.Map Is Nothing Then
            Me._bw.ReportProgress(10)
            Dim rect As System.Drawing.Rectangle = Me.Map.Bounds
            Dim utmExt As drawParameters = Me.Map.ScreenExtents


            If Me.CurrentProvider.Name = "WMS" Then
                StitchBasemapWMS(utmExt, rect, Me._bw)
            Else
                StitchBasemapGeo(utmExt, rect, Me._bw)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Each checkpoint reports progress and leaves the method when cancellation is pending, so
    ''' cancellation seen there ends the run before a layer is built. The report closure calls
    ''' backgroundWorker directly, so a worker must be passed.
    ''' </summary>
    Sub StitchBasemapWMS(ByVal UTMExt As drawParameters, ByVal rectangle As Drawing.Rectangle, Optional ByVal backgroundWorker As BackgroundWorker = Nothing, Optional forcedResolution As Double = 0)
        'in UTM

        Dim report As Func(Of Integer, Boolean) =
                Function(p)
                    backgroundWorker.ReportProgress(p)
                    If backgroundWorker.CancellationPending Then
                        Return False
                    Else
                        Return True
                    End If

                End Function

        Dim topLeft As New Topology.Point(UTMExt.grScaleLeft, UTMExt.grScaleTop)
        Dim bottomRight As New Topology.Point(UTMExt.grScaleRight, UTMExt.grScaleBottom)

        ' Stays 0 when the provider has no data, and then goes to GetTiles with the unclipped
        ' screen extents.
        Dim projectionID As Integer = 0


        Dim resultExtents As New Extents(topLeft.X, topLeft.Y, bottomRight.X, bottomRight.Y)


        ' A new box has no CRS, so b.CRS being Nothing below means no box matched the service CRS.
        Dim b As New BruTile.Web.Wms.BoundingBox

        If Not Me.CurrentProvider.Data Is Nothing Then
            Dim bbs As List(Of BruTile.Web.Wms.BoundingBox) = Me.CurrentProvider.Data.Layer.BoundingBox
            For Each bb As BruTile.Web.Wms.BoundingBox In bbs
                If bb.CRS = Me.CurrentProvider.Data.CRS Then
                    b = bb
                End If
            Next
            If b.CRS Is Nothing Then
                b = Me.CurrentProvider.Data.Layer.BoundingBox(0)
            End If
            'grab right prj from layer
            projectionID = b.CRS.Split(":")(1)

            If Not report(25) Then
                Exit Sub
            End If

            If projectionID = 84 Then
                projectionID = 4326 ' + to BruTile parameter 'OGC:' + provider.Data.CRS
            End If
            ' Optimized mode lets the runtime decide whether a full collection is worth running
            ' now.
            System.GC.Collect(2, GCCollectionMode.Optimized)

            Dim utmProjection As Integer = 26900 + CommonFunctions.mUTMZone
            ' When the box is not in the zone code (26900 plus the zone), the service's own CRS
            ' code is parsed the same way, with 84 again mapped to 4326.
            If projectionID <> utmProjection Then
                Dim LRProjectionID As Integer = Me.CurrentProvider.Data.CRS.Split(":")(1)

                If LRProjectionID = 84 Then
                    LRProjectionID = 4326 ' + to BruTile parameter 'OGC:' + provider.Data.CRS

                End If

                ' Service CRS differs from the box CRS: screen and box corners are both
                ' reprojected into the service CRS, each screen coordinate goes to
                ' TileCalculator.Clip with the box's lower and upper value on that axis, and tiles
                ' are requested in the service CRS.
                If LRProjectionID <> projectionID Then

                    Dim tlUTM() As Double = GK_GDAL.GdalVector.ReprojectPoints(topLeft.X, topLeft.Y, utmProjection, LRProjectionID)


                    Dim brUTM() As Double = GK_GDAL.GdalVector.ReprojectPoints(bottomRight.X, bottomRight.Y, utmProjection, LRProjectionID)

                    'Now we have to reproject in the next level
                    Dim tlM() As Double = GK_GDAL.GdalVector.ReprojectPoints(b.MinX, b.MaxY, projectionID, LRProjectionID)
                    Dim brM() As Double = GK_GDAL.GdalVector.ReprojectPoints(b.MaxX, b.MinY, projectionID, LRProjectionID)
                    resultExtents.UpperLeftX = TileCalculator.Clip(tlUTM(0), tlM(0), brM(0)) 'TL
                    resultExtents.UpperLeftY = TileCalculator.Clip(tlUTM(1), brM(1), tlM(1)) 'TL
                    resultExtents.LowerRightX = TileCalculator.Clip(brUTM(0), tlM(0), brM(0)) 'LR
                    resultExtents.LowerRightY = TileCalculator.Clip(brUTM(1), brM(1), tlM(1)) 'LR
                    projectionID = LRProjectionID
                Else
                    Dim tlUTM() As Double = GK_GDAL.GdalVector.ReprojectPoints(topLeft.X, topLeft.Y, utmProjection, projectionID)
                    Dim brUTM() As Double = GK_GDAL.GdalVector.ReprojectPoints(bottomRight.X, bottomRight.Y, utmProjection, projectionID)

                    resultExtents.UpperLeftX = TileCalculator.Clip(tlUTM(0), b.MinX, b.MaxX) 'TL
                    resultExtents.UpperLeftY = TileCalculator.Clip(tlUTM(1), b.MinY, b.MaxY) 'TL
                    resultExtents.LowerRightX = TileCalculator.Clip(brUTM(0), b.MinX, b.MaxX) 'LR
                    resultExtents.LowerRightY = TileCalculator.Clip(brUTM(1), b.MinY, b.MaxY) 'LR
                End If
            Else
                ' Box already in the zone code: the screen corners are clipped without
                ' reprojection.
                resultExtents.UpperLeftX = TileCalculator.Clip(topLeft.X, b.MinX, b.MaxX) 'TL
                resultExtents.UpperLeftY = TileCalculator.Clip(topLeft.Y, b.MinY, b.MaxY) 'TL
                resultExtents.LowerRightX = TileCalculator.Clip(bottomRight.X, b.MinX, b.MaxX) 'LR

                resultExtents.LowerRightY = TileCalculator.Clip(bottomRight.Y, b.MinY, b.MaxY) 'LR
            End If
        End If

        Dim stitchedBasemap As Bitmap

        If report(40) Then
            Dim tiles As Tiles = Me._tileManager.GetTiles(resultExtents, rectangle, backgroundWorker, forcedResolution, projectionID)
            If report(50) Then
                ' Bitmaps is two-dimensional, so Length counts every tile: 3 by 2 gives 6 and is
                ' stitched, a single tile is cloned so the layer owns its own copy, and no tiles
                ' leave no layer.
                If tiles.Bitmaps.Length > 1 Then
                    stitchedBasemap = TileCalculator.StitchTiles(tiles.Bitmaps, Me._opacity)
                ElseIf tiles.Bitmaps.Length = 1 Then
                    stitchedBasemap = DirectCast(tiles.Bitmaps(0, 0).Clone(), Bitmap)
                Else
                    MessageBox.Show("Request did not return any tiles")
                    stitchedBasemap = Nothing
                End If

                If Not stitchedBasemap Is Nothing Then

                    If report(75) Then

                        Dim basemapgeoinfo(5) As Double

                        ' Tiles not in the zone code are warped via temp files. Tiles spanning x
                        ' 500000 to 510000 over 1000 pixels give ResX = -(500000 - 510000) / 1000
                        ' = 10; y 4000000 down to 3990000 over 1000 pixels gives ResY = -10.
                        If projectionID <> (26900 + CommonFunctions.mUTMZone) Then
                            Dim TempFiles As String()
                            TempFiles = SaveBasemapToTemp(stitchedBasemap)
                            Dim ResX As Double = -(tiles.TopLeftTile.UpperLeftX - tiles.BottomRightTile.LowerRightX) / stitchedBasemap.Width
                            Dim ResY As Double = -(tiles.TopLeftTile.UpperLeftY - tiles.BottomRightTile.LowerRightY) / stitchedBasemap.Height


                            If projectionID = 84 Then
                                projectionID = 4326

                            End If

                            ' Target code for the warp, built by adding the zone to 32600,
                            ' e.g. zone 17 gives 32617.
                            Dim imageProjectID As Integer = 32600 + CommonFunctions.mUTMZone

                            basemapgeoinfo = ReprojectBasemap(TempFiles(0), TempFiles(1), {tiles.TopLeftTile.UpperLeftX, tiles.TopLeftTile.UpperLeftY}, projectionID, imageProjectID, ResX, ResY)


                            ' Cancellation seen after warping leaves before the stitched bitmap is
                            ' disposed or the output is loaded.
                            If Not report(90) Then
                                Exit Sub
                            End If
                            stitchedBasemap.Dispose()
                            ' Image.FromFile keeps the file open until the image is disposed, so
                            ' the output stays locked while the layer holds it.
                            stitchedBasemap = Bitmap.FromFile(TempFiles(1))

                        Else
                            ' Already in the zone code: the bitmap is still written out, and the
                            ' placement array is filled in the order the layer code reads it: 0
                            ' left X, 1 pixel width, 3 top Y, 5 negative pixel height, 2 and 4
                            ' zero.
                            SaveBasemapToTemp(stitchedBasemap)
                            'set up basemap info
                            basemapgeoinfo(0) = tiles.TopLeftTile.UpperLeftX
                            basemapgeoinfo(1) = (tiles.BottomRightTile.LowerRightX - tiles.TopLeftTile.UpperLeftX) / stitchedBasemap.Width
                            basemapgeoinfo(2) = 0
                            basemapgeoinfo(3) = tiles.TopLeftTile.UpperLeftY
                            basemapgeoinfo(4) = 0
                            basemapgeoinfo(5) = -(tiles.TopLeftTile.UpperLeftY - tiles.BottomRightTile.LowerRightY) / stitchedBasemap.Height

                        End If

                        ' YResolution stores a positive height by negating element 5. With 1000
                        ' pixels at 10, RinM is 10000, so an upper-left X of 500000 gives
                        ' LowerRightX 510000 and CenterX 505000.
                        _baseMapLayer = New GK_RasterLayer()
                        With _baseMapLayer
                            .emBitmap = stitchedBasemap
                            .TagName = "BasemapLayer"
                            .RasterSource = Structures.LayerSource.WMSLayer
                            ' MapFrameExtentsChanged looks for this name in the display list.
                            .LayerName = Me.CurrentProvider.Data.Filename
                            .CanGetValue = False
                            .RasterWidth = stitchedBasemap.Width
                            .RasterHeight = stitchedBasemap.Height
                            .Visible = True
                            .XResolution = basemapgeoinfo(1)
                            .YResolution = -basemapgeoinfo(5)
                            .UpperLeftX = basemapgeoinfo(0)
                            .UpperLeftY = basemapgeoinfo(3)
                            Dim RinM As Double = (.RasterWidth * basemapgeoinfo(1))
                            Dim CinM As Double = (.RasterHeight * -basemapgeoinfo(5))
                            .LowerRightX = .UpperLeftX + RinM
                            .LowerRightY = .UpperLeftY - CinM
                            .Units = ""
                            .CenterX = .UpperLeftX + RinM * 0.5
                            .CenterY = .LowerRightY - CinM * 0.5
                        End With

                        ' Its result is not checked: if cancellation arrives now, _baseMapLayer is
                        ' already set, but BwDoWork marks the run cancelled, so the completion
                        ' handler restarts instead of adding it.
                        report(99)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used for every provider not named WMS. The screen extents go to
    ''' TileCalculator.ReprojectExtents with the 32600-based zone code, and tiles are requested with
    ''' code 4326. The stitched image is warped from 4326 to that zone code through temp files, with
    ''' checkpoints at 25, 40, 50, 60, 75, 90 and 99.
    ''' </summary>
    Private Sub StitchBasemapGeo(ByVal UTMExt As drawParameters, ByVal rectangle As Drawing.Rectangle, Optional ByVal backgroundWorker As BackgroundWorker = Nothing, Optional forcedResolution As Double = 0)

        Dim report As Func(Of Integer, Boolean) =
                Function(p)
                    backgroundWorker.ReportProgress(p)
                    If backgroundWorker.CancellationPending Then
                        Return False
                    Else
                        Return True
                    End If

                End Function


        If report(25) Then
            Dim Imageprojectid As Integer = 32600 + CommonFunctions.mUTMZone
            Dim GeoExtents As Extents = TileCalculator.ReprojectExtents(UTMExt, Imageprojectid)
            If report(40) Then
                Dim Tiles As Tiling.Tiles = Me._tileManager.GetTiles(GeoExtents, rectangle, backgroundWorker, forcedResolution, 4326)
                If report(50) Then
                    Dim stitchedBasemap As Bitmap
                    If Tiles.Bitmaps.Length > 1 Then
                        stitchedBasemap = TileCalculator.StitchTiles(Tiles.Bitmaps, 100)
                    Else
                        stitchedBasemap = Tiles.Bitmaps(0, 0)
                    End If
                    If report(60) Then
                        Dim TempFiles As String()
                        TempFiles = SaveBasemapToTemp(stitchedBasemap)

                        ' Resolutions come from the tile corners as in StitchBasemapWMS and are
                        ' computed before the bitmap is released.
                        Dim ResX As Double = -(Tiles.TopLeftTile.UpperLeftX - Tiles.BottomRightTile.LowerRightX) / stitchedBasemap.Width
                        Dim ResY As Double = -(Tiles.TopLeftTile.UpperLeftY - Tiles.BottomRightTile.LowerRightY) / stitchedBasemap.Height

                        stitchedBasemap.Dispose()
                        stitchedBasemap = Nothing

                        If report(75) Then
                            Dim basemapgeoinfo() As Double = ReprojectBasemap(TempFiles(0), TempFiles(1), {Tiles.TopLeftTile.UpperLeftX, Tiles.TopLeftTile.UpperLeftY}, 4326, Imageprojectid, ResX, ResY)

                            If report(90) Then

                                ' A Bitmap built from a path keeps the file open for its lifetime.
                                Dim b As New Bitmap(TempFiles(1))

                                _baseMapLayer = New GK_RasterLayer()
                                With _baseMapLayer
                                    .emBitmap = b
                                    .TagName = "BasemapLayer"
                                    .RasterSource = Structures.LayerSource.WMSLayer
                                    ' Named after the provider rather than a data file; this is
                                    ' the name MapFrameExtentsChanged looks for.
                                    .LayerName = Me.CurrentProvider.Name
                                    .CanGetValue = False
                                    .RasterWidth = b.Width
                                    .RasterHeight = b.Height
                                    .Visible = True
                                    .XResolution = basemapgeoinfo(1)
                                    .YResolution = -basemapgeoinfo(5)
                                    .UpperLeftX = basemapgeoinfo(0)
                                    .UpperLeftY = basemapgeoinfo(3)
                                    Dim RinM As Double = (.RasterWidth * basemapgeoinfo(1))
                                    Dim CinM As Double = (.RasterHeight * -basemapgeoinfo(5))
                                    .LowerRightX = .UpperLeftX + RinM
                                    .LowerRightY = .UpperLeftY - CinM
                                    .Units = ""
                                    .CenterX = .UpperLeftX + RinM * 0.5
                                    .CenterY = .LowerRightY - CinM * 0.5
                                End With

                                report(99)
                            End If

                        End If

                    End If


                End If
            End If


        End If

    End Sub


    ''' <summary>
    ''' Prepares input and output paths for a warp, in a Basemap_Snapshot subfolder of the temp
    ''' path, or the temp path itself if the subfolder cannot be created. Callers use element 0 as
    ''' the source and element 1 as the destination.
    ''' </summary>
    Function SaveBasemapToTemp(ByVal stitchedBasemap As Bitmap) As String()
        Dim tempFolder As String = Path.Combine(Path.GetTempPath, "Basemap_Snapshot")
        If Not Directory.Exists(tempFolder) Then
            Try
                Directory.CreateDirectory(tempFolder)
            Catch
                tempFolder = Path.GetTempPath
            End Try
        End If

        'clean old files
        Dim di As New DirectoryInfo(tempFolder)
        ' Every file in the subfolder is deleted on each call, including outputs named for other
        ' tabs; files that cannot be deleted, such as one held by a displayed bitmap, are skipped.
        ' The inequality check keeps the temp root from being emptied.
        If di.Exists AndAlso tempFolder <> Path.GetTempPath Then
            For Each fi As FileInfo In di.GetFiles
                Try
                    fi.Delete()
                Catch ex As Exception

                End Try
            Next
        End If


        Dim basemapWGS84 As String = tempFolder & Path.DirectorySeparatorChar & "BasemapWGS84.tiff"
        ' Written as TIFF to a fixed name, replacing the previous input.
        stitchedBasemap.Save(basemapWGS84, ImageFormat.Tiff)

        'Retrieve the tab name of the map
        Dim tabname As String = Me.Map.Parent.Text
        ' An empty parent caption falls back to the grandparent's, so each containing tab gets its
        ' own output name.
        If tabname = "" Then
            tabname = Me.Map.Parent.Parent.Text
        End If

        Dim basemapUTM As String = tempFolder & Path.DirectorySeparatorChar & "BasemapLayer-" & tabname & ".tiff"

        ' An older output of the same name is deleted first; a failure is only shown in a message
        ' box.
        Try
            If File.Exists(basemapUTM) Then
                File.Delete(basemapUTM)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return {basemapWGS84, basemapUTM}

    End Function

    ''' <summary>
    ''' Attaches srcProj, the top-left corner and the resolutions to the input file, warps it into
    ''' basemapUTM in dstProj and deletes the input. It returns the array from ReprojectRaster, read
    ''' by callers at indexes 0, 1, 3 and 5. outRes defaults to 0, since Nothing converts to 0 for
    ''' Double.
    ''' </summary>
    Function ReprojectBasemap(ByVal basemapWGS84 As String, ByVal basemapUTM As String, ByVal TL_UL() As Double, ByVal srcProj As Integer, ByVal dstProj As Integer, ByVal resX As Double, ByVal resY As Double, Optional ByVal outRes As Double = Nothing) As Double()

        GK_GDAL.GdalRaster.DefineRasterProjection(basemapWGS84, srcProj, TL_UL, resX, resY)

        'Reproject to UTM
        Dim res As GK_GDAL.GdalRaster.resample_type

        ' res is never assigned, so ReprojectRaster receives the enum's default value.
        Dim UTMGeoInfo() As Double = GK_GDAL.GdalRaster.ReprojectRaster(basemapWGS84, basemapUTM, srcProj, dstProj, Nothing, False, outRes, res)

        Try
            ' Only the input is removed; the stitch methods load the image from the output next.
            If File.Exists(basemapWGS84) Then
                File.Delete(basemapWGS84)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        Return UTMGeoInfo
    End Function


#End Region

End Class
#End If
