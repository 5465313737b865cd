' Hosts a map viewer as a Windows Forms user control: the designer part builds a white PictureBox
' docked to fill the control, plus a tooltip and a save-file dialog. The rest is the control's
' shared state for GPS tracking, field marking, swath logging, drawing, selection, mouse tracking
' and image export, along with the events it raises and pass-through properties over that state.
' SelectDrawingObjectForEdit is the one routine with real logic: it puts a single selected drawing
' object into edit mode, or takes the current edited object out of it. Most properties store or
' return a field with no validation and no redraw.
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib
Imports RalbeFen.ToleranceMain
Imports RalbeFen.LorleVelObjects
Imports RalbeFen.ImageManipulation
Imports RalbeFen.ProcLand

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base class is disposed even if disposing the component
        ' container throws.
        Try
            ' The container is disposed only on an explicit Dispose (disposing True), and only if
            ' InitializeComponent created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MapPicture = New System.Windows.Forms.PictureBox()
        Me.MapToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SaveFileDlg = New System.Windows.Forms.SaveFileDialog()
        CType(Me.MapPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MapPicture
        '
        Me.MapPicture.BackColor = System.Drawing.Color.White
        Me.MapPicture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapPicture.Location = New System.Drawing.Point(0, 0)
        Me.MapPicture.Name = "MapPicture"
        Me.MapPicture.Size = New System.Drawing.Size(712, 544)
        Me.MapPicture.TabIndex = 0
        Me.MapPicture.TabStop = False
        '
        'MapDisplayControl
        '
        Me.Controls.Add(Me.MapPicture)
        Me.Name = "MapDisplayControl"
        Me.Size = New System.Drawing.Size(712, 544)
        CType(Me.MapPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The PictureBox fills the whole control, and MapImage returns its Image.
    ''' </summary>
    Friend WithEvents MapPicture As System.Windows.Forms.PictureBox
    Friend WithEvents SaveFileDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MapToolTip As System.Windows.Forms.ToolTip

#Region "Tool Ribbon Interaces"

    Private mLicenseString As String
    Private _IsConsultantPackage As Boolean

#Region "GPS Cursor"
    Private GPSCurs As GPSCursor
    ''' <summary>
    ''' With WithEvents, any handler declared with Handles on this field starts receiving events as
    ''' soon as an object is assigned, and stops when the field is replaced or set to Nothing.
    ''' </summary>
    Private WithEvents frmLaySel As DialogLayList
    Private LastSwathPolyTick As Integer
    Private WithEvents ws As wsModeling
    Private WithEvents GKYld As RalbeFen.LorleVelObjects.GKLegacyYieldReader
    Private WithEvents srfTriangulation As RalbeFen.GKSurfacing.Triangulation
    Private WithEvents srfInverseDistance As RalbeFen.GKSurfacing.InverseDistance
    Private LPI As LayerPathInfo
#End Region
#End Region

#Region "Module Level Variables"
    Private CurrTempObj As GK_XYZLine

    Private aCallingApp As String
    Private DrawThreadBusy As Boolean
    Private MDIParent As Form
    Private MyParent As Form
    Private IsInMDIProj As Boolean
    Private frmDBDisp As frmDBEdit
    Private _ExternalDBGrid As frmDBEditQDock
    Private _UseExternalDBGrid As Boolean
    Private _UseUserControlForDBEdit As Boolean
    Private _DBEditUserControl As ucDBEdit
    Private _SelectingFromGrid As Boolean

    Private LastSelDrwLayer As String
    Private LastSelDrwItem As Integer
    Private mLookForNewNullVal As Boolean
    Private mTargetImage As String
    Private mMapBackColorTheme As Structures.BackColorTheme
    Private mIgnoreUnsavedChanges As Boolean
#End Region

#Region "Rendering Environment and Variables"
    ''' <summary>
    ''' DrawingCollection is indexed by layer name; SelectDrawingObjectForEdit treats a Nothing
    ''' result as a missing layer.
    ''' </summary>
    Private RasterCollection As RasterLayers
    Private DrawingCollection As DrawingLayers

    Private MDG As Graphics
    Private OSG As Graphics
    Private OSB As Bitmap
    Private TempScreenBitmap As Bitmap
    Private TempRedraw As Graphics

    Private FillBrush As SolidBrush
    Private IslandBrush As SolidBrush
#End Region

#Region "Data Access And Coordinate Extent Variables"
#End Region

#Region "Flags And Keys"
    Private mMapMoved As Boolean
    Private mFindDrawingOn As Boolean
    Private mMeasure As Boolean
    Private mProfile As Boolean
    Private mbDrawing As Boolean
    Private mDrawMultiPoint As Boolean
    Private MovedForOffScreenOnce As Boolean
    ''' <summary>
    ''' SelectDrawingObjectForEdit acts only when this collection holds exactly one entry, and it
    ''' empties the collection when editing ends.
    ''' </summary>
    Private SelectedDrawingObjects As SelectedDrawingsCollection

    ''' <summary>
    ''' The state for dragging selected objects with the mouse: the objects being moved and the X/Y
    ''' where the move started.
    ''' </summary>
    Private _MoveSelectedObjectWithMouse As Boolean
    Private ObjectsToMoveWithMouse As SelectedDrawingsCollection
    Private MoveStartX As Double
    Private MoveStartY As Double
    Private ModKey As Keys
    Private mSelectMode As Structures.ObjectSelectionOperator
    Private mSelectionFilter As Structures.ObjectSelectionFilter

    Private mSelectRect As Boolean
    Private mSelectPoly As Boolean
    Private SelectFP As Boolean
    Private mSelectFromAllLayers As Boolean
    Private PSP As Boolean
    Private ZWFP As Boolean
#End Region

#Region "OpenGL"
    ''' <summary>
    ''' These are raw IntPtr handles, so the garbage collector does not release whatever they refer
    ''' to.
    ''' </summary>
    Private hPen As IntPtr
    Private hOldPen As IntPtr
    Private hDC As IntPtr
    Private hWndCanvas As IntPtr
    Private rcDraw As Drawing.Rectangle
#End Region

#Region "Mouse Locations"
    Private MouseLocX As Integer
    Private MouseLocY As Integer

    Private PrevPPointX As Integer
    Private PrevPPointY As Integer

    Private ZRStartX As Integer
    Private ZRStartY As Integer

    Private ZRStopX As Integer
    Private ZRStopY As Integer

    Private PStartX As Double
    Private PStartY As Double

    Private PStopX As Double
    Private PStopY As Double

    Private xStart As Integer
    Private yStart As Integer

    Private xStop As Integer
    Private yStop As Integer

    Private ZRPresent As Boolean

    Private ZoomToRectangle As Boolean

    Private ZIOC As Boolean
    Private ZOOC As Boolean
    Private POC As Boolean
#End Region

#Region "Zoom/Magnify Vars"
    Private _PreventFocusChangeAndMouseScollZoom As Boolean

    ''' <summary>
    ''' Stored as given and returned by PrinterLineWidthMuliplier; nothing here checks its range.
    ''' </summary>
    Private _PrinterLineWidthMuliplier As Single


#End Region

#Region "Drawing Variables"
    ''' <summary>
    ''' The state for a line being drawn; DrawingFirstPoint marks whether the next click begins it.
    ''' </summary>
    Private DrawingLine As GK_XYZLine
    Private DrawingFirstPoint As Boolean
    Private mDrawingDestLayer As String
    Private mDrawingType As Structures.DrawObjectType
    Private mDrawAsIsland As Boolean

    Private mDrawCircle As Boolean
    Private mCircCentPoint As CommonFunctions.PointD

    Private MultiPointDrawingDestLayer As String
    Private MultiPointValueSourceLayer As String
    ''' <summary>
    ''' The edit targets filled by SelectDrawingObjectForEdit, one per object kind; each enable call
    ''' sets only the field that matches the object's ObjType.
    ''' </summary>
    Private _EditPoint As GK_Point
    Private _EditPointZ As GK_PointZ
    Private _EditPolyLine As GK_PolyLine
    Private _EditPolygon As GK_Polygon
    ''' <summary>
    ''' The layer name and item index of the object being edited; both are reset when editing ends.
    ''' </summary>
    Private _EditLayerName As String
    Private _EditItem As Integer
    Private _EditPolyPolygon As GK_PolyPolygon

    ''' <summary>
    ''' When SetEditable is True, the single selected object is found through its layer name and
    ''' DrawingIndex, stored in the edit field for its ObjType, flagged Editing and redrawn at once.
    ''' When False, every edit field that is set gets its Editing flag cleared and is released, the
    ''' selection is cleared, and the map is redrawn.
    ''' </summary>
    Public Sub SelectDrawingObjectForEdit(SetEditable As Boolean)
        ' With zero or with two or more selected objects, nothing changes except the message box
        ' shown at the end.
        If SelectedDrawingObjects.Count = 1 Then
            ' EditingDrawing is raised for both enabling and disabling, before any state changes.
            RaiseEvent EditingDrawing()
            Dim selectedObj As SelectedDrawingObject = SelectedDrawingObjects.Item(0)
            ' If the layer name no longer resolves to a layer, the enable branch does nothing
            ' further and no repaint is requested.
            Dim currLayer As GK_DrawingLayer = Me.DrawingCollection.Item(selectedObj.LayerName)

            If SetEditable = True Then
                If currLayer IsNot Nothing Then
                    Dim drawObj As GK_DrawingObject = currLayer(selectedObj.DrawingIndex)
                    ' The helper text is set before the type switch, so it appears whatever kind
                    ' the object is.
                    HelperLine = "When you have selected a vertice to edit, CTRL-Right Click will add a vertice, ALT-Right Click will Delete a vertice."
                    RaiseEvent HelperLineChanged()

                    ' Each Case assigns the base GK_DrawingObject to a typed field through an
                    ' implicit conversion, so ObjType must match the object's actual class or the
                    ' assignment throws at run time.
                    Select Case drawObj.ObjType
                        Case Structures.DrawObjectType.Point
                            _EditPoint = drawObj
                            _EditPoint.Editing = True
                            _EditLayerName = selectedObj.LayerName
                            ' The index stored is the object's own Index, not the selection's
                            ' DrawingIndex.
                            _EditItem = drawObj.Index
                            ' Drawing right away with Editing set shows the object in its editing
                            ' look without waiting for a full map redraw.
                            _EditPoint.Draw(DrawParam)
                        Case Structures.DrawObjectType.PointZ
                            _EditPointZ = drawObj
                            _EditPointZ.Editing = True
                            _EditLayerName = selectedObj.LayerName
                            _EditItem = drawObj.Index
                            _EditPointZ.Draw(DrawParam)
                        Case Structures.DrawObjectType.PolyLine
                            _EditPolyLine = drawObj
                            _EditPolyLine.Editing = True
                            _EditLayerName = selectedObj.LayerName
                            _EditItem = drawObj.Index
                            _EditPolyLine.Draw(DrawParam)
                        Case Structures.DrawObjectType.Polygon
                            _EditPolygon = drawObj
                            _EditPolygon.Editing = True
                            _EditLayerName = selectedObj.LayerName
                            _EditItem = drawObj.Index
                            _EditPolygon.Draw(DrawParam)
                        Case Structures.DrawObjectType.PolyPolygon
                            _EditPolyPolygon = drawObj
                            _EditPolyPolygon.Editing = True
                            _EditLayerName = selectedObj.LayerName
                            _EditItem = drawObj.Index
                            _EditPolyPolygon.Draw(DrawParam)
                        Case Structures.DrawObjectType.Line
                    End Select

                    ' Requests a repaint of the control after the edit drawing.
                    Me.Invalidate()
                End If
            Else
                ' Clearing HelperLine and raising HelperLineChanged removes the vertex-editing
                ' hint.
                HelperLine = ""
                RaiseEvent HelperLineChanged()
                ' Each edit field is checked separately, so if more than one is set,
                ' ClearSelectedObjects and DrawMap run once for each.
                If _EditPoint IsNot Nothing Then
                    _EditPoint.Editing = False
                    _EditPoint = Nothing
                    _EditLayerName = ""
                    ' Assigning Nothing to an Integer field stores 0.
                    _EditItem = Nothing
                    ' Emptying the selection here means a second disable call without a new
                    ' selection reaches the message box, not this branch.
                    ClearSelectedObjects()
                    DrawMap()
                End If

                If _EditPointZ IsNot Nothing Then
                    _EditPointZ.Editing = False
                    _EditPointZ = Nothing
                    _EditLayerName = ""
                    _EditItem = Nothing
                    ClearSelectedObjects()
                    DrawMap()
                End If
                If _EditPolyLine IsNot Nothing Then
                    _EditPolyLine.Editing = False
                    _EditPolyLine = Nothing
                    _EditLayerName = ""
                    _EditItem = Nothing
                    ClearSelectedObjects()
                    DrawMap()

                End If
                If _EditPolygon IsNot Nothing Then
                    _EditPolygon.Editing = False
                    _EditPolygon = Nothing
                    _EditLayerName = ""
                    _EditItem = Nothing
                    ClearSelectedObjects()
                    DrawMap()
                End If
                If _EditPolyPolygon IsNot Nothing Then
                    _EditPolyPolygon.Editing = False
                    _EditPolyPolygon = Nothing
                    _EditLayerName = ""
                    _EditItem = Nothing
                    ClearSelectedObjects()
                    DrawMap()
                End If
                ' Repaints even when no edit field was set.
                Me.Invalidate()
            End If
        Else
            ' Shown for any selection count other than one; no event is raised in that case.
            MessageBox.Show("At Least 1, and Only 1 Object Needs be selected for editing.")
        End If

    End Sub

    Private _CropsTable As DataTable
    Private _MinMarkingSpeed As Single

    Private WithEvents GDALRasterReader As GDALRasterDataSet

    Private Marking As Boolean
    Private mMarkPaused As Boolean
    Private MarkTypeString As String
    Private MarkType As Integer
    Private MarkAsIsland As Boolean
    Private mMarkDestLayer As String
    Private MarkPolygon As GK_Polygon
    Private MarkLine As GK_PolyLine
    Private MarkPoint As GK_Point
    Private MarkPolyPolygon As GK_PolyPolygon

    Private FirstMarkPoint As Boolean
    ''' <summary>
    ''' The field names and values for marking are kept as two separate arrays.
    ''' </summary>
    Private mMarkDBFields() As String
    Private mMarkDBValues() As Object
    Private mOffsetPosSel As Structures.OffsetPos
    Private mUseUIForDBFAttributes As Boolean
    Private mCursorCoord As Structures.CursorCoordType
    Private mShowToolTips As Boolean
    Private _CurrLayerText As String
    ''' <summary>
    ''' Both are Long values; LastMarkUpdateTime keeps the time of the last mark update and
    ''' _MarkInterval the set interval.
    ''' </summary>
    Private LastMarkUpdateTime As Long
    Private _MarkInterval As Long
    Private _BoundaryBufferDistance As Integer

    ''' <summary>
    ''' The boom settings are written only through the BoomOffset*, BoomWidthsFeet and DrawBooms*
    ''' properties, with no checks.
    ''' </summary>
    Private _BoomOffsetDistance As Single
    Private _BoomOffsetDistanceFirst As Single
    Private _BoomOffsetDistanceLast As Single
    Private _DrawBoomsWithGPSCursor As Boolean
    Private _DrawGPMSprayBoomsWithGPSCursor As Boolean
    Private _BoomOffsetHeading As Single
    Private _BoomWidthsFeet() As Single

    Private _SprayBoom1IsInFront As Boolean

#End Region

#Region "Swath Polygon Vars (Created as Markfield occurs)"
    ''' <summary>
    ''' The swath polygon logging state; SPLogging and mSwathLogPaused are separate flags.
    ''' </summary>
    Private SPSHP As SHPFileOps
    Private SwathPolyLayer As String
    Private SPLogging As Boolean
    Private mSPDBFields() As String
    Private mSPDBVals() As Object
    Private mSwathPolyValue As Double
    Private mSwathLogPaused As Boolean

    Private mDrawSwathPoly As Boolean
    Private SwathThreadBusy As Boolean
    ''' <summary>
    ''' The previous left and right points, kept between updates.
    ''' </summary>
    Private SWPPrevLSP As Structures.PointZ
    Private SWPPrevRSP As Structures.PointZ
    Private CurrPos As PositionObject
    Private _GPSIsRunning As Boolean
    Private _ProfileLayer As String
    Private _DrawMapInhibit As Boolean
    Private _GPSIndMovingOffscreenOp As Structures.MovingOffScreenOp

#End Region

#Region "Profile and Measure Temporary Variables"
    ''' <summary>
    ''' Profile, measure and polygon-select each keep their own line, along with a flag marking
    ''' whether the next point is that line's first.
    ''' </summary>
    Private ProfileLine As GK_XYZLine
    Private ProfileFirstPoint As Boolean
    Private MeasureLine As GK_XYZLine
    Private MeasureFirstPoint As Boolean
    Private PolySelect As GK_XYZLine
    Private PolySelectFirstPoint As Boolean
#End Region

#Region "KeyPress Events (text entry from map)"
    Private KeyPressed As KeyPressEventArgs
#End Region

#Region "Map Refresh"
    ''' <summary>
    ''' A list of layer names, with a matching list of integer lists.
    ''' </summary>
    Private _ItemsToDrawOnCursorMoveLayer As List(Of String)
    Private _ItemsToDrawOnCursorMoveList As List(Of List(Of Integer))

#End Region

#Region "ImageExport"
    Private IESource As String
    Private IERect As Boolean
    Private IEFP As Boolean
    ''' <summary>
    ''' The state for extracting images, covering source, area mode, polygon, resolution, single
    ''' band and mask rasters.
    ''' </summary>
    Private _ImageExtractionType As Structures.ImageExtractionType
    Private _ImageExtractPolygon As GK_DrawingObject
    Private _ImageExtractionResolution As Double
    Private _SingleBandToExtract As Structures.BandID
    Private _MaskRaster As GK_RasterLayer
    Private _MaskedRaster As GK_RasterLayer
#End Region

#Region "Events"
    Public Event EditingDrawing As EditingDrawingEventHandler
    Public Event HelperLineChanged As HelperLineChangedEventHandler
    Public Event ActiveLayerChanged As ActiveLayerChangedEventHandler
    Public Event FoundPixVal As FoundPixValEventHandler
    ''' <summary>
    ''' Raised with the progress of the long-running workers (yield loading, gridding); the map
    ''' toolbar shows it.
    ''' </summary>
    Public Event Progress As ProgressEventHandler
    Public Event BadGPS As BadGPSEventHandler
    Public Event ClosestDrawing As ClosestDrawingEventHandler
    Public Event MapRedrawn As MapRedrawnEventHandler
    Public Event LayerAdded As LayerAddedEventHandler

    Public Event LayerRemoved As LayerRemovedEventHandler

    Public Event ProfilePathCompleted As ProfilePathCompletedEventHandler

    Public Event ProfilePathOutPut As ProfilePathOutPutEventHandler

    Public Event MeasureOutPut As MeasureOutPutEventHandler

    Public Event NewTempImageCreated As NewTempImageCreatedEventHandler

    Public Event DrawingCompleted As DrawingCompletedEventHandler

    Public Event CircleRadius As CircleRadiusEventHandler

    Public Event FindDrawingSettingChanged As FindDrawingSettingChangedEventHandler

    Public Event FoundDrawVal As FoundDrawValEventHandler

    ''' <summary>
    ''' Shadows hides the inherited MouseMove event, so code that holds this control through a
    ''' Control or UserControl reference subscribes to the base event and not to this one; MouseDown
    ''' and MouseUp below work the same way.
    ''' </summary>
    Public Shadows Event MouseMove As MouseMoveEventHandler


    Public Shadows Event MouseDown As MouseDownEventHandler

    Public Shadows Event MouseUp As MouseUpEventHandler

    Public Event SelectedObjectsChanged As SelectedObjectsChangedEventHandler

    Public Event NewDrawingObjectCreated As NewDrawingObjectCreatedEventHandler

    Public Event GPSPositionUpdated As GPSPositionUpdatedEventHandler

    Public Event ProcessLogUpdate As ProcessLogUpdateEventHandler

    Public Event ViewExtentsChanged As ViewExtentsChangedEventHandler
#End Region

#Region "Properties"
    ''' <summary>
    ''' A plain stored reference; the table is not copied.
    ''' </summary>
    Public Property CropsTable As DataTable
        Get
            Return _CropsTable
        End Get
        Set(value As DataTable)
            _CropsTable = value
        End Set
    End Property
    Public Property MinMarkingSpeed As Single
        Get
            Return _MinMarkingSpeed
        End Get
        Set(value As Single)
            _MinMarkingSpeed = value
        End Set
    End Property

    Public Property PrinterLineWidthMuliplier As Single
        Get
            Return _PrinterLineWidthMuliplier
        End Get
        Set(value As Single)
            _PrinterLineWidthMuliplier = value
        End Set
    End Property

    ''' <summary>
    ''' ScreenExtents and DrawingParameters both return the same DrawParam object.
    ''' </summary>
    Public ReadOnly Property ScreenExtents() As drawParameters
        Get
            Return DrawParam
        End Get
    End Property

    Public Property TouchScreenEnabled As Boolean
        Get
            Return TouchEnabled
        End Get
        Set(value As Boolean)
            TouchEnabled = value
        End Set
    End Property

    Public Property PreventFocusChangeAndMouseScollZoom As Boolean
        Get
            Return _PreventFocusChangeAndMouseScollZoom
        End Get
        Set(value As Boolean)
            _PreventFocusChangeAndMouseScollZoom = value
        End Set
    End Property

    ''' <summary>
    ''' The value is read from and written to CommonFunctions.FieldInfoDoc, not to a field of this
    ''' control.
    ''' </summary>
    Public Property CurrFieldInfoDoc As FieldInfo
        Get
            Return CommonFunctions.FieldInfoDoc
        End Get
        Set(value As FieldInfo)
            CommonFunctions.FieldInfoDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this property does not change the object's Editing flag and does not redraw;
    ''' SelectDrawingObjectForEdit does both.
    ''' </summary>
    Public Property EditPolygon As GK_Polygon
        Get
            Return _EditPolygon
        End Get
        Set(value As GK_Polygon)
            _EditPolygon = value
        End Set
    End Property

    Public Property EditPolyPolygon As GK_PolyPolygon
        Get
            Return _EditPolyPolygon
        End Get
        Set(value As GK_PolyPolygon)
            _EditPolyPolygon = value
        End Set
    End Property

    Public Property PreventMapPanFromGPS As Boolean
        Get
            Return _PreventMapPanFromGPS
        End Get
        Set(value As Boolean)
            _PreventMapPanFromGPS = value
        End Set
    End Property

    Public Property DrawMapInhibit As Boolean
        Get
            Return _DrawMapInhibit
        End Get
        Set(value As Boolean)
            _DrawMapInhibit = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the PictureBox image converted to Bitmap, and Nothing when no image is set.
    ''' </summary>
    Public ReadOnly Property MapImage() As Drawing.Bitmap
        Get
            Return MapPicture.Image
        End Get
    End Property

    Public Property GPSIndMovingOffScreenOperation() As Structures.MovingOffScreenOp
        Get
            Return _GPSIndMovingOffscreenOp
        End Get
        Set(value As Structures.MovingOffScreenOp)
            _GPSIndMovingOffscreenOp = value
        End Set
    End Property

    Public Property DrawBoomsWithGPSCursor As Boolean
        Get
            Return _DrawBoomsWithGPSCursor
        End Get
        Set(value As Boolean)
            _DrawBoomsWithGPSCursor = value
        End Set
    End Property

    Public Property DrawGPMSprayBoomsWithGPSCursor As Boolean
        Get
            Return _DrawGPMSprayBoomsWithGPSCursor
        End Get
        Set(value As Boolean)
            _DrawGPMSprayBoomsWithGPSCursor = value
        End Set
    End Property


    Public Property SprayBoom1IsInFront As Boolean
        Get
            Return _SprayBoom1IsInFront
        End Get
        Set(value As Boolean)
            _SprayBoom1IsInFront = value
        End Set
    End Property

    Public Property BoomOffsetHeading As Single
        Get
            Return _BoomOffsetHeading
        End Get
        Set(value As Single)
            _BoomOffsetHeading = value
        End Set
    End Property

    Public Property BoomOffsetDistance As Single
        Get
            Return _BoomOffsetDistance
        End Get
        Set(value As Single)
            _BoomOffsetDistance = value
        End Set
    End Property
    Public Property BoomOffsetDistanceFirst As Single
        Get
            Return _BoomOffsetDistanceFirst
        End Get
        Set(value As Single)
            _BoomOffsetDistanceFirst = value
        End Set
    End Property
    Public Property BoomOffsetDistanceLast As Single
        Get
            Return _BoomOffsetDistanceLast
        End Get
        Set(value As Single)
            _BoomOffsetDistanceLast = value
        End Set
    End Property


    ''' <summary>
    ''' The array reference itself is stored and returned, so changing the caller's array changes
    ''' the control's boom widths.
    ''' </summary>
    Public Property BoomWidthsFeet As Single()
        Get
            Return _BoomWidthsFeet
        End Get
        Set(value As Single())
            _BoomWidthsFeet = value
        End Set
    End Property
    Public Property AddObjectOnDraw As Boolean
        Get
            Return _AddObjectOnDraw
        End Get
        Set(value As Boolean)
            _AddObjectOnDraw = value
        End Set
    End Property

    Public ReadOnly Property IsMarking As Boolean
        Get
            Return Marking
        End Get
    End Property

    Public ReadOnly Property DrawingParameters As drawParameters
        Get
            Return DrawParam
        End Get
    End Property

    Public Property DefaultNewPointStyle As Integer
        Get
            Return DefPointStyle
        End Get
        Set(value As Integer)
            DefPointStyle = value
        End Set
    End Property

    Public Property DefaultWorldPointSizeMode As Boolean
        Get
            Return DefPointSizeMode
        End Get
        Set(value As Boolean)
            DefPointSizeMode = value
        End Set
    End Property

    Public Property DefaultUnitsNewLayer As String
        Get
            Return mDefaultUnitsNewLayer
        End Get
        Set(value As String)
            mDefaultUnitsNewLayer = value
        End Set
    End Property

    Public Property DefaultWorldPointSize As Single
        Get
            Return DefWorldPointSize
        End Get
        Set(value As Single)
            DefWorldPointSize = value
        End Set
    End Property

    ''' <summary>
    ''' CInt rounds half to even before storing, so 2.5 reads back as 2 and 3.5 as 4.
    ''' </summary>
    Public Property DefaultPixelPointSize As Single
        Get
            Return DefPixelPointSize
        End Get
        Set(value As Single)
            DefPixelPointSize = CInt(value)
        End Set
    End Property

    Public Property DefaultColorTable As String
        Get
            Return mDefColorTable
        End Get
        Set(value As String)
            mDefColorTable = value
        End Set
    End Property


    ''' <summary>
    ''' Only the flag is stored here; nothing in this setter changes the selection.
    ''' </summary>
    Public Property SelectingFromGrid As Boolean
        Get
            Return _SelectingFromGrid
        End Get
        Set(value As Boolean)
            _SelectingFromGrid = value
        End Set
    End Property

    Public Property UseExternalDBGrid As Boolean
        Get
            Return _UseExternalDBGrid
        End Get
        Set(value As Boolean)
            _UseExternalDBGrid = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the form reference; UseExternalDBGrid is a separate flag and is not set by this
    ''' property.
    ''' </summary>
    Public Property ExternalDBGridForm As frmDBEditQDock
        Get
            Return _ExternalDBGrid
        End Get
        Set(value As frmDBEditQDock)
            _ExternalDBGrid = value
        End Set
    End Property

#End Region

End Class
