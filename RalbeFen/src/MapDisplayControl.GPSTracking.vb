Option Compare Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports RalbeFen.CommonFunctions
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Qios.DevSuite.Components
Imports ICSharpCode.SharpZipLib.Checksums

Partial Public Class MapDisplayControl
    Inherits UserControl

#Region "Creating Display Variables"

    Public OutPutResolution As Double = 3

    Public DrawParam As New drawParameters
    Private rbPen As New Pen(Color.Black)  'Band Selection Pen (Rubberbanding or box selection

#End Region


#Region "Creating Layer and Image Collections"


    ''' <summary>
    ''' GPS Position cursor
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PositionObject : Implements ICloneable, IDisposable
        'Used for sharing position object between units along with certain gps data

        'Fix Position
        ''' <summary>
        ''' Fix Status Boolean (valid fix = true)
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSFix As Boolean
        ''' <summary>
        ''' Fix Status 'valid string
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSStatus As String 'valid string
        ''' <summary>
        ''' Stated concrete number
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSStatusInt As GPSQuality  'stated concrete number
        ''' <summary>
        ''' Special Diff Info Status
        ''' </summary>
        ''' <remarks></remarks>
        Public DiffStatus As Boolean
        ''' <summary>
        ''' True if fix info is good or if bad then gga data present
        ''' </summary>
        ''' <remarks></remarks>
        Public GoodGPS As Boolean 'True if fix info is good or if bad then gga data present'
        ''' <summary>
        ''' Date of given fix
        ''' </summary>
        ''' <remarks></remarks>
        Public DateOfFix As DateTime
        ''' <summary>
        ''' Time of given fix
        ''' </summary>
        ''' <remarks></remarks>
        Public TimeOfFix As DateTime
        'Raw Data
        ''' <summary>
        ''' Latitude of given fix
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSLat As Double
        ''' <summary>
        ''' Longitude of given fix
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSLon As Double
        ''' <summary>
        ''' Easting of given fix
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSEasting As Double
        ''' <summary>
        ''' Northing of given fix
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSNorthing As Double
        ''' <summary>
        ''' Altitude of given fix
        ''' </summary>
        ''' <remarks></remarks>
        Public GPSAltitude As Double ' Altitude of center

        'Post Procssed Cursor Positions
        ''' <summary>
        ''' X Position in the mapping window in screen units (easting based)
        ''' </summary>
        ''' <remarks></remarks>
        Public AppPosX As Double 'X Position in the mapping window in screen units (easting based)
        ''' <summary>
        ''' Y Position in the mapping window in screen units (northing based)
        ''' </summary>
        ''' <remarks></remarks>
        Public AppPosY As Double 'Y Position in the mapping window in screen units (northing based)

        'Post Procssed Swath Positions
        ''' <summary>
        ''' Speed corrected left swath x, easting based model position in meters
        ''' </summary>
        ''' <remarks></remarks>
        Public LeftSwathOffsetX As Double 'Speed corrected left swath x, easting based model position in meters
        ''' <summary>
        ''' Speed corrected left swath y, northing based model position in meters
        ''' </summary>
        ''' <remarks></remarks>
        Public LeftSwathOffsetY As Double 'Speed corrected left swath y, northing based model position in meters
        ''' <summary>
        ''' Speed corrected right swath x, easting based model position in meters
        ''' </summary>
        ''' <remarks></remarks>
        Public RightSwathOffsetX As Double 'Speed corrected right swath x, easting based model position in meters
        ''' <summary>
        ''' Speed corrected right swath y, northing based model position in meters
        ''' </summary>
        ''' <remarks></remarks>
        Public RightSwathOffsetY As Double 'Speed corrected right swath y, northing based model position in meters

        ''' <summary>
        ''' Speed corrected Mark position x, easting based model position in meters
        ''' </summary>
        ''' <remarks></remarks>
        Public MarkOffsetPosX As Double 'Speed corrected Mark position x, easting based model position in meters
        ''' <summary>
        ''' Speed corrected Mark position y, northing based model position in meters
        ''' </summary>
        ''' <remarks></remarks>
        Public MarkOffsetPosY As Double 'Speed corrected Mark position y, northing based model position in meters

        'Local Grid Offsets Set by Local Grid Calibration Application
        ''' <summary>
        ''' Local grid cal
        ''' </summary>
        ''' <remarks></remarks>
        Public LocalGridX As Double
        ''' <summary>
        ''' Local grid cal
        ''' </summary>
        ''' <remarks></remarks>
        Public LocalGridY As Double
        'Post Procssed Speed
        ''' <summary>
        ''' Vehicle Velocity
        ''' </summary>
        ''' <remarks></remarks>
        Public Speed As Single
        ''' <summary>
        ''' Speed in meters / sec (used for measuring drive times or speed pipe length with diameter)
        ''' </summary>
        ''' <remarks></remarks>
        Public TravelSpeedInPerSec As Double 'In Meters per sec (used for measuring drive times or speed pipe length with diamater)
        ''' <summary>
        ''' Heading of vehicle
        ''' </summary>
        ''' <remarks></remarks>
        Public Heading As Single

        'Diff GPS
        ''' <summary>
        ''' Diff Age in seconds
        ''' </summary>
        ''' <remarks></remarks>
        Public DiffAge As Single 'Diff Age in Seconds
        ''' <summary>
        ''' NumSats in view
        ''' </summary>
        ''' <remarks></remarks>
        Public NumSats As Double
        ''' <summary>
        ''' Diff Source
        ''' </summary>
        ''' <remarks></remarks>
        Public DiffSource As String

        'Sat Data Arrays 
        ''' <summary>
        ''' Which sats are being used to get fix
        ''' </summary>
        ''' <remarks></remarks>
        Public SatsInUse() As Integer
        ''' <summary>
        ''' Elevation of each sat in view
        ''' </summary>
        ''' <remarks></remarks>
        Public SatElevation() As Integer
        ''' <summary>
        ''' Azimuth of each sat in view
        ''' </summary>
        ''' <remarks></remarks>
        Public SatAzimuth() As Integer
        ''' <summary>
        ''' Signal to noise ratio for each sat in view (not correct in all gps's or all modes
        ''' </summary>
        ''' <remarks></remarks>
        Public SatSigStrength() As Integer

        ''' <summary>
        ''' Pass DevL_Time to display.  MobileMapperDevice grabs it
        ''' </summary>
        ''' <remarks></remarks>
        Public LastDataArrivedTime As Integer
        ''' <summary>
        ''' Reason the position is flagged as bad GPS
        ''' </summary>
        ''' <remarks></remarks>
        Public BadGPSCriteria As String

        'Positional Errors
        ''' <summary>
        ''' Allows GPS dilution reporting in main map area
        ''' </summary>
        ''' <remarks></remarks>
        Public PDOP As Single 'number (Multiply by -1 when sending to Unit)  Pos Dilution Of Precision.  Allows GPS dilution reporting in main map area
        ''' <summary>
        ''' Easting dilution of precision
        ''' </summary>
        ''' <remarks></remarks>
        Public HDOP As Single 'number (Multiply by -1 when sending to Unit)  Easting Dilution Of Precision
        ''' <summary>
        ''' Vertical dilution of precision or northing dilution of precision
        ''' </summary>
        ''' <remarks></remarks>
        Public VDOP As Single 'number  Vertical dilution of precision.  Returned from CalcDOP
        ''' <summary>
        ''' From LatLonCal.CalcErrorProb.  This is 2D
        ''' </summary>
        ''' <remarks></remarks>
        Public HorizErrorEst As Single 'From LatLonCal.CalcErrorProb.  This is 2D
        ''' <summary>
        ''' From LatLonCal.CalcErrorProb.  This is 1D
        ''' </summary>
        ''' <remarks></remarks>
        Public VerticalErrorEst As Single 'From LatLonCal.CalcErrorProb.  This is 1D
        ''' <summary>
        ''' From LatLonCal.CalcErrorProb
        ''' </summary>
        ''' <remarks></remarks>
        Public PosErrorEst As Single 'From LatLonCal.CalcErrorProb()
        ''' <summary>
        ''' Units from CalcErrorProb
        ''' </summary>
        ''' <remarks></remarks>
        Public ErrorEstUnit As UOM.LinearMeasureUnit 'Units from CalcErrorProb
        'States if the GGA reading coming in is flag bad but the criteria in MapControl is satisifed then continue logging.
        ''' <summary>
        ''' States if the GGA reading coming in is flag bad but the criteria in MapControl is satisifed then continue logging.
        ''' </summary>
        ''' <remarks></remarks>
        Public ContinueLogWithPoorGPS As Boolean

        'GKSB1_V20 Status (bits set in GKSB1_V20_Status, ignored elsewhere to preserve backward compatability)
        ''' <summary>
        ''' 0 - Task in Progress
        ''' 1 - GKSB1_V20 Fix status
        ''' 2 - GKSB1_V20 Diff status
        ''' 3 - GKSB1_V20 DR Status
        ''' 4 - Below 10 SNR
        ''' 5 - 5 devices off (3 at DTM 4 at Unit??)
        ''' 6 - 1 device left
        ''' 7 - all device off
        ''' 8 - Panic Kill in Progress
        ''' 9 - Panic Done (only one kill allowed!)
        ''' 10 - Log Ready (false =battery dying or module left!)
        ''' </summary>
        ''' <remarks></remarks>
        Public GKSB1_V20Status() As Boolean   'bits set in GKSB1_V20_Status, ignored elsewhere to preserve backward compatability
        'Mark Accept
        ''' <summary>
        ''' True if position meets quality criteria set in MapComponent
        ''' </summary>
        ''' <remarks></remarks>
        Public PositionMeetsQualityCriteria As Boolean 'True if position meets quality criteria set in MapComponent'

        'CrC Errors
        ''' <summary>
        ''' How many CRC read errors (1min window)
        ''' </summary>
        ''' <remarks></remarks>
        Public CRCErrorsLastMinute As Integer 'How many CRC read errors (1min window)

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim IsClone As PositionObject
            IsClone = New PositionObject
            With IsClone
                .AppPosX = AppPosX
                .AppPosY = AppPosY
                .BadGPSCriteria = BadGPSCriteria
                .DateOfFix = DateOfFix
                .DiffAge = DiffAge
                .DiffSource = DiffSource
                .DiffStatus = DiffStatus
                .GKSB1_V20Status = GKSB1_V20Status
                .GoodGPS = GoodGPS
                .GPSAltitude = GPSAltitude
                .GPSEasting = GPSEasting
                .GPSFix = GPSFix
                .GPSLat = GPSLat
                .GPSLon = GPSLon
                .GPSNorthing = GPSNorthing
                .GPSStatus = GPSStatus
                .GPSStatusInt = GPSStatusInt
                .HDOP = HDOP
                .Heading = Heading
                .LastDataArrivedTime = LastDataArrivedTime
                .LeftSwathOffsetX = LeftSwathOffsetX
                .LeftSwathOffsetY = LeftSwathOffsetY
                .LocalGridX = LocalGridX
                .LocalGridY = LocalGridY
                .MarkOffsetPosX = MarkOffsetPosX
                .MarkOffsetPosY = MarkOffsetPosY
                .NumSats = NumSats
                .PDOP = PDOP
                .PositionMeetsQualityCriteria = PositionMeetsQualityCriteria
                .RightSwathOffsetX = RightSwathOffsetX
                .RightSwathOffsetY = RightSwathOffsetY
                .SatAzimuth = SatAzimuth
                .SatElevation = SatElevation
                .SatSigStrength = SatSigStrength
                .SatsInUse = SatsInUse
                .Speed = Speed
                .TimeOfFix = TimeOfFix
                .TravelSpeedInPerSec = TravelSpeedInPerSec
                .VDOP = VDOP
                .HorizErrorEst = HorizErrorEst
                .VerticalErrorEst = VerticalErrorEst
                .PosErrorEst = PosErrorEst
                .ErrorEstUnit = ErrorEstUnit
                .ContinueLogWithPoorGPS = ContinueLogWithPoorGPS
                .CRCErrorsLastMinute = CRCErrorsLastMinute
            End With
            Return IsClone
        End Function
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' 'used for clearing
    ''' </summary>
    ''' <remarks></remarks>
    Public Class GPSDataInfo
        'Possible Input Types
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public GGAPresent As Boolean 'used for clearing
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public RMCPresent As Boolean 'used for clearing
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public VTGPresent As Boolean 'used for clearing
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public ZDAPresent As Boolean 'used for clearing
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public GSAPresent As Boolean 'used for clearing
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public GSVPresent As Boolean 'used for clearing
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public GSTPresent As Boolean 'used for clearing
        ''' <summary>
        ''' used for clearing
        ''' </summary>
        ''' <remarks></remarks>
        Public GarminRMEPresent As Boolean 'used for clearing

    End Class

#End Region

#Region " Stream out and in a map layout for saving "
    ' Binary serialization : bind each item to a file as binary
    ' used to save and load different layouts
    ' To Serialize use mLayout.GetLayout(BoundMap)
    ' To deserialize use mlayout.LoadLayout(MapDisplayControl)

    <Serializable()> _
    Public Class MapLayout
        Private Drawings As List(Of String)
        Private DrawingsVis() As Boolean
        Private DRasters As List(Of String)
        Private DRastersVis() As Boolean
        Private MDRasters As List(Of String)
        Private MDRastersVis() As Boolean
        Private DisplayRect As Extents

        Public Sub GetLayout(ByVal BoundMap As MapDisplayControl)
            Dim i As Integer = 0
            Drawings = BoundMap.GetDrawingLayerList
            If Not Drawings Is Nothing Then
                ReDim DrawingsVis(Drawings.Count)
                For Each item In Drawings

                    DrawingsVis(i) = BoundMap.IsLayerSetToVisible(Drawings.Item(i).ToString)
                    i += 1
                Next
            End If
            i = 0
            DRasters = BoundMap.GetDataRasterList
            If Not DRasters Is Nothing Then
                ReDim DRastersVis(DRasters.Count - 1)
                For Each item In DRasters
                    DRastersVis(i) = BoundMap.IsLayerSetToVisible(DRasters.Item(i))
                    i += 1
                Next
            End If
            i = 0
            MDRasters = BoundMap.GetDisplayRasterList
            If Not MDRasters Is Nothing Then
                ReDim MDRastersVis(MDRasters.Count - 1)
                For Each item In MDRasters
                    MDRastersVis(i) = BoundMap.IsLayerSetToVisible(MDRasters.Item(i))
                    i += 1
                Next
            End If
            DisplayRect = New Extents
            DisplayRect.UpperLeftX = BoundMap.DrawParam.grScaleLeft
            DisplayRect.UpperLeftY = BoundMap.DrawParam.grScaleTop
            DisplayRect.LowerRightX = BoundMap.DrawParam.grScaleRight
            DisplayRect.LowerRightY = BoundMap.DrawParam.grScaleBottom

        End Sub

        Public Sub LoadLayout(ByVal DestMap As MapDisplayControl)
            With DisplayRect
                DestMap.ScaleMapToRectangle(.UpperLeftX, .UpperLeftY, .LowerRightX, .LowerRightY, True, True)
            End With
            Dim item As String
            If Not Drawings Is Nothing Then
                For Each item In Drawings
                    If System.IO.File.Exists(item) Then
                        Select Case System.IO.Path.GetExtension(item).ToUpper
                            Case ".shp"
                                DestMap.LoadSHP(item)
                            Case ".GKT_YLD"
                                DestMap.LoadWinMobileYieldLog(item)
                            Case Else
                        End Select
                    End If
                Next
            End If
            If Not MDRasters Is Nothing Then
                For Each item In MDRasters
                    If System.IO.File.Exists(item) Then
                        Select Case System.IO.Path.GetExtension(item).ToUpper
                            Case ".TIF"
                                DestMap.LoadGeoTIF(item)
                            Case ".BMP"
                                DestMap.LoadGeoBMP(item)
                            Case ".SID"
                                DestMap.LoadSIDFile(item)
                            Case ".ECW"
                                'Not Supported
                        End Select
                    End If
                Next
            End If
            If Not DRasters Is Nothing Then
                For Each item In DRasters
                    If System.IO.File.Exists(item) Then
                        Select Case System.IO.Path.GetExtension(item).ToUpper
                            Case ".GRD"
                                DestMap.LoadSurferGrid(item)
                            Case ".TIF"
                                DestMap.LoadGeoTIF(item)
                            Case ".BMP"
                                DestMap.LoadGeoBMP(item)
                        End Select
                    End If
                Next
            End If
            DestMap.DrawMap()
        End Sub
    End Class


    Public Sub SaveMapLayout(ByVal FileName As String)
        Dim formatter As New BinaryFormatter()
        Dim mLayout As New MapLayout
        FileName = Path.ChangeExtension(FileName, ".GKT_MAP")
        Dim Stream As New FileStream(FileName, FileMode.Create)
        mLayout.GetLayout(Me)
        Stream.Position = 0
        formatter.Serialize(Stream, mLayout)
        Stream.Close()
    End Sub

    Public Sub LoadMapLayout(ByVal FileName As String)
        Dim formatter As New BinaryFormatter()
        formatter.Binder = New SavedFileBinder(GetType(MapLayout), GetType(Extents), GetType(List(Of String)))
        FileName = Path.ChangeExtension(FileName, ".GKT_MAP")
        Dim Stream As New FileStream(FileName, FileMode.Open)
        Try
            Stream.Position = 0
            Dim mLayout As MapLayout
            mLayout = formatter.Deserialize(Stream)
            mLayout.LoadLayout(Me)
            Stream.Close()
        Catch ex As Exception
            MessageBox.Show("Error Loading Layout")
            Stream.Close()
        End Try

    End Sub


    'Only the types that the saved file holds may be read back (layout, thematic ranges)
    Private Class SavedFileBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        Private ReadOnly FileTypes() As Type
        Public Sub New(ByVal ParamArray FileTypes() As Type)
            Me.FileTypes = FileTypes
        End Sub
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName)
            If t IsNot Nothing AndAlso Array.IndexOf(FileTypes, t) >= 0 Then
                Return t
            End If
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in file: " & typeName)
        End Function
    End Class

    Private rbstartPosX As Double
    Private rbstartPosY As Double
    Private rbstartPosConvX As Double
    Private rbstartPosConvY As Double
    Private SelStartCoor As PointF
    Private SelStopCoor As PointF
