' Converts lengths, areas and speeds between fixed sets of units by looking up a multiplier for
' each (from, to) pair in nested Select Case tables, and builds per-instance lists of display
' entries for each unit family. Each conversion takes cf from the input unit's outer case and the
' desired unit's inner case, multiplies the Double input by it, and returns a Decimal. A failure
' in that last step comes back as 0. The area and velocity conversions first compare the input
' with SingleNullVal from CommonFunctions. The two seed helpers get a one-unit conversion from
' CommonFunctions.UOMConvert rather than from this class's methods, then scale their argument by
' it.
Imports CommonFunctions
''' <summary>
''' Each instance carries its own three unit lists. The conversion methods read none of those lists
''' and keep no state between calls, so they can be called in any order on any instance.
''' </summary>
Public Class UOM

#Region "Enumerations"
    <Serializable()> _
    Enum LinearMeasureUnit
        Inch
        Foot
        US_SurveyFoot
        Yard
        US_Nautical_Mile
        US_Stat_Mile
        US_Survey_Mile
        Millimeter
        Centimeter
        Decimeter
        Meter
        Kilometer
    End Enum

    ' not all units of area are represented
    <Serializable()> _
    Enum AreaMeasureUnit
        ''' <summary>
        ''' Values run from 0 (Acres) to 7 (SquareKilometers) in declaration order and equal the
        ''' last numbers given to the AreaUnitList entries in the constructor.
        ''' </summary>
        Acres
        SquareMiles
        SquareSurveyMiles
        SquareFeet
        SquareSurveyFeet
        Hectares
        SquareMeters
        SquareKilometers
    End Enum

    <Serializable()> _
    Enum VelocityUnit
        InchPerSec
        FeetPerSec
        MilesPerHour
        MetersPerSec
        KilometersPerHour
        KnotsPerHour
    End Enum
#End Region

#Region "Public Time Measure Units"

#End Region

#Region "Public Velocity Units"

#End Region

#Region "Area Measure Units"

    ''' <summary>
    ''' The constructor fills this with one entry per AreaMeasureUnit member, in enum order, so
    ''' position n holds the entry for the unit whose value is n. The field is public and can be
    ''' changed, so inserting or removing entries shifts that match.
    ''' </summary>
    Public AreaUnitList As New List(Of UnitItem)
#End Region

#Region "Linear Measure Units"

    ''' <summary>
    ''' Filled in LinearMeasureUnit order, so index 0 is Inch and index 11 is Kilometer, the same as
    ''' the enum's values.
    ''' </summary>
    Public LinearUnitList As New List(Of UnitItem)
#End Region

#Region "Velocity Units"

    ''' <summary>
    ''' Filled in VelocityUnit order, from InchPerSec at 0 to KnotsPerHour at 5.
    ''' </summary>
    Public VelocityUnitList As New List(Of UnitItem)

