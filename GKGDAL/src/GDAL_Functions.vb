Imports OSGeo.GDAL
Imports OSGeo.OGR
Imports OSGeo.OSR

''' <summary>
''' GDAL conversions RalbeFen calls through an instance: TIFF to GeoTIFF, UTM GeoTIFF to WGS84, and
''' grid to polygon shapefile. Each returns 0 when it succeeded and -1 when it did not.
''' </summary>
Public Class GDAL_Functions

    '<summary>
    'Copy a TIFF to a GeoTIFF and give it the projection, tie point and cell size (like gdal_translate -a_srs -a_ullr)
    ' </summary>
    ' <param name="src_name">Source tif + path</param>
    ' <param name="dst_name">Destination GeoTIFF + path</param>
    ' <param name="EPSG">Projection of the tie point and cell size</param>
    ' <param name="XTie">Top left x</param>
    ' <param name="YTie">Top left y</param>
    ' <param name="YRes">Pixel height, given as a positive size</param>
    ' <param name="XRes">Pixel width</param>
    ' <returns>0 if successful</returns>
    Public Function ConvertTiffToGeoTiffGDAL(src_name As String, dst_name As String, EPSG As Integer, XTie As Double, YTie As Double, YRes As Double, XRes As Double) As Integer
        Try
            If Not GdalRaster.ConvertFileType(src_name, dst_name) Then Return -1
            ' North-up: the y step of the transform is the negative pixel height.
            GdalRaster.DefineRasterProjection(dst_name, EPSG, {XTie, YTie}, XRes, -YRes)
        Catch ex As Exception
            Return -1
        End Try
        Return 0
    End Function

    '<summary>
    'Reproject a GeoTIFF in UTM north (EPSG 32600 + zone) to WGS84 lat/long (EPSG 4326)
    ' </summary>
    ' <param name="src_name">Source GeoTIFF + path</param>
    ' <param name="dst_name">Destination GeoTIFF + path</param>
    ' <param name="UTMZone">UTM zone of the source</param>
    ' <returns>0 if successful</returns>
    Public Function ConvertTiffUTMNorthToWgs84(src_name As String, dst_name As String, UTMZone As Integer) As Integer
        If GdalRaster.ReprojectRaster(src_name, dst_name, 32600 + UTMZone, 4326, Nothing) Is Nothing Then Return -1
        Return 0
    End Function

    '<summary>
    'Turn a grid into a polygon shapefile: one polygon per run of connected cells of one value, the value in an integer field
    ' </summary>
    ' <param name="src_name">Grid + path</param>
    ' <param name="dst_name">Shapefile + path</param>
    ' <param name="fieldName">Name of the field that takes the cell value</param>
    ' <param name="maskBand">Band whose zero cells are left out; -1 for none, so no-data cells become polygons too</param>
    ' <param name="srcBand">Band to polygonize</param>
    ' <returns>0 if successful</returns>
    Public Function PolygonizeRaster(src_name As String, dst_name As String, fieldName As String, maskBand As Integer, srcBand As Integer) As Integer
        Dim src_ds As Dataset = Gdal.Open(src_name, Access.GA_ReadOnly)
        If src_ds Is Nothing Then Return -1
        Dim dst_ds As DataSource = Nothing
        Try
            Dim wkt As String = src_ds.GetProjectionRef()
            Dim srs As SpatialReference = Nothing
            If Not String.IsNullOrEmpty(wkt) Then srs = New SpatialReference(wkt)

            dst_ds = Ogr.GetDriverByName("ESRI Shapefile").CreateDataSource(dst_name, New String() {})
            If dst_ds Is Nothing Then Return -1
            Dim dst_layer As Layer = dst_ds.CreateLayer(IO.Path.GetFileNameWithoutExtension(dst_name), srs, wkbGeometryType.wkbPolygon, New String() {})
            Dim fld As New FieldDefn(fieldName, FieldType.OFTInteger)
            dst_layer.CreateField(fld, 1)
            fld.Dispose()

            Dim mask As Band = Nothing
            If maskBand > 0 Then mask = src_ds.GetRasterBand(maskBand)
            Return Gdal.Polygonize(src_ds.GetRasterBand(srcBand), mask, dst_layer, 0, New String() {}, Nothing, Nothing)
        Catch ex As Exception
            Return -1
        Finally
            ' closing the data source writes the shapefile out
            If dst_ds IsNot Nothing Then dst_ds.Dispose()
            src_ds.Dispose()
        End Try
    End Function

End Class