#End Region

#Region "Setting up the map background"
    Private mIsMapScaled As Boolean = False    'keeps track of whether the map is opened up yet or not

#Region "Setting Up Extents"
    ''' <summary>
    ''' Boundaries of what is being displayed
    ''' </summary>
    ''' <remarks></remarks>
    Public DataExt As New Extents    'Boundaries of what is being displayed
    Public MarkExt As New Extents
    Public MapExt As New Extents     'Boundaries set by user when scaled
#End Region

    'Used for loading file info into main map
    Private TempPolys(0) As GK_Polygon
    Private TempQMPoints(0) As GK_Point

    Private mMarkSaveRequiresConfirm As Boolean = True
    Public Property MarkSaveRequiresConfirm() As Boolean
        Get
            Return mMarkSaveRequiresConfirm
        End Get
        Set(ByVal value As Boolean)
            mMarkSaveRequiresConfirm = value
        End Set
    End Property

#End Region

    Private _HelperLine As String = ""
    ' HelperLine is declared twice; the copy in MapDisplayControl.ControlProperties.vb is the one built.
#If False Then
    Public Property HelperLine() As String
        Get
            Return _HelperLine
        End Get
        Set(ByVal value As String)
            _HelperLine = value.ToLower
        End Set
    End Property
#End If
    Private _AddObjectOnDraw As Boolean = True

    Public Delegate Sub ActiveLayerChangedEventHandler(ByVal LayerName As String)
    Public Delegate Sub BadGPSEventHandler(ByVal Reason As String)
    Public Delegate Sub CircleRadiusEventHandler(ByVal Radius As Double)
    Public Delegate Sub ClosestDrawingEventHandler(ByVal LayerName As String, ByVal ObjectIndex As Integer, ByVal ObjectType As String, ByVal DrawingObj As GK_DrawingObject)
    Public Delegate Sub DrawingCompletedEventHandler()
    Public Delegate Sub EditingDrawingEventHandler()
    Public Delegate Sub FindDrawingSettingChangedEventHandler(ByVal Value As Boolean, ByVal SelectionMode As Structures.ObjectSelectionOperator)

    Public Enum CellMergeMethod As Integer
        Minimum = 0
        Maximum = 1
        Average = 2
        Center = 3
    End Enum

