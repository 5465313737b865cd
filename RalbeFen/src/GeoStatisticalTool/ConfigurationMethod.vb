' Holds the settings for one geostatistical run (map, method, layer name, field, transformation,
' trend) and turns the named map layer into a checked point table. A constructor or SetParameters
' stores the settings and fetches the layer's drawing data from the map. Load then hands that data
' to CheckDataInput, keeps the resulting DataLayer in Data, and reports problems by message box.
' After a successful Load, RemoveTrend or UpdateWorkField fill the "Used" column of that table,
' and MeanValue reads from the CheckDataInput that Load created.
Namespace GeoStatisticalTool
Public Class ConfigurationMethod
    'OBJECTS
    Private _map As MapDisplayControl
    Private m_PathFolder As String
    ''' <summary>
    ''' Only set and read through StandarDev; nothing in this class computes it.
    ''' </summary>
    Private m_standarDev As Double = 0
    Public Property PathFolder() As String
        Get
            Return m_PathFolder
        End Get
        Set(ByVal value As String)
            m_PathFolder = value
        End Set
    End Property
    Dim check As CheckDataInput
    Public Property CheckData() As CheckDataInput
        Get
            Return check
        End Get
        Set(ByVal value As CheckDataInput)
            check = value
        End Set
    End Property
    ''' <summary>
    ''' m_data (Data) is the point layer that CheckDataInput builds during Load, while _originalData
    ''' is the layer as fetched from the map.
    ''' </summary>
    Dim m_data As GK_DrawingLayer
    Private _originalData As GK_DrawingLayer
    Public Property OriginalData() As GK_DrawingLayer
        Get
            Return _originalData
        End Get
        Set(ByVal value As GK_DrawingLayer)
            _originalData = value
        End Set
    End Property
    Private m_trend As String
    Private m_method As String
    Private output As String
    Private m_layer As String
    Private m_field As String
    Private m_transformation As String
    Private nameFilterField As String

    ''' <summary>
    ''' FieldValue and TransformationValue are the fallback pair that Load passes to CheckDataInput
    ''' when no field was given through a constructor or SetParameters.
    ''' </summary>
    Public FieldValue As String
    Public TransformationValue As String
    Private m_search As SearchData
    Public Property Search() As SearchData
        Get
            Return m_search
        End Get
        Set(ByVal value As SearchData)
            m_search = value
        End Set
    End Property
    Public Property StandarDev() As Double
        Get

            Return m_standarDev

        End Get
        Set(ByVal value As Double)
            m_standarDev = value

        End Set
    End Property
    ''' <summary>
    ''' Reads through the CheckDataInput created by Load, so Load must run first; until then check
    ''' is Nothing.
    ''' </summary>
    Public ReadOnly Property MeanValue() As Double
        Get
            Return check.MeanValue
        End Get
    End Property
    Public ReadOnly Property Method() As String
        Get
            Return m_method
        End Get
    End Property
    Public ReadOnly Property Layer() As String
        Get
            Return m_layer
        End Get
    End Property
    ''' <summary>
    ''' Substitutes "None" when no transformation was given, so this property never returns Nothing.
    ''' </summary>
    Public ReadOnly Property Transformation() As String
        Get
            If m_transformation Is Nothing Then
                Return "None"
            Else
                Return m_transformation
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty string instead of Nothing when no trend was set.
    ''' </summary>
    Public ReadOnly Property Trend() As String
        Get
            If m_trend Is Nothing Then
                Return ""
            Else
                Return m_trend
            End If
        End Get
    End Property
    Public Property Map() As MapDisplayControl
        Get
            Return _map
        End Get
        Set(ByVal value As MapDisplayControl)
            _map = value
        End Set
    End Property
    Public Property Data() As GK_DrawingLayer
        Get
            Return m_data
        End Get
        Set(ByVal value As GK_DrawingLayer)
            m_data = value
        End Set
    End Property
    Public ReadOnly Property Field() As String
        Get
            Return m_field
        End Get
    End Property
    Public Sub New()

    End Sub
    Public Sub New(ByVal map As MapDisplayControl)

        _map = map
    End Sub
    Public Sub New(ByVal map As MapDisplayControl, ByVal method As String, ByVal layer As String, ByVal field As String)

        _map = map
        m_method = method
        m_layer = layer
        m_field = field
    End Sub
    ''' <summary>
    ''' Makes the same assignments as SetParameters. The layer data is fetched only when a layer
    ''' name is given; otherwise OriginalData stays Nothing.
    ''' </summary>
    Public Sub New(ByVal map As MapDisplayControl, ByVal method As String, ByVal output As String, ByVal layer As String, ByVal field As String, ByVal transformation As String, ByVal trend As String)

        _map = map
        m_method = method
        Me.output = output
        m_layer = layer
        m_field = field
        m_transformation = transformation
        m_trend = trend
        If Not (m_layer Is Nothing) Then

            _originalData = map.GetAccessToDrawing(m_layer)
        End If
    End Sub
    ''' <summary>
    ''' Reconfigures an existing instance; when layer is Nothing, the previously fetched
    ''' OriginalData is kept.
    ''' </summary>
    Public Sub SetParameters(ByVal map As MapDisplayControl, ByVal method As String, ByVal output As String, ByVal layer As String, ByVal field As String, ByVal transformation As String, ByVal trend As String)
        _map = map
        m_method = method
        Me.output = output
        m_layer = layer
        m_field = field
        m_transformation = transformation
        m_trend = trend
        If Not (m_layer Is Nothing) Then

            _originalData = map.GetAccessToDrawing(m_layer)
        End If
    End Sub
    Private Sub method_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub trend_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    'PUBLIC METHODS
    Public Function Load(ByVal num As Integer) As Boolean
        ' Because Transformation never returns Nothing, only a missing field selects the public
        ' FieldValue/TransformationValue fallback.
        If m_field Is Nothing OrElse Transformation Is Nothing Then

            check = New CheckDataInput(_originalData, FieldValue, TransformationValue)
        Else

            check = New CheckDataInput(_originalData, Field, Transformation)
        End If
        Dim output As String() = check.LoadPoints()
        ' Data is replaced before any of the checks below, so it holds the new table even when
        ' Load returns False.
        m_data = check.DataLayer
        If m_data Is Nothing Then
            Return False
        End If
        ' Rejects tables with fewer than num rows; e.g. num = 3 with 2 loaded points shows the
        ' message and returns False.
        If (m_data.LayerDataTable.Rows.Count < num) Then
            MessageBox.Show("It is require at least " & num.ToString() & " points")
            Return False
        End If

        ' A transformation problem reported in output(1) fails the load and takes precedence; a
        ' duplicate-point notice in output(0) only informs, and the load still succeeds.
        If (output(1) IsNot Nothing) Then
            MessageBox.Show("Transformation problem (Not zero values allowed)")
            Return False
        ElseIf (output(0) IsNot Nothing) Then
            MessageBox.Show("The mean will be applied in the duplicate points ")
            Return True
        End If
        Return True
    End Function
    ''' <summary>
    ''' Behaves like Load(num) with a fixed minimum of 7 rows.
    ''' </summary>
    Public Function Load() As Boolean
        If m_field Is Nothing OrElse Transformation Is Nothing Then

            check = New CheckDataInput(_originalData, FieldValue, TransformationValue)
        Else

            check = New CheckDataInput(_originalData, Field, Transformation)
        End If
        Dim output As String() = check.LoadPoints()
        m_data = check.DataLayer
        If m_data Is Nothing Then
            Return False
        End If
        If (m_data.LayerDataTable.Rows.Count < 7) Then
            MessageBox.Show("It is needed more than seven points")
            Return False
        End If

        If (output(1) IsNot Nothing) Then
            MessageBox.Show("Transformation problem (Not zero values allowed)")
            Return False
        ElseIf (output(0) IsNot Nothing) Then
            MessageBox.Show("The mean will be applied in the duplicate points ")
            Return True
        End If
        Return True
    End Function
    ''' <summary>
    ''' Overwrites the "Trend" and "Used" columns of every row with the trend surface value and the
    ''' residual. Row i is paired with drawing object i, whose first vertex gives the location. E.g.
    ''' a field value of 12.5 where the trend gives 10.0 stores Trend 10.0 and Used 2.5. Needs Load
    ''' to have set Data.
    ''' </summary>
    Public Sub RemoveTrend(ByVal idFieldToApplyTrend As Integer, ByVal trend As Trend)
        Dim pointer As GK_DrawingObject
        For i As Integer = 0 To m_data.LayerDataTable.Rows.Count - 1

            pointer = m_data(i)
            Dim values() As Double = trend.Interpolate(pointer.Vertices(0).X, pointer.Vertices(0).Y, True)
            m_data.LayerDataTable.Rows(i).Item("Trend") = values(0)
            m_data.LayerDataTable.Rows(i).Item("Used") = (Convert.ToDouble(m_data.LayerDataTable.Rows(i).Item(idFieldToApplyTrend)) - values(0))
        Next
    End Sub
    ''' <summary>
    ''' Copies the chosen column into "Used" unchanged and leaves "Trend" as it was; this is the
    ''' undetrended counterpart of RemoveTrend.
    ''' </summary>
    Public Sub UpdateWorkField(ByVal idFieldToWork As Integer)
        Dim pointer As GK_DrawingObject
        For i As Integer = 0 To m_data.LayerDataTable.Rows.Count - 1

            pointer = m_data(i)
            m_data.LayerDataTable.Rows(i).Item("Used") = m_data.LayerDataTable.Rows(i).Item(idFieldToWork)
        Next
    End Sub
End Class
End Namespace
