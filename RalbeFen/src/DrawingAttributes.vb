Option Strict Off
Option Explicit On
''' <summary>
''' Display settings for one layer, saved as XML beside the layer's data. XmlSerializer writes the
''' public read/write properties, so a setting kept only in a private field is not saved.
''' </summary>
<Serializable()> _
Public Class DrawingAttributes


    Private _DrawingLineColor As Structures.RGBQuad
    Private _DrawingFillColor As Structures.RGBQuad
    Private _LabelColor As Structures.RGBQuad
    Private _DrawingLineWidth As Integer
    Private _FillPolygon As Boolean
    Private _DrawLabels As Boolean
    Private _LabelAlignment As Structures.LabelAlign
    Private _LabelFont As String
    Private _LabelSize As Single
    Private _LabelField As String
    Private _LabelPrecision As Integer
    Private _DrawThematic As Boolean
    Private _PointStyle As Integer
    Private _PointWorldSize As Single
    Private _DrawWithWorldSize As Boolean
    Private _ThematicColumn As String
    ''' <summary>
    ''' No initialiser, so this stays Nothing until it is set or loaded.
    ''' </summary>
    Private _ThemeRanges() As Structures.ColorByValItemWin
    Private _PointFixedSize As Integer
    Private _XCoordField As String
    Private _YCoordField As String
    Private _LayerContents As Integer
    Private _LayerUnits As String
    Private _LabelRotation As Integer
    ''' <summary>
    ''' No initialiser, so this is Nothing until it is set or loaded.
    ''' </summary>
    Public Property DBFieldAttributes As List(Of DBFieldAttributes)


    Public Property DrawingLineColor() As Structures.RGBQuad
        Get
            DrawingLineColor = _DrawingLineColor
        End Get
        Set(ByVal Value As Structures.RGBQuad)
            _DrawingLineColor = Value
        End Set
    End Property

    Public Property DrawingFillColor() As Structures.RGBQuad
        Get
            DrawingFillColor = _DrawingFillColor
        End Get
        Set(ByVal Value As Structures.RGBQuad)
            _DrawingFillColor = Value
        End Set
    End Property

    Public Property LabelColor() As Structures.RGBQuad
        Get
            LabelColor = _LabelColor
        End Get
        Set(ByVal Value As Structures.RGBQuad)
            _LabelColor = Value
        End Set
    End Property

    Public Property DrawingLineWidth() As Integer
        Get
            DrawingLineWidth = _DrawingLineWidth
        End Get
        Set(ByVal Value As Integer)
            _DrawingLineWidth = Value
        End Set
    End Property

    Public Property FillPolygon() As Boolean
        Get
            FillPolygon = _FillPolygon
        End Get
        Set(ByVal Value As Boolean)
            _FillPolygon = Value
        End Set
    End Property

    Public Property DrawLabels() As Boolean
        Get
            DrawLabels = _DrawLabels
        End Get
        Set(ByVal Value As Boolean)
            _DrawLabels = Value
        End Set
    End Property

    Public Property LabelAlignment() As Structures.LabelAlign
        Get
            LabelAlignment = _LabelAlignment
        End Get
        Set(ByVal Value As Structures.LabelAlign)
            _LabelAlignment = Value
        End Set
    End Property


    Public Property LabelRotation As Integer
        Get
            Return _LabelRotation
        End Get
        Set(value As Integer)
            _LabelRotation = value
        End Set
    End Property


    Public Property LabelFont() As String
        Get
            LabelFont = _LabelFont
        End Get
        Set(ByVal Value As String)
            _LabelFont = Value
        End Set
    End Property

    Public Property LabelSize() As Single
        Get
            LabelSize = _LabelSize
        End Get
        Set(ByVal Value As Single)
            _LabelSize = Value
        End Set
    End Property

    Public Property LabelField() As String
        Get
            LabelField = _LabelField
        End Get
        Set(ByVal Value As String)
            _LabelField = Value
        End Set
    End Property

    Public Property LabelPrecision() As Integer
        Get
            LabelPrecision = _LabelPrecision
        End Get
        Set(ByVal Value As Integer)
            _LabelPrecision = Value
        End Set
    End Property

    Public Property DrawThematic() As Boolean
        Get
            DrawThematic = _DrawThematic
        End Get
        Set(ByVal Value As Boolean)
            _DrawThematic = Value
        End Set
    End Property

    Public Property PointStyle() As Integer
        Get
            PointStyle = _PointStyle
        End Get
        Set(ByVal Value As Integer)
            _PointStyle = Value
        End Set
    End Property
    Public Property PointFixedSize As Integer
        Get
            PointFixedSize = _PointFixedSize
        End Get
        Set(value As Integer)
            _PointFixedSize = value
        End Set
    End Property

    Public Property PointWorldSize() As Single
        Get
            PointWorldSize = _PointWorldSize
        End Get
        Set(ByVal Value As Single)
            _PointWorldSize = Value
        End Set
    End Property


    Public Property DrawWithWorldSize() As Boolean
        Get
            DrawWithWorldSize = _DrawWithWorldSize
        End Get
        Set(ByVal Value As Boolean)
            _DrawWithWorldSize = Value
        End Set
    End Property

    Public Property ThematicColumn() As String
        Get
            ThematicColumn = _ThematicColumn
        End Get
        Set(ByVal Value As String)
            _ThematicColumn = Value
        End Set
    End Property

    Public Property ThemeRanges() As Structures.ColorByValItemWin()
        Get
            ThemeRanges = _ThemeRanges
        End Get
        Set(ByVal Value As Structures.ColorByValItemWin())
            _ThemeRanges = Value
        End Set
    End Property

    Public Property XCoordField() As String
        Get
            XCoordField = _XCoordField
        End Get
        Set(ByVal Value As String)
            _XCoordField = Value
        End Set
    End Property

    Public Property YCoordField() As String
        Get
            YCoordField = _YCoordField
        End Get
        Set(ByVal Value As String)
            _YCoordField = Value
        End Set
    End Property

    Public Property LayerContents As Integer
        Get
            LayerContents = _LayerContents
        End Get
        Set(Value As Integer)
            _LayerContents = Value
        End Set
    End Property

    Public Property LayerUnits As String
        Get
            LayerUnits = _LayerUnits
        End Get
        Set(value As String)
            _LayerUnits = value
        End Set
    End Property


    ''' <summary>
    ''' Loads the settings for a layer into this instance and also returns them. A missing or
    ''' unreadable file is replaced with defaults, which are then written back.
    ''' </summary>
    Public Function GetFromFile(ByVal LayerName As String) As DrawingAttributes
        Dim oFileIn As IO.FileStream
        Dim oXMLser As Xml.Serialization.XmlSerializer

        ' Only the extension changes, so "roads.shp" maps to "roads.GKT_VAF" in the same folder.
        Dim strLayerName As String = IO.Path.ChangeExtension(LayerName, ".GKT_VAF")

        Dim oFInf As New IO.FileInfo(strLayerName)

        ' A new layer starts with defaults and gets its settings file created at once.
        If Not oFInf.Exists Then
            GetFromFile = New DrawingAttributes

            'Load Some Defaults
            GetFromFile.DrawingLineColor = WinAPI.ColorToRGBQuad(Color.Red)
            GetFromFile.DrawingFillColor = WinAPI.ColorToRGBQuad(Color.Yellow)
            GetFromFile.LabelColor = WinAPI.ColorToRGBQuad(Color.Black)
            GetFromFile.DrawingLineWidth = 1
            GetFromFile.FillPolygon = False
            GetFromFile.DrawThematic = False
            ' This default block and the one in the unreadable-file branch set the same values and
            ' should be kept in step.
            GetFromFile.ThematicColumn = "Notta"
            GetFromFile.DrawLabels = False
            GetFromFile.LabelFont = "Arial"
            GetFromFile.LabelSize = 500
            GetFromFile.LabelField = "Notta"
            GetFromFile.PointStyle = CInt(Structures.PointStyleEnum.Triangle)
            GetFromFile.PointWorldSize = 10
            GetFromFile.PointFixedSize = 2
            GetFromFile.DrawWithWorldSize = False
            GetFromFile.DrawThematic = False
            GetFromFile.LabelPrecision = 0

            GetFromFile.WriteToFile(strLayerName)
        Else
            ' The FileStream(path, FileMode) overload asks for read/write access, which a
            ' read-only file refuses, so only read access is requested here.
            If (oFInf.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                oFileIn = New IO.FileStream(strLayerName, IO.FileMode.Open, Security.AccessControl.FileSystemRights.Read, IO.FileShare.Read, 8, IO.FileOptions.None)
            Else
                oFileIn = New IO.FileStream(strLayerName, IO.FileMode.Open)
            End If

            oXMLser = New Xml.Serialization.XmlSerializer(GetType(DrawingAttributes))
            oFileIn.Position = 0

            ' Any deserialisation error gives Nothing, which sends the code to the defaults below.
            Try
                GetFromFile = CType(oXMLser.Deserialize(oFileIn), DrawingAttributes)
            Catch ex As Exception
                GetFromFile = Nothing
            End Try

            ' This is reached whether or not deserialisation failed, because the exception is
            ' caught above.
            oFileIn.Close()

            ' A zero size is what XmlSerializer leaves when the element is absent, so it is
            ' treated as unset.
            If Not GetFromFile Is Nothing Then
                If GetFromFile.PointFixedSize = 0 Then GetFromFile.PointFixedSize = CommonFunctions.DefPixelPointSize
                If GetFromFile.PointWorldSize = 0 Then GetFromFile.PointWorldSize = CommonFunctions.DefWorldPointSize
            Else
                ' An unreadable file is overwritten with defaults, unless it is read-only, in
                ' which case WriteToFile only shows a message.
                GetFromFile = New DrawingAttributes

                'Load Some Defaults
                GetFromFile.DrawingLineColor = WinAPI.ColorToRGBQuad(Color.Red)
                GetFromFile.DrawingFillColor = WinAPI.ColorToRGBQuad(Color.Yellow)
                GetFromFile.LabelColor = WinAPI.ColorToRGBQuad(Color.Black)
                GetFromFile.DrawingLineWidth = 1
                GetFromFile.FillPolygon = False
                GetFromFile.DrawThematic = False
                GetFromFile.ThematicColumn = "Notta"
                GetFromFile.DrawLabels = False
                GetFromFile.LabelFont = "Arial"
                GetFromFile.LabelSize = 500
                GetFromFile.LabelField = "Notta"
                GetFromFile.LabelPrecision = 0
                GetFromFile.PointStyle = CInt(Structures.PointStyleEnum.Triangle)
                GetFromFile.PointWorldSize = 10
                GetFromFile.PointFixedSize = 2
                GetFromFile.DrawWithWorldSize = False
                GetFromFile.DrawThematic = False

                GetFromFile.WriteToFile(strLayerName)
            End If
        End If

        ' Copying into Me lets callers use either this instance or the return value. ThemeRanges
        ' and DBFieldAttributes end up as shared references, not copies.
        UpdateFromLoad(GetFromFile)

        Return GetFromFile
    End Function

    ''' <summary>
    ''' Copies loaded values field by field into this instance. Only the properties listed here are
    ''' carried over.
    ''' </summary>
    Private Sub UpdateFromLoad(ByVal DS As DrawingAttributes)
        With DS
            _DrawingLineColor = .DrawingLineColor
            _DrawingFillColor = .DrawingFillColor
            _LabelColor = .LabelColor
            _DrawingLineWidth = .DrawingLineWidth
            _FillPolygon = .FillPolygon
            _DrawLabels = .DrawLabels
            _LabelAlignment = .LabelAlignment
            _LabelFont = .LabelFont
            _LabelSize = .LabelSize
            _LabelField = .LabelField
            _LabelPrecision = .LabelPrecision
            _DrawThematic = .DrawThematic
            _PointStyle = .PointStyle
            _PointWorldSize = .PointWorldSize
            _DrawWithWorldSize = .DrawWithWorldSize
            _ThematicColumn = .ThematicColumn
            _ThemeRanges = .ThemeRanges
            _PointFixedSize = .PointFixedSize
            _XCoordField = .XCoordField
            _YCoordField = .YCoordField
            _LabelRotation = .LabelRotation
            _LayerContents = .LayerContents
            _LayerUnits = .LayerUnits
            DBFieldAttributes = .DBFieldAttributes

        End With
    End Sub
    ''' <summary>
    ''' LayerName may be the layer's data path, because the extension is replaced before use.
    ''' </summary>
    Public Sub WriteToFile(ByVal LayerName As String)
        Dim oFileOut As IO.FileStream
        Dim strLayerName As String = IO.Path.ChangeExtension(LayerName, ".GKT_VAF")
        Dim oFInf As New IO.FileInfo(strLayerName)

        ' On read-only media the user is told, and nothing is written or thrown, so the caller
        ' keeps its in-memory settings.
        If oFInf.Exists AndAlso (oFInf.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
            MessageBox.Show("Layer is on Read Only Media, Attributes will not be Saved")
            Return
        End If

        ' The old file is deleted first because OpenOrCreate keeps existing bytes. A shorter new
        ' document would otherwise leave stale XML after its end.
        If IO.File.Exists(strLayerName) Then IO.File.Delete(strLayerName)

        oFileOut = New IO.FileStream(strLayerName, IO.FileMode.OpenOrCreate)

        Dim oXMLser As New Xml.Serialization.XmlSerializer(GetType(DrawingAttributes))
        oFileOut.Position = 0
        Try
            oXMLser.Serialize(oFileOut, Me)
        Finally
            oFileOut.Close()
        End Try
    End Sub
End Class