#Region "Scaling and Resize Code"
    Private Sub MapDisplayControl_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs) Handles Me.Invalidated
        Using g As Graphics = MapPicture.CreateGraphics
            g.DrawImage(OSB, 0, 0, Me.ClientRectangle, GraphicsUnit.Pixel)
        End Using

        If Not _EditPoint Is Nothing Then
            _EditPoint.Draw(DrawParam)
        End If
        If Not _EditPointZ Is Nothing Then
            _EditPointZ.Draw(DrawParam)
        End If
        If Not _EditPolyLine Is Nothing Then
            _EditPolyLine.Draw(DrawParam)
        End If
        If Not _EditPolygon Is Nothing Then
            _EditPolygon.Draw(DrawParam)
        End If
        If Not _EditPolyPolygon Is Nothing Then
            _EditPolyPolygon.Draw(DrawParam)
        End If
        If Not CurrTempObj Is Nothing Then
            Using g As Graphics = MapPicture.CreateGraphics
                CurrTempObj.Draw(g)
            End Using
        End If
    End Sub

    Private Sub MapDisplayControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        MapPicture.Height = Me.Height
        MapPicture.Width = Me.Width
        If MapPicture.Width > 1 And MapPicture.Height > 1 Then
            If mIsMapScaled Then
                'resize the opening scale
                MapPicture.Image = Nothing
                InitDisplay(MapPicture.Width, MapPicture.Height)
                ScaleMapDisplay(DrawParam.grScaleLeft, DrawParam.grScaleTop, MapPicture.Width / DrawParam.MetersPerGraphicsPixX, MapPicture.Height / DrawParam.MetersPerGraphicsPixY)
                DrawMap()
            Else
                MapPicture.Image = Nothing
                InitDisplay(MapPicture.Width, MapPicture.Height)
            End If
        End If

    End Sub

