Imports System.IO

Namespace MapInfo
    ''' <summary>
    ''' Reads MapInfo tables (.TAB) and interchange files (.MIF/.MID) through GDAL's OGR
    ''' "MapInfo File" driver: the first layer is copied to a shapefile in a temporary folder and
    ''' loaded by SHPFileOps.LoadSHP, so geometry, attributes and the lat/lon to UTM conversion
    ''' are those of a shapefile load.
    ''' </summary>
    Public Class MapInfoApi

        ''' <summary>
        ''' Returns Nothing when OGR cannot open the file or the layer cannot be written as a
        ''' shapefile (a table that mixes points, lines and regions).
        ''' </summary>
        Public Function ReadMapInfoFile(ByVal FileName As String, ByVal UTMZone As Integer, ByVal prgFrm As frmProgress) As GK_DrawingLayer
            Dim TempFolder As String = Path.Combine(Path.GetTempPath, "GKT_MapInfo_" & Guid.NewGuid.ToString("N"))
            Dim LayerName As String = Path.GetFileNameWithoutExtension(FileName)
            Dim ShpFile As String = Path.Combine(TempFolder, LayerName & ".shp")

            OSGeo.OGR.Ogr.RegisterAll()
            Dim SrcDS As OSGeo.OGR.DataSource = OSGeo.OGR.Ogr.Open(FileName, 0)
            If SrcDS Is Nothing Then Return Nothing
            Try
                If SrcDS.GetLayerCount < 1 Then Return Nothing
                Dim ShpDriver As OSGeo.OGR.Driver = OSGeo.OGR.Ogr.GetDriverByName("ESRI Shapefile")
                Dim DstDS As OSGeo.OGR.DataSource = ShpDriver.CreateDataSource(TempFolder, Nothing)
                If DstDS Is Nothing Then Return Nothing
                Dim Copied As OSGeo.OGR.Layer = DstDS.CopyLayer(SrcDS.GetLayerByIndex(0), LayerName, Nothing)
                ' Closing the data source writes the .shp, .shx and .dbf out.
                DstDS.Dispose()
                If Copied Is Nothing OrElse Not File.Exists(ShpFile) Then Return Nothing
            Finally
                SrcDS.Dispose()
            End Try

            Dim SHPReader As New SHPFileOps
            Dim NewLayer As GK_DrawingLayer = SHPReader.LoadSHP(ShpFile, New DrawingAttributes, UTMZone, prgFrm)
            If NewLayer IsNot Nothing Then
                If Path.GetExtension(FileName).ToUpper = ".TAB" Then
                    NewLayer.LayerSource = Structures.LayerSource.MAPINFOTab
                Else
                    NewLayer.LayerSource = Structures.LayerSource.MAPINFOMidMif
                End If
            End If
            ' The layer holds its shapes and table in memory, so the copy is no longer needed.
            Try
                Directory.Delete(TempFolder, True)
            Catch ex As Exception
            End Try
            Return NewLayer
        End Function
    End Class
End Namespace
