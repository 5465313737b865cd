Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.IO.Stream
Imports System.Text
Imports System.Globalization
Imports RalbeFen.Geodesy
Imports GK_GDAL
Imports RalbeFen.Structures
Public Module CommonFunctions

#Region "Global Variables"
    '*****************Global Variables *****************************
    Public Const ByteNullVal As Byte = 255
    ''' <summary>
    ''' Sentinel for a missing Single cell. It is compared with =, so a value only counts as null if
    ''' it matches exactly.
    ''' </summary>
    Public Const SingleNullVal As Single = 1.70141E+38F
    Public Const DoubleNullVal As Single = 1.70141E+38F
    ''' <summary>
    ''' Rounded to 15 significant digits, so it differs from Math.PI by about 3e-15. Mixing the two
    ''' can leave tiny mismatches.
    ''' </summary>
    Public Const PI As Double = 3.14159265358979
    ''' <summary>
    ''' This varaible is reset everytime the map scaling is changed when zooming or panning.  It is used to calculate the offsets on the drawing and hit test functions
    ''' where the screen scale and not the graphics scale is used.  These calculations are done once and then used for the additional drawing and hit tests performed.
    ''' </summary>
    ''' <remarks></remarks>
    Public MapScalingChanged As Boolean = True
    Public CLic As String = "GKTechMDC2020"
#End Region

#Region "Variables and Classes"
    Public prgFrm As frmProgress
    Public SelectionColor As Color = Color.Lime
    Public SelectionFillStyle As Drawing2D.HatchStyle = Drawing2D.HatchStyle.DiagonalCross

    Public TempString As String
    Public TempPtOffsetData As PointOffSetData
    Public mUTMZone As Integer
    Public FieldInfoDoc As FieldInfo
    Public mField As String
    Public mDefaultUnitsNewLayer As String = "Feet" 'new layers will be created with these units by default
    Public mDefColorTable As String = "Rainbow.COL_TAB"

    Public MapUnitList As List(Of String)

    Public mSettingsFolder, mBaseFolder, mCurrentFolder, mGrowerFolder, mFarmFolder, mFieldFolder As String
    Public mActiveLayer As String
    Public mActiveLayerType As LayerSource
    Public mLorleVelDelay As Integer
    Public mYieldInlineOffset As Single
    Public GP As GeodeticCalculator
#End Region

#Region "Math and Calculations"
    Public CurrentMathOp As MathOperator
    Public CurrentMathOpValue As Double
#End Region

#Region "Constants"
    Public mDefBackColor As Color
    Public mDefForeColor As Color
    Public mPalPath As String
    Public UOMConvert As UOM
    Public mAreaMeasureUnit As UOM.AreaMeasureUnit
    Public mLinearMeasureUnit As UOM.LinearMeasureUnit
    Public DefPointStyle As Integer
    Public DefPointSizeMode As Boolean
    Public DefPixelPointSize As Integer
    Public DefWorldPointSize As Single
#End Region

#Region "Smartphone communications variables and  classes"
    Public TouchEnabled As Boolean = False 'Represents if Monitor connected to computer has a touchpanel so the compact view can be hidden
    Public TimeArray(10) As Long
    Public SidMult As Integer = 1
    ''' <summary>
    ''' Created when the module is first used. Each one only stores its file name.
    ''' </summary>
    Private Alarm1 As New Sound("Alarm1.wav")
    Private Alarm2 As New Sound("Alarm2.wav")
    Private Alarm3 As New Sound("Alarm3.wav")
    Private Alarm4 As New Sound("Alarm4.wav")
    Private Doh As New Sound("Doh.wav")
    Private Yes As New Sound("Yes.wav")
#End Region

