Namespace GKSurfacing

    Public Class Triangulation

        Public Event Progress(ByVal [Process] As String, ByVal Progress As Integer)

        Structure dVertex
            Dim x As Integer
            Dim y As Integer
            Dim z As Single
        End Structure

        Structure dTriangle
            Dim vv0 As Integer
            Dim vv1 As Integer
            Dim vv2 As Integer
        End Structure

        Dim MaxVertices As Integer = 400000
        Dim MaxTriangles As Integer = 800000

        Private Vertex() As dVertex
        Private Triangle() As dTriangle


        ''' <summary>
        ''' Each triangle becomes a three-vertex polygon and one data row, added in the same order,
        ''' so the nth row belongs to the nth polygon. Triangles are read from index 1 up to
        ''' NumberofTriangles - 1.
        ''' </summary>
        Public Function SaveTINLayer(ByVal NewDrawingName As String, ByVal NumberOfVertices As Integer, ByVal NumberofTriangles As Integer) As GKDataModel.GK_DrawingLayer

            Dim i As Integer
            Dim Item As GK_Polygon
            Dim SHPOutput As New GK_DrawingLayer
            ' The table takes the drawing name with its extension changed to .dbf.
            Dim VectorDataTable As New System.Data.DataTable(IO.Path.ChangeExtension(NewDrawingName, ".dbf"))

            VectorDataTable.Columns.Add("AvgHeight", System.Type.GetType("System.Double"))

            SHPOutput.LayerSource = LayerSource.SHPFile
            SHPOutput.LayerDataTable = VectorDataTable

            Dim NewRow As System.Data.DataRow

            'Save Triangle Layer

            For i = 1 To NumberofTriangles - 1
                Item = New GK_Polygon
                ReDim Item.Vertices(2)

                Item.Vertices(0).X = Me.Vertex(Triangle(i).vv0).x
                Item.Vertices(0).Y = Me.Vertex(Triangle(i).vv0).y
                Item.Vertices(0).Z = Me.Vertex(Triangle(i).vv0).z

                Item.Vertices(1).X = Me.Vertex(Triangle(i).vv1).x
                Item.Vertices(1).Y = Me.Vertex(Triangle(i).vv1).y
                Item.Vertices(1).Z = Me.Vertex(Triangle(i).vv1).z

                Item.Vertices(2).X = Me.Vertex(Triangle(i).vv2).x
                Item.Vertices(2).Y = Me.Vertex(Triangle(i).vv2).y
                Item.Vertices(2).Z = Me.Vertex(Triangle(i).vv2).z


                Item.Index = i
                SHPOutput.Add(Item)

                NewRow = VectorDataTable.NewRow
                ' Average height is the plain mean of the three vertex Z values, e.g. Z of 10, 20
                ' and 60 gives 30.
                NewRow.Item(0) = (Item.Vertices(0).Z + Item.Vertices(1).Z + Item.Vertices(2).Z) / 3
                SHPOutput.LayerDataTable.Rows.Add(NewRow)
            Next

            Return SHPOutput


        End Function

    End Class

End Namespace
