''' <summary>
''' Declares the shared vocabulary of a mapping and imagery program: enums for units, MapInfo text
''' styles, image bands, selection modes, layer sources and shape kinds, plus small value structures
''' for color ranges, drawing info, 3D points and palette entries. Nothing here holds logic or
''' state, so changing a member's number changes the meaning of any value already saved as that
''' number.
''' </summary>
Public Enum UnitTypeID
    Distance
    Area
    Velocity
End Enum

Public Enum UnitSystem
    Imperial
    Metric
End Enum

Namespace MapInfo
    Public Enum Justification
        TABTJ_Left
        TABTJ_Center
        TABTJ_Right
    End Enum


    Public Enum LineSpacing
        TABTL_NoLine
        TABTL_Simple
        TABTL_Arrow
    End Enum


    Public Enum TextSpacing
        TABTS_Single
        TABTS_1_5
        TABTS_Double
    End Enum
End Namespace



''' <summary>
''' Types nested in a VB Module can be named without the Structures prefix unless two imported names
''' clash.
''' </summary>
Public Module Structures

    <Serializable()> _
    Public Enum ColTabScaleMethod
        EqualInterval = 0
        EqualArea = 1
        TwoStdDev = 2
        Stretch98 = 3
        NaturalBreaks = 4
    End Enum

    ''' <summary>
    ''' Pairs a color with the value range MinVal to MaxVal it stands for; nothing here checks that
    ''' MinVal is not above MaxVal.
    ''' </summary>
    <Serializable()> _
    Public Structure ColorByValItemDotNet
        Public eColor As Drawing.Color
        Public MinVal As Double
        Public MaxVal As Double
    End Structure

    ''' <summary>
    ''' Carries the same range data as ColorByValItemDotNet, but holds the color as a plain Integer
    ''' rather than a System.Drawing.Color, so moving between the two needs an explicit color
    ''' conversion.
    ''' </summary>
    <Serializable()>
    Public Structure ColorByValItemWin
        Public eColor As Integer
        Public MinVal As Double
        Public MaxVal As Double
    End Structure

    ''' <summary>
    ''' NONE is 0, so a BandID field that was never assigned reads as NONE.
    ''' </summary>
    <Serializable()>
    Public Enum BandID
        NONE = 0
        NIR = 1
        RED = 2
        GREEN = 3
        BLUE = 4
        MID_IR = 5
        FAR_IR = 6
        RED_EDGE = 7
    End Enum

    ''' <summary>
    ''' Left, Center and Right are -1, 0 and 1, so the value works as a sign, and an unset field
    ''' defaults to Center.
    ''' </summary>
    <Serializable()>
    Public Enum LabelAlign
        Left = -1
        Center = 0
        Right = 1
    End Enum

    <Serializable()>
    Public Enum VegIndexSelection
        NDVIRed
        NDVIGreen
        NIROnly
    End Enum

    ''' <summary>
    ''' Uses the same -1, 0, 1 numbering as LabelAlign, but the two are separate types and need a
    ''' cast to convert.
    ''' </summary>
    <Serializable()>
    Public Enum OffsetPos
        Left = -1
        Center = 0
        Right = 1
    End Enum

    <Serializable()>
    Public Structure MinMax
        Public MinAppRate As Single
        Public MaxAppRate As Single
    End Structure

    <Serializable()>
    Public Enum BackColorTheme
        WhiteBackGround
        BlackBackground
    End Enum

    <Serializable()>
    Public Enum ThresholdSet
        Lower
        Upper
    End Enum

    ''' <summary>
    ''' Members carry no explicit values, so they number 0 to 7 in order; inserting one in the
    ''' middle shifts every later number.
    ''' </summary>
    <Serializable()>
    Public Enum ImageExtractionType
        NDVIR
        NDVIG
        SINGLEBAND
        RGB
        AUTOZONE
        NIR
        VISVI
        SINGLEBANDINVERT
    End Enum

    <Serializable()>
    Public Enum ObjectSelectionMode
        SelectByQuery = 0
        SelectByPoint = 1
        SelectByRectangle = 2
        SelectByPolygon = 3
    End Enum

    <Serializable()>
    Public Enum ObjectSelectionOperator
        SelectMode_Replace = 0
        SelectMode_Add = 1
        SelectMode_Subtract = 2
    End Enum

    <Serializable()>
    Public Enum ObjectSelectionFilter
        Select_Points = 0
        Select_Lines = 1
        Select_Polygons = 2
    End Enum

    <Serializable()>
    Public Enum PointStyleEnum
        Circle
        Square
        Triangle
        CrossHair
    End Enum

    <Serializable()>
    Public Enum SrfMethod
        GKTriang
        GKInverseDist
        SfrMinCurve
        SfrKriging
        SfrInverseDist
    End Enum

    <Serializable()>
    Public Enum MathOperator
        Add
        Subtract
        Multiply
        Divide
        Replace
    End Enum

    ''' <summary>
    ''' Each value is set explicitly and they run without gaps from 0 to 35, so reordering the lines
    ''' does not change them.
    ''' </summary>
    <Serializable()>
    Public Enum LayerSource
        Unknown = 0 ' not set yet; AddDrawingLayer treats it as a shapefile
        Directory = 1
        TXTFile = 2
        SHPFile = 3
        JPGFile = 4
        TIFFile = 5
        MB_TIFFile = 6
        BMPFile = 7
        MB_BMPFile = 8
        ARXFile = 9
        SIDFile = 10
        PDFFile = 11
        ExcelFile = 12
        AccessFile = 13
        Surfer6Grid = 14
        Surfer7Grid = 15
        ECWFile = 16
        ERSFile = 17
        ESRIFLT = 18
        ESRIBIL = 19
        MIDTECH_RCDFile = 20
        MAPINFOMidMif = 21
        MAPINFOTab = 22
        DBFFile = 23
        GKT_DRW = 24
        GKT_GRD = 25
        GKT_MBR = 26
        CSVFile = 27
        JPEG2000 = 28
        YieldFile = 29
        GKT_LOG = 30
        ESRI_ASC_GRID = 31
        SATLOC_JOBFILE = 32
        TIFFloatSurface = 33
        PFR_LOG = 34
        WMSLayer = 35
    End Enum

    <Serializable()>
    Public Enum CursorCoordType
        UTM
        LLDDDdddddddd
        LLDDDMMSSssss
        LLDDDMMmmmmmm
    End Enum

    <Serializable()>
    Public Enum TopoZUnit
        Feet
        Meters
    End Enum

    <Serializable()>
    Public Enum MovingOffScreenOp
        PanMap
        ZoomToExtentsOfMap
        ZoomToExtentsOfLayer
    End Enum

    ''' <summary>
    ''' Every member has an explicit value, so declaration order does not matter; numerically
    ''' NotRestricted (6) sits between PolyPolygon (5) and MultiPoint (8), and the negative Unknown
    ''' and Tin cannot clash with any non-negative code.
    ''' </summary>
    <Serializable()>
    Public Enum DrawObjectType
        NotSet = 0
        Point = 1
        Line = 2
        PolyLine = 3
        Polygon = 4
        PolyPolygon = 5
        ' Polygon with Hole (donut)
        PointZ = 11
        PolyLineZ = 13
        PolygonZ = 15
        NotRestricted = 6 ' used for clipping purposes, this can be either lines or polylines.
        ' The other shapefile shape types keep their shapefile numbers; Unknown and Tin are not shapefile types.
        MultiPoint = 8
        PointM = 21
        PolyLineM = 23
        PolygonM = 25
        MultiPatch = 31
        Unknown = -1
        Tin = -2
    End Enum

    ''' <summary>
    ''' ObjType defaults to NotSet (0) when the structure is created without assigning it.
    ''' </summary>
    <Serializable()> _
    Public Structure DrawingObjectInfo
        Public DrawingName As String
        Public ObjType As DrawObjectType
        Public Area As Double
        Public DIndex As Integer
    End Structure

    <Serializable()>
    Public Structure PointZ
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    ''' <summary>
    ''' Integer counterpart of PointZ; converting from PointZ drops any fractional part and needs an
    ''' explicit rounding choice.
    ''' </summary>
    <Serializable()>
    Public Structure PointZInt
        Public X As Integer
        Public Y As Integer
        Public Z As Integer
    End Structure

    ''' <summary>
    ''' Field order Blue, Green, Red, Reserved follows the Windows RGBQUAD layout of bitmap color
    ''' tables; VB structures use sequential layout by default, so reordering the fields would
    ''' change how the bytes line up.
    ''' </summary>
    <Serializable()>
    Public Structure RGBQuad
        Public Blue As Byte
        Public Green As Byte
        Public Red As Byte
        Public Reserved As Byte
    End Structure


End Module
