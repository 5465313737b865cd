' Converts a multiband TIFF into the GK_MBImage format by reading it with TiffReader and saving
' the result beside the source file.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.Marshal
Imports RalbeFen.GK_GISConstVal
Imports DevComponents.DotNetBar
Imports DocumentFormat.OpenXml.Bibliography
Imports GK_GDAL
Imports Google.KML
Imports OSGeo.OSR
Imports HtmlRenderer
Imports System.Windows.Forms
Imports DevComponents.DotNetBar.Controls
Imports NetTopologySuite.Geometries
Imports BruTile.Cache
Imports BruTile.Web
Imports BruTile
Imports System.Security.Cryptography
Imports System.Security.AccessControl


Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

    Public Sub GK_MBImageCreateFromMultiBandTif(ByVal TifFileName As String)
        Dim MyTiff As New TiffReader.TiffFunctions
        Dim OuputFileName As String
        Dim myGKimg As GK_MBImage
        myGKimg = MyTiff.ReadTifToGK_Image(TifFileName)
        ' ChangeExtension replaces only the last extension, so "scene.b1.tif" becomes
        ' "scene.b1.GKT_MBI", and a name without an extension simply gains one.
        OuputFileName = Path.ChangeExtension(TifFileName, ".GKT_MBI")
        myGKimg.WriteToDisk(OuputFileName)
    End Sub




End Class
