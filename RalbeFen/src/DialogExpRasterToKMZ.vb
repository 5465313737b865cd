Option Compare Text

Imports System.IO
Imports System.Xml.Serialization
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Exports a raster layer of the map as a Google Earth KMZ (ucDataTree: Export, Google Earth
''' KMZ): the layer's display bitmap as a PNG and a doc.kml (KMZFile.kml) holding one
''' GroundOverlay whose LatLonBox is the layer's extent in WGS 84 degrees, zipped together.
''' The caller sets SourceMapControl, SourceLayerName (the file name without extension),
''' DefaultKMLOutputPath, GrowerName and FieldName.
''' </summary>
Public Class DialogExpRasterToKMZ

    Private _SourceMapControl As MapDisplayControl
    Private _DefaultKMLOutputPath As String
    Private _GrowerName As String
    Private _FieldName As String
    Private _SourceLayerName As String

    Public Property SourceMapControl() As MapDisplayControl
        Get
            Return _SourceMapControl
        End Get
        Set(ByVal value As MapDisplayControl)
            _SourceMapControl = value
        End Set
    End Property

    Public Property DefaultKMLOutputPath() As String
        Get
            Return _DefaultKMLOutputPath
        End Get
        Set(ByVal value As String)
            _DefaultKMLOutputPath = value
        End Set
    End Property

    Public Property GrowerName() As String
        Get
            Return _GrowerName
        End Get
        Set(ByVal value As String)
            _GrowerName = value
        End Set
    End Property

    Public Property FieldName() As String
        Get
            Return _FieldName
        End Get
        Set(ByVal value As String)
            _FieldName = value
        End Set
    End Property

    Public Property SourceLayerName() As String
        Get
            Return _SourceLayerName
        End Get
        Set(ByVal value As String)
            _SourceLayerName = value
        End Set
    End Property

    ''' <summary>
    ''' The offered file is Grower-Field-Layer.kmz in the default folder, leaving out the names
    ''' that are not known.
    ''' </summary>
    Private Sub DialogExpRasterToKMZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LabelLayer.Text = "Layer: " & _SourceLayerName
        Dim NameParts As New List(Of String)
        If _GrowerName <> "" Then NameParts.Add(_GrowerName)
        If _FieldName <> "" Then NameParts.Add(_FieldName)
        NameParts.Add(_SourceLayerName)
        Dim OutFolder As String = _DefaultKMLOutputPath
        If OutFolder = "" Then
            Dim Src As String = FindSourceLayer()
            If Src <> "" Then OutFolder = Path.GetDirectoryName(Src)
        End If
        txtKMZFile.Text = Path.Combine(OutFolder & "", String.Join("-", NameParts.ToArray) & ".kmz")
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim SaveDLG As New SaveFileDialog
        SaveDLG.Filter = "Google Earth (*.kmz)|*.kmz"
        SaveDLG.AddExtension = True
        SaveDLG.OverwritePrompt = True
        SaveDLG.FileName = Path.GetFileName(txtKMZFile.Text)
        If txtKMZFile.Text <> "" Then SaveDLG.InitialDirectory = Path.GetDirectoryName(txtKMZFile.Text)
        If SaveDLG.ShowDialog = Windows.Forms.DialogResult.OK Then txtKMZFile.Text = SaveDLG.FileName
    End Sub

    ''' <summary>
    ''' The full name of the map raster whose file name (without extension) is SourceLayerName,
    ''' or "" when no loaded raster has it.
    ''' </summary>
    Private Function FindSourceLayer() As String
        If _SourceMapControl Is Nothing Then Return ""
        Dim Lists As New List(Of String)
        Dim l As List(Of String) = _SourceMapControl.GetDataRasterList
        If l IsNot Nothing Then Lists.AddRange(l)
        l = _SourceMapControl.GetDisplayRasterList
        If l IsNot Nothing Then Lists.AddRange(l)
        For Each LayerName As String In Lists
            If Path.GetFileNameWithoutExtension(LayerName) = _SourceLayerName Or LayerName = _SourceLayerName Then Return LayerName
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Writes the KMZ. Returns "" on success, else the reason it was not written.
    ''' </summary>
    Public Function ExportKMZ(ByVal KMZFileName As String) As String
        Dim Src As String = FindSourceLayer()
        If Src = "" Then Return "The Layer " & _SourceLayerName & " is not Loaded in the Map"
        Dim Ras As GK_RasterLayer = _SourceMapControl.GetAccessToRaster(Src)
        If Ras Is Nothing OrElse Ras.emBitmap Is Nothing Then Return "The Layer " & _SourceLayerName & " has no Image"

        ' The four UTM corners in the map's zone, taken to degrees. The LatLonBox holds them all,
        ' since a UTM rectangle is not square to the meridians.
        Dim Xs() As Double = {Ras.UpperLeftX, Ras.LowerRightX, Ras.LowerRightX, Ras.UpperLeftX}
        Dim Ys() As Double = {Ras.UpperLeftY, Ras.UpperLeftY, Ras.LowerRightY, Ras.LowerRightY}
        Dim North As Double = Double.MinValue, South As Double = Double.MaxValue
        Dim East As Double = Double.MinValue, West As Double = Double.MaxValue
        For i As Integer = 0 To 3
            Dim Lon As Double = Xs(i), Lat As Double = Ys(i)
            ConvertUTMtoGEO(Lon, Lat, mUTMZone)
            North = Math.Max(North, Lat) : South = Math.Min(South, Lat)
            East = Math.Max(East, Lon) : West = Math.Min(West, Lon)
        Next

        Dim ImageName As String = "files/" & Path.GetFileNameWithoutExtension(Src).Replace(" ", "_") & ".png"
        Dim Doc As New KMZFile.kml
        Doc.Document = New KMZFile.kmlDocument
        Doc.Document.name = _SourceLayerName
        Doc.Document.GroundOverlay = New KMZFile.kmlDocumentGroundOverlay
        With Doc.Document.GroundOverlay
            .name = _SourceLayerName
            .Icon = New KMZFile.kmlDocumentGroundOverlayIcon
            .Icon.href = ImageName
            .LatLonBox = New KMZFile.kmlDocumentGroundOverlayLatLonBox
            .LatLonBox.north = CDec(North)
            .LatLonBox.south = CDec(South)
            .LatLonBox.east = CDec(East)
            .LatLonBox.west = CDec(West)
        End With

        Dim KmlBytes() As Byte
        Using ms As New MemoryStream
            Dim ser As New XmlSerializer(GetType(KMZFile.kml))
            ser.Serialize(ms, Doc)
            KmlBytes = ms.ToArray
        End Using
        Dim PngBytes() As Byte
        Using ms As New MemoryStream
            Ras.emBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            PngBytes = ms.ToArray
        End Using

        ' doc.kml goes first: Google Earth opens the first .kml of the archive.
        Using zs As New ZipOutputStream(File.Create(KMZFileName))
            zs.PutNextEntry(New ZipEntry("doc.kml"))
            zs.Write(KmlBytes, 0, KmlBytes.Length)
            zs.CloseEntry()
            zs.PutNextEntry(New ZipEntry(ImageName))
            zs.Write(PngBytes, 0, PngBytes.Length)
            zs.CloseEntry()
        End Using
        Return ""
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If txtKMZFile.Text.Trim = "" Then
            MessageBox.Show("Enter a KMZ File Name")
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Dim Result As String = ExportKMZ(Path.ChangeExtension(txtKMZFile.Text.Trim, ".kmz"))
        Cursor = Cursors.Default
        If Result <> "" Then
            MessageBox.Show(Result)
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