#End Region

#Region "Creattion and Disposal"

    Public Sub New()
        MyBase.New()
        UOMConvert = New UOM
        InitializeComponent()
        DrawingCollection = New DrawingLayers
        RasterCollection = New RasterLayers(Me)
        SelectedDrawingObjects = New SelectedDrawingsCollection
        GPSCurs = New GPSCursor
        GPSCurs.FillColor = Color.LimeGreen
        GPSCurs.PenColor = Color.Black
        GPSCurs.DrawWidth = 1
        GPSCurs.IconSize = 20

        _ItemsToDrawOnCursorMoveLayer = New Collections.Generic.List(Of String)
        _ItemsToDrawOnCursorMoveList = New Collections.Generic.List(Of Generic.List(Of Integer))
        GP = New RalbeFen.Geodesy.GeodeticCalculator

    End Sub


#End Region

#Region "Marking Code Region"
    Public Sub StopMark()
        Dim LayerType As String = ""
        Dim FeatureNum As Integer
        Dim DrawLayer As GK_DrawingLayer
        Dim LayerInfo As Structures.LayerSource
        If Marking Then
            Marking = False
            Dim DBasePath As String
            Dim TempLayerStatus As Boolean
            Dim SHPFile As New SHPFileOps
            If GetLayerInfo(mMarkDestLayer, LayerType, LayerInfo) = -1 Then
                'Layer doesn't exist so create it
                LoadSHP(mMarkDestLayer)
                GetLayerInfo(mMarkDestLayer, LayerType, LayerInfo)
                DrawLayer = DrawingCollection.Item(mMarkDestLayer)
            Else
                DrawLayer = DrawingCollection.Item(mMarkDestLayer)
            End If
            TempLayerStatus = DrawLayer.IsDirty
            Dim DrawingAttribs As New DrawingAttributes
            DrawingAttribs.GetFromFile(mMarkDestLayer)

            Select Case MarkTypeString
                Case "Point"
                    With MarkPoint
                        FeatureNum = AddPoint(mMarkDestLayer, .Vertices(0).X, .Vertices(0).Y, RGBQuadToColor(DrawingAttribs.DrawingLineColor), RGBQuadToColor(DrawingAttribs.DrawingFillColor), DrawingAttribs.DrawingLineWidth)
                    End With
                    AddDBRec(mMarkDestLayer, FeatureNum, MarkPoint.Vertices(0).Z, CurrPos.GPSStatusInt, CurrPos.HDOP, CurrPos.VDOP)
                    SHPFile.OpenSHPFile(mMarkDestLayer, mUTMZone, False)
                    SHPFile.WritePoint(MarkPoint)
                    DBasePath = Path.ChangeExtension(mMarkDestLayer, ".dbf")
                    SHPFile.DBF.SaveDataTableToDBaseIV(DBasePath, DrawLayer.LayerDataTable, True)
                    SHPFile.CloseSHPFiles()
                    SHPFile = Nothing
                    DrawMap()
                    FirstMarkPoint = True
                    MarkPoint = Nothing
                Case "PolyLine"
                    With MarkLine
                        FeatureNum = AddPolyLine(mMarkDestLayer, .Vertices, RGBQuadToColor(DrawingAttribs.DrawingLineColor), RGBQuadToColor(DrawingAttribs.DrawingFillColor), DrawingAttribs.DrawingLineWidth)
                    End With
                    SHPFile.OpenSHPFile(mMarkDestLayer, mUTMZone, False)
                    SHPFile.WritePolyLine(MarkLine)
                    AddDBRec(mMarkDestLayer, FeatureNum, 0, 0, 0, 0)
                    DBasePath = Path.ChangeExtension(mMarkDestLayer, ".dbf")
                    SHPFile.DBF.SaveDataTableToDBaseIV(DBasePath, DrawLayer.LayerDataTable, True)
                    SHPFile.CloseSHPFiles()
                    SHPFile = Nothing
                    DrawMap()
                    FirstMarkPoint = False
                    MarkLine = Nothing
                Case "Polygon"
                    Dim Area As Double
                    With MarkPolygon
                        Area = CalcPolygonArea(.Vertices, MarkPolygon.Centroid)
                        If Area < 0 Then
                            Array.Reverse(.Vertices, 0, .Vertices.Length)
                            Area *= -1
                        End If
                        FeatureNum = AddPolygon(mMarkDestLayer, .Vertices, RGBQuadToColor(DrawingAttribs.DrawingLineColor), RGBQuadToColor(DrawingAttribs.DrawingFillColor), DrawingAttribs.DrawingLineWidth)
                    End With
                    SHPFile.OpenSHPFile(mMarkDestLayer, mUTMZone, False)
                    SHPFile.WritePolygon(MarkPolygon)
                    AddDBRec(mMarkDestLayer, FeatureNum, 0, 0, 0, 0)
                    DBasePath = Path.ChangeExtension(mMarkDestLayer, ".dbf")
                    SHPFile.DBF.SaveDataTableToDBaseIV(DBasePath, DrawLayer.LayerDataTable, True)
                    SHPFile.CloseSHPFiles()
                    SHPFile = Nothing
                    DrawMap()
                    FirstMarkPoint = False
                    MarkPolygon = Nothing

            End Select
            DrawLayer.IsDirty = TempLayerStatus
        Else
            MarkPoint = Nothing
            MarkLine = Nothing
            MarkPolygon = Nothing
            Marking = False
        End If
    End Sub 'Completes the mark point

    Private Sub MarkDataUpdate(ByVal Pos As MapDisplayControl.PositionObject)
        If Not Pos Is Nothing Then
            Dim GoodPos As Boolean
            Dim NumOfVerts As Integer
            Dim CurTime As Long
            Dim CursX As Double = CurrPos.MarkOffsetPosX
            Dim CursY As Double = CurrPos.MarkOffsetPosY
            CurTime = Environment.TickCount
            If CurrPos.PositionMeetsQualityCriteria And Pos.BadGPSCriteria <> "No Comm from GPS Port" Then
                GoodPos = True
            End If
            If Marking And Not mMarkPaused And GoodPos Then
                Select Case MarkType
                    Case Structures.DrawObjectType.Point
                        If MarkPoint Is Nothing Then
                            MarkPoint = New GK_Point
                        End If
                        With MarkPoint
                            .Vertices(0).X = CurrPos.GPSEasting
                            .Vertices(0).Y = CurrPos.GPSNorthing
                            .Vertices(0).Z = CurrPos.GPSAltitude
                            .UpperLeftX = CurrPos.GPSEasting
                            .LowerRightX = CurrPos.GPSEasting
                            .LowerRightY = CurrPos.GPSNorthing
                            .UpperLeftY = CurrPos.GPSNorthing
                            MarkExt.UpperLeftX = .UpperLeftX
                            MarkExt.LowerRightX = .LowerRightX
                            MarkExt.LowerRightY = .LowerRightY
                            MarkExt.UpperLeftY = .UpperLeftY
                            .Draw(DrawParam)
                        End With
                        BeepChord()
                        StopMark()
                    Case Structures.DrawObjectType.PolyLine
                        If MarkLine Is Nothing Then
                            MarkLine = New GK_PolyLine
                        End If
                        NumOfVerts = MarkLine.Vertices.GetUpperBound(0) + 1
                        If CurTime - LastMarkUpdateTime > _MarkInterval Then
                            With MarkLine
                                If Pos.Speed > MinMarkingSpeed Then
                                    If FirstMarkPoint Then
                                        .Vertices(0).X = CursX
                                        .Vertices(0).Y = CursY
                                        .Vertices(0).Z = CurrPos.GPSAltitude
                                        .UpperLeftX = CursX
                                        .UpperLeftY = CursY
                                        .LowerRightX = CursX
                                        .LowerRightY = CursY
                                    Else
                                        ReDim Preserve .Vertices(NumOfVerts)
                                        .Vertices(NumOfVerts).X = CursX
                                        .Vertices(NumOfVerts).Y = CursY
                                        .Vertices(NumOfVerts).Z = CurrPos.GPSAltitude
                                        .LoadNumPointsPerPoly = {0}
                                    End If
                                    .UpperLeftX = Min(CursX, .UpperLeftX)
                                    .LowerRightX = Max(CursX, .LowerRightX)
                                    .LowerRightY = Min(CursY, .LowerRightY)
                                    .UpperLeftY = Max(CursY, .UpperLeftY)
                                    MarkExt.UpperLeftX = .UpperLeftX
                                    MarkExt.LowerRightX = .LowerRightX
                                    MarkExt.LowerRightY = .LowerRightY
                                    MarkExt.UpperLeftY = .UpperLeftY
                                    FirstMarkPoint = False
                                End If
                                LastMarkUpdateTime = CurTime
                                If NumOfVerts > 2 And Not DrawThreadBusy Then

                                    MarkLine.Draw(DrawParam)
                                End If
                            End With
                        Else
                            If NumOfVerts > 2 And Not DrawThreadBusy Then

                                MarkLine.Draw(DrawParam)
                            End If
                        End If
                    Case Structures.DrawObjectType.Polygon
                        If MarkPolygon Is Nothing Then
                            MarkPolygon = New GK_Polygon
                        End If
                        NumOfVerts = MarkPolygon.Vertices.GetUpperBound(0) + 1
                        If CurTime - LastMarkUpdateTime > _MarkInterval Then
                            With MarkPolygon
                                If Pos.Speed > MinMarkingSpeed Then
                                    If FirstMarkPoint Then
                                        .Vertices(0).X = CursX
                                        .Vertices(0).Y = CursY
                                        .Vertices(0).Z = CurrPos.GPSAltitude
                                        .UpperLeftX = CursX
                                        .UpperLeftY = CursY
                                        .LowerRightX = CursX
                                        .LowerRightY = CursY
                                    Else
                                        ReDim Preserve .Vertices(NumOfVerts)
                                        .Vertices(NumOfVerts).X = CursX
                                        .Vertices(NumOfVerts).Y = CursY
                                        .Vertices(NumOfVerts).Z = CurrPos.GPSAltitude
                                    End If
                                    .UpperLeftX = Min(CursX, .UpperLeftX)
                                    .LowerRightX = Max(CursX, .LowerRightX)
                                    .LowerRightY = Min(CursY, .LowerRightY)
                                    .UpperLeftY = Max(CursY, .UpperLeftY)
                                    MarkExt.UpperLeftX = .UpperLeftX
                                    MarkExt.LowerRightX = .LowerRightX
                                    MarkExt.LowerRightY = .LowerRightY
                                    MarkExt.UpperLeftY = .UpperLeftY
                                    FirstMarkPoint = False
                                End If

                                If NumOfVerts > 2 And Not DrawThreadBusy Then
                                    MarkPolygon.Draw(DrawParam)
                                End If
                                LastMarkUpdateTime = CurTime
                            End With
                        Else
                            If NumOfVerts > 2 And Not DrawThreadBusy Then
                                MarkPolygon.Draw(DrawParam)
                            End If
                        End If
                    Case Else
                End Select
            End If
        End If
    End Sub 'adds marked info to the layer


