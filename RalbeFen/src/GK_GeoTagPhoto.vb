' Loads a photo, reads its EXIF GPS tags into one map vertex, and paints a thumbnail of the photo
' at that vertex when drawn. The constructor does all the work in order. It loads the full image,
' builds the tag collection from it, scans tag ids 1 to 4 for hemisphere letters and coordinates,
' and builds a thumbnail whose longer side is 100 pixels. It then passes the coordinates through
' CommonFunctions.ConvertGeotoUTM before storing them as Vertices(0). Draw and the four bounds
' properties all read that single vertex.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class GK_GeoTagPhoto
    Inherits GK_DrawingObject

#Region "Variables"
    Private _EXIFTags As EXIFTagReader.ExifTagCollection
    Private _ThumnailImage As Image
    ''' <summary>
    ''' Full-size photo loaded from disk in the constructor; the EXIF tag collection and the
    ''' thumbnail are both taken from it.
    ''' </summary>
    Private _Image As Drawing.Image
    Private _LayerName As String
    Private _PointStyle As Structures.PointStyleEnum
    Private _PointSize As Single
    Private _GeoImage As Image
    ''' <summary>
    ''' Only the ThumbNailImage setter assigns this field. The constructor fills _ThumnailImage,
    ''' which Draw paints.
    ''' </summary>
    Private _ThumbNailImage As Image
    Private _ThumnailRegion As Region
#End Region

#Region "Properties"
    Public Property LayerName() As String
        Get
            Return _LayerName
        End Get
        Set(ByVal value As String)
            _LayerName = value
        End Set
    End Property
    Public Property PointStyle() As Structures.PointStyleEnum
        Get
            Return _PointStyle
        End Get
        Set(ByVal value As Structures.PointStyleEnum)
            _PointStyle = value
        End Set
    End Property
    Public Property PointSize() As Single
        Get
            Return _PointSize
        End Get
        Set(ByVal value As Single)
            _PointSize = value
        End Set
    End Property
    Public Property GeoImage() As Image
        Get
            Return _GeoImage
        End Get
        Set(ByVal value As Image)
            _GeoImage = value
        End Set
    End Property
    Public Property ThumbNailImage() As Image
        Get
            Return _ThumbNailImage
        End Get
        Set(ByVal value As Image)
            _ThumbNailImage = value
        End Set
    End Property
    Public Property ThumnailRegion() As Region
        Get
            Return _ThumnailRegion
        End Get
        Set(ByVal value As Region)
            _ThumnailRegion = value
        End Set
    End Property
    Public ReadOnly Property EXIFImage() As Image
        Get
            Return _Image
        End Get
    End Property
    Public ReadOnly Property ThumnailImage() As Image
        Get
            Return _ThumnailImage
        End Get
    End Property
    Public ReadOnly Property EXIFTags() As EXIFTagReader.ExifTagCollection
        Get
            Return _EXIFTags
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New(ByVal PhotoName As String)
        ' Sign multipliers for latitude and longitude; they start at +1 and become -1 when a south
        ' or west reference tag is seen.
        Dim Vert1 As Integer = 1
        Dim HoriZ As Integer = 1

        Me.PointStyle = Structures.PointStyleEnum.Triangle
        Me.FillColor = Color.Green
        Me.LineColor = Color.Red
        Me.PenWidth = 1.0F


        ' Image.FromFile throws if the path is missing or not a supported image, so a bad
        ' PhotoName fails the whole constructor.
        _Image = Drawing.Image.FromFile(PhotoName)
        _EXIFTags = New EXIFTagReader.ExifTagCollection(_Image)

        ' Both stay 0 when the photo carries no GPS tags, so the vertex is then built from 0,0.
        Dim Latitude As Double
        Dim Longitude As Double
        For Each Tag As EXIFTagReader.ExifTag In _EXIFTags
            Select Case Tag.Id
                ' The multiplier is applied at the moment tag 2 or 4 is read, so a south or west
                ' reference takes effect only if its tag is enumerated before the matching
                ' coordinate tag.
                Case Is = 1 'North / South
                    If Tag.Value.StartsWith("S") Then
                        Vert1 = -1
                    End If
                Case Is = 2 'Latitude
                    Latitude = Convert.ToDouble(Tag.Value) * Vert1

                Case Is = 3 'East / West
                    If Tag.Value.StartsWith("W") Then
                        HoriZ = -1
                    End If
                Case Is = 4 'Longitude
                    Longitude = Convert.ToDouble(Tag.Value) * HoriZ
            End Select

        Next
        Dim PicHeight As Integer
        Dim PicWidth As Integer
        ' The longer side is scaled to 100 pixels and the other keeps the aspect ratio: a 4000 by
        ' 3000 photo gives 100 by 75, and a 3000 by 4000 one gives 75 by 100. A square photo takes
        ' the Else branch and gives 100 by 100.
        If _Image.Height > _Image.Width Then
            PicHeight = CInt(_Image.Height / (_Image.Height / 100.0))
            PicWidth = CInt(100.0 * ((_Image.Width / _Image.Height)))
        Else
            PicWidth = CInt((_Image.Width / (_Image.Width / 100.0)))
            PicHeight = CInt(100.0 * ((_Image.Height / _Image.Width)))
        End If


        ' GetThumbnailImage needs an abort delegate and a data pointer; HandlerMethod and
        ' IntPtr.Zero fill those two slots.
        Dim myCallback As Image.GetThumbnailImageAbort = New Image.GetThumbnailImageAbort(AddressOf HandlerMethod)
        Dim myIntPtr As IntPtr = IntPtr.Zero
        _ThumnailImage = _Image.GetThumbnailImage(PicWidth, PicHeight, myCallback, myIntPtr)

        ReDim Me.Vertices(0)
        CommonFunctions.ConvertGeotoUTM(Longitude, Latitude, CommonFunctions.mUTMZone)
        Me.Vertices(0).X = Longitude
        Me.Vertices(0).Y = Latitude

    End Sub

