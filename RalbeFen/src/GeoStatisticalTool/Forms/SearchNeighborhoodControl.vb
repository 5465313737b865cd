Namespace GeoStatisticalTool.Forms
''' <summary>
''' Search neighbourhood shapes: the number of sectors the ellipse is cut into.
''' </summary>
Public Enum SearchNeighborhoodEnum
    ''' <summary>
    ''' Each value is the sector count, so CInt of a member, as SetSearch and Apply pass to
    ''' SearchData.Type, gives 1, 4 or 8.
    ''' </summary>
    Standard = 1
    FourSectors = 4
    EightSectors = 8
End Enum

''' <summary>
''' The search ellipse (azimuth in radians, minor and major radius), the neighbours per sector and
''' the sectors. Apply writes them into the SearchData and raises ChangedParameters.
''' </summary>
Public Class SearchNeighborhoodControl

    Private m_search As SearchData

    Public Event ChangedParameters As EventHandler

    Public Sub New()
        InitializeComponent()
        ' Items are added in declaration order, so index 0, selected below, is Standard.
        For Each t As SearchNeighborhoodEnum In [Enum].GetValues(GetType(SearchNeighborhoodEnum))
            uxType.Items.Add(t)
        Next
        uxType.SelectedIndex = 0
    End Sub

    Public Property Az() As Double
        Get
            ' Through ReadDouble an empty or unparsable box reads as 0 rather than raising an
            ' error; the same holds for MajorR and MinorR.
            Return ReadDouble(uxAzimuth)
        End Get
        Set(ByVal value As Double)
            uxAzimuth.Text = value.ToString
        End Set
    End Property

    Public Property MajorR() As Double
        Get
            Return ReadDouble(uxMajor)
        End Get
        Set(ByVal value As Double)
            uxMajor.Text = value.ToString
        End Set
    End Property

    Public Property MinorR() As Double
        Get
            Return ReadDouble(uxMinor)
        End Get
        Set(ByVal value As Double)
            uxMinor.Text = value.ToString
        End Set
    End Property

    Public Property MaxN() As Integer
        Get
            ' The spinner holds a Decimal; CInt rounds it to an Integer.
            Return CInt(uxMaxN.Value)
        End Get
        Set(ByVal value As Integer)
            uxMaxN.Value = value
        End Set
    End Property

    Public Property MinN() As Integer
        Get
            Return CInt(uxMinN.Value)
        End Get
        Set(ByVal value As Integer)
            uxMinN.Value = value
        End Set
    End Property

    Public Property Type() As SearchNeighborhoodEnum
        Get
            ' With no selection the shape falls back to Standard, one sector.
            If uxType.SelectedItem Is Nothing Then Return SearchNeighborhoodEnum.Standard
            Return CType(uxType.SelectedItem, SearchNeighborhoodEnum)
        End Get
        Set(ByVal value As SearchNeighborhoodEnum)
            uxType.SelectedItem = value
        End Set
    End Property

    Private Shared Function ReadDouble(ByVal box As System.Windows.Forms.TextBox) As Double
        If Validator.IsDouble(box) Then Return Convert.ToDouble(box.Text)
        Return 0
    End Function

    ''' <summary>
    ''' The search this control edits; its neighbour counts and sectors are set from the control.
    ''' </summary>
    Public Sub SetSearch(ByVal search As SearchData)
        ' Only the neighbour counts and sector type are copied here; the ellipse from Az, MinorR
        ' and MajorR reaches SearchData only when Apply is clicked.
        m_search = search
        m_search.SetParameters(MinN, MaxN)
        m_search.Type = CInt(Type)
    End Sub

    Public Sub EnableApply(ByVal enabled As Boolean)
        uxApply.Enabled = enabled
    End Sub

    Private Sub Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxAzimuth.TextChanged, uxMajor.TextChanged, uxMinor.TextChanged, uxMaxN.ValueChanged, uxMinN.ValueChanged, uxType.SelectedIndexChanged
        ' Any edit enables Apply once a SearchData has been given; before SetSearch the button
        ' stays off.
        EnableApply(m_search IsNot Nothing)
    End Sub

    Private Sub uxApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxApply.Click
        If m_search Is Nothing Then Return
        m_search.SetParameters(MinN, MaxN)
        m_search.SetAniso(Az, MinorR, MajorR)
        m_search.Type = CInt(Type)
        ' Apply is turned off after writing so it lights again only on the next edit, and the
        ' event is raised last so listeners read the updated SearchData.
        EnableApply(False)
        RaiseEvent ChangedParameters(Me, EventArgs.Empty)
    End Sub
End Class
End Namespace