#End Region


#Region "Function collection for working with Swath Polygons"

    'Like mark this is a log of swath information but in this case it is going to log lat lon pairs for left and right swath
    'also create line work polylayers
    Public Sub StartSwathLogging(ByVal SHPFileName As String)
        If Not IsMapScaled Then
            ScaleToExtents()
        End If
        If Not CurrPos Is Nothing Then
            If Not SPLogging Then
                SWPPrevLSP.X = CurrPos.LeftSwathOffsetX
                SWPPrevLSP.Y = CurrPos.LeftSwathOffsetY
                SWPPrevRSP.X = CurrPos.RightSwathOffsetX
                SWPPrevRSP.Y = CurrPos.RightSwathOffsetY
                SwathPolyLayer = SHPFileName
                If GetAccessToDrawing(SHPFileName) Is Nothing Then
                    LoadSHP(SHPFileName)
                End If

                SPSHP = New SHPFileOps
                SPSHP.OpenSHPFile(SHPFileName, mUTMZone, True)
                SPLogging = True
            End If
        End If
    End Sub

    Public Sub StopSwathLogging()
        If SPLogging Then
            SPLogging = False
            Do : Loop While SwathThreadBusy
            SPSHP.CloseSHPFiles()
            SPSHP = Nothing
        End If
    End Sub

    Public Sub LoadSwathDBValues(ByVal SPDBFields() As String, ByVal SPDBVals() As Object)
        mSPDBFields = SPDBFields
        mSPDBVals = SPDBVals
    End Sub

