Option Compare Text
<Serializable()> Public Class SelectedDrawingsCollection
    Inherits Dictionary(Of Integer, SelectedDrawingObject)
    Public Sub New()
        MyBase.New()

    End Sub
    Public Overloads Sub Add(ByVal SelDrw As SelectedDrawingObject, ByVal LayerName As String, ByVal DObjName As String)
        Try
            ' The key is the current Count, or the next free key above it if a Remove
            ' has left that key already in use.
            Dim NewIndex As Integer = MyBase.Count
            While MyBase.ContainsKey(NewIndex)
                NewIndex += 1
            End While
            SelDrw.Index = NewIndex
            MyBase.Add(SelDrw.Index, SelDrw)
        Catch ex As Exception

        End Try

    End Sub

    Public Overloads Sub Remove(ByVal LayerName As String, ByVal ObjName As String)
        Try
            For Each item As KeyValuePair(Of Integer, SelectedDrawingObject) In Me
                ' Option Compare Text makes these name comparisons case-insensitive.
                If item.Value.LayerName = LayerName And item.Value.ObjectName = ObjName Then
                    MyBase.Remove(item.Key)
                End If
            Next
        Catch ex As Exception

        End Try


    End Sub
End Class
