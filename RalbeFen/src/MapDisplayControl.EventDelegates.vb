Imports GeoAPI

Imports BruTile


Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub FoundDrawValEventHandler(ByVal Layer As String, ByVal Index As String, ByVal Units As String)
    Public Delegate Sub FoundPixValEventHandler(ByVal LayerName As String, ByVal Value As Double, ByVal Units As String, ByVal FormattedValue As String)


    ' ------------------------------------------------------------------
    ' Description:  Used to move to new map Points during GPS
    '
    Public Delegate Sub GPSPositionUpdatedEventHandler(ByVal Position As MapDisplayControl.PositionObject)


    ' ------------------------------------------------------------------
    ' Description:  Some Enumerations
    ' Comments:All the available GPS Qualities available
    '
    Public Enum GPSQuality
        ''' <summary>
        ''' Members take implicit values 0 through 8 in declared order, so NoFix is 0 and is
        ''' what an unset field holds. Inserting or reordering members changes any stored or
        ''' compared number.
        ''' </summary>
        NoFix
        GPSFix
        DiffGPS
        PPSFix
        RTKFloat
        RTKFixed
        DeadReckon
        Manual
        Simulated
    End Enum


    ' ------------------------------------------------------------------
    ' Description:  Used when the helper line has changed perhaps from a projection
    '
    Public Delegate Sub HelperLineChangedEventHandler()

    Public Delegate Sub LayerAddedEventHandler(ByVal LayerName As String)

    ' ------------------------------------------------------------------
    ' Description:  If a layer has been removed from the control
    '
    Public Delegate Sub LayerRemovedEventHandler(ByVal LayerName As String)

    ' ------------------------------------------------------------------
    ' Description:  Fires when the map is redrawn and sends the first visible
    '               data and multiband layers
    Public Delegate Sub MapRedrawnEventHandler(ByVal TopMostVisibleDataRaster As String, ByVal TopMostVisibleMultiBandRaster As String)

    Public Delegate Sub MeasureOutPutEventHandler(ByVal MeasureLine As GK_XYZLine)

    ''' <summary>
    ''' Map coordinates come northing first, then easting, while pixels come X then Y. Keep this
    ''' order when raising or handling.
    ''' </summary>
    Public Delegate Sub MouseDownEventHandler(ByVal Northing As Double, ByVal Easting As Double, _
           ByVal XPixel As Integer, ByVal YPixel As Integer)

    ''' <summary>
    ''' Same coordinate order as mouse down, plus the two coordinates already formatted as text.
    ''' </summary>
    Public Delegate Sub MouseMoveEventHandler(ByVal Northing As Double, ByVal Easting As Double, _
           ByVal XPixel As Integer, ByVal YPixel As Integer, ByVal FormattedNorth As String, _
                                            ByVal FormattedEast As String)

    ''' <summary>
    ''' Same argument order as mouse down.
    ''' </summary>
    Public Delegate Sub MouseUpEventHandler(ByVal Northing As Double, ByVal Easting As Double, _
   ByVal XPixel As Integer, ByVal YPixel As Integer)

    Public Delegate Sub NewDrawingObjectCreatedEventHandler(ByVal DrawingObjType As Structures.DrawObjectType, ByVal DrawObj As GK_DrawingObject)

    ' ------------------------------------------------------------------
    ' Description:  If the temp images are used and created or updated (NetCDF)
    '
    Public Delegate Sub NewTempImageCreatedEventHandler(ByVal LayerName As String)

    Public Delegate Sub ProcessLogUpdateEventHandler(ByVal EventID As String, ByVal Area As Single)

    ''' <summary>
    ''' The start and end grade points are passed ByRef, so a handler may overwrite them and the
    ''' raising code sees the new values. With several handlers attached, the last one to assign
    ''' wins.
    ''' </summary>
    Public Delegate Sub ProfilePathCompletedEventHandler(ByVal Profile As GK_XYZLine, ByRef StartGradPt As PointF, ByRef EndGradePt As PointF)

    ' ------------------------------------------------------------------
    ' Description:  OutPuts a profile line
    '
    Public Delegate Sub ProfilePathOutPutEventHandler(ByVal Profile As GK_XYZLine)

    Public Delegate Sub ProgressEventHandler(ByVal Task As String, ByVal Progress As Integer)

    ' ------------------------------------------------------------------
    ' Description:  if selected objects have changed event
    Public Delegate Sub SelectedObjectsChangedEventHandler(ByVal ObjectCount As Integer)

    Public Delegate Sub ViewExtentsChangedEventHandler()

End Class
