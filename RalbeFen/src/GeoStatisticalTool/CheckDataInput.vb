Namespace GeoStatisticalTool
''' <summary>
''' Reads the chosen field of a point layer into a working layer: one point per position (points on
''' the same position are averaged), with the columns field, "Transformed", "Used" and "Trend".
''' The transformation is "None" or "Log" (which needs values above zero).
''' </summary>
Public Class CheckDataInput
    Private m_layer As GK_DrawingLayer
    Private m_field As String
    Private m_transformation As String
    Private m_data As GK_DrawingLayer
    Private m_mean As Double

    Public Sub New(ByVal layer As GK_DrawingLayer, ByVal field As String, ByVal transformation As String)
        m_layer = layer
        m_field = field
        m_transformation = transformation
    End Sub

    Public Property DataLayer() As GK_DrawingLayer
        Get
            Return m_data
        End Get
        Set(ByVal value As GK_DrawingLayer)
            m_data = value
        End Set
    End Property

    Public ReadOnly Property MeanValue() As Double
        Get
            Return m_mean
        End Get
    End Property

    Public ReadOnly Property Field() As String
        Get
            Return m_field
        End Get
    End Property

    ''' <summary>
    ''' Builds DataLayer (Nothing when the layer or field is missing). (0) is set when duplicate
    ''' positions were averaged, (1) when the transformation failed.
    ''' </summary>
    Public Function LoadPoints() As String()
        Dim output(1) As String
        m_data = Nothing
        If m_layer Is Nothing OrElse String.IsNullOrEmpty(m_field) OrElse Not m_layer.LayerDataTable.Columns.Contains(m_field) Then Return output

        Dim keys As New List(Of String)
        Dim sums As New Dictionary(Of String, Double())
        For i As Integer = 0 To m_layer.Count - 1
            Dim obj As GK_DrawingObject = m_layer(i)
            If obj.Vertices Is Nothing OrElse obj.Vertices.Length = 0 Then Continue For
            Dim v As Object = m_layer.LayerDataTable.Rows(i).Item(m_field)
            If IsDBNull(v) OrElse Not IsNumeric(v) Then Continue For
            Dim key As String = obj.Vertices(0).X.ToString("R") & "|" & obj.Vertices(0).Y.ToString("R")
            If sums.ContainsKey(key) Then
                sums(key)(2) += Convert.ToDouble(v)
                sums(key)(3) += 1
                output(0) = "Duplicate points"
            Else
                keys.Add(key)
                sums.Add(key, {obj.Vertices(0).X, obj.Vertices(0).Y, Convert.ToDouble(v), 1})
            End If
        Next

        Dim data As New GK_DrawingLayer(m_layer.LayerName)
        Dim dt As New DataTable
        dt.Columns.Add(m_field, GetType(Double))
        dt.Columns.Add("Transformed", GetType(Double))
        dt.Columns.Add("Used", GetType(Double))
        dt.Columns.Add("Trend", GetType(Double))
        data.LayerDataTable = dt
        Dim total As Double = 0
        For Each key As String In keys
            Dim s As Double() = sums(key)
            Dim value As Double = s(2) / s(3)
            Dim transformed As Double = value
            If m_transformation = "Log" Then
                If value <= 0 Then
                    output(1) = "Transformation"
                Else
                    transformed = Math.Log(value)
                End If
            End If
            Dim pt As New GK_Point
            pt.ObjType = Structures.DrawObjectType.Point
            pt.Vertices = {New Structures.PointZ With {.X = s(0), .Y = s(1), .Z = value}}
            pt.CalcDrawingObjectExtents()
            data.Add(pt)
            dt.Rows.Add(value, transformed, transformed, 0)
            total += value
        Next
        If keys.Count > 0 Then m_mean = total / keys.Count
        m_data = data
        Return output
    End Function
End Class

''' <summary>
''' Leave-one-out predictions written into the working layer's table ("Measured", "Predicted",
''' "Error", "StdError") and the regression between two of those columns.
''' </summary>
Public Class CalculateErrorsCrossValidation
    Private m_data As GK_DrawingLayer
    Private m_check As CheckDataInput

    Public Sub New(ByVal data As GK_DrawingLayer, ByVal check As CheckDataInput)
        m_data = data
        m_check = check
    End Sub

    ''' <summary>
    ''' Each point is interpolated without itself. A trend other than "None" is added back from
    ''' the "Trend" column, and a "Log" transformation is undone, so Measured and Predicted are in
    ''' the field's units.
    ''' </summary>
    Public Sub UpdatePredictedTable(ByVal kriging As IKriging, ByVal trend As String, ByVal transformation As String)
        Dim dt As DataTable = m_data.LayerDataTable
        For Each name As String In {"Measured", "Predicted", "Error", "StdError"}
            If Not dt.Columns.Contains(name) Then dt.Columns.Add(name, GetType(Double))
        Next
        For i As Integer = 0 To m_data.Count - 1
            Dim v As Structures.PointZ = m_data(i).Vertices(0)
            Dim r As Double() = kriging.Interpolate(v.X, v.Y, False)
            Dim predicted As Double = r(0)
            If trend <> "None" AndAlso trend <> "" Then predicted += Convert.ToDouble(dt.Rows(i).Item("Trend"))
            If transformation = "Log" Then predicted = Math.Exp(predicted)
            Dim measured As Double = Convert.ToDouble(dt.Rows(i).Item(0))
            dt.Rows(i).Item("Measured") = measured
            dt.Rows(i).Item("Predicted") = predicted
            dt.Rows(i).Item("Error") = predicted - measured
            dt.Rows(i).Item("StdError") = If(r.Length > 1 AndAlso r(1) > 0, Math.Sqrt(r(1)), 0)
        Next
    End Sub

    ''' <summary>
    ''' Least squares of fieldX on fieldY: returns slope, intercept and the correlation r.
    ''' </summary>
    Public Function CrossValidationRegression(ByVal fieldX As String, ByVal fieldY As String) As Double()
        Dim n As Integer = 0
        Dim sx, sy, sxx, syy, sxy As Double
        For Each row As DataRow In m_data.LayerDataTable.Rows
            If IsDBNull(row(fieldX)) OrElse IsDBNull(row(fieldY)) Then Continue For
            Dim yv As Double = Convert.ToDouble(row(fieldX))
            Dim xv As Double = Convert.ToDouble(row(fieldY))
            If Double.IsNaN(xv) OrElse Double.IsNaN(yv) Then Continue For
            n += 1
            sx += xv : sy += yv : sxx += xv * xv : syy += yv * yv : sxy += xv * yv
        Next
        If n < 2 Then Return {0, 0, 0}
        Dim vx As Double = n * sxx - sx * sx
        Dim vy As Double = n * syy - sy * sy
        Dim cov As Double = n * sxy - sx * sy
        Dim slope As Double = If(vx = 0, 0, cov / vx)
        Dim intercept As Double = (sy - slope * sx) / n
        Dim r As Double = If(vx <= 0 OrElse vy <= 0, 0, cov / Math.Sqrt(vx * vy))
        Return {slope, intercept, r}
    End Function
End Class
End Namespace