#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds all three lists on every construction, so each UOM has its own entries and changes
    ''' to one instance's lists do not reach another. Within each list the last argument counts up
    ''' from 0 in the order of the matching enum's members. The UnitSystem argument tags each entry
    ''' as imperial or metric.
    ''' </summary>
    Sub New()
        AreaUnitList.Add(New UnitItem("Acre", "Acres", UnitSystem.Imperial, UnitTypeID.Area, 0))
        AreaUnitList.Add(New UnitItem("Square Mile", "Sq Miles", UnitSystem.Imperial, UnitTypeID.Area, 1))
        AreaUnitList.Add(New UnitItem("Square US Survey Miles", "US Surv Sq Miles", UnitSystem.Imperial, UnitTypeID.Area, 2))
        AreaUnitList.Add(New UnitItem("Square Foot", "Sq Feet", UnitSystem.Imperial, UnitTypeID.Area, 3))
        AreaUnitList.Add(New UnitItem("US Survey Square Foot", "Surv Sq Feet", UnitSystem.Imperial, UnitTypeID.Area, 4))
        AreaUnitList.Add(New UnitItem("Hectare", "Hectares", UnitSystem.Metric, UnitTypeID.Area, 5))
        AreaUnitList.Add(New UnitItem("Square Meters", "Sq Meters", UnitSystem.Metric, UnitTypeID.Area, 6))
        AreaUnitList.Add(New UnitItem("Square Kilometers", "Sq Kilos", UnitSystem.Metric, UnitTypeID.Area, 7))


        LinearUnitList.Add(New UnitItem("In", "Ins", UnitSystem.Imperial, UnitTypeID.Distance, 0))
        LinearUnitList.Add(New UnitItem("Ft", "Ft", UnitSystem.Imperial, UnitTypeID.Distance, 1))
        LinearUnitList.Add(New UnitItem("US Survey Foot", "Feet (USSv)", UnitSystem.Imperial, UnitTypeID.Distance, 2))
        LinearUnitList.Add(New UnitItem("Yard", "Yards", UnitSystem.Imperial, UnitTypeID.Distance, 3))
        LinearUnitList.Add(New UnitItem("US Nautical Mile", "Miles (Naut)", UnitSystem.Imperial, UnitTypeID.Distance, 4))
        LinearUnitList.Add(New UnitItem("US Stat Mile", "miles", UnitSystem.Imperial, UnitTypeID.Distance, 5))
        LinearUnitList.Add(New UnitItem("US Survey Mile", "US Surv Miles", UnitSystem.Imperial, UnitTypeID.Distance, 6))
        LinearUnitList.Add(New UnitItem("mm", "mm", UnitSystem.Metric, UnitTypeID.Distance, 7))
        LinearUnitList.Add(New UnitItem("cm", "cm", UnitSystem.Metric, UnitTypeID.Distance, 8))
        LinearUnitList.Add(New UnitItem("dm", "dm", UnitSystem.Metric, UnitTypeID.Distance, 9))
        LinearUnitList.Add(New UnitItem("m", "m", UnitSystem.Metric, UnitTypeID.Distance, 10))
        LinearUnitList.Add(New UnitItem("Km", "Km", UnitSystem.Metric, UnitTypeID.Distance, 11))

        ' Knots, at index 5, is tagged Imperial although it follows the two metric entries, so
        ' grouping by UnitSystem does not follow list order.
        VelocityUnitList.Add(New UnitItem("InchesPerSecond", "In/Sec", UnitSystem.Imperial, UnitTypeID.Velocity, 0))
        VelocityUnitList.Add(New UnitItem("FtPerSec", "Ft/Sec", UnitSystem.Imperial, UnitTypeID.Velocity, 1))
        VelocityUnitList.Add(New UnitItem("mph", "mph", UnitSystem.Imperial, UnitTypeID.Velocity, 2))
        VelocityUnitList.Add(New UnitItem("Met/Sec", "Met/Sec", UnitSystem.Metric, UnitTypeID.Velocity, 3))
        VelocityUnitList.Add(New UnitItem("kph", "kph", UnitSystem.Metric, UnitTypeID.Velocity, 4))
        VelocityUnitList.Add(New UnitItem("Knots", "Knots", UnitSystem.Imperial, UnitTypeID.Velocity, 5))
    End Sub

    '-------------------------------------------------------------------------------
    ' Unit conversion functions
    '-------------------------------------------------------------------------------

    Public Function ConvertLinear(ByVal InputVal As Double, ByVal InputUnits As LinearMeasureUnit, ByVal DesiredUnits As LinearMeasureUnit) As Decimal

        ' cf is a Decimal, so a factor written as a Double expression such as 1 / 30.48 is
        ' computed in Double and then converted, keeping about 15 significant digits. A literal
        ' with the D suffix is stored exactly as written. cf starts at 0, so an InputUnits or
        ' DesiredUnits value outside the enum leaves it 0 and the result is 0.
        Dim cf As Decimal

        ' The outer case is the unit converted from and the inner case is the unit wanted. Each cf
        ' says how many desired units one input unit equals. For example, Foot to Meter sets cf =
        ' 0.3048, so 10 feet returns 3.048.
        Select Case InputUnits
            ' Metric factors are powers of ten (1 cm = 0.01 m). Imperial ones divide by the unit's
            ' exact international length in centimeters, such as 1 / 30.48 for the foot and 1 /
            ' 160934.4 for the statute mile.
            Case LinearMeasureUnit.Centimeter
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 1
                    Case LinearMeasureUnit.Decimeter
                        cf = 1 / 10
                    Case LinearMeasureUnit.Kilometer
                        cf = 1 / 100000
                    Case LinearMeasureUnit.Meter
                        cf = 1 / 100
                    Case LinearMeasureUnit.Millimeter
                        cf = 10
                    Case LinearMeasureUnit.Foot
                        cf = 1 / 30.48
                    ' Survey-unit factors are written as decimals rather than as quotients.
                    ' 0.0328083333333333 equals 1 / 30.480060960122, the survey foot in
                    ' centimeters used in the US_SurveyFoot block.
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 0.0328083333333333D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.00000621369949494949D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.00000539956803455723D
                    Case LinearMeasureUnit.Inch
                        cf = 1 / 2.54
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1 / 160934.4
                    Case LinearMeasureUnit.Yard
                        cf = 1 / 91.44

                End Select

            ' Imperial factors here are reciprocals of the unit's length in kilometers. For
            ' example, 1 / 0.0003048 gives about 3280.84 feet per kilometer.
            Case LinearMeasureUnit.Kilometer
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 100000
                    Case LinearMeasureUnit.Decimeter
                        cf = 10000
                    Case LinearMeasureUnit.Kilometer
                        cf = 1
                    Case LinearMeasureUnit.Meter
                        cf = 1000
                    Case LinearMeasureUnit.Millimeter
                        cf = 1000000
                    Case LinearMeasureUnit.Foot
                        cf = 1 / 0.0003048
                    Case LinearMeasureUnit.US_SurveyFoot
                        ' 0.00030480060960122 is the survey foot in kilometers, the same figure as
                        ' the 0.30480060960122 m used in the US_SurveyFoot block.
                        cf = 1 / 0.00030480060960122
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.621369949494949D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.539956803455724D
                    Case LinearMeasureUnit.Inch
                        cf = 1 / 0.0000254
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1 / 1.609344
                    Case LinearMeasureUnit.Yard
                        cf = 1 / 0.0009144
                End Select

            ' 1 / 0.1 gives 10 centimeters per decimeter. The Foot factor here is a Decimal
            ' literal, 0.328083989501312, which is 1 / 3.048.
            Case LinearMeasureUnit.Decimeter
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 1 / 0.1
                    Case LinearMeasureUnit.Decimeter
                        cf = 1
                    Case LinearMeasureUnit.Kilometer
                        cf = 1 / 10000
                    Case LinearMeasureUnit.Meter
                        cf = 1 / 10
                    Case LinearMeasureUnit.Millimeter
                        cf = 100
                    Case LinearMeasureUnit.Foot
                        cf = 0.328083989501312D
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 0.328083333333333D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.0000621369949494949D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.0000539956803455723D
                    Case LinearMeasureUnit.Inch
                        cf = 1 / 0.254
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1 / 16093.44
                    Case LinearMeasureUnit.Yard
                        cf = 1 / 9.144
                End Select

            ' Quotients such as 1 / 0.01 and 1 / 0.001 are computed in Double. After conversion to
            ' Decimal's roughly 15 digits they become 100 and 1000.
            Case LinearMeasureUnit.Meter
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 1 / 0.01
                    Case LinearMeasureUnit.Decimeter
                        cf = 1 / 0.1
                    Case LinearMeasureUnit.Kilometer
                        cf = 1 / 1000
                    Case LinearMeasureUnit.Meter
                        cf = 1
                    Case LinearMeasureUnit.Millimeter
                        cf = 1 / 0.001
                    Case LinearMeasureUnit.Foot
                        cf = 1 / 0.3048
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 3.28083333333333D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.000621369949494949D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.000539956803455723D
                    Case LinearMeasureUnit.Inch
                        cf = 1 / 0.0254
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1 / 1609.344
                    Case LinearMeasureUnit.Yard
                        cf = 1 / 0.9144
                End Select

            ' 1 / 1609344 is the reciprocal of the statute mile in millimeters. In Visual Basic, /
            ' on two integers yields a Double, so this is about 6.2137e-7 and not 0.
            Case LinearMeasureUnit.Millimeter
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 1 / 10
                    Case LinearMeasureUnit.Decimeter
                        cf = 1 / 100
                    Case LinearMeasureUnit.Kilometer
                        cf = 1 / 1000000
                    Case LinearMeasureUnit.Meter
                        cf = 1 / 1000
                    Case LinearMeasureUnit.Millimeter
                        cf = 1
                    Case LinearMeasureUnit.Foot
                        cf = 1 / 304.8
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 0.00328083333333333D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.000000621369949494949D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.000000539956803455724D
                    Case LinearMeasureUnit.Inch
                        cf = 1 / 25.4
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1 / 1609344
                    Case LinearMeasureUnit.Yard
                        cf = 1 / 914.4
                End Select

            ' The foot-family ratios are fixed: 12 inches, 1/3 yard as 0.333333333333333, and
            ' 0.999998 survey feet, because the international foot is 2 parts per million shorter
            ' than the survey foot.
            Case LinearMeasureUnit.Foot
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 30.48
                    Case LinearMeasureUnit.Decimeter
                        cf = 3.048
                    Case LinearMeasureUnit.Kilometer
                        cf = 0.0003048
                    Case LinearMeasureUnit.Meter
                        cf = 0.3048
                    Case LinearMeasureUnit.Millimeter
                        cf = 304.8
                    Case LinearMeasureUnit.Foot
                        cf = 1
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 0.999997999999999D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.00018939356060606D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.000164578833693305D
                    Case LinearMeasureUnit.Inch
                        cf = 12
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 0.000189393939393939D
                    Case LinearMeasureUnit.Yard
                        cf = 0.333333333333333D
                End Select

            ' Each imperial factor here is the matching Foot factor divided by 12, such as
            ' 0.0833333 feet and 0.0277778 yards. The metric factors all come from 2.54 cm.
            Case LinearMeasureUnit.Inch
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 2.54
                    Case LinearMeasureUnit.Decimeter
                        cf = 0.254
                    Case LinearMeasureUnit.Kilometer
                        cf = 0.0000254
                    Case LinearMeasureUnit.Meter
                        cf = 0.0254
                    Case LinearMeasureUnit.Millimeter
                        cf = 25.4
                    Case LinearMeasureUnit.Foot
                        cf = 0.0833333333333333D
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 0.0833331666666666D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.0000157827967171717D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.0000137149028077754D
                    Case LinearMeasureUnit.Inch
                        cf = 1
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 0.0000157828282828283D
                    Case LinearMeasureUnit.Yard
                        cf = 0.0277777777777778D

                End Select

            ' 5280 feet, 1760 yards and 63360 inches are exact. The metric factors all come from
            ' 1609.344 m, so 2 miles to Kilometer gives 2 × 1.609344 = 3.218688.
            Case LinearMeasureUnit.US_Stat_Mile
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 160934.4
                    Case LinearMeasureUnit.Decimeter
                        cf = 16093.44
                    Case LinearMeasureUnit.Kilometer
                        cf = 1.609344
                    Case LinearMeasureUnit.Meter
                        cf = 1609.344
                    Case LinearMeasureUnit.Millimeter
                        cf = 1609344
                    Case LinearMeasureUnit.Foot
                        cf = 5280
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 5279.98944D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.999997999999999D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.868976241900648D
                    Case LinearMeasureUnit.Inch
                        cf = 63360
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1
                    Case LinearMeasureUnit.Yard
                        cf = 1760

                End Select

            ' Kilometer appears before Decimeter here. The order of cases inside a Select Case
            ' does not change the result, because each value matches only one case.
            Case LinearMeasureUnit.Yard
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 91.44
                    Case LinearMeasureUnit.Kilometer
                        cf = 0.0009144
                    Case LinearMeasureUnit.Decimeter
                        cf = 9.144
                    Case LinearMeasureUnit.Meter
                        cf = 0.9144
                    Case LinearMeasureUnit.Millimeter
                        cf = 914.4
                    Case LinearMeasureUnit.Foot
                        cf = 3
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 2.999994D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.000568180681818181D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.000493736501079914D
                    Case LinearMeasureUnit.Inch
                        cf = 36
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 0.000568181818181818D
                    Case LinearMeasureUnit.Yard
                        cf = 1
                End Select

            ' The survey mile is 5280 survey feet. Its metric factors are therefore 5280 ×
            ' 0.30480060960122 m, about 1609.3472 m, and its ratio to the statute mile is
            ' 1.000002000004.
            Case LinearMeasureUnit.US_Survey_Mile
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Centimeter
                        cf = 160934.721869444D
                    Case LinearMeasureUnit.Kilometer
                        cf = 1.60934721869444D
                    Case LinearMeasureUnit.Decimeter
                        cf = 16093.4721869444D
                    Case LinearMeasureUnit.Meter
                        cf = 1609.34721869444D
                    Case LinearMeasureUnit.Millimeter
                        cf = 1609347.21869444D
                    Case LinearMeasureUnit.Foot
                        cf = 5280.01056002113D
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 5280
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 1
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.868977979856609D
                    Case LinearMeasureUnit.Inch
                        cf = 63360.1267202535D
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1.000002000004D
                    Case LinearMeasureUnit.Yard
                        cf = 1760.00352000704D
                End Select
            ' Every factor in this block is 0.30480060960122 m divided by the target unit's length
            ' in meters. For example, dividing by 0.3048 gives the 1.000002000004 used for Foot.
            Case LinearMeasureUnit.US_SurveyFoot
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Decimeter
                        cf = 3.0480060960122D
                    Case LinearMeasureUnit.Centimeter
                        cf = 30.480060960122D
                    Case LinearMeasureUnit.Kilometer
                        cf = 0.000304800609601219D
                    Case LinearMeasureUnit.Meter
                        cf = 0.30480060960122D
                    Case LinearMeasureUnit.Millimeter
                        cf = 304.800609601219D
                    Case LinearMeasureUnit.Foot
                        cf = 1.000002000004D
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 1
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 0.000189393939393939D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 0.00016457916285163D
                    Case LinearMeasureUnit.Inch
                        cf = 12.000024000048D
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 0.000189394318182576D
                    Case LinearMeasureUnit.Yard
                        cf = 0.333334000001334D
                End Select

            ' The nautical mile is exactly 1852 m, so its metric factors are whole numbers. The
            ' imperial factors are 1852 divided by the unit's length in meters, such as 1852 /
            ' 0.3048 = 6076.1154855643 feet.
            Case LinearMeasureUnit.US_Nautical_Mile
                Select Case DesiredUnits
                    Case LinearMeasureUnit.Decimeter
                        cf = 18520
                    Case LinearMeasureUnit.Centimeter
                        cf = 185200
                    Case LinearMeasureUnit.Kilometer
                        cf = 1.852
                    Case LinearMeasureUnit.Meter
                        cf = 1852
                    Case LinearMeasureUnit.Millimeter
                        cf = 1852000
                    Case LinearMeasureUnit.Foot
                        cf = 6076.1154855643D
                    Case LinearMeasureUnit.US_SurveyFoot
                        cf = 6076.10333333333D
                    Case LinearMeasureUnit.US_Survey_Mile
                        cf = 1.15077714646465D
                    Case LinearMeasureUnit.US_Nautical_Mile
                        cf = 1
                    Case LinearMeasureUnit.Inch
                        cf = 72913.3858267717D
                    Case LinearMeasureUnit.US_Stat_Mile
                        cf = 1.15077944802354D
                    Case LinearMeasureUnit.Yard
                        cf = 2025.37182852143D
                End Select
        End Select

        ' Multiplying the Double InputVal by the Decimal cf is done in Double. Converting the
        ' product back to the Decimal return type throws OverflowException for magnitudes above
        ' about 7.9e28 and for NaN or infinity. That exception is caught and returned as 0.
        Try
            ConvertLinear = InputVal * cf
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Uses the same lookup as ConvertLinear, but cf is a Double. Quotients such as 2589988110336 /
    ''' 1000000 therefore keep full Double precision until the product is converted to Decimal. A
    ''' unit value with no matching case leaves cf at its default 0.
    ''' </summary>
    Public Function ConvertArea(ByVal InputVal As Double, ByVal InputUnits As AreaMeasureUnit, ByVal DesiredUnits As AreaMeasureUnit) As Decimal

        Dim cf As Double

        Select Case InputUnits
            ' The acre factors follow from 43560 square feet. 4046.8564224 m² is 43560 ×
            ' 0.09290304, so 2 acres to SquareMeters returns 8093.7128448.
            Case AreaMeasureUnit.Acres
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres
                        cf = 1
                    Case AreaMeasureUnit.Hectares
                        cf = 0.40468564224
                    Case AreaMeasureUnit.SquareFeet
                        cf = 43560
                    Case AreaMeasureUnit.SquareSurveyFeet
                        cf = 43559.8257601742
                    Case AreaMeasureUnit.SquareSurveyMiles
                        cf = 0.0015624937500062486
                    Case AreaMeasureUnit.SquareKilometers
                        cf = 0.0040468564224
                    Case AreaMeasureUnit.SquareMeters
                        cf = 4046.8564224
                    Case AreaMeasureUnit.SquareMiles
                        cf = 0.0015625
                End Select

            ' Each hectare factor is 10000 m² divided by the target unit's area in square meters.
            ' The 0.01 km² and 10000 m² factors are exact.
            Case AreaMeasureUnit.Hectares
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres
                        cf = 2.47105381467165
                    Case AreaMeasureUnit.Hectares
                        cf = 1
                    Case AreaMeasureUnit.SquareFeet
                        cf = 107639.104167097
                    Case AreaMeasureUnit.SquareSurveyFeet
                        cf = 107638.673611111
                    Case AreaMeasureUnit.SquareSurveyMiles
                        cf = 0.00386100614135356
                    Case AreaMeasureUnit.SquareKilometers
                        cf = 0.01
                    Case AreaMeasureUnit.SquareMeters
                        cf = 10000
                    Case AreaMeasureUnit.SquareMiles
                        cf = 0.00386102158542446
                End Select

            ' 0.09290304 m² is 0.3048 squared, and each metric factor in this block is that value
            ' times a power of ten.
            Case AreaMeasureUnit.SquareFeet
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres
                        cf = 0.0000229568411386593
                    Case AreaMeasureUnit.Hectares
                        cf = 0.000009290304
                    Case AreaMeasureUnit.SquareFeet
                        cf = 1
                    Case AreaMeasureUnit.SquareSurveyFeet
                        cf = 0.999996000003999
                    Case AreaMeasureUnit.SquareSurveyMiles
                        cf = 3.586992079904153E-08
                    Case AreaMeasureUnit.SquareKilometers
                        cf = 0.00000009290304
                    Case AreaMeasureUnit.SquareMeters
                        cf = 0.09290304
                    Case AreaMeasureUnit.SquareMiles
                        cf = 3.58700642791552E-08

                End Select

            ' 10 ^ 6 uses the ^ operator, which always returns a Double, here exactly 1000000.
            Case AreaMeasureUnit.SquareKilometers
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres
                        cf = 247.105381467165
                    Case AreaMeasureUnit.Hectares
                        cf = 100
                    Case AreaMeasureUnit.SquareFeet
                        cf = 10763910.4167097
                    Case AreaMeasureUnit.SquareSurveyFeet
                        cf = 10763867.3611111
                    Case AreaMeasureUnit.SquareSurveyMiles
                        cf = 0.386100614135356
                    Case AreaMeasureUnit.SquareKilometers
                        cf = 1
                    Case AreaMeasureUnit.SquareMeters
                        cf = 10 ^ 6
                    Case AreaMeasureUnit.SquareMiles
                        cf = 0.386102158542446
                End Select

            Case AreaMeasureUnit.SquareMeters
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres
                        cf = 0.000247105381467165
                    Case AreaMeasureUnit.Hectares
                        cf = 0.0001
                    Case AreaMeasureUnit.SquareFeet
                        cf = 10.7639104167097
                    Case AreaMeasureUnit.SquareSurveyFeet
                        cf = 10.7638673611111
                    Case AreaMeasureUnit.SquareSurveyMiles
                        cf = 0.000000386100614135356
                    Case AreaMeasureUnit.SquareKilometers
                        cf = 0.000001
                    Case AreaMeasureUnit.SquareMeters
                        cf = 1
                    Case AreaMeasureUnit.SquareMiles
                        cf = 0.000000386102158542446
                End Select

            ' 5280 ^ 2 gives 27878400 square feet. 2589988110336 / 1000000 gives 2589988.110336
            ' m², which is 1609.344 squared. Both are Double operations, not integer ones.
            Case AreaMeasureUnit.SquareMiles
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres
                        cf = 640
                    Case AreaMeasureUnit.Hectares
                        cf = 258.9988110336

                    Case AreaMeasureUnit.SquareFeet
                        cf = 5280 ^ 2
                    Case AreaMeasureUnit.SquareSurveyFeet
                        cf = 27878288.4865115
                    Case AreaMeasureUnit.SquareSurveyMiles
                        cf = 0.999996000004
                    Case AreaMeasureUnit.SquareKilometers
                        cf = 2589988110336 / 1000000000000
                    Case AreaMeasureUnit.SquareMeters
                        cf = 2589988110336 / 1000000
                    Case AreaMeasureUnit.SquareMiles
                        cf = 1
                End Select

            ' 1000004000012 / 1000000000000 gives 1.000004000012 square feet per square survey
            ' foot, the square of the linear ratio 1.000002000004.
            Case AreaMeasureUnit.SquareSurveyFeet
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres
                        cf = 0.0000229569329662994
                    Case AreaMeasureUnit.Hectares
                        cf = 0.00000929034116132749
                    Case AreaMeasureUnit.SquareFeet
                        cf = 1000004000012 / 1000000000000
                    Case AreaMeasureUnit.SquareSurveyFeet
                        cf = 1
                    Case AreaMeasureUnit.SquareSurveyMiles
                        cf = 3.587006427915519E-08
                    Case AreaMeasureUnit.SquareKilometers
                        cf = 9.2903411613275E-08
                    Case AreaMeasureUnit.SquareMeters
                        cf = 92903411613275 / 1000000000000000
                    Case AreaMeasureUnit.SquareMiles
                        cf = 3.58702077598428E-08
                End Select
            Case AreaMeasureUnit.SquareSurveyMiles
                Select Case DesiredUnits
                    Case AreaMeasureUnit.Acres

                    Case AreaMeasureUnit.SquareMiles

                    Case AreaMeasureUnit.SquareSurveyMiles

                    Case AreaMeasureUnit.SquareFeet

                    Case AreaMeasureUnit.SquareSurveyFeet

                    Case AreaMeasureUnit.Hectares

                    Case AreaMeasureUnit.SquareMeters

                    Case AreaMeasureUnit.SquareKilometers

                End Select
        End Select

        Try
            ' InputVal is a Double and SingleNullVal is a Single, so the test compares against
            ' the Single value widened to Double. Only a Single of exactly that value passed
            ' through unchanged matches; a Double written as 1.70141E+38 does not. A match
            ' returns Nothing, which for a Decimal result is 0.
            If InputVal <> SingleNullVal Then
                ' The Double product is converted to Decimal on return. An overflow there goes to
                ' the Catch below and is returned as Nothing, which is 0 for a Decimal.
                Return InputVal * cf
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Works like ConvertLinear with a Decimal cf, but most factors are rounded to about nine
    ''' decimal places, so results carry only that precision. For example, 10 m/s to MilesPerHour
    ''' gives 10 × 2.236936292 = 22.36936292.
    ''' </summary>
    Public Function ConvertVelocity(ByVal InputVal As Double, ByVal InputUnits As VelocityUnit, ByVal DesiredUnits As VelocityUnit) As Decimal

        Dim cf As Decimal

        Select Case InputUnits
            Case VelocityUnit.InchPerSec
                Select Case DesiredUnits
                    Case VelocityUnit.InchPerSec
                        cf = 1
                    Case VelocityUnit.FeetPerSec
                        cf = 0.083333333D
                    Case VelocityUnit.KnotsPerHour
                        cf = 0.049373650D
                    Case VelocityUnit.MilesPerHour
                        cf = 0.056818182D
                    Case VelocityUnit.MetersPerSec
                        cf = 0.0254D
                    Case VelocityUnit.KilometersPerHour
                        cf = 0.09144D
                End Select
            Case VelocityUnit.FeetPerSec
                Select Case DesiredUnits
                    Case VelocityUnit.InchPerSec
                        ' 6 / 0.5 evaluates to 12, the number of inches in a foot, so 1 ft/s is 12
                        ' in/s.
                        cf = 6 / 0.5
                    Case VelocityUnit.FeetPerSec
                        cf = 1
                    Case VelocityUnit.KnotsPerHour
                        cf = 0.592483801
                    Case VelocityUnit.MilesPerHour
                        cf = 0.681818182
                    Case VelocityUnit.MetersPerSec
                        cf = 0.3048D
                    Case VelocityUnit.KilometersPerHour
                        cf = 1.09728D
                End Select

            ' 463 / 250 is 1.852, the kilometers in a nautical mile, so knots to kilometers per
            ' hour multiplies by exactly that.
            Case VelocityUnit.KnotsPerHour
                Select Case DesiredUnits
                    Case VelocityUnit.InchPerSec
                        cf = 20.253718284D
                    Case VelocityUnit.FeetPerSec
                        cf = 1.687809857D
                    Case VelocityUnit.KnotsPerHour
                        cf = 1
                    Case VelocityUnit.MilesPerHour
                        cf = 1.150779448D
                    Case VelocityUnit.MetersPerSec
                        cf = 0.514444444D
                    Case VelocityUnit.KilometersPerHour
                        cf = 463 / 250
                End Select
            Case VelocityUnit.MilesPerHour
                Select Case DesiredUnits
                    Case VelocityUnit.InchPerSec
                        cf = 17.600000004D
                    Case VelocityUnit.FeetPerSec
                        cf = 1.466666667
                    Case VelocityUnit.KnotsPerHour
                        cf = 0.868976242D
                    Case VelocityUnit.MilesPerHour
                        cf = 1
                    Case VelocityUnit.MetersPerSec
                        cf = 0.44704D
                    Case VelocityUnit.KilometersPerHour
                        cf = 1.609344
                End Select

            ' 36 / 10 gives 3.6, because 1 m/s covers 3600 m, or 3.6 km, in an hour.
            Case VelocityUnit.MetersPerSec
                Select Case DesiredUnits
                    Case VelocityUnit.InchPerSec
                        cf = 39.37007874D
                    Case VelocityUnit.FeetPerSec
                        cf = 3.280839895D
                    Case VelocityUnit.KnotsPerHour
                        cf = 1.943844492D
                    Case VelocityUnit.MilesPerHour
                        cf = 2.236936292D
                    Case VelocityUnit.MetersPerSec
                        cf = 1
                    Case VelocityUnit.KilometersPerHour
                        cf = 36 / 10
                End Select
            ' Fractions such as 911344415 / 1000000000 are Double divisions that produce
            ' nine-decimal factors, here 0.911344415 ft/s per km/h.
            Case VelocityUnit.KilometersPerHour
                Select Case DesiredUnits
                    Case VelocityUnit.InchPerSec
                        cf = 10.93613298D
                    Case VelocityUnit.FeetPerSec
                        cf = 911344415 / 1000000000
                    Case VelocityUnit.KnotsPerHour
                        cf = 539956803 / 1000000000
                    Case VelocityUnit.MilesPerHour
                        cf = 621371192 / 1000000000
                    Case VelocityUnit.MetersPerSec
                        cf = 277777778 / 1000000000
                    Case VelocityUnit.KilometersPerHour
                        cf = 1

                End Select
        End Select

        ' As in ConvertArea, an input equal to SingleNullVal and a failed Double-to-Decimal
        ' conversion of the product both end as a Decimal result of 0.
        Try
            If InputVal <> SingleNullVal Then
                Return InputVal * cf
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Divides the count by the size of one InputAMU unit in OutPutAMU, as returned by
    ''' CommonFunctions.UOMConvert.ConvertArea and held as a Single. Suppose that call returned
    ''' 0.0040468564224, this class's Acres-to-SquareKilometers factor. Then 30000 per acre gives
    ''' 30000 / 0.0040468564224 ≈ 7413161.4, rounded to 7413161 per square kilometer.
    ''' </summary>
    Function SeedsPerAreaCalc(ByVal SeedsPerAcre As Integer, ByVal InputAMU As UOM.AreaMeasureUnit, ByVal OutPutAMU As UOM.AreaMeasureUnit) As Integer
        'Example calculating seeds per square kilo meter given seeds per acre originating
        'simply converting one square kilometer by the desired unitl (square kilometers)
        Dim ConvertedSq As Single = CommonFunctions.UOMConvert.ConvertArea(1, InputAMU, OutPutAMU)
        ' Math.Round with 0 digits rounds halves to even, so a quotient of exactly 2.5 becomes 2.
        ' The rounded Double is then narrowed to Integer, which throws OverflowException beyond
        ' the Integer range.
        Return Math.Round(SeedsPerAcre / ConvertedSq, 0)
    End Function

    ''' <summary>
    ''' Multiplies SeedSpacingVal by the length of one inch in OutputMeasureUnit, from
    ''' CommonFunctions.UOMConvert.ConvertLinear. If that call returns 2.54 for Centimeter, a
    ''' spacing of 6 gives 15.24.
    ''' </summary>
    Function SeedSpacing(ByVal SeedSpacingVal As Single, ByVal InputMeasureUnit As UOM.LinearMeasureUnit, ByVal OutputMeasureUnit As UOM.LinearMeasureUnit) As Single
        'Takes a value in inches and converts to the output unit of measure.
        Dim measureval As Single = CommonFunctions.UOMConvert.ConvertLinear(1, UOM.LinearMeasureUnit.Inch, OutputMeasureUnit)
        'given the seedspacing value, multiply by the measure value 
        Dim CalcVal As Single = SeedSpacingVal * measureval
        ' The Single is widened to Double, rounded half to even at two decimals, and narrowed back
        ' to Single for the return.
        Return Math.Round(CalcVal, 2)

    End Function

#End Region

End Class