#End Region

#Region "Code to Stub for Multi Threaded Classes"
    Private Sub ws_Progress(ByVal ProcessDescription As String, ByVal ProcessProgress As Integer, ByVal TotalProgress As Integer) Handles ws.Progress
        If prgFrm Is Nothing Then
            prgFrm = New frmProgress
        End If
        prgFrm.ProgressBar1.Value = ProcessProgress
        prgFrm.Label1.Text = "Total Process: " & TotalProgress & "%  " & ProcessDescription
        RaiseEvent Progress(ProcessDescription, ProcessProgress)
        Application.DoEvents()
    End Sub
    Private Sub wsTri_Progress(ByVal Process As String, ByVal Progress As Integer) Handles srfTriangulation.Progress
        If prgFrm Is Nothing Then
            prgFrm = New frmProgress
            prgFrm.Show()
        Else
            prgFrm.Show()
        End If
        prgFrm.ProgressBar1.Value = Progress
        prgFrm.Label1.Text = Process
        RaiseEvent Progress(Process, Progress)
        If Progress = 0 Then

            prgFrm.Label1.Text = ""
            prgFrm.Hide()
        End If
        Application.DoEvents()
    End Sub

    Private Sub srfInverseDistance_GridProgress(ByVal Process As String, ByVal Progress As Integer) Handles srfInverseDistance.GridProgress
        If prgFrm Is Nothing Then
            prgFrm = New frmProgress
            prgFrm.Show()
        Else
            prgFrm.Show()
        End If
        prgFrm.ProgressBar1.Value = Progress
        prgFrm.Label1.Text = Process
        RaiseEvent Progress(Process, Progress)
        If Progress = 0 Then

            prgFrm.Label1.Text = ""
            prgFrm.Hide()

        End If
        Application.DoEvents()
    End Sub

    Private Sub GKYld_Progress(ByVal CurrentProgress As Integer) Handles GKYld.Progress
        If prgFrm Is Nothing Then
            prgFrm = New frmProgress
            prgFrm.Show()
        End If
        prgFrm.ProgressBar1.Value = CurrentProgress
        prgFrm.Label1.Text = "Loading Yield Points"
        RaiseEvent Progress("Loading Yield Points", CurrentProgress)
        Application.DoEvents()
    End Sub

