Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Serialized with XmlSerializer, so it needs the public parameterless constructor and public
''' read/write properties.
''' </summary>
<Serializable()> Public Class FieldInfo
    Public Property FieldGUID As Guid
    Public Property Provider As String
    Public Property GrowerName As String
    Public Property FarmName As String
    Public Property FieldName As String
    Public Property ProviderPath As String
    Public Property GrowerPath As String
    Public Property FarmPath As String
    Public Property FieldPath As String
    Public Property UTMZone As Integer
    Public Property ExtNAIPNWX As Double
    Public Property ExtNAIPNWY As Double
    Public Property ExtNAIPResX As Double
    Public Property ExtNAIPResY As Double
    ' A Bitmap has no XML form (it has no parameterless constructor), so the image stays in memory
    ' and the file keeps its corner and cell size above.
    <XmlIgnore()> Public Property ExtractedNAIP As Drawing.Bitmap = Nothing
    Public Property FieldExtents As Extents = Nothing
    Public Property BoundaryPolygons As List(Of GK_Polygon) = Nothing
    Public Property BoundaryPolyPolygons As List(Of GK_PolyPolygon) = Nothing
    Public Property DefaultLayerList As List(Of String)

    Public Sub SaveToFile(ByVal FileName As String)
        Dim SaveFile As New Xml.Serialization.XmlSerializer(GetType(FieldInfo))
        Dim TempStreamWriter As New IO.StreamWriter(FileName)
        ' This writes the instance this is called on. StreamWriter replaces any existing file.
        SaveFile.Serialize(TempStreamWriter, Me)
        TempStreamWriter.Close()
    End Sub

    Public Function ReadFromFile(FileName As String) As FieldInfo
        Dim ReadFile As New Xml.Serialization.XmlSerializer(GetType(FieldInfo))
        Dim TempFileInfo As New IO.FileInfo(FileName)
        ' A missing file returns Nothing without throwing.
        If TempFileInfo.Exists = True Then
            '--- FileName was saved, it must exist
            '--- So, Open the stream and Deserialize
            Dim TempStream As New IO.FileStream(FileName, IO.FileMode.Open)
            Dim TempFILoaded As FieldInfo
            Try
                TempFILoaded = DirectCast(ReadFile.Deserialize(TempStream), FieldInfo)
                TempStream.Close()
            Catch ex As Exception
                TempFILoaded = Nothing
                ' Close before the delete, because an open handle makes the delete fail.
                TempStream.Close()
                ' Any deserialize failure deletes the file and returns Nothing, so an unreadable
                ' file is gone after the first try.
                TempFileInfo.Delete()
            End Try
            Return TempFILoaded
        End If
        Return Nothing
    End Function

    Public Sub New()
    End Sub
End Class
