Namespace Geodesy
Partial Public Structure GlobalCoordinates
    ''' <summary>
    ''' Brings latitude into -90..90 and longitude into -180..180. A latitude past a pole comes
    ''' back down the other side and turns the longitude by 180 degrees; 100N 10E gives 80N 170W.
    ''' </summary>
    Private Sub Canonicalize()
        Dim latitude As Double = mLatitude.Degrees
        Dim longitude As Double = mLongitude.Degrees

        latitude = (latitude + 180) Mod 360
        If latitude < 0 Then latitude += 360
        latitude -= 180

        If latitude > 90 Then
            latitude = 180 - latitude
            longitude += 180
        ElseIf latitude < -90 Then
            latitude = -180 - latitude
            longitude += 180
        End If

        longitude = (longitude + 180) Mod 360
        If longitude <= 0 Then longitude += 360
        longitude -= 180

        mLatitude = New Angle(latitude)
        mLongitude = New Angle(longitude)
    End Sub
End Structure
End Namespace