#End Region


    Private Sub frmLaySel_ItemSelected(ByVal Item As String) Handles frmLaySel.ItemSelected
        Dim LayerType As String = ""
        Dim LayerInfo As Structures.LayerSource
        GetLayerInfo(Item, LayerType, LayerInfo)
        SetActiveLayer(Item, LayerInfo)
        RaiseEvent ActiveLayerChanged(Item)
    End Sub
    Public Sub ItemSelected(ByVal Item As String)
        Dim LayerType As String = ""
        Dim LayerInfo As Structures.LayerSource
        GetLayerInfo(Item, LayerType, LayerInfo)
        SetActiveLayer(Item, LayerInfo)
        RaiseEvent ActiveLayerChanged(Item)
    End Sub


#Region "Setting Up Mouse Events"

    Private Sub MapPicture_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MapPicture.Paint

        e.Graphics.DrawImage(OSB, 0, 0, Me.ClientRectangle, GraphicsUnit.Pixel)

        If Not CurrTempObj Is Nothing Then CurrTempObj.Draw(e.Graphics)

        If Not _EditPoint Is Nothing Then
            _EditPoint.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPointZ Is Nothing Then
            _EditPointZ.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPolyLine Is Nothing Then
            _EditPolyLine.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPolygon Is Nothing Then
            _EditPolygon.Draw(DrawParam)
            Me.Invalidate()
        End If
        If Not _EditPolyPolygon Is Nothing Then
            _EditPolyPolygon.Draw(DrawParam)
            Me.Invalidate()
        End If
    End Sub

    Private Sub MapPicture_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MapPicture.MouseWheel
        Dim CenterX As Double
        Dim CenterY As Double
        If Not (_PreventFocusChangeAndMouseScollZoom) Then

            CenterX = DrawParam.grScaleLeft + (e.X / DrawParam.MetersPerGraphicsPixX)
            CenterY = DrawParam.grScaleTop - (e.Y / DrawParam.MetersPerGraphicsPixY)
            If e.Delta > 0 Then
                ZoomInWheel(CenterY, CenterX)
            Else
                ZoomOutWheel(CenterY, CenterX)
            End If
        End If
    End Sub

    Private Sub MapPicture_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles MapPicture.MouseHover
    End Sub

#End Region


#Region "Setting Up Public Events"

    Private _PreventMapPanFromGPS As Boolean = False
#End Region

    Private Sub GDALRasterReader_Progress(ByVal Task As String, ByVal PercentComplete As Integer) Handles GDALRasterReader.Progress
        Console.WriteLine(Task & " " & PercentComplete & "%")
        UpdateProgress(Task, PercentComplete)
    End Sub

    Private Sub GDALProgressBar(ByVal Hide As Boolean, ByVal Task As String) Handles GDALRasterReader.ProgressShowHide
        If Not Hide Then
            ShowProgress(Task, MapPicture)
        Else
            CloseProgress()
        End If
    End Sub

End Class
