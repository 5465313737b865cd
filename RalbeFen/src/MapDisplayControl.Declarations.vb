' Extends the map display control with an externally assigned database edit control, a GPS
' tracking mark interval, and a way to flag that the map scaling has changed. The interval is kept
' internally in milliseconds but read and written in seconds.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Web
Imports System.Math
Imports LayerManager
Imports System.Drawing.Imaging
Imports RalbeFen.CommonClass_Renamed
Imports RalbeFen.GpsClass
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.Polygonize
Imports NetTopologySuite.Index.Quadtree

Imports OSGeo.GDAL
Imports OSGeo.OGR
Imports OSGeo.OSR
Imports DevComponents.DotNetBar

#End Region

Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region "Variables Declaration"

#End Region

#Region "Properties Declaration"
    ''' <summary>
    ''' Assign an external ucDBEdit class
    ''' </summary>
    Public Property ExternalDBGridControl As ucDBEdit
        Get
            Return _DBEditUserControl
        End Get
        Set(ByVal value As ucDBEdit)
            _DBEditUserControl = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the mark time span in the GPS tracking
    ''' </summary>
    Public Property MarkInterval() As Integer
        Get
            ' Converts stored milliseconds back to seconds. CInt rounds halves to even, so 2500
            ' gives 2 and 3500 gives 4.
            Return CInt(_MarkInterval / 1000)
        End Get
        Set(ByVal value As Integer)
            ' Seconds become milliseconds, so 5 is stored as 5000.
            _MarkInterval = value * 1000
        End Set
    End Property

    Public Sub SetMapScalingChangedToTrue()
        ' Only raises the flag; nothing here resets it to False.
        MapScalingChanged = True
    End Sub
#End Region

#Region "Events Declaration"
#End Region

End Class
