Namespace GeoStatisticalTool.Forms
''' <summary>
''' Shows the lag settings of a SpatialContinuity; Update hands the typed values back to it, which
''' recomputes the semivariogram and raises ChangedLagParameter.
''' </summary>
Public Class LagControl

    ''' <summary>
    ''' Left Nothing until the Spatial property is set. The update button handler calls it without
    ''' checking, so EnableUpdateLag is what keeps that button off until a SpatialContinuity is
    ''' assigned.
    ''' </summary>
    Private m_spatial As SpatialContinuity

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Spatial() As SpatialContinuity
        Get
            Return m_spatial
        End Get
        Set(ByVal value As SpatialContinuity)
            m_spatial = value
        End Set
    End Property

    ''' <summary>
    ''' NumberOfLags, LagSize and Tolerance read and write the raw box text with no parsing; typed
    ''' values reach the SpatialContinuity only through the update button.
    ''' </summary>
    Public Property NumberOfLags() As String
        Get
            Return uxNumberOfLags.Text
        End Get
        Set(ByVal value As String)
            uxNumberOfLags.Text = value
        End Set
    End Property

    Public Property LagSize() As String
        Get
            Return uxLagSize.Text
        End Get
        Set(ByVal value As String)
            uxLagSize.Text = value
        End Set
    End Property

    Public Property Tolerance() As String
        Get
            Return uxTolerance.Text
        End Get
        Set(ByVal value As String)
            uxTolerance.Text = value
        End Set
    End Property

    Public Sub EnableUpdateLag()
        uxUpdateLag.Enabled = (m_spatial IsNot Nothing)
    End Sub

    Private Sub uxUpdateLag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxUpdateLag.Click
        ' All three boxes must parse as Double, otherwise nothing is sent and the current lag
        ' settings stay as they were.
        If Validator.IsDouble(uxNumberOfLags) AndAlso Validator.IsDouble(uxLagSize) AndAlso Validator.IsDouble(uxTolerance) Then
            m_spatial.SetLagParameters(Convert.ToInt32(uxNumberOfLags.Text), Convert.ToDouble(uxLagSize.Text), Convert.ToDouble(uxTolerance.Text))
        End If
    End Sub
End Class
End Namespace
