Namespace GeoStatisticalTool.Forms
''' <summary>
''' Direction (degrees from north) and angle tolerance of the directional semivariogram; Apply
''' hands them to the AnisotropyValues, which raises ChangedAnisotropyParameter.
''' </summary>
Public Class AnisotropyControl

    Private m_anisotropy As AnisotropyValues

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetAnisotropy(ByVal anisotropy As AnisotropyValues)
        m_anisotropy = anisotropy
        uxAzimuth.Text = anisotropy.Azimuth.ToString
        uxTolerance.Text = anisotropy.AngleTolerance.ToString
    End Sub

    Private Sub uxApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxApply.Click
        If m_anisotropy IsNot Nothing AndAlso Validator.IsDouble(uxAzimuth) AndAlso Validator.IsDouble(uxTolerance) Then
            m_anisotropy.SetAnisotropy(Convert.ToDouble(uxAzimuth.Text), Convert.ToDouble(uxTolerance.Text))
        End If
    End Sub
End Class
End Namespace
