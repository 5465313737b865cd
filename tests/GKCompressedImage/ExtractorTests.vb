Imports System.IO
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Xunit
Imports GKCompressedImage
Imports RalbeFen

''' <summary>
''' The Extractor over small JPEG 2000 files made by gdal_translate: 16 x 16 pixels of 2 units from (1000, 2000),
''' each quarter one colour per band; and the map's jobs on them (the data tree's tick, the view extracted to a file).
''' </summary>
Public Class ExtractorTests
    Implements IDisposable

    ' Band values (1 to 4) of the upper left, upper right, lower left and lower right quarter.
    Private Shared ReadOnly BandValues As Integer()() = {
        New Integer() {200, 10, 40, 120},
        New Integer() {30, 220, 70, 160},
        New Integer() {60, 90, 250, 20},
        New Integer() {250, 5, 100, 180}}

    Private ReadOnly TempFolder As String = Path.Combine(Path.GetTempPath(), "ExtractorTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(TempFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(TempFolder, True)
    End Sub

    ' Writes the bands as raw bytes with an ESRI .hdr and has gdal_translate make a lossless JPEG 2000 of them.
    Private Function MakeJP2(ByVal BandCount As Integer) As String
        Dim Data As New List(Of Byte)
        For Band As Integer = 0 To BandCount - 1
            For Row As Integer = 0 To 15
                For Col As Integer = 0 To 15
                    Data.Add(CByte(BandValues(Band)(If(Row >= 8, 2, 0) + If(Col >= 8, 1, 0))))
                Next
            Next
        Next
        Return MakeJP2("img" & BandCount, Data.ToArray(), 16, 16, "1000 2000 1032 1968")
    End Function

    ' The same for Cols x Rows pixels of Bytes (band after band) over the corners Ullr.
    Private Function MakeJP2(ByVal Name As String, ByVal Bytes As Byte(), ByVal Cols As Integer, ByVal Rows As Integer, ByVal Ullr As String) As String
        Dim RawFile As String = Path.Combine(TempFolder, Name & ".bsq")
        Dim JP2File As String = Path.ChangeExtension(RawFile, ".jp2")
        File.WriteAllBytes(RawFile, Bytes)
        File.WriteAllText(Path.ChangeExtension(RawFile, ".hdr"), "NROWS " & Rows & vbLf & "NCOLS " & Cols & vbLf & "NBANDS " & Bytes.Length \ (Cols * Rows) & vbLf & "NBITS 8" & vbLf & "LAYOUT BSQ" & vbLf)
        RunGdal("gdal_translate", "-q -of JP2OpenJPEG -co REVERSIBLE=YES -co QUALITY=100 -a_ullr " & Ullr & " """ & RawFile & """ """ & JP2File & """")
        Return JP2File
    End Function

    Private Shared Function QuarterColor(ByVal Quarter As Integer, ByVal R As Integer, ByVal G As Integer, ByVal B As Integer) As Color
        Return Color.FromArgb(BandValues(R - 1)(Quarter), BandValues(G - 1)(Quarter), BandValues(B - 1)(Quarter))
    End Function

    Private Shared Sub AssertPixel(ByVal Expected As Color, ByVal Bmp As Bitmap, ByVal X As Integer, ByVal Y As Integer)
        Assert.Equal(Expected.ToArgb(), Bmp.GetPixel(X, Y).ToArgb())
    End Sub

    <Theory>
    <InlineData(3)>
    <InlineData(4)>
    Public Sub ExtractsWholeImageAndQuarterAtMagnification(ByVal BandCount As Integer)
        Using Ext As New Extractor
            Ext.OpenJP2(MakeJP2(BandCount))
            Assert.Equal(BandCount, Ext.BandsCount)
            Assert.Equal(16.0, Ext.Width)
            Assert.Equal(16.0, Ext.Height)
            Assert.Equal(1000.0, Ext.XUL)
            Assert.Equal(2000.0, Ext.YUL)
            Assert.Equal(2.0, Ext.XRes)
            Assert.Equal(-2.0, Ext.YRes)
            For Each Mag As Double In {1.0, 0.5}
                Dim Size As Integer = CInt(16 * Mag)
                ' The whole image: each quarter keeps its colour.
                Ext.Extract(1000, 2000, 1032, 1968, Mag)
                Assert.Equal(New Size(Size, Size), Ext.Bitmap.Size)
                AssertPixel(QuarterColor(0, 1, 2, 3), Ext.Bitmap, Size \ 4, Size \ 4)
                AssertPixel(QuarterColor(1, 1, 2, 3), Ext.Bitmap, Size * 3 \ 4, Size \ 4)
                AssertPixel(QuarterColor(3, 1, 2, 3), Ext.Bitmap, Size * 3 \ 4, Size * 3 \ 4)
                ' The lower right quarter alone.
                Ext.Extract(1016, 1984, 1032, 1968, Mag)
                Assert.Equal(New Size(Size \ 2, Size \ 2), Ext.Bitmap.Size)
                AssertPixel(QuarterColor(3, 1, 2, 3), Ext.Bitmap, Size \ 4, Size \ 4)
            Next
            ' Past full resolution, from half a pixel before the quarters meet: pixel 7 fills 2 columns and lines, 8 the next 4.
            Ext.Extract(1015, 1985, 1032, 1968, 4)
            AssertPixel(QuarterColor(0, 1, 2, 3), Ext.Bitmap, 1, 1)
            AssertPixel(QuarterColor(3, 1, 2, 3), Ext.Bitmap, 2, 2)
            Ext.Close()
        End Using
    End Sub

    <Fact>
    Public Sub NIRRedShowsBand4AsRed()
        Using Ext As New Extractor
            Ext.OpenJP2(MakeJP2(4))
            Ext.DisplayType = DisplayTypeEnum.NIRRed
            Assert.Equal(DisplayTypeEnum.NIRRed, Ext.DisplayType)
            Ext.Extract(1000, 2000, 1032, 1968, 1)
            AssertPixel(QuarterColor(0, 4, 2, 3), Ext.Bitmap, 4, 4)
            AssertPixel(QuarterColor(2, 4, 2, 3), Ext.Bitmap, 4, 12)
        End Using
    End Sub

    <Fact>
    Public Sub AreaBeyondImageStaysBlack()
        ' A map view wider than the image: 8 units (4 pixels) left of it and above it.
        Using Ext As New Extractor
            Ext.OpenJP2(MakeJP2(3))
            Ext.Extract(992, 2008, 1032, 1968, 1)
            Assert.Equal(New Size(20, 20), Ext.Bitmap.Size)
            AssertPixel(Color.Black, Ext.Bitmap, 2, 2)
            AssertPixel(QuarterColor(0, 1, 2, 3), Ext.Bitmap, 6, 6)
            AssertPixel(QuarterColor(3, 1, 2, 3), Ext.Bitmap, 16, 16)
        End Using
    End Sub

    <Fact>
    Public Sub OpeningSIDFileRaisesExtractorError()
        Dim SIDFile As String = Path.Combine(TempFolder, "img.sid")
        File.WriteAllBytes(SIDFile, New Byte() {&H6D, &H73, &H69, &H64, 0, 0, 0, 0})
        Using Ext As New Extractor
            Dim Ex = Assert.Throws(Of ExtractorErrorsException)(Sub() Ext.OpenSID(SIDFile))
            Assert.Contains(".sid", Ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub OpeningMissingFileRaisesExtractorError()
        Using Ext As New Extractor
            Assert.Throws(Of ExtractorErrorsException)(Sub() Ext.OpenJP2(Path.Combine(TempFolder, "missing.jp2")))
        End Using
    End Sub

    ' A shown form holding a map (and the data tree, when asked), set up as the example host sets it.
    Private Shared Function HostedMap(ByVal Host As Form, Optional ByVal Tree As ucDataTree = Nothing) As MapDisplayControl
        GK_GDAL.GdalHelper.Configure(AppDomain.CurrentDomain.BaseDirectory)
        CommonFunctions.mUTMZone = 14
        Dim Map As New MapDisplayControl With {.Dock = DockStyle.Fill}
        Host.Controls.Add(Map)
        If Tree IsNot Nothing Then
            Tree.Dock = DockStyle.Left
            Tree.DestMapControl = Map
            Host.Controls.Add(Tree)
        End If
        Host.Show()
        Return Map
    End Function

    <Fact>
    Public Sub ExtractingTheViewOfAJP2_WritesWorldFilesWithANegativeYPixelSize()
        Using Host As New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
            Dim Map As MapDisplayControl = HostedMap(Host)
            Dim JP2 As String = MakeJP2(3)
            ' Loading fits the view to the image.
            Map.LoadJP2File(JP2)

            For Each Ext As String In {".bmp", ".tif"}
                Dim Out As String = Path.Combine(TempFolder, "view" & Ext)
                Map.ExtractFromSid(JP2, Out, Map.ScaleLeft, Map.ScaleTop, Map.ScaleLeft + Map.ScaleWidth, Map.ScaleTop - Map.ScaleHeight, 1)

                Assert.True(File.Exists(Out), Out)
                Dim World As String() = File.ReadAllLines(New WorldFileSubs().GetWorldFileName(Out))
                Assert.Equal({"2", "-2"}, {World(0), World(3)})
            Next
            ' GDAL sees the image north up.
            Using DS As OSGeo.GDAL.Dataset = OSGeo.GDAL.Gdal.Open(Path.Combine(TempFolder, "view.bmp"), OSGeo.GDAL.Access.GA_ReadOnly)
                Dim GT(5) As Double
                DS.GetGeoTransform(GT)
                Assert.Equal({2.0, -2.0}, {GT(1), GT(5)})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AJP2TickedInTheDataTree_LoadsOnTheMap()
        Directory.CreateDirectory(Path.Combine(TempFolder, "imgs"))
        File.Move(MakeJP2(3), Path.Combine(TempFolder, "imgs", "img.jp2"))
        Using Host As New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
            Dim Tree As New ucDataTree
            Dim Map As MapDisplayControl = HostedMap(Host, Tree)
            Tree.LoadTreeView(TempFolder)
            Dim View As TreeView = DirectCast(Tree.Controls.Find("TreeView1", True)(0), TreeView)
            Dim Folder As TreeNode = View.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "imgs")
            Folder.Expand()

            Folder.Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "img.jp2").Checked = True

            Dim Layer As GK_RasterLayer = Map.GetAccessToRaster(Map.GetDisplayRasterList().Single())
            Assert.Equal({1000.0, 2000.0, 1032.0, 1968.0}, {Layer.UpperLeftX, Layer.UpperLeftY, Layer.LowerRightX, Layer.LowerRightY})
        End Using
    End Sub

    <Fact>
    Public Sub AJP2OnTheMap_DrawsEachCellAtItsPlace_OnFirstDrawRedrawAndBesideAnotherLayer()
        ' 8 x 4 cells of 10 m from (500000, 4000040); cell (C, R) holds 30 C + 10, 60 R + 10, 128.
        Dim Bytes As Byte() = Enumerable.Range(0, 96).Select(Function(I) CByte(If(I < 32, 30 * (I Mod 8) + 10, If(I < 64, 60 * ((I Mod 32) \ 8) + 10, 128)))).ToArray()
        Dim JP2 As String = MakeJP2("cells", Bytes, 8, 4, "500000 4000040 500080 4000000")
        Using Host As New Form With {.ClientSize = New Size(400, 300), .ShowInTaskbar = False}
            Dim Map As MapDisplayControl = HostedMap(Host)
            Map.LoadJP2File(JP2)
            ' Loading draws the map; then a redraw at the same scale, and a draw beside a point 300 m off.
            For Stage As Integer = 0 To 2
                If Stage = 1 Then Map.DrawMap()
                If Stage = 2 Then
                    Map.AddDrawingLayer("far")
                    Map.AddPoint("far", 500300, 4000300, Color.Black, Color.Black, 3)
                    Map.ScaleToExtents()
                    Map.DrawMap()
                End If
                For C As Integer = 0 To 7
                    For R As Integer = 0 To 3
                        Dim P As Point = CommonFunctions.ConvertToScreenCoord(500005.0 + 10 * C, 4000035.0 - 10 * R, Map.DrawParam)
                        Assert.Equal(Color.FromArgb(30 * C + 10, 60 * R + 10, 128).ToArgb(), Map.MapImage.GetPixel(P.X, P.Y).ToArgb())
                    Next
                Next
            Next
        End Using
    End Sub
End Class