#Region "Conversions Subs and Functions"

    ''' <summary>
    ''' Converts a Tiff file to a GeoTiff using the given projection and tie and resolution information
    ''' </summary>
    ''' <param name="InputTiffFileName">The tif file to convert</param>
    ''' <param name="XTie">the X Tie in geographic coordinates</param>
    ''' <param name="YTie">The Y Tie geographic coordinates</param>
    ''' <param name="XRes">The X resolution or horizontal pixel size geographicc coordinates</param>
    ''' <param name="YRes">The Y resolution or vertical pixel size geographicc coordinates</param>
    ''' <param name="EPSG">The EPSG number representing the projection WGS84=4326</param>
    ''' <returns>0 if successful</returns>
    ''' <remarks></remarks>
    Public Function ConvertTiff2GeoTiff(ByVal InputTiffFileName As String, ByVal XTie As Double, ByVal YTie As Double,
            ByVal XRes As Double, ByVal YRes As Double, ByVal EPSG As Integer) As Integer
        Dim FileOutput As FileInfo
        Dim FileInput As FileInfo
        ' The GeoTIFF is written under the same name in the temp folder and then moved over the
        ' input, so the input file is replaced in place.
        Dim FilePath As String = Path.GetTempPath
        Dim DestFileName As String

        If Not FilePath.EndsWith("\") Then FilePath &= "\"
        DestFileName = FilePath & Path.GetFileName(InputTiffFileName)

        ' The GDAL helper receives YRes before XRes.
        If (New GK_GDAL.GDAL_Functions).ConvertTiffToGeoTiffGDAL(InputTiffFileName, DestFileName, EPSG, XTie, YTie, YRes, XRes) = 0 Then
            FileOutput = New FileInfo(DestFileName)
            FileInput = New FileInfo(InputTiffFileName)
            ' The input is deleted only when both files exist. MoveTo throws if a file is still at
            ' the input path.
            If FileOutput.Exists And FileInput.Exists Then FileInput.Delete()
            FileOutput.MoveTo(InputTiffFileName)
            Return 0
        Else : Return -1
        End If
    End Function

    ''' <summary>
    ''' Converts a Tiff file to a GeoTiff using the given projection and tie and resolution information
    ''' </summary>
    ''' <param name="InputTiffFileName">The tif file to convert</param>
    ''' <param name="DestFileName">The geotiff file to write</param>
    ''' <param name="XTie">the X Tie in geographic coordinates</param>
    ''' <param name="YTie">The Y Tie geographic coordinates</param>
    ''' <param name="XRes">The X resolution or horizontal pixel size geographicc coordinates</param>
    ''' <param name="YRes">The Y resolution or vertical pixel size geographicc coordinates</param>
    ''' <param name="EPSG">The EPSG number representing the projection WGS84=4326</param>
    ''' <returns>0 if successful</returns>
    ''' <remarks></remarks>
    Public Function ConvertTiff2GeoTiff(ByVal InputTiffFileName As String, ByVal DestFileName As String, ByVal XTie As Double, ByVal YTie As Double,
            ByVal XRes As Double, ByVal YRes As Double, ByVal EPSG As Integer) As Integer
        ' Returns the helper's status code unchanged; 0 means success.
        Return (New GK_GDAL.GDAL_Functions).ConvertTiffToGeoTiffGDAL(InputTiffFileName, DestFileName, EPSG, XTie, YTie, YRes, XRes)
    End Function

    ''' <summary>
    ''' converts a WGS84 lat,long coordinate into a meter in UTM coordinate based on the UTM zone input based on the Geocentric Universal Transverse Mercator Projection
    ''' </summary>
    ''' <param name="X">the  X coordinate.</param>
    ''' <param name="Y">the  Y coordinate.  Should come out in the 4-12 million range.</param>
    ''' <param name="UTMZone">the UTM zone number</param>
    ''' <remarks></remarks>
    Public Sub ConvertGeotoUTM(ByRef X As Double, ByRef Y As Double, ByVal UTMZone As Integer)
        ' declare all variables necessary for calculation
        Dim LatRad, LonRad As Double
        ' On entry X is longitude and Y latitude in decimal degrees. Both are overwritten with
        ' easting and northing in meters. No false northing is added, so southern latitudes give
        ' negative northings.
        Dim Rho, A, M, Z, L2 As Double
        Dim MajorAxisMeters As Integer = 6378137 'WGS84
        Dim ScaleFactorWGS84 As Double = 0.9996 'WGS84
        Dim FalseEasting As Integer = 500000

        'Constants from UTM formula
        Dim e0, e1, e2, e3, e4, e5 As Double
        ' Series coefficients for the meridian arc on the WGS84 ellipsoid. Changing any one of
        ' them shifts every northing.
        e0 = 0.998324298443514
        e1 = 0.00251460716393445
        e2 = 2.63930530589215E-06
        e3 = 3.59078972181986E-09
        e4 = 3.90652237294388E-11
        e5 = 7.10845322887022E-14
        ' convert decimal degrees to radians
        LatRad = Y / 57.29577951308238
        LonRad = X / 57.29577951308238
        ' preliminary calcs
        M = ScaleFactorWGS84 * MajorAxisMeters * (e0 * LatRad - e1 * Math.Sin(2 * LatRad) + e2 * Math.Sin(4 * LatRad) - e3 * Math.Sin(6 * LatRad) + e4 * Math.Sin(8 * LatRad) - e5 * Math.Sin(10 * LatRad))
        ' figure out the lambda naught by subtracting off the prime meridian, and finding central meridian of utm zone
        Dim LambdaNaught As Integer
        ' Central meridian of the zone in degrees: zone 15 gives -93 and zone 31 gives 3.
        LambdaNaught = (UTMZone * 6) - 183

        L2 = (X - LambdaNaught) / 57.29577951308238 * Math.Cos(LatRad)

        ' 0.00669437999013 is the WGS84 first eccentricity squared, and 0.99330562000987 is one
        ' minus it.
        Rho = ScaleFactorWGS84 * MajorAxisMeters / Math.Sqrt(1 - 0.00669437999013 * (Math.Sin(LatRad) ^ 2))
        A = 0.00669437999013 * Math.Cos(LatRad) ^ 2 / 0.99330562000987
        Z = Math.Tan(LatRad) ^ 2
        ' calculate Easting
        Dim Easting As Double = (((2 * Z - 58) * Z + 14) * A + (Z - 18) * Z + 5) * (L2 ^ 2 / 20) + A - Z + 1
        ' The false easting puts the central meridian at 500000, so eastings within a zone stay
        ' positive.
        Easting = (Easting * (L2 ^ 2 / 6) + 1) * Rho * L2 + FalseEasting

        ' calculate Northing
        Dim Northing As Double = ((Z - 58) * Z + 61) * (L2 ^ 2 / 30) + (9 + 4 * A) * A - Z + 5
        Northing = (Northing * (L2 ^ 2 / 12) + 1) * Rho * (L2 ^ 2 / 2) * Math.Tan(LatRad) + M

        '''''''''''''Add Offset to comply with round numbers:
        If Int(Easting + 0.01) = Int(Easting) + 1 Then Easting += 0.01
        If Int(Northing + 0.01) = Int(Northing) + 1 Then Northing += 0.01
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ' save northing and easting and return
        X = Math.Round(Easting, 3)
        Y = Math.Round(Northing, 3)
    End Sub
    ''' <summary>
    ''' converts a WGS84 lat,long coordinate into a meter in UTM coordinate based on the UTM zone input based on the Geocentric Universal Transverse Mercator Projection
    ''' </summary>
    ''' <param name="PointDouble">the  X coordinate.</param>
    ''' <param name="UTMZone">the UTM zone number</param>
    ''' <remarks></remarks>
    Public Sub ConvertGeotoUTM(ByRef PointDouble As Structures.PointZ, ByVal UTMZone As Integer)
        ConvertGeotoUTM(PointDouble.X, PointDouble.Y, UTMZone)
    End Sub
    ''' <summary>
    ''' Converts a UTM Coordinate to WGS84 GEo Angle in Decimal Degrees
    ''' Based on Geocentric Universal Transverse Mercator Projection(r)
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="UTMZone"></param>
    ''' <remarks></remarks>
    Public Sub ConvertUTMtoGEO(ByRef X As Double, ByRef Y As Double, ByVal UTMZone As Integer)
        ' On entry X is easting and Y northing in meters. On exit X is longitude and Y latitude in
        ' decimal degrees. Y is used as the northing with no false northing removed.
        Dim MajorAxisMeters As Integer = 6378137 'WGS84
        Dim ScaleFactorWGS84 As Double = 0.9996 'WGS84
        Dim FalseEasting As Integer = 500000

        ' declare necessary variables
        Dim Phi, M, N, c, D As Double
        Dim Psi, NNaught, x1, X2, X4 As Double

        ' find Lambda naught (central meridian)
        Dim LambdaNaught As Double = (UTMZone * 6 - 183) / 57.29577951308238

        ' first estimate of the footprint latitude
        Phi = Y / (ScaleFactorWGS84 * MajorAxisMeters * 0.99330562000987)

        Dim e0, e1, e2, e3 As Double

        ' constants from re-arranged UTM formula
        e0 = 0.998324298452798
        e1 = 0.00251460706051445
        e2 = 2.63904659432868E-06
        e3 = 3.41804608657845E-09

        Dim Iteration As Integer = 0
        ' The first pass computes D from the guess, and each later pass adds it to Phi. The loop
        ' stops once the correction is under 1e-10 radians. A NaN latitude leaves at once, because
        ' a NaN correction would never pass the test.
        Do
            If Iteration >= 1 Then Phi += D
            If Double.IsNaN(Phi) Then Exit Do
            Iteration += 1
            ' calculate meridonal arc and radius of curvature
            M = ScaleFactorWGS84 * MajorAxisMeters * (e0 * Phi - e1 * Math.Sin(2 * Phi) + e2 * Math.Sin(4 * Phi) - e3 * Math.Sin(6 * Phi))
            N = ScaleFactorWGS84 * MajorAxisMeters / Math.Sqrt(1 - 0.00669437999013 * (Math.Sin(Phi) ^ 2))

            ' calculate C
            c = 0.00669437999013 * (Math.Cos(Phi) ^ 2) / 0.99330562000987

            ' calculate D
            D = (1 / N) * (Y - M) * (1 + c)
        Loop Until Math.Abs(D) < 0.0000000001
        NNaught = Math.Tan(Phi) ^ 2
        Psi = Phi
        x1 = (X - FalseEasting) / N
        X2 = ((2 + NNaught) * 45 * NNaught + 61) * (x1 ^ 2 / 30) + (4 * c - 1) * c + (3 * c - 1) * 3 * NNaught - 5
        X2 = -((X2 * (x1 ^ 2 / 12) + 1) * (x1 ^ 2 / 2) * (1 + c) * Math.Tan(Psi)) + Psi
        X4 = ((((4 * NNaught + 3) * 2 * c + (6 * NNaught + 7) * 4 * NNaught + 5) * (x1 ^ 2 / 20) - c - 2 * NNaught - 1) * (x1 ^ 2 / 6) + 1) * x1 * (1 / Math.Cos(Psi)) + LambdaNaught

        ' Rounded to 9 decimals of a degree, about 0.1 mm.
        X = Math.Round(X4 * 57.29577951308238, 9) ' convert radians to decimal degrees
        Y = Math.Round(X2 * 57.29577951308238, 9) ' convert radians to decimal degrees
    End Sub

    ''' <summary>
    ''' Each element is converted in place with the same zone, and yArray must be at least as long
    ''' as xArray. An empty array does nothing, and a Nothing array makes UBound throw.
    ''' </summary>
    Public Sub ConvertGeotoUTM(ByRef xArray() As Double, ByRef yArray() As Double, ByRef UTMZone As Integer)
        Dim UB As Integer
        UB = UBound(xArray)
        For I As Integer = 0 To UB
            ConvertGeotoUTM(xArray(I), yArray(I), UTMZone)
        Next
    End Sub

    ''' <summary>
    ''' Converts a UTM Coordinate to WGS84 GEo Angle in Decimal Degrees
    ''' Based on Geocentric Universal Transverse Mercator Projection
    ''' </summary>
    ''' <param name="xArray"></param>
    ''' <param name="yArray"></param>
    ''' <param name="UTMZone"></param>
    ''' <remarks></remarks>
    Public Sub ConvertUTMtoGEO(ByRef xArray() As Double, ByRef yArray() As Double, ByRef UTMZone As Integer)
        ' Same rules as the forward array version: elements are converted in place and yArray must
        ' match xArray's length.
        Dim UB As Integer
        UB = UBound(xArray)
        For I As Integer = 0 To UB
            ConvertUTMtoGEO(xArray(I), yArray(I), UTMZone)
        Next
    End Sub
    ''' <summary>
    ''' Converts a UTM Coordinate to WGS84 GEo Angle in Decimal Degrees
    ''' Based on Geocentric Universal Transverse Mercator Projection
    ''' </summary>
    ''' <param name="PointArray"></param>
    ''' <param name="UTMZone"></param>
    ''' <remarks></remarks>
    Public Sub ConvertUTMtoGEO(ByRef PointArray() As Structures.PointZ, ByRef UTMZone As Integer)
        ' Only X and Y of each point change; Z is left as it is.
        Dim UB As Integer
        UB = UBound(PointArray)
        For I As Integer = 0 To UB
            ConvertUTMtoGEO(PointArray(I).X, PointArray(I).Y, UTMZone)
        Next
    End Sub

    ''' <summary>
    ''' Takes a point in UTM Coordinates and converts its UTM Zone
    ''' </summary>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="OldZone"></param>
    ''' <param name="NewZone"></param>
    ''' <remarks></remarks>
    Public Sub ChangeUTMZone(ByRef X As Double, ByRef Y As Double, ByVal OldZone As Integer, ByVal NewZone As Integer)
        ' Copies are converted, so X and Y change only after both steps finish. Going through
        ' latitude and longitude allows any pair of zones.
        Dim PX As Double = X
        Dim PY As Double = Y
        ConvertUTMtoGEO(PX, PY, OldZone)
        ConvertGeotoUTM(PX, PY, NewZone)
        X = PX : Y = PY
    End Sub

    ''' <summary>
    ''' Calculates the great circle distance between two points.
    ''' </summary>
    ''' <param name="InLat1"></param>
    ''' <param name="InLon1"></param>
    ''' <param name="InLat2"></param>
    ''' <param name="InLon2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function gcdist(ByVal InLat1 As Double, ByVal InLon1 As Double, ByVal InLat2 As Double, ByVal InLon2 As Double) As Double
        ' The result is the central angle in radians, not a length; multiply by a sphere radius to
        ' get a distance.
        Dim Lat1 As Double = degtorad(InLat1)
        Dim Lat2 As Double = degtorad(InLat2)
        Dim Lon1 As Double = degtorad(InLon1)
        Dim Lon2 As Double = degtorad(InLon2)
        Return 2 * Asn(Math.Sqrt((Math.Sin((Lat1 - Lat2) / 2) ^ 2) + Math.Cos(Lat1) * Math.Cos(Lat2) * (Math.Sin((Lon1 - Lon2) / 2) ^ 2)))
    End Function

    Private Function gcbearing(ByVal InLat1 As Double, ByVal InLon1 As Double, ByVal InLat2 As Double, ByVal InLon2 As Double) As Double
        Dim Lat1 As Double = degtorad(InLat1)
        Dim Lat2 As Double = degtorad(InLat2)
        Dim Lon1 As Double = degtorad(InLon1)
        Dim Lon2 As Double = degtorad(InLon2)
        ' A zero distance returns a course of 0 instead of an undefined angle.
        If gcdist(Lat1, Lon1, Lat2, Lon2) < 1.0E-16 Then
            gcbearing = 0
        ElseIf Math.Abs(Math.Cos(Lat1)) < 1.0E-16 Then
            gcbearing = (3 - Math.Sin(Lat1)) * PI / 2
        Else
            ' Modcrs folds the raw angle into (0, 2*pi].
            Return Modcrs(ATan2(Math.Sin(Lon1 - Lon2) * Math.Cos(Lat2), Math.Cos(Lat1) * Math.Sin(Lat2) - Math.Sin(Lat1) * Math.Cos(Lat2) * Math.Cos(Lon1 - Lon2)))
        End If
    End Function

    Private Function gcdirectlat(ByRef Lat1 As Double, ByRef Lon1 As Double, ByRef d As Double, ByRef Tc As Double) As Double
        ' Latitude reached after travelling angular distance d on course Tc, all in radians.
        Return Asn(Math.Sin(Lat1) * Math.Cos(d) + Math.Cos(Lat1) * Math.Sin(d) * Math.Cos(Tc))
    End Function

    Private Function gcdirectlon(ByRef Lat1 As Double, ByRef Lon1 As Double, ByRef d As Double, ByRef Tc As Double) As Double
        Dim Lat2 As Double = gcdirectlat(Lat1, Lon1, d, Tc)
        Dim Dlon As Double = ATan2(Math.Sin(Tc) * Math.Sin(d) * Math.Cos(Lat1), Math.Cos(d) - Math.Sin(Lat1) * Math.Sin(Lat2))
        Return Modlon(Lon1 - Dlon)
    End Function

    Private Function gcintlat(ByRef Lat1 As Double, ByRef Lon1 As Double, ByRef Lat2 As Double, ByRef Lon2 As Double, ByRef Lon As Double) As Double
        If Math.Sin(Lon1 - Lon2) = 0 Then
            gcintlat = Convert.ToDouble("no result")
        Else
            Return Math.Atan((Math.Sin(Lat1) * Math.Cos(Lat2) * Math.Sin(Lon - Lon2) - Math.Sin(Lat2) * Math.Cos(Lat1) * Math.Sin(Lon - Lon1)) / (Math.Cos(Lat1) * Math.Cos(Lat2) * Math.Sin(Lon1 - Lon2)))
        End If
    End Function

    Private Function gcintlat1(ByRef Lat1 As Double, ByRef Lon1 As Double, ByRef Tc As Double, ByRef Lon As Double) As Double
        Dim dLon As Double = Lon1 - Lon
        Dim c As Double = -Math.Cos(dLon) * Math.Cos(Tc) + Math.Sin(dLon) * Math.Sin(Tc) * Math.Sin(Lat1)
        Dim A As Double = Math.Sqrt(1 - c * c)
        If A = 0 Then
            gcintlat1 = Convert.ToDouble("no result")
        Else
            Return Asn((Math.Cos(Tc) + c * Math.Cos(dLon)) / (A * Math.Sin(dLon)))
        End If
    End Function

    Private Function gclatmax(ByRef Lat As Double, ByRef Tc As Double) As Double
        ' Highest latitude the great circle through Lat on course Tc reaches, in radians.
        Return Acs(Math.Abs(Math.Sin(Tc) * Math.Cos(Lat)))
    End Function

    Private Function gcxtrackdist(ByRef Lat1 As Double, ByRef Lon1 As Double, ByRef Tc As Double, ByRef Lat As Double, ByRef Lon As Double) As Double
        Dim crs_AD As Double = gcbearing(Lat1, Lon1, Lat, Lon)
        Dim d_AD As Double = gcdist(Lat1, Lon1, Lat, Lon)
        Return Asn(Math.Sin(crs_AD - Tc) * Math.Sin(d_AD))
    End Function

    Private Function gcaltrackdist(ByRef Lat1 As Double, ByRef Lon1 As Double, ByRef Tc As Double, ByRef Lat As Double, ByRef Lon As Double) As Double
        Dim crs_AD As Double = gcbearing(Lat1, Lon1, Lat, Lon)
        Dim d_AD As Double = gcdist(Lat1, Lon1, Lat, Lon)
        Dim XTD As Double = Asn(Math.Sin(crs_AD - Tc) * Math.Sin(d_AD))
        Return Math.Sign(Math.Cos(Tc - crs_AD)) * Acs(Math.Cos(d_AD) / Math.Cos(XTD))
    End Function

    Private Function gcv(ByRef Lat1 As Double, ByRef Lon1 As Double, ByRef Lat2 As Double, ByRef Lon2 As Double) As Double()
        Dim v(0 To 2) As Double
        v(0) = Math.Sin(Lat1 - Lat2) * Math.Sin((Lon1 + Lon2) / 2) * Math.Cos((Lon1 - Lon2) / 2) - Math.Sin(Lat1 + Lat2) * Math.Cos((Lon1 + Lon2) / 2) * Math.Sin((Lon1 - Lon2) / 2)
        v(1) = Math.Sin(Lat1 - Lat2) * Math.Cos((Lon1 + Lon2) / 2) * Math.Cos((Lon1 - Lon2) / 2) + Math.Sin(Lat1 + Lat2) * Math.Sin((Lon1 + Lon2) / 2) * Math.Sin((Lon1 - Lon2) / 2)
        v(2) = Math.Cos(Lat1) * Math.Cos(Lat2) * Math.Sin(Lon1 - Lon2)
        Return v
    End Function

    Private Function gcsphabc(ByRef a As Double, ByRef B As Double, ByRef C As Double, ByRef AngA As Double, ByRef AngB As Double, ByRef AngC As Double) As Double
        ' s is the semiperimeter. The half-angle formula needs each ratio below to be
        ' non-negative.
        Dim s As Double = (a + B + C) / 2
        Dim X As Double = Math.Sin(s - B) * Math.Sin(s - C) / (Math.Sin(B) * Math.Sin(C))
        Dim Y As Double = Math.Sin(s - C) * Math.Sin(s - a) / (Math.Sin(C) * Math.Sin(a))
        Dim Z As Double = Math.Sin(s - a) * Math.Sin(s - B) / (Math.Sin(a) * Math.Sin(B))
        Dim Success As Double
        ' Returns 1 and sets the three angles only when all ratios are non-negative. Otherwise it
        ' returns 0 and leaves the angles untouched.
        If X >= 0 And Y >= 0 And Z >= 0 Then
            AngA = 2 * Asn(Math.Sqrt(X))
            AngB = 2 * Asn(Math.Sqrt(Y))
            AngC = 2 * Asn(Math.Sqrt(Z))
            Success = 1
        Else
            Success = 0
        End If
        Return Success
    End Function

    Private Function radtodeg(ByRef rad As Double) As Double
        Return rad / PI * 180
    End Function

    Private Function degtorad(ByRef Deg As Double) As Double
        Return Deg / 180 * PI
    End Function

    Public Function degtodegmin(ByRef Deg As Double) As Double()
        Dim degmin(0 To 1) As Double
        Dim sgn As Double = Math.Sign(Deg)
        Dim deg1 As Double = Math.Abs(Deg)
        ' -93.5 gives {-93, 30}. Minutes are rounded to 4 decimals.
        degmin(0) = sgn * Int(deg1)
        degmin(1) = Math.Round((deg1 - Int(deg1)) * 60, 4)
        Return degmin
    End Function

    Public Function degmintodeg(ByRef degmin() As Double) As Double
        Dim sgn As Double = Math.Sign(degmin(0))
        Dim deg As Double = Math.Abs(degmin(0))
        Dim min As Double = degmin(1)
        ' Inverse of degtodegmin, with the sign taken from the degrees element: {-93, 30} gives
        ' -93.5.
        Return sgn * (deg + min / 60)
    End Function

    Public Function degtodegminsec(ByRef Deg As Double) As Double()
        Dim degminsec(0 To 2) As Double
        ' NaN returns Nothing. 45.7625 gives {45, 45, 45}, and the seconds are not rounded.
        If Not Double.IsNaN(Deg) Then
            Dim sgn As Int32 = Math.Sign(Deg)
            Dim deg1 As Double = Math.Abs(Deg)
            Dim c As Double = (deg1 - Int(deg1)) * 60
            degminsec(0) = sgn * Int(deg1)
            degminsec(1) = Int(c)
            degminsec(2) = (c - Int(c)) * 60
            Return degminsec
        Else : Return Nothing
        End If
    End Function

    Public Function degminsectodeg(ByRef degminsec() As Double) As Double
        Dim sgn As Int32 = Math.Sign(degminsec(0))
        Dim deg As Double = Math.Abs(degminsec(0))
        Dim min As Double = degminsec(1)
        Dim sec As Double = degminsec(2)
        Return sgn * (deg + min / 60 + sec / 3600)
    End Function

    Private Function disrad(ByRef i As Int16) As Double
        If i = 1 Then
            Return 0.0002908882086657213
        ElseIf i = 2 Then
            Return 0.00015706706731410434
        ElseIf i = 3 Then
            Return 0.0002527750407903875
        Else : Return 0
        End If
    End Function

    Private Function Asn(ByRef X As Double) As Double
        ' Arcsine through atan, valid for X in [-1, 1]; beyond that the square root gives NaN.
        Return 2 * Math.Atan(X / (1 + Math.Sqrt(1 - X * X)))
    End Function

    Private Function Acs(ByRef X As Double) As Double
        ' Split at zero so each branch divides by a value near 2 and keeps precision near the
        ' ends. X = 1 gives 0 and X = -1 gives pi.
        If X >= 0 Then
            Acs = 2 * Math.Atan(Math.Sqrt((1 - X) / (1 + X)))
        Else
            Acs = PI - 2 * Math.Atan(Math.Sqrt((1 + X) / (1 - X)))
        End If
    End Function

    Private Function Md(ByRef Y As Double, ByRef X As Double) As Double
        ' Floored modulo, so the result takes the sign of X: Md(-1, 2*pi) is 2*pi - 1.
        Return Y - X * Int(Y / X)
    End Function

    Private Function Modcrs(ByRef crs As Double) As Double
        Dim rngta As Double = 2 * PI
        ' Maps a course into (0, 2*pi]: 0 becomes 2*pi and -pi/2 becomes 3*pi/2.
        Return rngta - Md(rngta - crs, rngta)
    End Function

    Private Function Modlon(ByRef Lon As Double) As Double
        ' Maps a longitude into [-pi, pi): 3*pi/2 becomes -pi/2.
        Return Md(Lon + PI, 2 * PI) - PI
    End Function

    Private Function Norm3(ByRef v() As Double) As Double()
        Dim n(0 To 2) As Double
        Dim Mag As Double = Math.Sqrt((v(1) ^ 2) + (v(2) ^ 2) + (v(3) ^ 2))
        n(0) = v(1) / Mag
        n(1) = v(2) / Mag
        n(2) = v(3) / Mag
        Return n
    End Function

    Private Function Cross(ByRef v1() As Double, ByRef v2() As Double) As Double()
        Dim v(0 To 2) As Double
        v(0) = v1(2) * v2(3) - v1(3) * v2(2)
        v(1) = v1(3) * v2(1) - v1(1) * v2(3)
        v(2) = v1(1) * v2(2) - v1(2) * v2(1)
        Return v
    End Function

    Private Function vtolat(ByRef v() As Double) As Double
        Return ATan2(v(3), Math.Sqrt(v(1) ^ 2 + v(2) ^ 2))
    End Function

    Private Function vtolon(ByRef v() As Double) As Double
        Return ATan2(-v(2), v(1))
    End Function

    Private Function vf(ByRef v() As Double) As Double
        Return ATan2(-v(2), v(1))
    End Function

    ''' <summary>
    ''' True when the pair lies in the range of geographic degrees (latitude within 90, longitude
    ''' within 180 of zero); projected coordinates (UTM, feet) fall outside it.
    ''' </summary>
    Public Function IsLatLon(ByVal Latitude As Double, ByVal Longitude As Double) As Boolean
        Return Math.Abs(Latitude) <= 90 And Math.Abs(Longitude) <= 180
    End Function

    ''' <summary>
    ''' Bearing in degrees (0 to 360, clockwise from the +Y axis) from point 0 to point 1 on a plane
    ''' grid. Equal points give 0.
    ''' </summary>
    Public Function CalcBearingGridCoord(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Double
        If x0 = x1 And y0 = y1 Then Return 0
        Dim Bearing As Double = Math.Atan2(x1 - x0, y1 - y0) * 180 / PI
        If Bearing < 0 Then Bearing += 360
        Return Bearing
    End Function

    ''' <summary>
    ''' Bearing in degrees from north (clockwise) from point 1 to point 2 in UTM (easting X, northing Y).
    ''' </summary>
    Public Function CalcBearingUTMCoord(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return CalcBearingGridCoord(x1, y1, x2, y2)
    End Function

    ''' <summary>
    ''' Point at Distance (grid units) from StartY, StartX in the direction Heading + OffsetAngle
    ''' (degrees, clockwise from +Y, as CalcBearingGridCoord gives). Y comes before X.
    ''' </summary>
    Public Sub CalcOffsetPosGrid(ByVal StartY As Double, ByVal StartX As Double, ByVal Distance As Double, ByVal OffsetAngle As Double, ByVal Heading As Double, ByRef OutY As Double, ByRef OutX As Double)
        Dim Rads As Double = (Heading + OffsetAngle) / 180 * PI
        OutX = StartX + Math.Sin(Rads) * Distance
        OutY = StartY + Math.Cos(Rads) * Distance
    End Sub

    ''' <summary>
    ''' Point OffsetFeet (US survey feet) from a UTM position in metres, in the direction Bearing +
    ''' OffsetBearing (degrees from north; 90 is to the right of the heading).
    ''' </summary>
    Public Sub CalcOffsetPosUTM(ByVal StartNorth As Double, StartEast As Double, ByVal OffsetFeet As Double, ByVal OffsetBearing As Double, ByVal Bearing As Double, ByRef OutNorth As Double, ByRef OutEast As Double)
        Bearing = Bearing + 90 + OffsetBearing
        If Bearing > 360 Then Bearing = Bearing - 360
        Dim RadFromVehCtr As Double
        Dim OffsetRads As Double = Bearing / 180 * Math.PI
        RadFromVehCtr = CDbl(UOMConvert.ConvertLinear(OffsetFeet, UOM.LinearMeasureUnit.US_SurveyFoot, UOM.LinearMeasureUnit.Meter))
        OutNorth = StartNorth + (Math.Sin(OffsetRads) * RadFromVehCtr)
        OutEast = StartEast - (Math.Cos(OffsetRads) * RadFromVehCtr)
    End Sub

    Public Sub CalcOffsetPosLatLon(ByVal StartPointX As Double, ByVal StartPointY As Double, ByVal DistanceIn As Double, ByVal BearingIn As Double, ByRef OutLat As Double, ByRef OutLon As Double)
        ' StartPointX is longitude and StartPointY latitude in degrees. DistanceIn is in feet and
        ' BearingIn in degrees. GP must be assigned before the first call, since it starts as
        ' Nothing.
        Dim latitude As Angle = New Angle(StartPointY)
        Dim longitude As Angle = New Angle(StartPointX)
        Dim start As GlobalCoordinates = New GlobalCoordinates(latitude, longitude)
        Dim azimuth As Angle = New Angle(BearingIn)
        Dim Distance As Double = Convert.ToDouble(UOMConvert.ConvertLinear(DistanceIn, UOM.LinearMeasureUnit.Foot, UOM.LinearMeasureUnit.Meter))
        ' Solved on the WGS84 ellipsoid, not a sphere, so results differ slightly from the gc
        ' helpers.
        Dim Endingg As GlobalCoordinates = GP.CalculateEndingGlobalCoordinates(Ellipsoid.WGS84, start, azimuth, Distance)
        OutLat = Endingg.Latitude.Degrees
        OutLon = Endingg.Longitude.Degrees
    End Sub

    ''' <summary>
    ''' Calculates Distance and Bearing of 2 points in WGS84 coordinates
    ''' </summary>
    ''' <param name="Lon1In"></param>
    ''' <param name="Lat1In"></param>
    ''' <param name="Lon2In"></param>
    ''' <param name="Lat2In"></param>
    ''' <param name="Distance"></param>
    ''' <param name="course"></param>
    ''' <remarks></remarks>
    Public Sub CalcDistanceandBearingGeodesy(ByVal Lon1In As Double, ByVal Lat1In As Double, ByVal Lon2In As Double,
            ByVal Lat2In As Double, ByRef Distance As Double, ByRef course As Double)
        ' Longitude comes before latitude in the arguments. Distance comes back in feet, and
        ' course in degrees as the azimuth at the start point.
        Dim Lat1 As Angle = New Angle(Lat1In)
        Dim Lon1 As Angle = New Angle(Lon1In)
        Dim Lat2 As Angle = New Angle(Lat2In)
        Dim Lon2 As Angle = New Angle(Lon2In)

        Dim Start As GlobalCoordinates = New GlobalCoordinates(Lat1, Lon1)
        Dim EndP As GlobalCoordinates = New GlobalCoordinates(Lat2, Lon2)

        Dim Start1 As GlobalPosition = New GlobalPosition(Start)
        Dim Endg1 As GlobalPosition = New GlobalPosition(EndP)
        Dim meas As GeodeticMeasurement = GP.CalculateGeodeticMeasurement(Ellipsoid.WGS84, Start1, Endg1)
        Distance = Convert.ToDouble(UOMConvert.ConvertLinear(meas.PointToPointDistance, UOM.LinearMeasureUnit.Meter, UOM.LinearMeasureUnit.Foot))
        Dim OutPut As GeodeticCurve = GP.CalculateGeodeticCurve(Ellipsoid.WGS84, Start, EndP)
        course = OutPut.Azimuth.Degrees
    End Sub

    Public Function SwapInt16(ByVal IntIn As Int16) As Int16
        ' Reverses byte order for fields stored with the other endianness: &H0102 becomes &H0201.
        Dim IByte(1) As Byte
        Dim Revbytes(1) As Byte
        IByte = BitConverter.GetBytes(IntIn)
        For I As Int32 = 0 To 1
            Revbytes(I) = IByte(1 - I)
        Next
        Return BitConverter.ToInt16(Revbytes, 0)
    End Function

    Public Function SwapInt32(ByVal IntIn As Int32) As Int32
        Dim IByte(3) As Byte
        IByte = BitConverter.GetBytes(IntIn)
        ' SwapInt32(1) returns 16777216.
        Array.Reverse(IByte)
        Return BitConverter.ToInt32(IByte, 0)
    End Function

    Public Function SwapSingle(ByVal SingleIn As Single) As Single
        Dim [SByte](3) As Byte
        [SByte] = BitConverter.GetBytes(SingleIn)
        Array.Reverse([SByte])
        Return BitConverter.ToSingle([SByte], 0)
    End Function

    Public Function SwapLong(ByVal IntIn As Long) As Long
        Dim LByte(7) As Byte
        LByte = BitConverter.GetBytes(IntIn)
        Array.Reverse(LByte)
        Return BitConverter.ToInt64(LByte, 0)
    End Function

    Public Function SwapDouble(ByVal DoubleIn As Double) As Double
        Dim DByte(7) As Byte
        DByte = BitConverter.GetBytes(DoubleIn)
        Array.Reverse(DByte)
        Return BitConverter.ToDouble(DByte, 0)
    End Function

    Public Sub ShowProgress(ByVal Operation As String, ByVal ParentControl As Control)
        ' Centered on ParentControl using its Top and Left, which are relative to the parent's own
        ' container.
        prgFrm = New frmProgress
        prgFrm.Top = ParentControl.Top + Convert.ToInt32((ParentControl.Height / 2) - (prgFrm.Height / 2))
        prgFrm.Left = ParentControl.Left + Convert.ToInt32((ParentControl.Width / 2) - (prgFrm.Width / 2))
        prgFrm.Show()
        prgFrm.Label1.Text = Operation
        ' Lets the new form paint before the caller starts blocking work.
        Application.DoEvents()
    End Sub

    Public Sub UpdateProgress(ByVal Task As String, ByVal Progress As Integer)
        If prgFrm IsNot Nothing Then
            prgFrm.Label1.Text = Task
            ' Progress must lie within the bar's Minimum and Maximum, or the assignment throws.
            prgFrm.ProgressBar1.Value = Progress
        End If
    End Sub

    Public Sub CloseProgress()
        If prgFrm IsNot Nothing Then
            prgFrm.Close()
            ' Cleared so later UpdateProgress calls do nothing.
            prgFrm = Nothing
        End If
    End Sub

    Public Sub CalcPointsInCircle(ByVal CenterPointX As Double, ByVal CenterPointY As Double, ByVal Radius As Double, ByRef PointsX() As Double, ByRef PointsY() As Double, ByRef ScreenPoints() As Point, ByRef ScreenPointsF() As PointF, ByVal DrawParams As drawParameters)
        Dim I, J As Integer
        Dim fVal As Double
        Dim GraphicsLeft As Double = DrawParams.grScaleLeft
        Dim GraphicsTop As Double = DrawParams.grScaleTop
        Dim MetersPerGraphicsPixX As Double = DrawParams.MetersPerGraphicsPixX
        Dim MetersPerGraphicsPixY As Double = DrawParams.MetersPerGraphicsPixY
        ReDim PointsX(0 To 180), PointsY(0 To 180), ScreenPoints(0 To 180), ScreenPointsF(0 To 180)
        For I = 0 To 360
            J = Convert.ToInt32(I / 2)
            fVal = I / 180 * PI
            PointsY(J) = CenterPointY + (Math.Sin(fVal) * Radius)   'LatCenter is here input
            PointsX(J) = CenterPointX - (Math.Cos(fVal) * Radius)    'LongCenter is input
            ' The factor is multiplied, so it works as screen pixels per map unit. Y is flipped
            ' because screen Y grows downward.
            ScreenPointsF(J).X = Convert.ToSingle((PointsX(J) - GraphicsLeft) * MetersPerGraphicsPixX)
            ScreenPointsF(J).Y = Convert.ToSingle((GraphicsTop - PointsY(J)) * MetersPerGraphicsPixY)
            ScreenPoints(J).X = Convert.ToInt32(ScreenPointsF(J).X)
            ScreenPoints(J).Y = Convert.ToInt32(ScreenPointsF(J).Y)
        Next
    End Sub

    Public Sub CalcPointsInCircle(ByVal CenterPointX As Double, ByVal CenterPointY As Double, ByVal Radius As Double, ByRef PointsX() As Double, ByRef PointsY() As Double, ByRef ScreenPoints() As PointF, ByRef ScreenPointsF() As PointF, ByVal DrawParams As drawParameters)
        Dim I, J As Integer
        Dim fVal As Double
        Dim GraphicsLeft As Double = DrawParams.grScaleLeft
        Dim GraphicsTop As Double = DrawParams.grScaleTop
        Dim MetersPerGraphicsPixX As Double = DrawParams.MetersPerGraphicsPixX
        Dim MetersPerGraphicsPixY As Double = DrawParams.MetersPerGraphicsPixY
        ReDim PointsX(0 To 180), PointsY(0 To 180), ScreenPoints(0 To 180), ScreenPointsF(0 To 180)
        For I = 0 To 360
            J = Convert.ToInt32(I / 2)
            fVal = I / 180 * PI
            PointsY(J) = CenterPointY + (Math.Sin(fVal) * Radius)   'LatCenter is here input
            PointsX(J) = CenterPointX - (Math.Cos(fVal) * Radius)    'LongCenter is input
            ScreenPointsF(J).X = Convert.ToSingle((PointsX(J) - GraphicsLeft) * MetersPerGraphicsPixX)
            ScreenPointsF(J).Y = Convert.ToSingle((GraphicsTop - PointsY(J)) * MetersPerGraphicsPixY)
            ScreenPoints(J).X = Convert.ToInt32(ScreenPointsF(J).X)
            ScreenPoints(J).Y = Convert.ToInt32(ScreenPointsF(J).Y)
        Next
    End Sub

    Public Function ConvertToScreenCoord(ByVal x As Double, ByVal y As Double, ByVal DrawParams As drawParameters) As Point
        Dim GraphicsLeft As Double = DrawParams.grScaleLeft
        Dim GraphicsTop As Double = DrawParams.grScaleTop
        Dim MetersPerGraphicsPixX As Double = DrawParams.MetersPerGraphicsPixX
        Dim MetersPerGraphicsPixY As Double = DrawParams.MetersPerGraphicsPixY
        Dim tempPoint As Point
        ' A NaN origin returns Nothing, which for a Point is (0, 0).
        If Not Double.IsNaN(GraphicsLeft) And Not Double.IsNaN(GraphicsTop) Then
            ' Convert.ToInt32 rounds halves to even and throws OverflowException for points far
            ' outside the Int32 range.
            tempPoint.X = Convert.ToInt32((x - GraphicsLeft) * MetersPerGraphicsPixX)
            tempPoint.Y = Convert.ToInt32((GraphicsTop - y) * MetersPerGraphicsPixY)
            Return tempPoint
        Else : Return Nothing
        End If
    End Function

    Public Function ConvertToScreenCoord(ByVal xArray() As Double, ByVal yArray() As Double, ByVal DrawParams As drawParameters) As Point()
        If xArray IsNot Nothing Then
            Dim ScreenPoints(xArray.GetUpperBound(0)) As Point
            Dim GraphicsLeft As Double = DrawParams.grScaleLeft
            Dim GraphicsTop As Double = DrawParams.grScaleTop
            Dim MetersPerGraphicsPixX As Double = DrawParams.MetersPerGraphicsPixX
            Dim MetersPerGraphicsPixY As Double = DrawParams.MetersPerGraphicsPixY
            ' An infinite scale returns Nothing before any point is converted. xArray Nothing also
            ' returns Nothing, and yArray must be at least as long as xArray.
            If Double.IsPositiveInfinity(MetersPerGraphicsPixX) Or Double.IsPositiveInfinity(MetersPerGraphicsPixY) Then Return Nothing
            If Not Double.IsNaN(GraphicsLeft) And Not Double.IsNaN(GraphicsTop) Then
                For I As Integer = 0 To xArray.GetUpperBound(0)
                    ScreenPoints(I).X = Convert.ToInt32((xArray(I) - GraphicsLeft) * MetersPerGraphicsPixX)
                    ScreenPoints(I).Y = Convert.ToInt32((GraphicsTop - yArray(I)) * MetersPerGraphicsPixY)
                Next
                Return ScreenPoints
            Else : Return Nothing
            End If
        Else : Return Nothing
        End If
    End Function

    Public Function ConvertToScreenCoord(ByVal PointArray() As Structures.PointZ, ByVal DrawParams As drawParameters) As Point()
        Dim ScreenPoints(PointArray.GetUpperBound(0)) As Point
        Dim GraphicsLeft As Double = DrawParams.grScaleLeft
        Dim GraphicsTop As Double = DrawParams.grScaleTop
        Dim MetersPerGraphicsPixX As Double = DrawParams.MetersPerGraphicsPixX
        Dim MetersPerGraphicsPixY As Double = DrawParams.MetersPerGraphicsPixY
        ' Any failure here, including overflow from far-off points, returns Nothing instead of
        ' throwing.
        Try
            If Not Double.IsNaN(GraphicsLeft) And Not Double.IsNaN(GraphicsTop) _
               AndAlso Not Double.IsInfinity(MetersPerGraphicsPixX) And Not Double.IsInfinity(MetersPerGraphicsPixY) Then
                For I As Integer = 0 To PointArray.GetUpperBound(0)
                    ScreenPoints(I).X = Convert.ToInt32((PointArray(I).X - GraphicsLeft) * MetersPerGraphicsPixX)
                    ScreenPoints(I).Y = Convert.ToInt32((GraphicsTop - PointArray(I).Y) * MetersPerGraphicsPixY)
                Next
                Return ScreenPoints
            Else : Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function ConvertToScreenCoordF(ByVal xArray() As Double, ByVal yArray() As Double, ByVal DrawParams As drawParameters) As PointF()
        Dim ScreenPoints(xArray.GetUpperBound(0)) As PointF
        Dim GraphicsLeft As Double = DrawParams.grScaleLeft
        Dim GraphicsTop As Double = DrawParams.grScaleTop
        Dim MetersPerGraphicsPixX As Double = DrawParams.MetersPerGraphicsPixX
        Dim MetersPerGraphicsPixY As Double = DrawParams.MetersPerGraphicsPixY
        If Not Double.IsNaN(GraphicsLeft) And Not Double.IsNaN(GraphicsTop) Then
            For I As Integer = 0 To xArray.GetUpperBound(0)
                ScreenPoints(I).X = Convert.ToSingle((xArray(I) - GraphicsLeft) * MetersPerGraphicsPixX)
                ScreenPoints(I).Y = Convert.ToSingle((GraphicsTop - yArray(I)) * MetersPerGraphicsPixY)
            Next
            Return ScreenPoints
        Else : Return Nothing
        End If
    End Function

    Public Function ConvertToScreenCoordF(ByVal PointArray() As Structures.PointZ, ByVal DrawParams As drawParameters) As PointF()
        Dim ScreenPoints(PointArray.GetUpperBound(0)) As PointF
        Dim GraphicsLeft As Double = DrawParams.grScaleLeft
        Dim GraphicsTop As Double = DrawParams.grScaleTop
        Dim MetersPerGraphicsPixX As Double = DrawParams.MetersPerGraphicsPixX
        Dim MetersPerGraphicsPixY As Double = DrawParams.MetersPerGraphicsPixY
        Try
            If Not Double.IsNaN(GraphicsLeft) And Not Double.IsNaN(GraphicsTop) Then
                For I As Integer = 0 To PointArray.GetUpperBound(0)
                    ScreenPoints(I).X = Convert.ToSingle((PointArray(I).X - GraphicsLeft) * MetersPerGraphicsPixX)
                    ScreenPoints(I).Y = Convert.ToSingle((GraphicsTop - PointArray(I).Y) * MetersPerGraphicsPixY)
                Next
                Return ScreenPoints
            Else : Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function ConvertWCRectToSCRect(ByVal WCRectangleIn As RectangleF, ByVal DrawParams As drawParameters) As Rectangle
        Dim UpperLeftP As Point = ConvertToScreenCoord(WCRectangleIn.Left, WCRectangleIn.Top, DrawParams)
        Dim LowerRightP As Point = ConvertToScreenCoord(WCRectangleIn.Right, WCRectangleIn.Bottom, DrawParams)
        ' Abs keeps width and height non-negative whichever way the Y axis runs. The origin is the
        ' screen point of (Left, Top).
        Dim DifX As Integer = Math.Abs(LowerRightP.X - UpperLeftP.X)
        Dim DifY As Integer = Math.Abs(UpperLeftP.Y - LowerRightP.Y)
        Return New Rectangle(UpperLeftP.X, UpperLeftP.Y, DifX, DifY)
    End Function

#End Region

#Region "Mathmatical functions"
    ''' <summary>
    ''' Calculate the Centroid of a Polygon
    ''' </summary>
    ''' <param name="PointArray"></param>
    ''' <param name="Centroid">The Centroid coordinates of the Polygon passed by Reference.</param>
    ''' <returns>Area of Polygon</returns>
    ''' <remarks></remarks>
    Public Function CalcPolygonArea(ByVal PointArray() As Structures.PointZ, ByRef Centroid As Structures.PointZ) As Double
        Dim xcenter, ycenter, crossproduct As Double
        Dim I, Ct As Integer
        Dim x As Double
        Dim Area As Double = 0.0
        xcenter = 0.0
        ycenter = 0.0
        crossproduct = 0.0
        Ct = PointArray.GetLength(0) ' the number of points
        If PointArray(0).X <> PointArray(Ct - 1).X OrElse PointArray(0).Y <> PointArray(Ct - 1).Y Then
            ' An open ring is closed here. PointArray is a ByVal array reference, so ReDim Preserve
            ' builds a new array and the caller's array keeps its length.
            ReDim Preserve PointArray(Ct)
            PointArray(Ct) = PointArray(0)
        End If
        For I = 0 To PointArray.GetUpperBound(0) - 1
            ' Shoelace sum: each edge adds x(i)*y(i+1) - x(i+1)*y(i). The total is twice the
            ' signed area and also weights the centroid terms.
            crossproduct = ((PointArray(I).X * PointArray(I + 1).Y) - (PointArray(I + 1).X * PointArray(I).Y))
            xcenter += (PointArray(I).X + PointArray(I + 1).X) * crossproduct
            ycenter += (PointArray(I).Y + PointArray(I + 1).Y) * crossproduct
            Area += crossproduct
        Next
        ' The centroid sums are divided by 6 times the signed area. For the counterclockwise unit
        ' square (0,0),(1,0),(1,1),(0,1) the sum is 2, so x is 6. The X sum is 3, which gives a
        ' centroid of (0.5, 0.5). A zero-area ring makes x zero, so the centroid becomes NaN or
        ' infinity rather than throwing.
        x = Area * 0.5 * 6
        crossproduct = 1 / x
        xcenter = xcenter * crossproduct 'Centroid of polygon
        ycenter = ycenter * crossproduct
        Centroid.X = xcenter
        Centroid.Y = ycenter
        ' The sign is flipped. A counterclockwise ring in y-up coordinates returns a negative area
        ' (the unit square above gives -1), and a clockwise ring returns a positive one.
        Return 1 / 2 * Area * -1 'Area of polygon
    End Function

    ''' <summary>
    ''' Calculate the Centroid of a Polygon
    ''' </summary>
    ''' <param name="PointList">The List of Vertices used to calculate the centroid of the polygon.</param>
    ''' <param name="Centroid">The Centroid coordinates of the Polygon passed by Reference.</param>
    ''' <returns>Area of Polygon</returns>
    ''' <remarks></remarks>
    Public Function CalcPolygonArea(ByVal PointList As List(Of Structures.PointZ), ByRef Centroid As Structures.PointZ) As Double
        Dim xcenter, ycenter, crossproduct As Double
        Dim I, Ct As Integer
        Dim x As Double
        Dim Area As Double = 0.0
        xcenter = 0.0
        ycenter = 0.0
        crossproduct = 0.0
        Ct = PointList.Count ' the number of points
        ' PointList is a reference, so the closing point is appended to the caller's list and
        ' stays there after the call.
        If PointList.Item(0).X <> PointList.Item(Ct - 1).X OrElse PointList.Item(0).Y <> PointList.Item(Ct - 1).Y Then
            Dim tempItem As New Structures.PointZ
            tempItem.X = PointList.Item(0).X : tempItem.Y = PointList.Item(0).Y : tempItem.Z = PointList.Item(0).Z
            PointList.Add(tempItem) ' the last lines point matches up to the first line's point  so ad it again.
        End If
        For I = 0 To PointList.Count - 2
            crossproduct = ((PointList.Item(I).X * PointList.Item(I + 1).Y) - (PointList.Item(I + 1).X * PointList.Item(I).Y))
            xcenter += (PointList.Item(I).X + PointList.Item(I + 1).X) * crossproduct
            ycenter += (PointList.Item(I).Y + PointList.Item(I + 1).Y) * crossproduct
            Area += crossproduct
        Next
        x = Area * 0.5 * 6
        crossproduct = 1 / x
        xcenter = xcenter * crossproduct 'Centroid of polygon
        ycenter = ycenter * crossproduct
        Centroid.X = xcenter
        Centroid.Y = ycenter
        Return 1 / 2 * Area * -1 'Area of polygon
    End Function

    ''' <summary>
    ''' Calculates the Area of a Polygon which may have holes in it
    ''' </summary>
    ''' <param name="PointArray">All points for all poygons which make up the Polypolygon</param>
    ''' <param name="PointsPerPoly">The starting index of each polygon which is part of the poly-polygon</param>
    ''' <param name="Centroid">The centroid passed by reference which contains the center of the first polyPolygon that is not a hole </param>
    ''' <returns>The area of the Poly-Polygon with all holes subtracted</returns>
    ''' <remarks></remarks>
    Public Function CalcPolyPolygonArea(ByVal PointArray() As Structures.PointZ, ByVal PointsPerPoly() As Int32, ByRef Centroid As Structures.PointZ) As Double
        Dim I, J As Integer
        Dim Area As Double = 0.0
        Dim PolyPoints() As Structures.PointZ
        Dim TAre As Double
        Dim tCenter As Structures.PointZ
        Dim ICt As Integer
        J = PointsPerPoly.GetUpperBound(0)
        Dim E As Integer = PointArray.GetUpperBound(0)
        Dim BArray(J) As Boolean
        For I = 0 To J
            ' PointsPerPoly holds the start index of each ring, and the last ring runs to the end
            ' of PointArray. Starts {0, 5, 9} over 12 points give rings of 5, 4 and 3 points.
            If I = J Then
                ICt = E - PointsPerPoly(I) + 1
            Else
                ICt = PointsPerPoly(I + 1) - PointsPerPoly(I)
            End If
            ReDim PolyPoints(0 To ICt - 1)
            Array.Copy(PointArray, PointsPerPoly(I), PolyPoints, 0, ICt)
            TAre = CalcPolygonArea(PolyPoints, tCenter)
            ' A negative area from CalcPolygonArea marks a hole, and adding the signed areas
            ' subtracts holes from the total. Each ring with a non-negative area overwrites
            ' Centroid, so the last such ring wins.
            If TAre < 0 Then
                BArray(I) = True
            Else
                BArray(I) = False
                Centroid.X = tCenter.X : Centroid.Y = tCenter.Y
            End If
            Area += TAre : TAre = 0
        Next
        Return Area
    End Function

    ''' <summary>
    ''' Calculates the Path Length of the current segment in current projection units
    ''' </summary>
    ''' <param name="mVertices"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcSegmentLength(ByVal mVertices() As System.Drawing.Point) As Double
        Dim I As Integer
        Dim Len As Double
        Dim TLen As Double = 0
        ' Sum of straight-line lengths in the points' own units. Fewer than two vertices give 0.
        For I = 1 To mVertices.Length - 1
            Len = DistancePythag(mVertices(I).X, mVertices(I).Y, mVertices(I - 1).X, mVertices(I - 1).Y)
            TLen += Len
        Next
        Return TLen
    End Function
    ''' <summary>
    ''' Calculates the Path Length of the current segment in current projection units
    ''' </summary>
    ''' <param name="mVer"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcSegmentLength(ByVal mVer() As Structures.PointZ) As Double
        Dim I As Integer
        Dim len As Double
        Dim TLen As Double = 0
        For I = 1 To mVer.Length - 1
            len = DistancePythag(mVer(I).X, mVer(I).Y, mVer(I - 1).X, mVer(I - 1).Y)
            TLen += len
        Next
        Return TLen
    End Function

    ''' <summary>
    ''' Calculates the distance between 2 Pythagorus without converting to lat long or UTM
    ''' </summary>
    ''' <param name="X1">Source X</param>
    ''' <param name="Y1">Source Y</param>
    ''' <param name="X2">Destination X</param>
    ''' <param name="Y2">Destination Y</param>
    ''' <returns>the distance between in the projection units provided the 2 points</returns>
    ''' <remarks></remarks>
    Public Function DistancePythag(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Return Math.Sqrt(Math.Abs((X1 - X2) ^ 2) + Math.Abs((Y1 - Y2) ^ 2))
    End Function
    ''' <summary>
    ''' Calculates the distance between 2 Pythagorus without converting to lat long or UTM
    ''' </summary>
    ''' <param name="StartPoint">Source Point</param>
    ''' <param name="X2">Destination X</param>
    ''' <param name="Y2">Destination Y</param>
    ''' <returns>the distance between in the projection units provided the 2 points</returns>
    ''' <remarks></remarks>
    Public Function DistancePythag(ByVal StartPoint As Structures.PointZ, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Return Math.Sqrt(Math.Abs((StartPoint.X - X2) ^ 2) + Math.Abs((StartPoint.Y - Y2) ^ 2))
    End Function
    ''' <summary>
    ''' Calculates the distance between 2 Pythagorus without converting to lat long or UTM
    ''' </summary>
    ''' <param name="StartPoint">Source Point</param>
    ''' <param name="EndPoint">Destination Point</param>
    ''' <returns>the distance between in the projection units provided the 2 points</returns>
    ''' <remarks></remarks>
    Public Function DistancePythag(ByVal StartPoint As Structures.PointZ, ByVal EndPoint As Structures.PointZ) As Double
        Return Math.Sqrt(Math.Abs((StartPoint.X - EndPoint.X) ^ 2) + Math.Abs((StartPoint.Y - EndPoint.Y) ^ 2))
    End Function

    Public Function UnionOfExtents(ByVal Ext1 As Extents, ByVal Ext2 As Extents) As Extents
        Dim RetExt As New Extents
        ' When one side is Nothing, the other extent itself is returned, not a copy.
        If Ext1 Is Nothing And Ext2 Is Nothing Then Return Nothing
        If Ext1 IsNot Nothing And Ext2 Is Nothing Then Return Ext1
        If Ext1 Is Nothing And Ext2 IsNot Nothing Then Return Ext2
        If Ext1 IsNot Nothing And Ext2 IsNot Nothing Then
            RetExt.UpperLeftX = Math.Min(Ext1.UpperLeftX, Ext2.UpperLeftX)
            RetExt.LowerRightY = Math.Min(Ext1.LowerRightY, Ext2.LowerRightY)
            RetExt.LowerRightX = Math.Max(Ext1.LowerRightX, Ext2.LowerRightX)
            RetExt.UpperLeftY = Math.Max(Ext1.UpperLeftY, Ext2.UpperLeftY)
            With RetExt
                ' If both inputs still hold the unset values, Double.MinValue for LowerRightX and
                ' Double.MaxValue for LowerRightY, those values survive Max and Min unchanged. An
                ' empty union therefore returns Nothing.
                If .LowerRightX = Double.MinValue And .LowerRightY = Double.MaxValue Then Return Nothing
                Return RetExt
            End With
        End If
        Return Nothing
    End Function
    Public Function ConvertToPointsZ(ByVal XArray() As Double, ByVal YArray As Double()) As Structures.PointZ()
        ' Z stays 0, and YArray must be at least as long as XArray.
        Dim Retarray(XArray.GetUpperBound(0)) As Structures.PointZ
        For I As Integer = 0 To Retarray.GetUpperBound(0)
            Retarray(I).X = XArray(I) : Retarray(I).Y = YArray(I)
        Next
        Return Retarray
    End Function

#End Region

#Region "ComboBox, folders, Text, etc utilities"

    Public Function SetComboFromValue(ByVal DestCombo As ComboBox, ByVal Value As String) As Integer
        ' Returns -1 and keeps the current selection when Value is Nothing or matches no item. The
        ' first match wins.
        SetComboFromValue = -1
        If Value IsNot Nothing Then
            For I As Integer = 0 To DestCombo.Items.Count - 1
                If (Convert.ToString(DestCombo.Items(I))).ToUpper = Value.ToUpper Then
                    DestCombo.SelectedIndex = I
                    Return I
                End If
            Next
        End If
    End Function

    Public Function SetComboFromValueLike(ByVal DestCombo As ComboBox, ByVal Value As String) As Integer
        SetComboFromValueLike = -1
        For I As Integer = 0 To DestCombo.Items.Count - 1
            ' Substring match: an empty Value matches the first item, and a Value of Nothing
            ' throws.
            If Convert.ToString(DestCombo.Items(I)).ToUpper.IndexOf(Value.ToUpper) > -1 Then
                DestCombo.SelectedIndex = I : Return I
            End If
        Next
    End Function
    ''' <summary>
    ''' Enumerates all files in a directory to a list box and cuts off all path information leaving only the file name.
    ''' </summary>
    ''' <param name="SourceDIR">The source directory to enumerate files from.</param>
    ''' <param name="DestList">The listbox to list the file head names (no path or ext).</param>
    ''' <param name="FileExt">The file extension (ie: .pro or .shp) used to find the appropriate files.</param>
    ''' <remarks></remarks>
    Public Sub EnumFilesToListBox(ByVal SourceDIR As String, ByVal DestList As ListBox, ByVal FileExt As String)
        DestList.Items.Clear()
        Dim TString As String
        Dim SHName As String
        For Each TString In Directory.GetFiles(SourceDIR)
            Dim TmpFile As New FileInfo(TString)
            ' Option Compare Text makes this test case-insensitive. FileExt needs its leading dot,
            ' as in ".shp". Only the top folder is searched.
            If TmpFile.Extension = FileExt Then
                SHName = Path.GetFileNameWithoutExtension(TString)
                DestList.Items.Add(SHName)
            End If
        Next
    End Sub

    Public Sub NumbersOnlyInTextBoxFocusToNextControl(ByVal txtBoxCtrl As TextBox, ByVal e As KeyPressEventArgs, ByVal NextCtrl As Control)
        ' Filtering is per key only, so text like "1-.-" can still be typed. Any other character
        ' is swallowed.
        If InStr("-.1234567890" & vbCr & vbBack, e.KeyChar) = 0 Then
            e.Handled = True
        End If
        ' Enter moves focus on and is swallowed, so the box never sees it.
        If e.KeyChar = Chr(Keys.Enter) Then
            NextCtrl.Focus()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Centers a form in a 2 monitior setup by centering it on the primary screen.  Does not work in a single monitor setup.
    ''' </summary>
    ''' <param name="Form2Center">The Control to be centered on the form</param>
    ''' <remarks></remarks>
    Public Sub CenterForm(ByVal Form2Center As System.Windows.Forms.Form)
        With Form2Center
            ' Uses the full bounds of the primary screen, taskbar included.
            .Left = Convert.ToInt32(Screen.PrimaryScreen.Bounds.Width / 2 - .Width / 2)
            .Top = Convert.ToInt32(Screen.PrimaryScreen.Bounds.Height / 2 - .Height / 2)
        End With
    End Sub
    ''' <summary>
    ''' Function to determine if the object to be serialized is going to be able to be serialized
    ''' </summary>
    ''' <param name="obj">The Object to Serialize</param>
    ''' <returns>True if Serialization is possible, false if not</returns>
    ''' <remarks></remarks>
    Public Function IsSerializable(ByVal obj As Object) As Boolean
        Dim temp As New MemoryStream()  'temporary stream
        Dim b As New BinaryFormatter()
        Try
            ' The whole object graph is serialized into memory just to test it. A failure also
            ' shows a message box.
            b.Serialize(temp, obj)
            Return True
        Catch except As Exception
            MessageBox.Show("Your object cannot be serialized. The reason is: " + except.ToString())
            Return False
        End Try
    End Function

    Public Function IsNumeric(ByVal obj As Object) As Boolean
        Dim i As Double
        ' Invariant culture with NumberStyles.Any accepts thousands separators and signs, so
        ' "1,000" counts as numeric. Nothing becomes an empty string and gives False. Inside this
        ' module this version hides the Visual Basic IsNumeric.
        Return (Double.TryParse(Convert.ToString(obj), NumberStyles.Any, _
                                NumberFormatInfo.InvariantInfo, i))
    End Function

    Public Function FormatNumberCommasAndDecimals(ByVal Value As Double, ByVal DecimalPoints As Integer, ByVal Prefix As String, ByVal Suffix As String) As String
        ' With 2 decimals, 1234.5, "$" and "ac" give "$ 1,234.50 ac". The # pattern prints nothing
        ' for zero, so 0 with no decimals leaves only the prefix and suffix.
        Dim retString As String = "#,###,###"
        If DecimalPoints > 0 Then
            Dim DString As String = ".000000000000"
            ' A DecimalPoints value above 12 makes Substring throw.
            DString = DString.Substring(0, DecimalPoints + 1) '.00
            retString &= DString
        End If
        Return Prefix & " " & Format(Value, retString) & " " & Suffix
    End Function
    ''' <summary>
    ''' Gets the current running program executable path
    ''' </summary>
    ''' <returns>The current executable path including the extension</returns>
    ''' <remarks></remarks>
    Public Function AppPath() As String
        ' GetExecutingAssembly is the assembly holding this module, so this is its folder, not
        ' always the startup program's. A trailing backslash is always added.
        AppPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        If Not AppPath.EndsWith("\") Then AppPath &= "\"
    End Function

    Public Function ParsePathNametoDirArray(ByVal PathName As String) As String()
        If PathName IsNot Nothing Then
            ' One trailing separator is dropped first so the split leaves no empty last element:
            ' "C:\a\b\" gives {"C:", "a", "b"}.
            If PathName.EndsWith("\") Then
                Dim I As Integer = PathName.LastIndexOf("\")
                PathName = PathName.Remove(I, 1)
            End If
            Return PathName.Split(Convert.ToChar("\"))
        Else : Return Nothing
        End If
    End Function

    Public Function ReplaceIllegalChars(ByVal Instring As String) As String
        ' Only these twelve characters are replaced: "a/b:c" becomes "a_b_c".
        Dim IllegalChars As String = "?!'@$%<>:/\|"
        If Instring IsNot Nothing Then
            Dim Replaceval As Char = Convert.ToChar("_")
            For Each alpha As Char In IllegalChars.ToCharArray
                If Instring.IndexOf(alpha) > -1 Then Instring = Instring.Replace(alpha, Replaceval)
            Next
            Return Instring
        Else : Return Instring
        End If
    End Function

    Public Function HandleDuplicateFileNameByNumberedAppendages(ByVal DestFile As String) As String
        Dim FileExists As Boolean = True
        Dim I As Integer = 1
        ' If report.txt is taken, this gives report-2.txt, then report-3.txt. From the third try
        ' on, the last two characters (the previous "-n") are cut before the new number is added.
        Do While FileExists
            FileExists = (New FileInfo(DestFile)).Exists
            If Not FileExists Then Exit Do
            I += 1
            Dim Ext As String = Path.GetExtension(DestFile)
            Dim FileName As String
            Dim Path1 As String = Path.GetDirectoryName(DestFile)
            FileName = Path.GetFileNameWithoutExtension(DestFile)

            If I > 2 Then
                Dim L As Integer = FileName.Length
                FileName = FileName.Substring(0, L - 2)
            End If

            DestFile = Path1 & "\" & FileName & "-" & I & Ext
        Loop
        Return DestFile
    End Function
#End Region

#Region "Bitmap and Point Functions"
    Public Function CloneBitmap(ByVal BitmapIn As Bitmap) As Bitmap
        With BitmapIn
            Dim bmpOut As New Bitmap(.Width, .Height, .PixelFormat)
            Dim bd1 As System.Drawing.Imaging.BitmapData, BD2 As Imaging.BitmapData
            Dim BSize As Integer, LineWidth As Integer
            Dim BuffArray() As Byte = Nothing

            bd1 = .LockBits(New Rectangle(0, 0, .Width, .Height), System.Drawing.Imaging.ImageLockMode.ReadOnly, .PixelFormat)
            BD2 = bmpOut.LockBits(New Rectangle(0, 0, bmpOut.Width, bmpOut.Height), Imaging.ImageLockMode.ReadWrite, bmpOut.PixelFormat)

            ' Every format is sized the same way. Both bitmaps share width and format, so their
            ' strides match and one block copy moves every row.
            Select Case bd1.PixelFormat
                Case Imaging.PixelFormat.Format24bppRgb
                    BSize = bd1.Stride * bd1.Height
                    ReDim BuffArray(BSize)
                Case Imaging.PixelFormat.Format8bppIndexed, Imaging.PixelFormat.Format4bppIndexed, Imaging.PixelFormat.Format1bppIndexed
                    BSize = bd1.Stride * bd1.Height
                    ReDim BuffArray(BSize)
                    ' A new indexed bitmap gets its own default palette, so the source palette is
                    ' copied to keep the colors.
                    bmpOut.Palette = BitmapIn.Palette
                Case Else
                    BSize = bd1.Stride * bd1.Height
                    ReDim BuffArray(BSize)
            End Select

            Marshal.Copy(bd1.Scan0, BuffArray, 0, BSize)
            Marshal.Copy(BuffArray, 0, BD2.Scan0, BSize)
            bmpOut.UnlockBits(BD2)
            BitmapIn.UnlockBits(bd1)
            Return bmpOut
        End With
    End Function

    Public Function GetDateFromGPSWeekAndSeconds(ByVal GPSWeek As Integer, ByVal GPSTime As Integer) As Date
        ' Adds the week count times seven days plus the seconds to the GPS time origin. Leap
        ' seconds are not subtracted. ToLocalTime treats the unspecified kind as UTC.
        Dim S As New Date(1980, 1, 6, 0, 0, 0)
        Dim A As Date = S.AddDays(GPSWeek * 7)
        Return A.AddSeconds(GPSTime).ToLocalTime
    End Function

    Public Function StringToByteArray(ByVal str As String) As Byte()
        Dim bytes As Char() = str.ToCharArray()
        Dim Barr(bytes.Length() - 1) As Byte
        For I As Integer = 0 To bytes.Length - 1
            ' Convert.ToByte throws OverflowException for characters above 255.
            Barr(I) = Convert.ToByte(bytes(I))
        Next
        Return Barr
    End Function

    Public Function ByteArrayToGKString(ByVal b() As Byte) As String
        Dim words(b.GetUpperBound(0)) As Char
        For I As Integer = 0 To words.Length - 1
            ' Chr maps bytes above 127 through the current ANSI code page, while ByteArrayToString
            ' below turns them into "?".
            words(I) = Chr(b(I))
        Next
        Return New String(words)
    End Function

    Public Function ByteArrayToString(ByVal b() As Byte) As String
        ' ASCIIEncoding decodes every byte above 127 as "?".
        Return New System.Text.ASCIIEncoding().GetString(b, 0, b.Length)
    End Function

    Public Function CharArrayToString(ByVal c() As Char) As String
        Return New String(c)
    End Function

    ''' <summary>
    ''' Returns an ArrayList of Points which represent all points in a line between point (x0,y0) and (x1,x1)
    ''' </summary>
    ''' <param name="x0">The source X Pixel in screen coordinates</param>
    ''' <param name="y0">The source Y Pixel in screen coordinates</param>
    ''' <param name="x1">The destination X Pixel in screen coordinates</param>
    ''' <param name="y1">The destination Y Pixel in screen coordinates</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LineBresenham(ByVal x0 As Int32, ByVal y0 As Int32, ByVal x1 As Int32, ByVal y1 As Int32) As ArrayList
        ' Integer Bresenham that includes both end points; the list holds max(|dx|, |dy|) + 1
        ' boxed Points. (0,0) to (4,2) gives (0,0), (1,1), (2,1), (3,2), (4,2).
        Dim deltaY As Int32 = y1 - y0
        Dim deltaX As Int32 = x1 - x0
        Dim stepX As Int32
        Dim stepY As Int32
        Dim LinePoint As Point
        Dim ArrayOut As New ArrayList
        If deltaY < 0 Then
            deltaY = -deltaY
            stepY = -1
        Else
            stepY = 1
        End If
        If deltaX < 0 Then
            deltaX = -deltaX
            stepX = -1
        Else
            stepX = 1
        End If
        ' Doubling the deltas lets the half-pixel start offset stay an integer.
        deltaY <<= 1
        deltaX <<= 1
        LinePoint = New Point
        LinePoint.X = x0 : LinePoint.Y = y0
        ArrayOut.Add(LinePoint)
        If (deltaX > deltaY) Then
            Dim Fraction As Int32 = deltaY - (deltaX >> 1)
            While (x0 <> x1)
                If (Fraction >= 0) Then
                    y0 += stepY
                    Fraction -= deltaX
                End If
                x0 += stepX
                Fraction += deltaY
                LinePoint = New Point
                LinePoint.X = x0 : LinePoint.Y = y0
                ArrayOut.Add(LinePoint)
            End While
        Else
            Dim Fraction As Int32 = deltaX - (deltaY >> 1)
            While (y0 <> y1)
                If (Fraction >= 0) Then
                    x0 += stepX
                    Fraction -= deltaY
                End If
                y0 += stepY
                Fraction += deltaX
                LinePoint = New Point
                LinePoint.X = x0 : LinePoint.Y = y0
                ArrayOut.Add(LinePoint)
            End While
        End If
        ArrayOut.TrimToSize()
        Return ArrayOut
    End Function

    ''' <summary>
    ''' Returns an ArrayList of Points which represent all points in a line between point (x0,y0) and (x1,x1)
    ''' This algorith will use int32 not doubles which will cause the x and y value pairs to be doubled if a step value of 2 is used.
    ''' </summary>
    ''' <param name="x0In">The source X Pixel in screen coordinates</param>
    ''' <param name="y0In">The source Y Pixel in screen coordinates</param>
    ''' <param name="x1In">The destination X Pixel in screen coordinates</param>
    ''' <param name="y1In">The destination Y Pixel in screen coordinates</param>
    ''' <returns></returns>
    ''' <remarks>This function will still use doubles for speed in calculating but with full ints as inputs to the incr</remarks>
    Public Function LineDDAInteger(ByVal x0In As Int32, ByVal y0In As Int32, ByVal x1In As Int32, ByVal y1In As Int32, ByVal XStep As Int32, ByVal YStep As Int32) As ArrayList
        Dim dx As Int32
        Dim dy As Int32
        Dim [error] As Double
        Dim DX1 As Double
        Dim ArrayOut As New ArrayList, LinePoint As PointZInt
        Dim StepCount As Integer = 0
        ' Every point carries the same bearing in Z, taken once from CalcBearingGridCoord.
        Dim Bearing As Integer = Convert.ToInt32(CalcBearingGridCoord(x0In, y0In, x1In, y1In))
        Dim x0, x1, y0, y1 As Int32
        x0 = x0In : x1 = x1In : y0 = y0In : y1 = y1In
        dy = y1 - y0
        dx = x1 - x0
        [error] = 0.0
        LinePoint.X = x0 : LinePoint.Y = y0 : LinePoint.Z = Bearing
        ArrayOut.Add(LinePoint)
        ' Steps by XStep or YStep along the longer axis and rounds the other coordinate from a
        ' running Double. From (0,0) to (10,3) with XStep 2, the points at X 2, 4, 6, 8, 10 get Y
        ' 1, 1, 2, 2, 3. XStep and YStep must be positive, since zero never advances. Equal end
        ' points return only the start point, and equal |dx| and |dy| take the Y branch.
        If Math.Abs(dx) > Math.Abs(dy) Then
            DX1 = CDbl(dy) / CDbl(dx)
            [error] += y0
            If dx < 0 Then dx = -1 * XStep Else dx = 1 * XStep
            DX1 = DX1 * dx
            If dx > 0 Then
                Do While x0 < x1
                    x0 += dx
                    [error] += DX1
                    LinePoint.X = x0 : LinePoint.Y = Convert.ToInt32([error]) : LinePoint.Z = Bearing
                    ArrayOut.Add(LinePoint)
                Loop
            Else
                Do While x0 > x1
                    x0 += dx
                    [error] += DX1
                    LinePoint.X = x0 : LinePoint.Y = Convert.ToInt32([error]) : LinePoint.Z = Bearing
                    ArrayOut.Add(LinePoint)
                Loop
            End If
        Else
            DX1 = CDbl(dx) / CDbl(dy)
            [error] += x0
            If dy < 0 Then dy = -1 * YStep Else dy = 1 * YStep
            DX1 = DX1 * dy
            If dy > 0 Then
                Do While y0 < y1
                    y0 += dy
                    [error] += DX1
                    StepCount += 1
                    LinePoint.X = Convert.ToInt32([error]) : LinePoint.Y = y0 : LinePoint.Z = Bearing
                    ArrayOut.Add(LinePoint)
                Loop
            Else
                Do While y0 > y1
                    y0 += dy
                    [error] += DX1
                    LinePoint.X = Convert.ToInt32([error]) : LinePoint.Y = y0 : LinePoint.Z = Bearing
                    ArrayOut.Add(LinePoint)
                Loop
            End If
        End If
        Return ArrayOut
    End Function

    ''' <summary>
    ''' Calculates the Midpoint of a line between 2 points
    ''' </summary>
    ''' <param name="P1">The first point in the line</param>
    ''' <param name="P2">The second point in the line</param>
    ''' <returns>A new point located on the line between the 2 points</returns>
    ''' <remarks></remarks>
    Public Function MidLine(ByRef P1 As PointD, ByRef P2 As PointD) As PointD
        Dim MidX, MidY, MinX, MinY, MaxX, MaxY As Double
        Dim PointC As PointD
        ' Each branch gives the plain average (P1 + P2) / 2: (2, 8) and (6, 4) give (4, 6).
        If P1.X = P2.X Then
            MidY = Math.Max(P1.Y, P2.Y) - Math.Abs(P1.Y - P2.Y) * 0.5
            PointC.X = P2.X
            PointC.Y = MidY
        ElseIf P1.Y = P2.Y Then
            MidX = Math.Max(P1.X, P2.X) - Math.Abs(P1.X - P2.X) * 0.5
            PointC.X = MidX
            PointC.Y = P2.Y
        Else
            MinX = Math.Min(P1.X, P2.X)
            MinY = Math.Min(P1.Y, P2.Y)
            MaxX = Math.Max(P1.X, P2.X)
            MaxY = Math.Max(P1.Y, P2.Y)
            PointC.X = MaxX - ((MaxX - MinX) * 0.5)
            PointC.Y = MaxY - ((MaxY - MinY) * 0.5)
        End If
        Return PointC
    End Function

    ''' <summary>
    ''' Calculates the Midpoint of a line between 2 points
    ''' </summary>
    ''' <param name="P1">The first point in the line</param>
    ''' <param name="P2">The second point in the line</param>
    ''' <returns>A new point located on the line between the 2 points</returns>
    ''' <remarks></remarks>
    Public Function MidLine(ByRef P1 As Structures.PointZ, ByRef P2 As Structures.PointZ) As Structures.PointZ
        Dim MidX, MidY, MinX, MinY, MaxX, MaxY As Double
        Dim PointC As Structures.PointZ
        If P1.X = P2.X Then
            MidY = Math.Max(P1.Y, P2.Y) - Math.Abs(P1.Y - P2.Y) * 0.5
            PointC.X = P2.X
            PointC.Y = MidY
        ElseIf P1.Y = P2.Y Then
            MidX = Math.Max(P1.X, P2.X) - Math.Abs(P1.X - P2.X) * 0.5
            PointC.X = MidX
            PointC.Y = P2.Y
        Else
            MinX = Math.Min(P1.X, P2.X)
            MinY = Math.Min(P1.Y, P2.Y)
            MaxX = Math.Max(P1.X, P2.X)
            MaxY = Math.Max(P1.Y, P2.Y)
            PointC.X = MaxX - ((MaxX - MinX) * 0.5)
            PointC.Y = MaxY - ((MaxY - MinY) * 0.5)
        End If
        Return PointC
    End Function

    Public Function Rad(ByVal Angle As Double) As Double
        Return Angle * PI / 180
    End Function

    Public Function Deg(ByRef radians As Double) As Double
        Return radians / PI * 180.0
    End Function

    ''' <summary>
    ''' Calculates the height of a triangle given the angle at a base corner and the length of the base
    ''' </summary>
    ''' <param name="BaseAngle">The angle located between the right side of the triangle and the base</param>
    ''' <param name="BaseLength">The length of the base of the triangle</param>
    ''' <returns>Height of triangle</returns>
    ''' <remarks></remarks>
    Public Function CalcTriangleHeight(ByVal BaseAngle As Double, ByVal BaseLength As Double) As Double
        ' BaseAngle is in degrees. 45 with a base of 10 gives 10, and angles near 90 grow without
        ' bound.
        Return Math.Tan(Rad(BaseAngle)) * BaseLength
    End Function
    ''' <summary>
    ''' The Structure which defines the X and Y point of a Point.
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure PointD
        Public X As Double
        Public Y As Double
    End Structure

    ''' <summary>
    ''' Determines if a point is contained within the bounds of a rectangle.
    ''' </summary>
    ''' <param name="Rect">A rectangle represented by the RectangleF Structure</param>
    ''' <param name="DefPoint">The point to determine if it is in the rectangle</param>
    ''' <returns>True if the point is in the rectangle, False if not</returns>
    ''' <remarks></remarks>
    Public Function IsPointInRect(ByVal Rect As RectangleF, ByVal DefPoint As PointD) As Boolean
        ' Expects Top >= Bottom, as in y-up world coordinates. Top is the upper Y bound and Bottom
        ' the lower.
        If DefPoint.X >= Rect.Left And DefPoint.X <= Rect.Right And DefPoint.Y <= Rect.Top And DefPoint.Y >= Rect.Bottom Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Calculates the intersection point between two lines.
    ''' </summary>
    ''' <param name="Ax">X coordinate of line A coordinate 1.</param>
    ''' <param name="Ay">Y coordinate of line A coordinate 1.</param>
    ''' <param name="vbBx">X coordinate of line A coordinate 2.</param>
    ''' <param name="vbBy">Y coordinate of line A coordinate 2.</param>
    ''' <param name="Cx">X coordinate of line B coordinate 1.</param>
    ''' <param name="Cy">Y coordinate of line B coordinate 1.</param>
    ''' <param name="Dx">X coordinate of line B coordinate 2.</param>
    ''' <param name="Dy">Y coordinate of line B coordinate 2.</param>
    ''' <param name="itX">Returns the X coordinate of the intersection point.</param>
    ''' <param name="itY">Returns the Y coordinate of the intersection point.</param>
    ''' <returns>Returns false if lines are parallel, otherwise true.</returns>
    ''' <remarks>None.</remarks>
    Private Function LineIntersection(ByVal Ax As Double, ByVal Ay As Double, ByVal vbBx As Double, ByVal vbBy As Double, ByVal Cx As Double, ByVal Cy As Double, ByVal Dx As Double, ByVal Dy As Double, ByRef itX As Double, ByRef itY As Double) As Boolean

        '// are the lines defined the same (happens if two sides share two vertices, e.g. in
        '// concave polygons and s/w. can also be caused by the polygon clipping algorithms that
        '// are in common use by many hosts.)
        '// NB. in a perfect world we wouldn't be comparing floating-point numbers against zero, but
        '// this seems to be the only thing the datatran s/w doesn't do for us.
        If Ax = vbBx And Ay = vbBy Or Cx = Dx And Cy = Dy Then
            ' The lines are treated as infinite, so the point can lie outside both segments.
            Return False
        End If

        '// convert problem to the form:
        '// A[0,0] = 0 
        '// A[0,1] = 0; 
        '// B[0,1] = 0;
        vbBx = vbBx - Ax
        vbBy = vbBy - Ay
        Cx = Cx - Ax
        Cy = Cy - Ay
        Dx = Dx - Ax
        Dy = Dy - Ay

        ' Rotates the frame so line A lies on the positive X axis. C and D become distances along
        ' and off that axis.
        Dim L As Double = Math.Sqrt(vbBx * vbBx + vbBy * vbBy)

        Dim A As Double = vbBx / L
        Dim B As Double = vbBy / L

        Dim xtx As Double = Cx * A + Cy * B
        Cy = Cy * A - Cx * B
        Cx = xtx

        xtx = Dx * A + Dy * B
        Dy = Dy * A - Dx * B
        Dx = xtx

        '// Fail if the lines do not intersect.
        If Cy = Dy Then
            Return False
        End If

        ' This finds where CD crosses the axis. A(0,0), B(2,0), C(1,-1), D(1,1) give xtx 1 and an
        ' intersection at (1, 0).
        xtx = Dx + (Cx - Dx) * Dy / (Dy - Cy)

        '// Compute intersection coordinates.
        itX = Ax + xtx * A
        itY = Ay + xtx * B

        Return True
    End Function

    ''' <summary>
    ''' Creates an 8 bit bitmap from input array.  stuffs 255 as the nullvalue by default if a null value is encountered
    ''' </summary>
    ''' <param name="SingleArray">The single array to use a source.</param>
    ''' <param name="MinVal">The minimum value found in scan, or if the Calc boolean is false, used as the minimum value in the scan.</param>
    ''' <param name="MaxVal">The minimum value found in scan, or if the Calc boolean is false, used as the minimum value in the scan.</param>
    ''' <param name="CalcMaxAndMin">If true, the minimum and maximum values will be calculated in a scan of the array, if false, the user defined max and mins will be used.</param>
    ''' <returns>A bitmap object which displays the scaled image</returns>
    ''' <remarks>None.</remarks>
    Public Function Create8BitBitmapFromSingleArray(ByVal SingleArray(,) As Single, ByRef MinVal As Single, ByRef MaxVal As Single, ByVal CalcMaxAndMin As Boolean) As Bitmap
        Dim I, J As Integer
        Dim SingleValue, InterVMult As Double
        Dim tVal As Byte
        Dim TSingleVal As Single
        Dim mProg As frmProgress
        Dim ArrayPoint As Integer 'Points to the specific point in the buffer  each scan line is stride wide wich can be longer than bitmap wid
        Dim UBoundX As Integer = SingleArray.GetUpperBound(0)
        Dim UBoundY As Integer = SingleArray.GetUpperBound(1)

        ' The first array dimension becomes the bitmap width and the second the height, so cells
        ' are read as (column, row).
        Dim ZBit As New Bitmap(UBoundX + 1, UBoundY + 1, Imaging.PixelFormat.Format8bppIndexed)
        Dim TmpBmp As Imaging.BitmapData = ZBit.LockBits(New Rectangle(0, 0, ZBit.Width, ZBit.Height), Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
        Dim ColorPal As Imaging.ColorPalette
        Dim Buffer() As Byte
        ' Rows are Stride bytes long, padded past the width, so every cell is addressed as row *
        ' Stride + column. Copying the locked bits in first keeps the padding bytes as they were.
        ReDim Buffer(0 To (TmpBmp.Stride * TmpBmp.Height) - 1)
        Marshal.Copy(TmpBmp.Scan0, Buffer, 0, Buffer.Length)

        If CalcMaxAndMin Then
            ' When computed, the range skips null cells and is handed back to the caller through
            ' MinVal and MaxVal.
            MaxVal = Single.NegativeInfinity : MinVal = Single.PositiveInfinity
            mProg = New frmProgress : mProg.Label1.Text = "Calculating Bitmap Values" : mProg.Show() : mProg.TopMost = True : Application.DoEvents()
            For J = 0 To UBoundY
                For I = 0 To UBoundX
                    TSingleVal = SingleArray(I, J)
                    If TSingleVal <> SingleNullVal Then
                        If TSingleVal > MaxVal Then MaxVal = TSingleVal
                        If TSingleVal < MinVal Then MinVal = TSingleVal
                    End If
                Next
                mProg.ProgressBar1.Value = Convert.ToInt32((J / UBoundY) * 100)
            Next
            mProg.Close() : mProg = Nothing
        End If

        'setup the palette
        '//set every entry to the same grayscale but preserve the transparency
        ColorPal = ZBit.Palette
        For J = 0 To 255
            ColorPal.Entries(J) = Color.FromArgb(J, J, J)
        Next
        ' Data is scaled into 0-254, so entry 255 is used only by null cells.
        ColorPal.Entries(255) = Color.FromArgb(255, 255, 255)
        ZBit.Palette = ColorPal

        ' This is the slope of the value-to-index line. With MinVal 10 and MaxVal 264 the slope is
        ' 1, and a cell of 137 maps to index 127.
        InterVMult = (MaxVal - MinVal) / 254 'y = mx+b here we are solving for m the slope of the line
        ' Widening by 1 percent only helps when MaxVal is non-zero. An all-zero range keeps a
        ' slope of 0 and is handled cell by cell below. This also changes the caller's MaxVal.
        If MaxVal = MinVal Then 'if max equals minimum then increase max slightly or else a divide by 0 crash
            MaxVal = Convert.ToSingle(MaxVal + (MaxVal * 0.01))
            InterVMult = (MaxVal - MinVal) / 254 'y = mx+b here we are solving for m the slope of the line
        End If
        mProg = New frmProgress : mProg.Label1.Text = "Creating Display Bitmap" : mProg.Show() : Application.DoEvents()

        For J = 0 To UBoundY
            For I = 0 To UBoundX
                SingleValue = SingleArray(I, J)
                If SingleValue = SingleNullVal Then
                    tVal = ByteNullVal 'Make nulls transparent.  This means the NullValue To timesliceData's nv property must ALWAYS be 255 instead of a variable
                    ArrayPoint = J * TmpBmp.Stride + I
                    Buffer(ArrayPoint) = tVal
                Else
                    ' A zero slope means there is no range. The cell is treated as null, and the
                    ' sentinel is written back into SingleArray, which is the caller's array.
                    If InterVMult = 0 Then
                        SingleValue = SingleNullVal
                        SingleArray(I, J) = SingleNullVal
                        tVal = ByteNullVal
                        ArrayPoint = J * TmpBmp.Stride + I
                        Buffer(ArrayPoint) = tVal
                    Else
                        'make readjustments for max value
                        If SingleValue > MaxVal Then SingleValue = MaxVal
                        'make adjustments for min value
                        If SingleValue < MinVal Then SingleValue = MinVal
                        ' Values are clamped first, so the index stays within 0-254.
                        ' Convert.ToByte rounds halves to even.
                        tVal = Convert.ToByte(((SingleValue - MinVal) / InterVMult))
                        ArrayPoint = J * TmpBmp.Stride + I
                        Buffer(ArrayPoint) = tVal
                    End If
                End If
            Next
            mProg.ProgressBar1.Value = Convert.ToInt32((J / UBoundY) * 100)
        Next
        Marshal.Copy(Buffer, 0, TmpBmp.Scan0, Buffer.Length)
        ZBit.UnlockBits(TmpBmp)
        mProg.Close() : mProg = Nothing
        Return ZBit
    End Function
#End Region

#Region "Math Functions"

    ''' <summary>
    ''' This function returns the angle ABC, as defined by points A, B, and C.
    ''' </summary>
    ''' <param name="Ax">The X coordinate of point A.</param>
    ''' <param name="Ay">The Y coordinate of point A.</param>
    ''' <param name="Bx">The X coordinate of point B.</param>
    ''' <param name="By">The Y coordinate of point B.</param>
    ''' <param name="Cx">The X coordinate of point C.</param>
    ''' <param name="Cy">The Y coordinate of point C.</param>
    ''' <returns>Returns the angle ABC, in radians.</returns>
    Public Function GetAngle(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double

        ' Signed angle at B from BA to BC, in radians. A(1,0), B(0,0), C(0,1) give pi/2, which is
        ' positive because C lies counterclockwise of A in y-up axes.
        Dim dotPr As Double = DotProduct(Ax, Ay, Bx, By, Cx, Cy)

        '// Use cross product and dot product to get the angle.
        Return ATan2(CrossProductLength(Ax, Ay, Bx, By, Cx, Cy), dotPr)
    End Function

    ''' <summary>
    ''' Calculates the arctangent of the slope of the line from the origin through the point (ADJ, OPP)
    ''' </summary>
    ''' <param name="opp">The opposite value of the triangle.</param>
    ''' <param name="adj">The adjacent value of the triangle.</param>
    ''' <returns>Angle as radian, in range [-pi, +pi].</returns>
    Public Function ATan2(ByVal opp As Double, ByVal adj As Double) As Double
        Dim ang As Double
        ' An adjacent side under 0.0001 counts as vertical, so (0, 0) returns pi/2. (1, -1) gives
        ' pi - pi/4 = 3*pi/4. The result lies in [-pi, pi].
        If Math.Abs(adj) < 0.0001 Then
            ang = PI / 2
        Else
            ang = Math.Abs(Math.Atan(opp / adj))
        End If
        If adj < 0 Then ang = PI - ang
        If opp < 0 Then ang = -ang
        Return ang
    End Function

    ''' <summary>
    ''' This function returns the length of the cross product of vectors PA and PB.
    ''' </summary>
    ''' <param name="Ax">The X coordinate of point P.</param>
    ''' <param name="Ay">The Y coordinate of point P.</param>
    ''' <param name="Bx">The X coordinate of point A.</param>
    ''' <param name="By">The Y coordinate of point A.</param>
    ''' <param name="Cx">The X coordinate of point B.</param>
    ''' <param name="Cy">The Y coordinate of point B.</param>
    ''' <returns>Returns the length of the cross product of vectors PA and PB.</returns>
    Private Function CrossProductLength(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double

        '// Get the vectors' coordinates.
        Dim BAx As Double = Ax - Bx
        ' This is the Z component of BA x BC, which is twice the signed area of triangle ABC.
        Dim BAy As Double = Ay - By
        Dim BCx As Double = Cx - Bx
        Dim BCy As Double = Cy - By

        '// Calculate the Z coordinate of the cross product.
        Return (BAx * BCy - BAy * BCx)
    End Function

    ''' <summary>
    ''' This function returns the scalar product of vectors PA and PB.
    ''' </summary>
    ''' <param name="Ax">The X coordinate of point P.</param>
    ''' <param name="Ay">The Y coordinate of point P.</param>
    ''' <param name="Bx">The X coordinate of point A.</param>
    ''' <param name="By">The Y coordinate of point A.</param>
    ''' <param name="Cx">The X coordinate of point B.</param>
    ''' <param name="Cy">The Y coordinate of point B.</param>
    ''' <returns>
    ''' Returns the scalar product of vectors PA and PB.
    ''' </returns>
    Private Function DotProduct(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double

        '// Get the vectors' coordinates.
        Dim BAx As Double = Ax - Bx
        Dim BAy As Double = Ay - By
        Dim BCx As Double = Cx - Bx
        Dim BCy As Double = Cy - By

        '// Calculate the dot product.
        Return (BAx * BCx + BAy * BCy)
    End Function
#End Region

#Region "Beeps and Alarms"

    Public Sub BeepDingDong()
        Alarm1.Play()
    End Sub
    Public Sub BeepHPDingDong()
        Alarm2.Play()
    End Sub
    Public Sub BeepChord()
        Alarm3.Play()
    End Sub
    Public Sub BeepDing()
        Alarm4.Play()
    End Sub
    Public Sub BeepDoh()
        Doh.Play()
    End Sub
    Public Sub BeepYes()
        Yes.Play()
    End Sub
    Public Class Sound
        ' Flags for playing         
        Private Enum Flags
            SND_SYNC = &H0        ' play synchronously (default)         
            SND_ASYNC = &H1       ' play asynchronously         
            SND_NODEFAULT = &H2   ' silence not default, if sound not found         
            SND_MEMORY = &H4      ' pszSound points to a memory file         
            SND_LOOP = &H8        ' loop the sound until next sndPlaySound         
            SND_NOSTOP = &H10     ' don't stop any currently playing sound         
            SND_NOWAIT = &H2000   ' don't wait if the driver is busy         
            SND_ALIAS = &H10000  ' name is a registry alias         
            SND_ALIAS_ID = &H110000 ' alias is a pre d ID         
            SND_FILENAME = &H20000  ' name is file name         
            SND_RESOURCE = &H40004  ' name is resource name or atom         
        End Enum


        ' Playsound API function, managed (winmm is not there under Mono): a .wav file through
        ' SoundPlayer, the default beep when the file is missing. Returns 0 when nothing played.
        Private Shared Function PlaySound(ByVal szSound As String, ByVal hMod As IntPtr, ByVal fdwSound As Integer) As Integer
            Try
                If (fdwSound And Flags.SND_FILENAME) <> 0 AndAlso System.IO.File.Exists(szSound) Then
                    Dim Player As New System.Media.SoundPlayer(szSound)
                    If (fdwSound And Flags.SND_ASYNC) <> 0 Then Player.Play() Else Player.PlaySync()
                ElseIf (fdwSound And Flags.SND_NODEFAULT) = 0 Then
                    System.Media.SystemSounds.Beep.Play()
                Else
                    Return 0
                End If
                Return 1
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ' Byte array containing the wav file         
        Dim m_soundBytes() As Byte

        ' File system path to the wav file         
        Dim m_fileName As String

        ' Construct a Sound object that is located on the disk.         
        Sub New(ByVal fileName As String)
            ' Only the name is stored; the file is first looked for when Play runs.
            m_fileName = fileName
        End Sub

        ' Construct a Sound object that is an embedded resource and located          
        ' in memory.         
        Sub New(ByVal stream As Stream)
            ReDim m_soundBytes(Convert.ToInt32(stream.Length))
            stream.Read(m_soundBytes, 0, Convert.ToInt32(stream.Length))
        End Sub

        ' Play the sound asynchronously.         
        Sub Play()
            ' SND_ASYNC returns at once, and a new call cuts off any sound still playing.
            ' SND_NODEFAULT is not set, so a file that cannot be found plays the system default
            ' sound instead.
            PlaySound(m_fileName, IntPtr.Zero, Flags.SND_ASYNC Or Flags.SND_FILENAME)
        End Sub

    End Class
#End Region

#Region "Engineering Functions"
    Public Structure PointOffSetData
        Public HeadingField As String
        Public CalculateHeading As Boolean
        Public OffsetDistFeet As Single
        Public InverseHeading As Boolean
    End Structure
#End Region

    ''' <summary>
    ''' Trims a data raster to its mean plus or minus three standard deviations (of the non-null cells):
    ''' cells above or below are set to that limit (MapDisplayControl.ApplyThresholdToRaster), so a few
    ''' outliers don't stretch the colour range; null cells stay null.
    ''' </summary>
    Public Sub TrimMinMaxValAt3SD(ByVal Map As MapDisplayControl, ByVal LayerName As String)
        Dim Ras As GK_RasterLayer = Map.GetAccessToRaster(LayerName)
        If Ras Is Nothing OrElse Ras.RasterVals Is Nothing Then Exit Sub
        Dim RasStats As New Stats
        RasStats.IgnoreZeros = False
        For Each v As Single In Ras.RasterVals
            If v <> SingleNullVal Then RasStats.AddValue(v, 1.0)
        Next
        ' One value has no spread to trim by.
        If RasStats.Area < 2 Then Exit Sub
        Map.ApplyThresholdToRaster(LayerName, RasStats.Mean + 3 * RasStats.StdDev, Structures.ThresholdSet.Upper, False, False)
        Map.ApplyThresholdToRaster(LayerName, RasStats.Mean - 3 * RasStats.StdDev, Structures.ThresholdSet.Lower, False, False)
    End Sub

End Module
