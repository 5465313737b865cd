Namespace Geodesy
''' <summary>
''' Solves the direct and inverse geodetic problems on an ellipsoid by Vincenty's iterations.
''' Distances are in metres; azimuths in degrees clockwise from north.
''' </summary>
Public Class GeodeticCalculator
    ''' <summary>
    ''' Used to bring azimuths back into the range 0 to 2π after the atan2 results and the added π.
    ''' </summary>
    Private Const TwoPi As Double = 2 * Math.PI

    ''' <summary>
    ''' Direct problem: the point reached from start by travelling distance metres on startBearing.
    ''' </summary>
    Public Function CalculateEndingGlobalCoordinates(ByVal ellipsoid As Ellipsoid, ByVal start As GlobalCoordinates, ByVal startBearing As Angle, ByVal distance As Double) As GlobalCoordinates
        Dim endBearing As Angle
        ' The end bearing is computed but thrown away by this overload.
        Return CalculateEndingGlobalCoordinates(ellipsoid, start, startBearing, distance, endBearing)
    End Function

    Public Function CalculateEndingGlobalCoordinates(ByVal ellipsoid As Ellipsoid, ByVal start As GlobalCoordinates, ByVal startBearing As Angle, ByVal distance As Double, ByRef endBearing As Angle) As GlobalCoordinates
        Dim a As Double = ellipsoid.SemiMajorAxis
        Dim b As Double = ellipsoid.SemiMinorAxis
        Dim aSquared As Double = a * a
        Dim bSquared As Double = b * b
        Dim f As Double = ellipsoid.Flattening
        Dim phi1 As Double = start.Latitude.Radians
        Dim alpha1 As Double = startBearing.Radians
        Dim cosAlpha1 As Double = Math.Cos(alpha1)
        Dim sinAlpha1 As Double = Math.Sin(alpha1)
        Dim s As Double = distance
        ' U1 is the reduced latitude. Its cosine and sine are taken from its tangent, so U1 itself
        ' is never formed.
        Dim tanU1 As Double = (1.0 - f) * Math.Tan(phi1)
        Dim cosU1 As Double = 1.0 / Math.Sqrt(1.0 + tanU1 * tanU1)
        Dim sinU1 As Double = tanU1 * cosU1

        ' sigma1 is the arc on the auxiliary sphere from the equator crossing to the start point
        ' along the geodesic.
        Dim sigma1 As Double = Math.Atan2(tanU1, cosAlpha1)
        ' sinAlpha is the sine of the geodesic's azimuth where it crosses the equator. It stays
        ' the same along the whole line.
        Dim sinAlpha As Double = cosU1 * sinAlpha1
        Dim sin2Alpha As Double = sinAlpha * sinAlpha
        Dim cos2Alpha As Double = 1 - sin2Alpha
        ' u² comes from cos²α and the second eccentricity squared, (a² − b²)/b². It feeds the
        ' series coefficients A and B below.
        Dim uSquared As Double = cos2Alpha * (aSquared - bSquared) / bSquared

        Dim bigA As Double = 1 + (uSquared / 16384) * (4096 + uSquared * (-768 + uSquared * (320 - 175 * uSquared)))
        Dim bigB As Double = (uSquared / 1024) * (256 + uSquared * (-128 + uSquared * (74 - 47 * uSquared)))

        ' The first guess for the arc is the distance divided by b·A. The loop then refines it.
        Dim sOverbA As Double = s / (b * bigA)
        Dim sigma As Double = sOverbA
        Dim sinSigma As Double, cosSigma As Double, sigmaM2 As Double, cosSigmaM2 As Double, cos2SigmaM2 As Double
        Dim prevSigma As Double

        ' Each pass recomputes the arc midpoint term and the correction deltaSigma from the
        ' current sigma. The loop stops once sigma changes by no more than 1e-13 radians.
        Do
            sigmaM2 = 2.0 * sigma1 + sigma
            cosSigmaM2 = Math.Cos(sigmaM2)
            cos2SigmaM2 = cosSigmaM2 * cosSigmaM2
            sinSigma = Math.Sin(sigma)
            cosSigma = Math.Cos(sigma)
            Dim deltaSigma As Double = bigB * sinSigma * (cosSigmaM2 + (bigB / 4.0) * (cosSigma * (-1 + 2 * cos2SigmaM2) _
                                        - (bigB / 6.0) * cosSigmaM2 * (-3 + 4 * sinSigma * sinSigma) * (-3 + 4 * cos2SigmaM2)))
            prevSigma = sigma
            sigma = sOverbA + deltaSigma
        Loop While Math.Abs(sigma - prevSigma) > 0.0000000000001

        ' The trig values are taken again because the ones left by the loop belong to the sigma
        ' from before the last update.
        sigmaM2 = 2.0 * sigma1 + sigma
        cosSigmaM2 = Math.Cos(sigmaM2)
        cos2SigmaM2 = cosSigmaM2 * cosSigmaM2
        cosSigma = Math.Cos(sigma)
        sinSigma = Math.Sin(sigma)

        Dim phi2 As Double = Math.Atan2(sinU1 * cosSigma + cosU1 * sinSigma * cosAlpha1, _
                                        (1.0 - f) * Math.Sqrt(sin2Alpha + Math.Pow(sinU1 * sinSigma - cosU1 * cosSigma * cosAlpha1, 2.0)))
        ' lambda is the longitude difference on the auxiliary sphere. The next lines turn it into
        ' the ellipsoidal difference L.
        Dim lambda As Double = Math.Atan2(sinSigma * sinAlpha1, cosU1 * cosSigma - sinU1 * sinSigma * cosAlpha1)
        Dim C As Double = (f / 16) * cos2Alpha * (4 + f * (4 - 3 * cos2Alpha))
        Dim L As Double = lambda - (1 - C) * f * sinAlpha * (sigma + C * sinSigma * (cosSigmaM2 + C * cosSigma * (-1 + 2 * cos2SigmaM2)))

        Dim alpha2 As Double = Math.Atan2(sinAlpha, -sinU1 * sinSigma + cosU1 * cosSigma * cosAlpha1)
        ' The end bearing is left as atan2 returns it, so it can be negative and is not wrapped
        ' into 0..360.
        endBearing = Angle.FromRadians(alpha2)

        ' The longitude is the start longitude plus L in degrees, without wrapping. For example,
        ' 179° plus 2° gives 181°.
        Return New GlobalCoordinates(Angle.FromRadians(phi2), New Angle(start.Longitude.Degrees + Angle.FromRadians(L).Degrees))
    End Function

    ''' <summary>
    ''' Inverse problem: distance and azimuths between two points on the ellipsoid. Nearly
    ''' antipodal points may not converge; the last iteration is then used.
    ''' </summary>
    Public Function CalculateGeodeticCurve(ByVal ellipsoid As Ellipsoid, ByVal start As GlobalCoordinates, ByVal [end] As GlobalCoordinates) As GeodeticCurve
        Dim a As Double = ellipsoid.SemiMajorAxis
        Dim b As Double = ellipsoid.SemiMinorAxis
        Dim f As Double = ellipsoid.Flattening

        Dim phi1 As Double = start.Latitude.Radians
        Dim lambda1 As Double = start.Longitude.Radians
        Dim phi2 As Double = [end].Latitude.Radians
        Dim lambda2 As Double = [end].Longitude.Radians

        Dim a2 As Double = a * a
        Dim b2 As Double = b * b
        ' This is the second eccentricity squared, used to scale cos²α into u² on every iteration.
        Dim a2b2b2 As Double = (a2 - b2) / b2

        ' The ellipsoidal longitude difference. It also serves as the first guess for lambda on
        ' the auxiliary sphere.
        Dim omega As Double = lambda2 - lambda1

        Dim tanphi1 As Double = Math.Tan(phi1)
        Dim tanU1 As Double = (1.0 - f) * tanphi1
        Dim U1 As Double = Math.Atan(tanU1)
        Dim sinU1 As Double = Math.Sin(U1)
        Dim cosU1 As Double = Math.Cos(U1)

        Dim tanphi2 As Double = Math.Tan(phi2)
        Dim tanU2 As Double = (1.0 - f) * tanphi2
        Dim U2 As Double = Math.Atan(tanU2)
        Dim sinU2 As Double = Math.Sin(U2)
        Dim cosU2 As Double = Math.Cos(U2)

        Dim sinU1sinU2 As Double = sinU1 * sinU2
        Dim cosU1sinU2 As Double = cosU1 * sinU2
        Dim sinU1cosU2 As Double = sinU1 * cosU2
        Dim cosU1cosU2 As Double = cosU1 * cosU2

        Dim lambda As Double = omega
        Dim bigA As Double = 0, sigma As Double = 0, deltasigma As Double = 0
        Dim lambda0 As Double
        Dim converged As Boolean = False
        Dim alpha1 As Double = 0, alpha2 As Double = 0

        ' The loop runs at most 20 times. Because the test needs i > 1, at least three passes run
        ' before it can stop early.
        For i As Integer = 0 To 19
            lambda0 = lambda
            Dim sinlambda As Double = Math.Sin(lambda)
            Dim coslambda As Double = Math.Cos(lambda)

            Dim sin2sigma As Double = (cosU2 * sinlambda * cosU2 * sinlambda) + Math.Pow(cosU1sinU2 - sinU1cosU2 * coslambda, 2.0)
            Dim sinsigma As Double = Math.Sqrt(sin2sigma)
            Dim cossigma As Double = sinU1sinU2 + (cosU1cosU2 * coslambda)
            sigma = Math.Atan2(sinsigma, cossigma)

            ' For coincident points sin²σ is zero, so sinalpha is set to 0 to avoid dividing by
            ' zero.
            Dim sinalpha As Double = If(sin2sigma = 0.0, 0.0, cosU1cosU2 * sinlambda / sinsigma)
            Dim alpha As Double = Math.Asin(sinalpha)
            Dim cosalpha As Double = Math.Cos(alpha)
            Dim cos2alpha As Double = cosalpha * cosalpha

            ' For a line along the equator cos²α is zero, and the midpoint term is set to 0
            ' instead of being divided by zero.
            Dim cos2sigmam As Double = If(cos2alpha = 0.0, 0.0, cossigma - 2 * sinU1sinU2 / cos2alpha)
            Dim uSq As Double = cos2alpha * a2b2b2
            Dim cos2sigmam2 As Double = cos2sigmam * cos2sigmam

            bigA = 1.0 + uSq / 16384 * (4096 + uSq * (-768 + uSq * (320 - 175 * uSq)))
            Dim bigB As Double = uSq / 1024 * (256 + uSq * (-128 + uSq * (74 - 47 * uSq)))

            deltasigma = bigB * sinsigma * (cos2sigmam + bigB / 4 * (cossigma * (-1 + 2 * cos2sigmam2) - bigB / 6 * cos2sigmam * (-3 + 4 * sin2sigma) * (-3 + 4 * cos2sigmam2)))

            Dim C As Double = f / 16 * cos2alpha * (4 + f * (4 - 3 * cos2alpha))

            lambda = omega + (1 - C) * f * sinalpha * (sigma + C * sinsigma * (cos2sigmam + C * cossigma * (-1 + 2 * cos2sigmam2)))

            ' The change is measured relative to lambda, or as an absolute change when lambda is
            ' exactly zero.
            Dim change As Double = Math.Abs((lambda - lambda0) / If(lambda = 0, 1.0, lambda))

            If i > 1 AndAlso change < 0.0000000000001 Then
                converged = True
                Exit For
            End If
        Next

        ' The distance is b·A·(σ − Δσ), using the values from the last pass whether or not it
        ' converged.
        Dim s As Double = b * bigA * (sigma - deltasigma)

        Dim sinl As Double = Math.Sin(lambda)
        Dim cosl As Double = Math.Cos(lambda)
        alpha1 = Math.Atan2(cosU2 * sinl, cosU1sinU2 - sinU1cosU2 * cosl)
        ' Adding π turns the azimuth at the end point into the reverse azimuth, the direction from
        ' the end back toward the start.
        alpha2 = Math.Atan2(cosU1 * sinl, -sinU1cosU2 + cosU1sinU2 * cosl) + Math.PI

        ' Azimuths are brought into 0..360 degrees.
        If alpha1 < 0 Then alpha1 += TwoPi
        If alpha1 >= TwoPi Then alpha1 -= TwoPi
        If alpha2 < 0 Then alpha2 += TwoPi
        If alpha2 >= TwoPi Then alpha2 -= TwoPi

        ' Identical points return distance zero and zero azimuths, whatever the loop produced for
        ' them.
        If start.Latitude = [end].Latitude AndAlso start.Longitude = [end].Longitude Then
            Return New GeodeticCurve(0.0, Angle.Zero, Angle.Zero)
        End If

        Return New GeodeticCurve(s, Angle.FromRadians(alpha1), Angle.FromRadians(alpha2))
    End Function

    ''' <summary>
    ''' Inverse problem between two positions with elevations: the curve is solved on an ellipsoid
    ''' grown to the mean elevation, and the elevation change is added to the distance.
    ''' </summary>
    Public Function CalculateGeodeticMeasurement(ByVal refEllipsoid As Ellipsoid, ByVal start As GlobalPosition, ByVal [end] As GlobalPosition) As GeodeticMeasurement
        Dim startCoords As GlobalCoordinates = start.Coordinates
        Dim endCoords As GlobalCoordinates = [end].Coordinates

        Dim elev1 As Double = start.Elevation
        Dim elev2 As Double = [end].Elevation
        ' The mean elevation is used because the curve is solved once, on a single raised
        ' ellipsoid.
        Dim elev12 As Double = (elev1 + elev2) / 2.0

        Dim phi1 As Double = startCoords.Latitude.Radians
        Dim phi2 As Double = endCoords.Latitude.Radians
        Dim phi12 As Double = (phi1 + phi2) / 2.0

        Dim refA As Double = refEllipsoid.SemiMajorAxis
        Dim f As Double = refEllipsoid.Flattening
        ' The semi-major axis grows by the mean elevation scaled by (1 + f·sin of the mean
        ' latitude). For example, elevations of 100 and 300 at the equator give refA + 200.
        Dim a As Double = refA + elev12 * (1.0 + f * Math.Sin(phi12))
        ' The flattening is kept, so the minor axis grows in the same proportion as the major
        ' axis.
        Dim ellipsoid As Ellipsoid = Ellipsoid.FromAAndInverseF(a, 1.0 / f)

        Dim averageCurve As GeodeticCurve = CalculateGeodeticCurve(ellipsoid, startCoords, endCoords)
        ' The elevation change is end minus start, so it is positive when the end point is higher.
        Return New GeodeticMeasurement(averageCurve, elev2 - elev1)
    End Function
End Class
End Namespace