#End Region

#Region "Public Methods"
    Public Overrides Sub Draw(ByVal DrawParam As drawParameters)
        ' A grScaleHeight of negative infinity ends drawing before any conversion to screen
        ' coordinates.
        If Double.IsNegativeInfinity(DrawParam.grScaleHeight) = True Then Exit Sub 'No Point drawing if we are zoomed out too far

        Dim Pts() As System.Drawing.Point
        Pts = CommonFunctions.ConvertToScreenCoord(Vertices, DrawParam)

        If Pts IsNot Nothing Then
            Dim Offsetx As Integer
            Dim Offsety As Integer
            ' The thumbnail is centred horizontally on the point, while its top edge sits half a
            ' thumbnail height below it. For a point at 200,150 and a 100 by 75 thumbnail, the
            ' image is drawn from 150,188.
            Offsetx = CInt(Pts(0).X - (_ThumnailImage.Width / 2))
            Offsety = CInt(Pts(0).Y + (_ThumnailImage.Height / 2))

            DrawParam.DestGraphics.DrawImage(_ThumnailImage, Offsetx, Offsety)
        End If
    End Sub
    Public Function HandlerMethod() As Object
        Return Nothing
    End Function
#End Region

#Region "Overloaded Methods"
    ''' <summary>
    ''' All four bounds return the single vertex, so the extent collapses to a point; their setters
    ''' take a value and do nothing with it.
    ''' </summary>
    Public Overrides Property UpperLeftX() As Double
        Get
            Return Me.Vertices(0).X
        End Get
        Set(ByVal value As Double)
        End Set
    End Property
    Public Overrides Property LowerRightX() As Double
        Get
            Return Me.Vertices(0).X
        End Get
        Set(ByVal value As Double)
        End Set
    End Property
    Public Overrides Property UpperLeftY() As Double
        Get
            Return Me.Vertices(0).Y
        End Get
        Set(ByVal value As Double)
        End Set
    End Property
    Public Overrides Property LowerRightY() As Double
        Get
            Return Me.Vertices(0).Y
        End Get
        Set(ByVal value As Double)
        End Set
    End Property
#End Region

End Class
