''' <summary>
''' 说明:GDAL 栅格数据有关操作的结构体....
''' </summary>
Public Class GDALRasterInfos
    Implements IList(Of GDALRasterInfo)

    ''' <summary>
    ''' Every member of this class forwards to this list, so ordering, duplicates, null entries and
    ''' out-of-range index exceptions behave exactly as they do for List(Of T).
    ''' </summary>
    Dim GDRC As List(Of GDALRasterInfo) = New List(Of GDALRasterInfo)

    Public Sub Add(ByVal item As RalbeFen.GDALRasterInfo) Implements System.Collections.Generic.ICollection(Of RalbeFen.GDALRasterInfo).Add
        GDRC.Add(item)
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of RalbeFen.GDALRasterInfo).Clear
        GDRC.Clear()
    End Sub

    ''' <summary>
    ''' GDALRasterInfo does not override Equals, so Contains, Remove and IndexOf match by reference
    ''' and not by field values.
    ''' </summary>
    Public Function Contains(ByVal item As RalbeFen.GDALRasterInfo) As Boolean Implements System.Collections.Generic.ICollection(Of RalbeFen.GDALRasterInfo).Contains
        Return GDRC.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array() As RalbeFen.GDALRasterInfo, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of RalbeFen.GDALRasterInfo).CopyTo
        GDRC.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of RalbeFen.GDALRasterInfo).Count
        Get
            Return GDRC.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of RalbeFen.GDALRasterInfo).IsReadOnly
        Get
            ' Returns False because Add, Insert, Remove and the indexer setter all change the
            ' underlying list.
            Return False
        End Get
    End Property

    Public Function Remove(ByVal item As RalbeFen.GDALRasterInfo) As Boolean Implements System.Collections.Generic.ICollection(Of RalbeFen.GDALRasterInfo).Remove
        Return GDRC.Remove(item)
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of RalbeFen.GDALRasterInfo) Implements System.Collections.Generic.IEnumerable(Of RalbeFen.GDALRasterInfo).GetEnumerator
        Return GDRC.GetEnumerator
    End Function

    Public Function IndexOf(ByVal item As RalbeFen.GDALRasterInfo) As Integer Implements System.Collections.Generic.IList(Of RalbeFen.GDALRasterInfo).IndexOf
        Return GDRC.IndexOf(item)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal item As RalbeFen.GDALRasterInfo) Implements System.Collections.Generic.IList(Of RalbeFen.GDALRasterInfo).Insert
        GDRC.Insert(index, item)
    End Sub

    Default Public Property Item(ByVal index As Integer) As RalbeFen.GDALRasterInfo Implements System.Collections.Generic.IList(Of RalbeFen.GDALRasterInfo).Item
        Get
            Return GDRC.Item(index)
        End Get
        Set(ByVal value As RalbeFen.GDALRasterInfo)
            GDRC.Item(index) = value
        End Set
    End Property

    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of RalbeFen.GDALRasterInfo).RemoveAt
        GDRC.RemoveAt(index)
    End Sub

    ''' <summary>
    ''' The non-generic enumerator walks the same list as the generic GetEnumerator.
    ''' </summary>
    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GDRC.GetEnumerator
    End Function
End Class

''' <summary>
''' Holds one raster file's band count, pixel grid size, pixel resolution and EPSG code, which
''' CalcFileInfo fills in from a GDAL dataset.
''' </summary>
Public Class GDALRasterInfo
    Private _EPSGCode As Integer
    Private _BandCount As Integer
    Private _SrcXSize As Integer
    Private _SrcYSize As Integer
    Private _SrcXRes As Double
    Private _SrcYRes As Double

    Public Property BandCount() As Integer
        Get
            Return _BandCount
        End Get
        Set(ByVal value As Integer)
            _BandCount = value
        End Set
    End Property

    Public Property SrcXSize() As Integer
        Get
            Return _SrcXSize
        End Get
        Set(ByVal value As Integer)
            _SrcXSize = value
        End Set
    End Property

    Public Property SrcYSize() As Integer
        Get
            Return _SrcYSize
        End Get
        Set(ByVal value As Integer)
            _SrcYSize = value
        End Set
    End Property

    Public Property SrcXRes() As Double
        Get
            Return _SrcXRes
        End Get
        Set(ByVal value As Double)
            _SrcXRes = value
        End Set
    End Property

    Public Property SrcYRes() As Double
        Get
            Return _SrcYRes
        End Get
        Set(ByVal value As Double)
            _SrcYRes = value
        End Set
    End Property

    ''' <summary>
    ''' This property is read-only, and CalcFileInfo is the only code that assigns its backing
    ''' field.
    ''' </summary>
    Public ReadOnly Property EPSGCode() As Integer
        Get
            Return _EPSGCode
        End Get
    End Property

    ''' <summary>
    ''' Opens the file read-only and reads its metadata into this instance's fields. The Finally
    ''' block disposes the dataset even when a later step throws.
    ''' </summary>
    Private Sub CalcFileInfo(ByVal FileName As String)
        Dim DS As OSGeo.GDAL.Dataset
        Dim Proj As String
        Dim Sref As OSGeo.OSR.SpatialReference
        Dim Key As String
        Dim gt(5) As Double

        DS = OSGeo.GDAL.Gdal.Open(FileName, OSGeo.GDAL.Access.GA_ReadOnly)
        Try
        Proj = DS.GetProjection

        _BandCount = DS.RasterCount

        Key = "PROJCS"
        Sref = New OSGeo.OSR.SpatialReference("")
        Sref.ImportFromWkt(Proj)
        ' Reads the authority code attached to the PROJCS node of the WKT and converts that string
        ' to an integer.
        _EPSGCode = CInt(Sref.GetAuthorityCode(Key))

        ' GDAL fills the six-element array in a fixed layout. gt(0) and gt(3) are the origin,
        ' gt(1) is the pixel width, gt(5) is the pixel height (negative for north-up images), and
        ' gt(2) and gt(4) are rotation terms.
        DS.GetGeoTransform(gt)
        DS.GetProjectionRef()

        SrcXSize = DS.RasterXSize
        SrcYSize = DS.RasterYSize

        Sref = New OSGeo.OSR.SpatialReference("")
        Sref.ImportFromWkt(Proj)
        ' Resolution is copied only for a projected reference. For a geographic one, SrcXRes and
        ' SrcYRes keep their earlier values, which are 0 on a new instance. For example, gt =
        ' (500000, 30, 0, 4000000, 0, -30) gives SrcXRes 30 and SrcYRes -30.
        If Sref.IsGeographic = 0 AndAlso Sref.IsProjected <> 0 Then
            _SrcYRes = gt(5)
            _SrcXRes = gt(1)
        End If
        DS.FlushCache()
        Finally
        ' Dispose runs here, so any fields already set before an exception keep their new values.
        DS.Dispose()
        End Try
    End Sub

End Class
