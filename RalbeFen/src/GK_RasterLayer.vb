' Holds one georeferenced raster layer: a display bitmap, an optional grid of Single data values
' (RasterVals, indexed column then row), the world box and cell sizes, and a 256-entry table
' (ImageValues) that turns 8-bit palette indices back into data values. Grid edits such as
' filters, thresholds and arithmetic work on RasterVals, then rebuild the 8-bit bitmap through
' Create8BitBitmapFromSingleArray, put the saved palette back and recompute the histogram.
' Palettes come from .COL_TAB files, embedded resources or colour-by-value themes, and are written
' back in the same count-then-RGBQuad layout. DrawRaster turns the current view into a pixel
' rectangle and draws through one shared ImageAttributes (IA) holding the colour key and colour
' matrix, while JPEG 2000 and SID layers are decoded per view and that view's bounds are kept in
' the Extracted fields. Reading 8-bit pixels back as data relies on CalcImageValueArray having
' been run with the same minimum and maximum used to build the bitmap.
Option Compare Text
Option Explicit On
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports GKCompressedImage
Imports RalbeFen.Structures
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Drawing2D
<Serializable()> _
Partial Public Class GK_RasterLayer
    Implements ICloneable
    Implements IDisposable
    Implements IEquatable(Of GK_RasterLayer)

    ''' <summary>
    ''' Used both as a display name and as a file path: SaveBitmapChangesToFile builds new file
    ''' names from it, DrawCompressedBitmap opens it, and Equals compares layers by it alone.
    ''' </summary>
    Dim mLayerName As String
    Dim mTagName As String
    Dim mDefaultRate As Double
    Dim mMapType As String
    Dim mUnits As String
    ''' <summary>
    ''' Kept as text; the Index property converts it with CInt and CStr on each access.
    ''' </summary>
    Dim mIndex As String
    Dim mVisible As Boolean
    ''' <summary>
    ''' Full raster size in pixels. DrawRaster clips source rectangles to these, and CropNullAreas,
    ''' ReprojectDataRaster and ClipToExtents (through RasterWidth and RasterHeight) reset them.
    ''' </summary>
    Dim mRasterWidth As Integer
    Dim mRasterHeight As Integer
    ''' <summary>
    ''' Cell sizes in world units per pixel, kept positive: rows are found by subtracting from the
    ''' top edge, so Y grows upward while row numbers grow downward.
    ''' </summary>
    Dim mxResolution As Double
    Dim myResolution As Double
    ''' <summary>
    ''' World box of the raster. UpperLeftY is the top (largest Y) and LowerRightY the bottom; the
    ''' MinX, MaxX, MinY and MaxY properties are aliases onto these four fields.
    ''' </summary>
    Dim mUpperLeftX As Double
    Dim mUpperLeftY As Double
    Dim mLowerRightX As Double
    Dim mLowerRightY As Double
    ''' <summary>
    ''' Centre of the world box; CropNullAreas, ReprojectDataRaster and ClipToExtents recompute it
    ''' as the mean of opposite corners.
    ''' </summary>
    Dim mCenterX As Double
    Dim mCenterY As Double

    ''' <summary>
    ''' Size, box and cell size of the bitmap last decoded for a JPEG 2000 or SID view, written by
    ''' DrawRaster; GetRasterValue maps world points through these instead of the full-raster fields
    ''' for those sources.
    ''' </summary>
    Dim mRasterWidthExtracted As Integer
    Dim mRasterHeightExtracted As Integer
    Dim mxResolutionExtracted As Double
    Dim myResolutionExtracted As Double
    Dim mUpperLeftXExtracted As Double
    Dim mUpperLeftYExtracted As Double
    Dim mLowerRightXExtracted As Double
    Dim mLowerRightYExtracted As Double
    Dim mCenterXExtracted As Double
    Dim mCenterYExtracted As Double

    ''' <summary>
    ''' Palette-index-to-value table: CalcImageValueArray fills entries 0 to 254 on a linear scale
    ''' and leaves entry 255, the null index, at zero. CreateSingleArrayfromBitmap, GetRasterValue
    ''' and LoadColorByValueTheme all read it, so it must match the range the bitmap was built with.
    ''' </summary>
    Dim mImageValues() As Double
    Dim mDecimalPrecision As Integer
    Dim mImgUTMZone As Integer
    Dim mPCSType As Integer
    ''' <summary>
    ''' Set by every edit method (filters, threshold, arithmetic, crop, reprojection) and by Clone;
    ''' nothing in this class clears it.
    ''' </summary>
    Dim _IsDirty As Boolean

    ''' <summary>
    ''' Handed to the extractor's DisplayType each time a compressed view is decoded.
    ''' </summary>
    Dim _SIDJP2Display As GKCompressedImage.DisplayTypeEnum


    ''' <summary>
    ''' Created on first read, bound to this layer and computed at once. Each read also copies the
    ''' histogram's statistics into mMinVal, mMeanVal, mMaxVal, mSTDDev, mTotalUnits and mTotalArea,
    ''' so TotalUnits and TotalArea are only as current as the last read of this property.
    ''' </summary>
    Public Property HistogramData() As HistogramData
        Get
            If _HistogramData Is Nothing Then
                _HistogramData = New HistogramData()
                _HistogramData.SourceRasterLayer = Me
                _HistogramData.SrcMap = DestMapControl
                _HistogramData.CalculateHistogram()
            End If
            mMinVal = _HistogramData.MinValue
            mMeanVal = _HistogramData.MeanValue
            mMaxVal = _HistogramData.MaxValue
            mSTDDev = _HistogramData.StandardDev
            mTotalUnits = _HistogramData.ValueSum
            mTotalArea = _HistogramData.TotalArea

            Return _HistogramData
        End Get
        Set(ByVal Value As HistogramData)
            ' Assigning Nothing makes the next read build and compute a fresh histogram.
            _HistogramData = Value
        End Set
    End Property
    Dim _HistogramData As HistogramData

    ''' <summary>
    ''' Cached histogram statistics, filled only by the HistogramData getter; they are separate from
    ''' the MinValue, MaxValue, MeanValue and STDDev auto-properties.
    ''' </summary>
    Dim mMinVal As Double
    Dim mMeanVal As Double
    Dim mMaxVal As Double
    Dim mSTDDev As Double
    Dim mTotalUnits As Double
    Dim mTotalArea As Double
    Dim mUnitPrice As Double

    ''' <summary>
    ''' Gates GetRasterColor: while False it returns white for every point.
    ''' </summary>
    Dim mCanGetValue As Boolean
    ''' <summary>
    ''' Display image; RasRect is its full pixel rectangle, refreshed whenever emBitmap is set.
    ''' </summary>
    Dim mBitmap As Bitmap
    Dim RasRect As Rectangle
    ''' <summary>
    ''' Equality rests on LayerName only, compared under the file's Option Compare Text, so names
    ''' that differ only in letter case are equal; a Nothing argument raises NullReferenceException.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As GK_RasterLayer) As Boolean Implements IEquatable(Of GK_RasterLayer).Equals
        If Me.LayerName = other.LayerName Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Source format; it picks the branch taken in DrawRaster, GetRasterValue,
    ''' SaveBitmapChangesToFile and the filter dispatchers.
    ''' </summary>
    Dim mRasterSource As Structures.LayerSource
    ''' <summary>
    ''' Band numbers shown as red, green and blue; the constructor sizes it to three entries. It
    ''' goes into saved file names and is handed to the compressed-image extractor.
    ''' </summary>
    Dim mBandOrder() As Integer
    Dim mBandCount As Integer

    Dim mTransparencyDisabled As Boolean
    ''' <summary>
    ''' Data grid indexed (column, row), the same size as the bitmap when present. Filters,
    ''' threshold and arithmetic need it, and GetRasterValue reads it before looking at the bitmap.
    ''' </summary>
    Dim mRasterVals(,) As Single
    Dim mMBStats As MultiBandStats
    ''' <summary>
    ''' Band names; SaveBitmapChangesToFile copies the first three into the world file.
    ''' </summary>
    Dim mBandData() As String

    'Color Handling Information
    Dim mBrightnessAdjust As Single
    ''' <summary>
    ''' Five-by-five copy of the colour matrix. IA is marked NonSerialized, so this array is the
    ''' only serialized form of the matrix; RasterColorMatrix and ColorMatrixFromMatrixArray convert
    ''' between the two.
    ''' </summary>
    Dim mMatrix(4, 4) As Single

    ''' <summary>
    ''' Handed to a new histogram as its source map when the HistogramData getter creates one.
    ''' </summary>
    Dim DestMapControl As MapDisplayControl
    ''' <summary>
    ''' Interpolation set on every Graphics this class draws with, including the temporary
    ''' downsampling bitmaps in DrawRaster.
    ''' </summary>
    Dim mInterp As Drawing2D.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
    Dim _IsTiled As Boolean
    Dim _Tiles As RasterTiles
    ''' <summary>
    ''' Part of the decoded compressed bitmap to draw. DrawCompressedBitmap writes it ByRef, and it
    ''' survives between calls so a reused bitmap is drawn with the same source rectangle.
    ''' </summary>
    Dim SubDestRect As New Rectangle
    ''' <summary>
    ''' Shared drawing attributes: the transparent colour key set by the constructor and emBitmap,
    ''' and the colour matrix set by RasterColorMatrix. Clone hands this same instance to the copy,
    ''' so a change made through either layer affects both.
    ''' </summary>
    <NonSerialized()> Dim IA As New System.Drawing.Imaging.ImageAttributes
#Region "Properties"
    Public Property IsDirty() As Boolean
        Get
            Return _IsDirty
        End Get
        Set(ByVal Value As Boolean)
            _IsDirty = Value
        End Set
    End Property
    Public Property LayerName() As String
        Get
            Return mLayerName
        End Get
        Set(ByVal Value As String)
            mLayerName = Value
        End Set
    End Property
    Public Property TagName() As String
        Get
            Return mTagName
        End Get
        Set(ByVal Value As String)
            mTagName = Value
        End Set
    End Property


    Public Property MapType() As String
        Get
            Return mMapType
        End Get
        Set(ByVal Value As String)
            mMapType = Value
        End Set
    End Property

    Public Property DefaultRate() As Double
        Get
            Return mDefaultRate
        End Get
        Set(ByVal Value As Double)
            mDefaultRate = Value
        End Set
    End Property
    Public Property Units() As String
        Get
            Return mUnits
        End Get
        Set(ByVal Value As String)
            mUnits = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh ColorMatrix from mMatrix on every read, so editing the returned object
    ''' changes nothing until it is assigned back.
    ''' </summary>
    Public Property RasterColorMatrix() As ColorMatrix
        Get
            Dim cm As New ColorMatrix
            cm.Matrix00 = mMatrix(0, 0)
            cm.Matrix01 = mMatrix(0, 1)
            cm.Matrix02 = mMatrix(0, 2)
            cm.Matrix03 = mMatrix(0, 3)
            cm.Matrix04 = mMatrix(0, 4)
            cm.Matrix10 = mMatrix(1, 0)
            cm.Matrix11 = mMatrix(1, 1)
            cm.Matrix12 = mMatrix(1, 2)
            cm.Matrix13 = mMatrix(1, 3)
            cm.Matrix14 = mMatrix(1, 4)
            cm.Matrix20 = mMatrix(2, 0)
            cm.Matrix21 = mMatrix(2, 1)
            cm.Matrix22 = mMatrix(2, 2)
            cm.Matrix23 = mMatrix(2, 3)
            cm.Matrix24 = mMatrix(2, 4)
            cm.Matrix30 = mMatrix(3, 0)
            cm.Matrix31 = mMatrix(3, 1)
            cm.Matrix32 = mMatrix(3, 2)
            cm.Matrix33 = mMatrix(3, 3)
            cm.Matrix34 = mMatrix(3, 4)
            cm.Matrix40 = mMatrix(4, 0)
            cm.Matrix41 = mMatrix(4, 1)
            cm.Matrix42 = mMatrix(4, 2)
            cm.Matrix43 = mMatrix(4, 3)
            cm.Matrix44 = mMatrix(4, 4)
            Return cm
        End Get
        Set(ByVal cm As ColorMatrix)
            mMatrix(0, 0) = cm.Matrix00
            mMatrix(0, 1) = cm.Matrix01
            mMatrix(0, 2) = cm.Matrix02
            mMatrix(0, 3) = cm.Matrix03
            mMatrix(0, 4) = cm.Matrix04
            mMatrix(1, 0) = cm.Matrix10
            mMatrix(1, 1) = cm.Matrix11
            mMatrix(1, 2) = cm.Matrix12
            mMatrix(1, 3) = cm.Matrix13
            mMatrix(1, 4) = cm.Matrix14
            mMatrix(2, 0) = cm.Matrix20
            mMatrix(2, 1) = cm.Matrix21
            mMatrix(2, 2) = cm.Matrix22
            mMatrix(2, 3) = cm.Matrix23
            mMatrix(2, 4) = cm.Matrix24
            mMatrix(3, 0) = cm.Matrix30
            mMatrix(3, 1) = cm.Matrix31
            mMatrix(3, 2) = cm.Matrix32
            mMatrix(3, 3) = cm.Matrix33
            mMatrix(3, 4) = cm.Matrix34
            mMatrix(4, 0) = cm.Matrix40
            mMatrix(4, 1) = cm.Matrix41
            mMatrix(4, 2) = cm.Matrix42
            mMatrix(4, 3) = cm.Matrix43
            mMatrix(4, 4) = cm.Matrix44
            ' Only this setter pushes the matrix into IA; writing mMatrix directly would leave
            ' drawing unchanged.
            IA.SetColorMatrix(cm, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
        End Set
    End Property
    Public Property InterpolationMode() As Drawing2D.InterpolationMode
        Get
            Return mInterp
        End Get
        Set(ByVal Value As Drawing2D.InterpolationMode)
            mInterp = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, DrawRaster draws 1-bit and 8-bit images without IA, so neither the colour key nor
    ''' the colour matrix applies to them.
    ''' </summary>
    Public Property TransparencyDisabled() As Boolean
        Get
            Return mTransparencyDisabled
        End Get
        Set(ByVal Value As Boolean)
            mTransparencyDisabled = Value
        End Set
    End Property


    ''' <summary>
    ''' Data range used when bitmaps are rebuilt. ApplyThreshold, PerformMathOperationOnLayer and
    ''' LowPass5x5OnGridData write the backing fields directly, and LowPass3x3OnGridData updates
    ''' MinValue and MaxValue through ByRef arguments.
    ''' </summary>
    Public Property MaxValue() As Double
    Public Property MinValue() As Double
    Public Property MeanValue() As Double

    Public ReadOnly Property TotalUnits() As Double
        Get
            Return mTotalUnits
        End Get
    End Property
    Public Property UnitPrice() As Single
        Get
            Return mUnitPrice
        End Get
        Set(ByVal Value As Single)
            mUnitPrice = Value
        End Set
    End Property
    Public ReadOnly Property TotalArea() As Double
        Get
            Return mTotalArea
        End Get
    End Property

    ''' <summary>
    ''' Setting the bitmap also picks the transparent colour in IA.
    ''' </summary>
    Public Property emBitmap() As Bitmap
        Get
            Return mBitmap
        End Get
        Set(ByVal Value As Bitmap)

            ' For an 8-bit image the colour of pixel (0, 0) becomes the key when it is pure black,
            ' white or red, so a background colour in the corner drops out; any other corner
            ' colour leaves white as the key. Other pixel formats always key out black. Passing
            ' Nothing raises NullReferenceException here.
            If Value.PixelFormat = PixelFormat.Format8bppIndexed Then
                mBitmap = Value
                Dim c As Color = mBitmap.GetPixel(0, 0)
                If RGB(c.R, c.G, c.B) = RGB(0, 0, 0) Or RGB(c.R, c.G, c.B) = RGB(255, 255, 255) Or RGB(c.R, c.G, c.B) = RGB(255, 0, 0) Then
                    IA.SetColorKey(c, c, ColorAdjustType.Bitmap)
                Else
                    IA.SetColorKey(Color.FromArgb(RGB(255, 255, 255)), Color.FromArgb(RGB(255, 255, 255)), ColorAdjustType.Bitmap)
                End If
            Else
                IA.SetColorKey(Color.FromArgb(RGB(0, 0, 0)), Color.FromArgb(RGB(0, 0, 0)), ColorAdjustType.Bitmap)
                mBitmap = Value
            End If
            ' RasRect follows the new bitmap's full size.
            RasRect = New Rectangle(0, 0, mBitmap.Width, mBitmap.Height)
        End Set
    End Property

    Public Property RasterVals() As Single(,)
        Get
            Return mRasterVals
        End Get
        Set(ByVal Value As Single(,))
            mRasterVals = Value
        End Set
    End Property
#Region "BoundsExtracted"
    Public Property YResolutionExtracted() As Double
        Get
            Return myResolutionExtracted
        End Get
        Set(ByVal Value As Double)
            myResolutionExtracted = Value
        End Set
    End Property

    Public Property XResolutionExtracted() As Double
        Get
            Return mxResolutionExtracted
        End Get
        Set(ByVal Value As Double)
            mxResolutionExtracted = Value
        End Set
    End Property


    Public Property CenterYExtracted() As Double
        Get
            Return mCenterYExtracted
        End Get
        Set(ByVal Value As Double)
            mCenterYExtracted = Value
        End Set
    End Property
    Public Property CenterXExtracted() As Double
        Get
            Return mCenterXExtracted
        End Get
        Set(ByVal Value As Double)
            mCenterXExtracted = Value
        End Set
    End Property


    Public Property UpperLeftYExtracted() As Double
        Get
            Return mUpperLeftYExtracted
        End Get
        Set(ByVal Value As Double)
            mUpperLeftYExtracted = Value
        End Set
    End Property

    Public Property LowerRightXExtracted() As Double
        Get
            Return mLowerRightXExtracted
        End Get
        Set(ByVal Value As Double)
            mLowerRightXExtracted = Value
        End Set
    End Property

    Public Property LowerRightYExtracted() As Double
        Get
            Return mLowerRightYExtracted
        End Get
        Set(ByVal Value As Double)
            mLowerRightYExtracted = Value
        End Set
    End Property


    Public Property UpperLeftXExtracted() As Double
        Get
            Return mUpperLeftXExtracted
        End Get
        Set(ByVal Value As Double)
            mUpperLeftXExtracted = Value
        End Set
    End Property


    Public Property RasterHeightExtracted() As Integer
        Get
            Return mRasterHeightExtracted
        End Get
        Set(ByVal Value As Integer)
            mRasterHeightExtracted = Value
        End Set
    End Property

    Public Property RasterWidthExtracted() As Integer
        Get
            Return mRasterWidthExtracted
        End Get
        Set(ByVal Value As Integer)
            mRasterWidthExtracted = Value
        End Set
    End Property


#End Region

    Public Property CenterY() As Double
        Get
            Return mCenterY
        End Get
        Set(ByVal Value As Double)
            mCenterY = Value
        End Set
    End Property
    Public Property CenterX() As Double
        Get
            Return mCenterX
        End Get
        Set(ByVal Value As Double)
            mCenterX = Value
        End Set
    End Property


    Public Property UpperLeftY() As Double
        Get
            Return mUpperLeftY
        End Get
        Set(ByVal Value As Double)
            mUpperLeftY = Value
        End Set
    End Property

    Public Property LowerRightX() As Double
        Get
            Return mLowerRightX
        End Get
        Set(ByVal Value As Double)
            mLowerRightX = Value
        End Set
    End Property

    Public Property LowerRightY() As Double
        Get
            Return mLowerRightY
        End Get
        Set(ByVal Value As Double)
            mLowerRightY = Value
        End Set
    End Property


    Public Property UpperLeftX() As Double
        Get
            Return mUpperLeftX
        End Get
        Set(ByVal Value As Double)
            mUpperLeftX = Value
        End Set
    End Property


    Public Property RasterHeight() As Integer
        Get
            Return mRasterHeight
        End Get
        Set(ByVal Value As Integer)
            mRasterHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' MaxY, MaxX, MinY and MinX are aliases: MaxY and MinX are the upper-left corner, MaxX and
    ''' MinY the lower-right, so setting MinX moves UpperLeftX.
    ''' </summary>
    Public Property MaxY() As Double
        Get
            Return mUpperLeftY
        End Get
        Set(ByVal Value As Double)
            mUpperLeftY = Value
        End Set
    End Property

    Public Property MaxX() As Double
        Get
            Return mLowerRightX
        End Get
        Set(ByVal Value As Double)
            mLowerRightX = Value
        End Set
    End Property

    Public Property MinY() As Double

        Get
            Return mLowerRightY
        End Get
        Set(ByVal Value As Double)
            mLowerRightY = Value
        End Set
    End Property


    Public Property MinX() As Double
        Get
            Return mUpperLeftX
        End Get
        Set(ByVal Value As Double)
            mUpperLeftX = Value
        End Set
    End Property

    Public Property RasterWidth() As Integer

        Get
            Return mRasterWidth
        End Get
        Set(ByVal Value As Integer)
            mRasterWidth = Value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return CInt(mIndex)
        End Get
        Set(ByVal Value As Integer)
            mIndex = CStr(Value)
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            mVisible = Value
        End Set
    End Property




    Public Property YResolution() As Double
        Get
            Return myResolution
        End Get
        Set(ByVal Value As Double)
            myResolution = Value
        End Set
    End Property

    Public Property XResolution() As Double
        Get
            Return mxResolution
        End Get
        Set(ByVal Value As Double)
            mxResolution = Value
        End Set
    End Property


    Public Property PCSType() As Integer
        Get
            Return mPCSType
        End Get
        Set(ByVal Value As Integer)
            mPCSType = Value
        End Set
    End Property

    Public Property ImgUTMZone() As Integer
        Get
            Return mImgUTMZone
        End Get
        Set(ByVal Value As Integer)
            mImgUTMZone = Value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer from palette index to data value through mImageValues; an index outside 0 to
    ''' 255 raises IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property ImageValue(ByVal Index As Short) As Double
        Get
            Return mImageValues(Index)
        End Get
    End Property

    Public Property ImageValues() As Double()
        Get
            Return mImageValues
        End Get
        Set(ByVal Value() As Double)
            mImageValues = Value
        End Set
    End Property

    Public Property CanGetValue() As Boolean
        Get
            Return mCanGetValue
        End Get
        Set(ByVal Value As Boolean)
            mCanGetValue = Value
        End Set
    End Property

    ''' <summary>
    ''' GDI+ hands back a copy of the palette, so changed entries only take effect once the palette
    ''' is assigned back. With no bitmap the getter returns Nothing and the setter does nothing.
    ''' </summary>
    Public Property Palette() As ColorPalette
        Get
            If Not (mBitmap Is Nothing) Then
                Return mBitmap.Palette
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As ColorPalette)
            If Not (mBitmap Is Nothing) Then
                mBitmap.Palette = Value
            End If
        End Set
    End Property

    Public Property DecimalPrecision() As Integer
        Get
            Return mDecimalPrecision
        End Get
        Set(ByVal Value As Integer)
            mDecimalPrecision = Value
        End Set
    End Property

    Public Property RasterSource() As Structures.LayerSource
        Get
            Return mRasterSource
        End Get

        Set(ByVal Value As Structures.LayerSource)
            mRasterSource = Value
        End Set
    End Property

    Public Property BandCount() As Integer
        Get
            Return mBandCount
        End Get
        Set(ByVal Value As Integer)
            mBandCount = Value
        End Set
    End Property


    Public Property BandOrder() As Integer()
        Get
            Return mBandOrder
        End Get
        Set(ByVal Value As Integer())
            mBandOrder = Value
        End Set
    End Property

    Public Property BandData() As String()
        Get
            Return mBandData
        End Get
        Set(ByVal Value As String())
            mBandData = Value
        End Set
    End Property
    Public Property STDDev() As Double

    Public Property MBStats() As MultiBandStats
        Get
            Return mMBStats
        End Get
        Set(ByVal Value As MultiBandStats)
            mMBStats = Value
        End Set
    End Property

    Public Property BrightnessAdjust() As Single
        Get
            Return mBrightnessAdjust
        End Get
        Set(ByVal Value As Single)
            mBrightnessAdjust = Value
        End Set
    End Property
    ''' <summary>
    ''' A new Extents built from the four corner fields on each read.
    ''' </summary>
    Public ReadOnly Property LayerExtents() As Extents
        Get
            Return New Extents With {.UpperLeftX = Me.UpperLeftX, .UpperLeftY = Me.UpperLeftY, .LowerRightX = Me.LowerRightX, .LowerRightY = Me.LowerRightY}
        End Get
    End Property
    Public Property SIDJP2Display() As DisplayTypeEnum
        Get
            Return _SIDJP2Display
        End Get
        Set(ByVal Value As DisplayTypeEnum)
            _SIDJP2Display = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Sets defaults: nearest-neighbour drawing, three band slots, an empty statistics object, and
    ''' a matrix array with ones on the diagonal.
    ''' </summary>
    Public Sub New()
        Dim cm As New ColorMatrix()
        mMBStats = New MultiBandStats()
        mCanGetValue = False
        ReDim mBandOrder(2)
        mInterp = Drawing2D.InterpolationMode.NearestNeighbor
        mMatrix(0, 0) = 1
        mMatrix(0, 1) = 0
        mMatrix(0, 2) = 0
        mMatrix(0, 3) = 0
        mMatrix(0, 4) = 0.01
        mMatrix(1, 0) = 0
        mMatrix(1, 1) = 1
        mMatrix(1, 2) = 0
        mMatrix(1, 3) = 0
        mMatrix(1, 4) = 0.01
        mMatrix(2, 0) = 0
        mMatrix(2, 1) = 0
        mMatrix(2, 2) = 1
        mMatrix(2, 3) = 0
        mMatrix(2, 4) = 0.01
        mMatrix(3, 0) = 0
        mMatrix(3, 1) = 0
        mMatrix(3, 2) = 0
        mMatrix(3, 3) = 1
        mMatrix(3, 4) = 0.01
        mMatrix(4, 0) = 0
        mMatrix(4, 1) = 0
        mMatrix(4, 2) = 0
        mMatrix(4, 3) = 0
        mMatrix(4, 4) = 0.01

        ' IA receives cm, a newly made ColorMatrix, not mMatrix; mMatrix reaches IA only when
        ' RasterColorMatrix is set, as Clone does.
        IA.SetColorMatrix(cm, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
        ' Until emBitmap is assigned, the map's default background colour is the transparent key.
        IA.SetColorKey(CommonFunctions.mDefBackColor, CommonFunctions.mDefBackColor, ColorAdjustType.Bitmap)
    End Sub
    ''' <summary>
    ''' Same conversion as the RasterColorMatrix getter; Clone uses it to hand the matrix to the
    ''' copy.
    ''' </summary>
    Private Function ColorMatrixFromMatrixArray() As ColorMatrix
        Dim cm As New ColorMatrix
        cm.Matrix00 = mMatrix(0, 0)
        cm.Matrix01 = mMatrix(0, 1)
        cm.Matrix02 = mMatrix(0, 2)
        cm.Matrix03 = mMatrix(0, 3)
        cm.Matrix04 = mMatrix(0, 4)
        cm.Matrix10 = mMatrix(1, 0)
        cm.Matrix11 = mMatrix(1, 1)
        cm.Matrix12 = mMatrix(1, 2)
        cm.Matrix13 = mMatrix(1, 3)
        cm.Matrix14 = mMatrix(1, 4)
        cm.Matrix20 = mMatrix(2, 0)
        cm.Matrix21 = mMatrix(2, 1)
        cm.Matrix22 = mMatrix(2, 2)
        cm.Matrix23 = mMatrix(2, 3)
        cm.Matrix24 = mMatrix(2, 4)
        cm.Matrix30 = mMatrix(3, 0)
        cm.Matrix31 = mMatrix(3, 1)
        cm.Matrix32 = mMatrix(3, 2)
        cm.Matrix33 = mMatrix(3, 3)
        cm.Matrix34 = mMatrix(3, 4)
        cm.Matrix40 = mMatrix(4, 0)
        cm.Matrix41 = mMatrix(4, 1)
        cm.Matrix42 = mMatrix(4, 2)
        cm.Matrix43 = mMatrix(4, 3)
        cm.Matrix44 = mMatrix(4, 4)
        Return cm
    End Function
    ''' <summary>
    ''' Only two sources do anything: a single-band bitmap file is rewritten in place, and a
    ''' multiband TIFF is written as a new three-band TIFF with a world file. Other sources return
    ''' without writing.
    ''' </summary>
    Public Sub SaveBitmapChangesToFile(ByVal FileName As String, ByVal DestType As Structures.LayerSource)
        Dim newBitmap As New Bitmap(mBitmap.Width, mBitmap.Height, mBitmap.PixelFormat)

        Dim fleInfo As New FileInfo(FileName)
        Dim tempFile As String = System.IO.Path.GetTempFileName
        Select Case RasterSource
            Case Structures.LayerSource.BMPFile
                ' Image.FromFile keeps its file locked while the bitmap lives, so the image is
                ' cloned and the original disposed before the file can be deleted and replaced.
                Dim newMap As Bitmap = CType(mBitmap.Clone(), Bitmap)
                mBitmap.Dispose()
                mBitmap = Nothing
                Application.DoEvents()
                ' The image goes to a temporary file first and is then moved over the target, so
                ' the target is only deleted once the new data exists on disk.
                newMap.Save(tempFile, System.Drawing.Imaging.ImageFormat.Bmp)
                If fleInfo.Exists = True Then fleInfo.Delete()
                File.Move(tempFile, FileName)
                ' Reloading from the new file leaves the layer holding a bitmap that again locks
                ' that file.
                mBitmap = CType(Image.FromFile(FileName), Bitmap)

                Dim pf As Integer = mBitmap.PixelFormat

            Case Structures.LayerSource.MB_TIFFile
                MessageBox.Show("This process saves a bitmap that only contains data for the bands displayed." + ControlChars.NewLine + _
                "If this is a 7 band TIF, the result will be a 3 band TIF with the data that is displayed")
                ' The new name is the layer path plus the displayed band numbers: folder\scene.tif
                ' with band order 4, 3, 2 gives folder\scene-432.TIF.
                Dim NewFileName As String = Path.GetDirectoryName(LayerName) + "\" + Path.GetFileNameWithoutExtension(LayerName) + "-" & mBandOrder(0) & mBandOrder(1) & mBandOrder(2) & ".TIF"
                ' the encoder managers code tiff-ness
                Dim myImageCodecInfo As Imaging.ImageCodecInfo = GetEncoderInfo("image/tiff")

                ' parameters need managing too
                Dim myParameters As Imaging.EncoderParameters = Nothing
                Dim myParameter As Imaging.EncoderParameter = Nothing
                Dim myEncoder As Imaging.Encoder

                myEncoder = Imaging.Encoder.ColorDepth
                myParameters = New Imaging.EncoderParameters(2)

                Select Case Me.emBitmap.PixelFormat
                    Case PixelFormat.Format24bppRgb
                        myParameters.Param(0) = myParameter
                        myParameter = New Imaging.EncoderParameter(myEncoder, 24L)
                    Case PixelFormat.Format32bppRgb
                        myParameters.Param(0) = myParameter
                        myParameter = New Imaging.EncoderParameter(myEncoder, 32L)

                End Select


                myParameters.Param(0) = myParameter
                ' 2nd parameter - compression
                myEncoder = Imaging.Encoder.Compression
                ' Compression is set to none for the TIFF encoder.
                myParameter = New Imaging.EncoderParameter(myEncoder, CType(Imaging.EncoderValue.CompressionNone, Long))

                myParameters.Param(1) = myParameter

                ' save to disk
                Me.emBitmap.Save(NewFileName, myImageCodecInfo, myParameters)

                ' The saved file holds the three displayed bands as bands 1 to 3, so its world
                ' file lists that order. Band names fall back to RED, GREEN and BLUE when none are
                ' known; when BandData is set it must hold at least three names.
                Dim BandOrdert() As Integer = {1, 2, 3}
                Dim BandDatat() As String
                If Not Me.BandData Is Nothing Then
                    BandDatat = {BandData(0), BandData(1), BandData(2)}
                Else
                    BandDatat = {"RED", "GREEN", "BLUE"}

                End If
                Dim wf As New WorldFileSubs
                Dim wfn As String = wf.GetWorldFileName(NewFileName)
                ' The layer now points at the new file, so later saves and reads use that name.
                Me.LayerName = NewFileName
                wf.CreateWorldFile24(wfn, Me.mUpperLeftY, Me.mUpperLeftX, Me.mxResolution, Me.myResolution, BandOrdert, BandDatat, False, mInterp, Me.BrightnessAdjust)
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Loads a .COL_TAB palette into an 8-bit bitmap, looking for the file as given, then under the
    ''' palette folder, then by bare name with the .COL_TAB extension under that folder.
    ''' </summary>
    Public Sub LoadColorPalFromFile(ByVal PaletteFile As String)
        Dim PFile As System.IO.FileInfo = Nothing
        ' EndsWith is case-sensitive here and is not affected by Option Compare Text, so a name
        ' ending in lower-case .col_tab gets the extension appended a second time.
        If PaletteFile.EndsWith(".COL_TAB") = False Then PaletteFile = PaletteFile & ".COL_TAB"
        Try
            PFile = New FileInfo(PaletteFile)
        Catch ex As Exception

        End Try
        If PFile.Exists = False Then
            Try
                ' Second try: the given name appended straight onto the palette folder path.
                PaletteFile = CommonFunctions.mPalPath & PaletteFile
                PFile = New FileInfo(PaletteFile)
            Catch ex As Exception

            End Try

        End If
        If PFile.Exists = False Then
            Try
                ' Third try: only the file name, extension forced, under the palette folder; if
                ' that also fails the user is told and nothing changes.
                PaletteFile = CommonFunctions.mPalPath & Path.GetFileNameWithoutExtension(PaletteFile) & ".COL_TAB"
                PFile = New FileInfo(PaletteFile)
                If PFile.Exists = False Then
                    MessageBox.Show("Unable to find Palette '" & PaletteFile, "PaletteChange Failed!")
                    Exit Sub

                End If

            Catch ex As Exception

            End Try

        End If
        ' File layout: a 32-bit entry count, then four bytes per entry in red, green, blue,
        ' reserved order, as SaveColorPalToFile writes it. The reserved byte is read and ignored.
        Dim fs As New FileStream(PaletteFile, FileMode.Open)
        Dim br As New BinaryReader(fs)
        Dim pal As ColorPalette
        Dim j As Integer
        Dim Col As RGBQuad

        ' Only 8-bit indexed images take the palette; for any other format the file is opened and
        ' closed with no effect.
        If mBitmap.PixelFormat = PixelFormat.Format8bppIndexed Then
            Dim mybits As BitmapData = _
                mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), _
                System.Drawing.Imaging.ImageLockMode.ReadWrite, _
                System.Drawing.Imaging.PixelFormat.Format8bppIndexed)

            Dim PalCount As Integer = br.ReadInt32()
            ' Entries past the file's count keep whatever a fresh 8-bit bitmap's palette holds; a
            ' count above 256 raises IndexOutOfRangeException.
            pal = GetColorPalette(256)
            For j = 0 To PalCount - 1

                Col.Red = br.ReadByte()
                Col.Green = br.ReadByte()
                Col.Blue = br.ReadByte()
                Col.Reserved = br.ReadByte()
                pal.Entries(j) = Color.FromArgb(Col.Red, Col.Green, Col.Blue)

            Next
            ' Entry 255 is the null index, so it is forced to the map background colour whatever
            ' the file held.
            pal.Entries(255) = CommonFunctions.mDefBackColor
            ' Assigning the palette back is what applies it, since Bitmap.Palette hands out
            ' copies.
            mBitmap.Palette = pal
            mBitmap.UnlockBits(mybits)
        End If

        br.Close()
        fs.Close()
    End Sub
    ''' <summary>
    ''' Same loading as LoadColorPalFromFile, reading a resource embedded in this assembly.
    ''' </summary>
    Public Sub LoadColorPalFromResource(ByVal ResName As String)

        Dim asm As System.Reflection.Assembly
        asm = System.Reflection.Assembly.GetExecutingAssembly
        ' Resource names are the assembly name, a dot and ResName: an assembly named A and a
        ' ResName of P.COL_TAB give A.P.COL_TAB.
        Dim ResLoc As String = asm.GetName.Name & "." & ResName
        Dim fs As System.IO.Stream = asm.GetManifestResourceStream(ResLoc)
        If Not fs Is Nothing Then
            Dim br As New BinaryReader(fs)
            Dim pal As ColorPalette
            Dim j As Integer
            Dim Col As RGBQuad

            If mBitmap.PixelFormat = PixelFormat.Format8bppIndexed Then
                Dim mybits As BitmapData = _
                    mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), _
                    System.Drawing.Imaging.ImageLockMode.ReadWrite, _
                    System.Drawing.Imaging.PixelFormat.Format8bppIndexed)

                Dim PalCount As Integer = br.ReadInt32()
                pal = GetColorPalette(256)
                For j = 0 To PalCount - 1

                    Col.Red = br.ReadByte()
                    Col.Green = br.ReadByte()
                    Col.Blue = br.ReadByte()
                    Col.Reserved = br.ReadByte()
                    pal.Entries(j) = Color.FromArgb(Col.Red, Col.Green, Col.Blue)

                Next
                pal.Entries(255) = CommonFunctions.mDefBackColor
                mBitmap.Palette = pal
                mBitmap.UnlockBits(mybits)
            End If

            br.Close()
            fs.Close()
        Else
            ' A missing resource gets a message and leaves the palette unchanged.
            MessageBox.Show("Specified Resource File Not Found")
        End If

    End Sub
    ''' <summary>
    ''' Reads a ThematicRanges XML file and passes each range's colour and limits, in file order, to
    ''' LoadColorByValueTheme.
    ''' </summary>
    Public Sub LoadColorByValueThemeFromFile(ByVal FileName As String)
        Dim myFile As String
        myFile = FileName

        Dim ColorRanges As New ThematicRanges()
        Dim reader As New StreamReader(myFile)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(ColorRanges.GetType())
        ColorRanges = CType(serializer.Deserialize(reader), ThematicRanges)
        reader.Close()


        ' One entry per range; an empty range list yields an empty array, which
        ' LoadColorByValueTheme ignores.
        Dim Entries(ColorRanges.Ranges.Count - 1) As Structures.ColorByValItemWin
        Dim I As Integer
        For I = 0 To ColorRanges.Ranges.Count - 1
            Entries(I).eColor = ColorRanges.Ranges(I).ThemeColor
            ' LoadColorByValueTheme colours by MaxVal alone, so each range effectively starts just
            ' above the previous range's maximum.
            Entries(I).MinVal = ColorRanges.Ranges(I).RangeStats.MinimumValue
            Entries(I).MaxVal = ColorRanges.Ranges(I).RangeStats.MaximumValue
        Next
        LoadColorByValueTheme(Entries)

    End Sub
    ''' <summary>
    ''' Colours palette indices by the data value each index stands for, walking indices upward and
    ''' ranges in order, so ranges must be sorted by ascending MaxVal. It needs mImageValues and
    ''' changes 8-bit images only.
    ''' </summary>
    Public Sub LoadColorByValueTheme(ByVal Entries() As Structures.ColorByValItemWin)
        If Entries.Length > 0 Then
            If mBitmap.PixelFormat = PixelFormat.Format8bppIndexed Then
                Dim JJ As Integer
                Dim I As Integer
                Dim K As Integer
                Dim ImageData As System.Drawing.Imaging.BitmapData = _
                    mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), _
                    System.Drawing.Imaging.ImageLockMode.ReadWrite, _
                    System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
                Dim pal As ColorPalette
                pal = GetColorPalette(256)
                K = 0
                For I = 0 To Entries.Length - 1
                    ' Index K takes range I's colour while its value is at most that range's
                    ' maximum. Example with mImageValues from CalcImageValueArray(0, 254): ranges
                    ' with maxima 100 and 254 colour indices 0 to 100 with the first colour and
                    ' 101 to 254 with the second; reaching index 255 ends both loops.
                    Do While Entries(I).MaxVal >= mImageValues(K)
                        If K >= 255 Then
                            Exit For
                        End If
                        pal.Entries(K) = WinAPI.IntegerToColor(Entries(I).eColor)
                        K += 1
                    Loop
                Next
                ' Indices above the last range's maximum all take the last range's colour.
                If K < 255 Then
                    For JJ = K To 255
                        pal.Entries(JJ) = WinAPI.IntegerToColor(Entries(Entries.Length - 1).eColor)
                    Next JJ
                End If
                ' Index 255 stays the null index and shows the background colour.
                pal.Entries(255) = CommonFunctions.mDefBackColor
                mBitmap.Palette = pal
                mBitmap.UnlockBits(ImageData)
                ' Surfer grids keep their palette in a .COL_TAB file beside the grid, so the new
                ' colours are saved there.
                If mRasterSource = Structures.LayerSource.Surfer6Grid Then
                    SaveColorPalToFile(Path.ChangeExtension(LayerName, ".COL_TAB"))
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Writes the bitmap palette in the layout LoadColorPalFromFile reads: the entry count, then
    ''' red, green, blue and 255 for each entry.
    ''' </summary>
    Public Sub SaveColorPalToFile(ByVal PaletteFile As String)
        Dim PFile As New FileInfo(PaletteFile)
        If PaletteFile = "" Then Exit Sub
        If PFile.Attributes = FileAttributes.ReadOnly Then
            MessageBox.Show("File is Read Only, Changes Not Saved")
            Exit Sub
        End If
        Dim fs As New FileStream(PaletteFile, FileMode.OpenOrCreate)
        Dim bw As New BinaryWriter(fs)
        Dim j As Integer

        If mBitmap.PixelFormat = PixelFormat.Format8bppIndexed Then
            Dim pal As ColorPalette
            pal = mBitmap.Palette
            ' The count is the palette's own length, 256 for an 8-bit image.
            Dim PalCount As Integer = pal.Entries.Length
            bw.Write(PalCount)
            ' Entry 255 is written as white on the palette copy; the bitmap keeps its own entry,
            ' and loading replaces entry 255 with the background colour anyway.
            pal.Entries(255) = Color.FromArgb(255, 255, 255)
            For j = 0 To PalCount - 1
                Dim Col As RGBQuad
                Col.Red = pal.Entries(j).R
                Col.Green = pal.Entries(j).G
                Col.Blue = pal.Entries(j).B
                Col.Reserved = 255
                bw.Write(Col.Red)
                bw.Write(Col.Green)
                bw.Write(Col.Blue)
                bw.Write(Col.Reserved)
            Next

        End If
        bw.Close()
        fs.Close()
    End Sub

    ''' <summary>
    ''' Fills the palette-to-value table: entry j is RasterMinVal plus j steps of (RasterMaxVal -
    ''' RasterMinVal) / 254, so entry 0 is the minimum and entry 254 the maximum. Example: 10 to 264
    ''' gives steps of 1, and entry 5 is 15. Entry 255 stays zero for the null index. This matches
    ''' the scaling in Create8BitBitmapFromSingleArray, so call it with the same range whenever the
    ''' bitmap is rebuilt.
    ''' </summary>
    Public Sub CalcImageValueArray(ByVal RasterMinVal As Double, ByVal RasterMaxVal As Double)
        Dim j As Integer
        ReDim mImageValues(255)
        For j = 0 To 254
            mImageValues(j) = RasterMinVal + (((RasterMaxVal - RasterMinVal) / 254) * j)
        Next

    End Sub

    ''' <summary>
    ''' Draws the part of the raster inside the view onto DrawParam's Graphics, scaled to fill the
    ''' destination.
    ''' </summary>
    Public Sub DrawRaster(ByVal DrawParam As drawParameters)
        Dim destRect As New Rectangle(0, 0, 0, 0)
        Dim srcRect As New Rectangle(0, 0, 0, 0)


        destRect.X = 0
        destRect.Y = 0
        destRect.Width = DrawParam.DestGraphicsWidth
        destRect.Height = DrawParam.DestGraphicsHeight
        ' Source rectangle in raster pixels from the view's world edges. Example: UpperLeftX 1000,
        ' XResolution 10, view left 1200 and width 500 give X = 20 and Width = 70 - 20 = 50.
        srcRect.X = XPixLocFromWorldCoord(DrawParam.grScaleLeft)
        srcRect.Y = YPixLocFromWorldCoord(DrawParam.grScaleTop)
        srcRect.Width = XPixLocFromWorldCoord(DrawParam.grScaleLeft + DrawParam.grScaleWidth) - srcRect.X
        srcRect.Height = YPixLocFromWorldCoord(DrawParam.grScaleTop - DrawParam.grScaleHeight) - srcRect.Y
        ' When the view runs past the raster's right edge, the source is cut at the edge and the
        ' destination shrunk to match, MetersPerGraphicsPixX converting world units to screen
        ' pixels.
        If srcRect.Width + srcRect.X > mRasterWidth Then
            'raster portion exceeds raster size
            srcRect.Width = mRasterWidth - srcRect.X
            destRect.Width = CInt(srcRect.Width * mxResolution * DrawParam.MetersPerGraphicsPixX)
        End If

        If srcRect.Height + srcRect.Y > mRasterHeight Then
            'raster portion exceeds raster size
            srcRect.Height = mRasterHeight - srcRect.Y
            destRect.Height = CInt(srcRect.Height * myResolution * DrawParam.MetersPerGraphicsPixY)
        End If

        ' At least one source pixel is kept so DrawImage always has an area to read.
        If srcRect.Width < 1 Then srcRect.Width = 1
        If srcRect.Height < 1 Then srcRect.Height = 1
        ' If the view starts left of or above the raster, the whole raster is drawn instead, and
        ' the destination moves to where the raster's upper-left corner falls on screen, sized to
        ' the raster's full world extent.
        If srcRect.X < 0 Or srcRect.Y < 0 Then
            ' Example: UpperLeftX 900, view left 1000 and 0.5 screen pixels per world unit put the
            ' raster's left edge at X = -50.
            destRect.X = CInt((mUpperLeftX - DrawParam.grScaleLeft) * Math.Abs(DrawParam.MetersPerGraphicsPixX))
            destRect.Y = CInt((DrawParam.grScaleTop - mUpperLeftY) * Math.Abs(DrawParam.MetersPerGraphicsPixY))
            destRect.Width = CInt(mRasterWidth * mxResolution * Math.Abs(DrawParam.MetersPerGraphicsPixX))
            destRect.Height = CInt(mRasterHeight * myResolution * Math.Abs(DrawParam.MetersPerGraphicsPixY))
            srcRect.Y = 0
            srcRect.X = 0
            srcRect.Width = mRasterWidth
            srcRect.Height = mRasterHeight
        End If

        ' JPEG 2000 and SID bitmaps hold only a decoded view. They are decoded again only when
        ' there is no bitmap yet or the map scale has changed; otherwise the existing bitmap is
        ' reused, drawn over the whole view as when it was decoded.
        If mRasterSource = Structures.LayerSource.JPEG2000 Then
            ' The first draw decodes the current view.
            If mBitmap Is Nothing Then
                mBitmap = DrawJP2Bitmap(DrawParam, destRect, SubDestRect)
            ElseIf CommonFunctions.MapScalingChanged = True Then
                If mBitmap Is Nothing = False Then
                    mBitmap.Dispose()
                    mBitmap = Nothing
                End If
                mBitmap = DrawJP2Bitmap(DrawParam, destRect, SubDestRect)
            Else
                destRect = New Rectangle(0, 0, DrawParam.DestGraphicsWidth, DrawParam.DestGraphicsHeight)
            End If
            If mBitmap Is Nothing = False Then
                ' The Extracted fields describe the decoded bitmap as covering the whole view.
                ' Example: a view from 0 to 1000 across a 500-pixel-wide bitmap gives an X cell
                ' size of 2; GetRasterValue uses these for point queries.
                mRasterHeightExtracted = mBitmap.Height
                mRasterWidthExtracted = mBitmap.Width
                mUpperLeftXExtracted = DrawParam.grScaleLeft
                mUpperLeftYExtracted = DrawParam.grScaleTop
                mLowerRightXExtracted = DrawParam.grScaleRight
                mLowerRightYExtracted = DrawParam.grScaleBottom
                mxResolutionExtracted = (mLowerRightXExtracted - mUpperLeftXExtracted) / mRasterWidthExtracted
                myResolutionExtracted = (mUpperLeftYExtracted - mLowerRightYExtracted) / mRasterHeightExtracted
                mCenterXExtracted = mUpperLeftXExtracted + ((mLowerRightXExtracted - mUpperLeftXExtracted) / 2)
                mCenterYExtracted = mLowerRightYExtracted + ((mUpperLeftYExtracted - mLowerRightYExtracted) / 2)
                ' Only 24-bit and 8-bit decoded views are drawn; other formats are passed over
                ' without drawing.
                Select Case mBitmap.PixelFormat
                    Case PixelFormat.Format24bppRgb
                        DrawParam.DestGraphics.InterpolationMode = mInterp
                        DrawParam.DestGraphics.DrawImage(mBitmap, destRect, SubDestRect.X, SubDestRect.Y, SubDestRect.Width, _
                        SubDestRect.Height, GraphicsUnit.Pixel, Me.IA)
                    Case PixelFormat.Format8bppIndexed
                        DrawParam.DestGraphics.InterpolationMode = mInterp
                        DrawParam.DestGraphics.DrawImage(mBitmap, destRect, SubDestRect.X, SubDestRect.Y, SubDestRect.Width, _
                            SubDestRect.Height, GraphicsUnit.Pixel, Me.IA)

                End Select


            Else
                ' No bitmap here means decoding gave Nothing; the beep is the only sign and
                ' nothing is drawn.
                Console.Beep()


            End If
        ElseIf mRasterSource = Structures.LayerSource.SIDFile Then
            ' Same steps as the JPEG 2000 branch, with the SID decoder.
            If mBitmap Is Nothing Then
                mBitmap = DrawSIDBitmap(DrawParam, destRect, SubDestRect)
            ElseIf CommonFunctions.MapScalingChanged = True Then
                If mBitmap Is Nothing = False Then
                    mBitmap.Dispose()
                    mBitmap = Nothing
                End If
                mBitmap = DrawSIDBitmap(DrawParam, destRect, SubDestRect)
            Else
                destRect = New Rectangle(0, 0, DrawParam.DestGraphicsWidth, DrawParam.DestGraphicsHeight)
            End If
            If Not mBitmap Is Nothing Then
                mRasterHeightExtracted = mBitmap.Height
                mRasterWidthExtracted = mBitmap.Width
                mUpperLeftXExtracted = DrawParam.grScaleLeft
                mUpperLeftYExtracted = DrawParam.grScaleTop
                mLowerRightXExtracted = DrawParam.grScaleRight
                mLowerRightYExtracted = DrawParam.grScaleBottom
                mxResolutionExtracted = (mLowerRightXExtracted - mUpperLeftXExtracted) / mRasterWidthExtracted
                myResolutionExtracted = (mUpperLeftYExtracted - mLowerRightYExtracted) / mRasterHeightExtracted
                mCenterXExtracted = mUpperLeftXExtracted + ((mLowerRightXExtracted - mUpperLeftXExtracted) / 2)
                mCenterYExtracted = mLowerRightYExtracted + ((mUpperLeftYExtracted - mLowerRightYExtracted) / 2)
            End If
            If mBitmap Is Nothing = False Then
                Select Case mBitmap.PixelFormat
                    Case PixelFormat.Format24bppRgb
                        DrawParam.DestGraphics.InterpolationMode = mInterp
                        DrawParam.DestGraphics.DrawImage(mBitmap, destRect, SubDestRect.X, SubDestRect.Y, SubDestRect.Width, _
                        SubDestRect.Height, GraphicsUnit.Pixel, Me.IA)
                    Case PixelFormat.Format8bppIndexed
                        DrawParam.DestGraphics.InterpolationMode = mInterp
                        DrawParam.DestGraphics.DrawImage(mBitmap, destRect, SubDestRect.X, SubDestRect.Y, SubDestRect.Width, _
                            SubDestRect.Height, GraphicsUnit.Pixel, Me.IA)

                End Select


            Else
                Console.Beep()


            End If
        Else

            If Not mBitmap Is Nothing Then
                Select Case mBitmap.PixelFormat
                    Case PixelFormat.Format1bppIndexed
                        ' Images over 20,000,000 cells, or with transparency disabled, are drawn
                        ' without IA, so no colour key or colour matrix applies to them.
                        If mRasterWidth * RasterHeight > 20000000 Or mTransparencyDisabled = True Then
                            DrawParam.DestGraphics.InterpolationMode = mInterp
                            DrawParam.DestGraphics.DrawImage(mBitmap, destRect, srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, GraphicsUnit.Pixel)
                        Else
                            DrawParam.DestGraphics.InterpolationMode = mInterp
                            DrawParam.DestGraphics.DrawImage(mBitmap, destRect, srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, GraphicsUnit.Pixel, IA)
                        End If
                    Case PixelFormat.Format8bppIndexed
                        If mRasterWidth * RasterHeight > 20000000 Or mTransparencyDisabled = True Then
                            DrawParam.DestGraphics.InterpolationMode = mInterp
                            DrawParam.DestGraphics.DrawImage(mBitmap, destRect, srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, GraphicsUnit.Pixel)
                        Else
                            DrawParam.DestGraphics.InterpolationMode = mInterp
                            DrawParam.DestGraphics.DrawImage(mBitmap, destRect, srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, GraphicsUnit.Pixel, IA)
                        End If
                    ' RGB images are first scaled into a temporary bitmap, and that bitmap is
                    ' drawn with IA.
                    Case PixelFormat.Format24bppRgb, PixelFormat.Format32bppRgb, PixelFormat.Format32bppPArgb, PixelFormat.Format32bppArgb

                        Dim Remain24 As Single
                        ' Integer shrink factor, the source-to-destination width ratio rounded up.
                        ' Example: 4000 source pixels into 1000 screen pixels gives 4, so the
                        ' temporary bitmap is 1000 wide; when zoomed in, 200 into 1000 gives 1 and
                        ' the temporary bitmap keeps the source size.
                        Remain24 = CType(Math.Ceiling(srcRect.Width / destRect.Width), Single)

                        Dim TempRect As New Rectangle(0, 0, CInt(Math.Ceiling(srcRect.Width / Remain24)), CInt(Math.Ceiling(srcRect.Height / Remain24)))

                        ' Any failure while scaling or drawing is swallowed, and the raster is
                        ' then not drawn.
                        Try
                            Dim myTempBmap As New Bitmap(TempRect.Width, TempRect.Height, mBitmap.PixelFormat)
                            Dim tg As Graphics = Graphics.FromImage(myTempBmap)
                            tg.InterpolationMode = mInterp
                            ' Drawing into the smaller bitmap does the shrink with mInterp; the
                            ' second draw scales it to destRect and applies IA.
                            tg.DrawImage(mBitmap, TempRect, srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, GraphicsUnit.Pixel)
                            DrawParam.DestGraphics.InterpolationMode = mInterp
                            DrawParam.DestGraphics.DrawImage(myTempBmap, destRect, TempRect.X, TempRect.Y, TempRect.Width, TempRect.Height, GraphicsUnit.Pixel, IA)


                        Catch ex As Exception
                        End Try
                    ' 48-bit images follow the same two-step draw without the exception guard, so
                    ' a failure here reaches the caller.
                    Case PixelFormat.Format48bppRgb

                        Dim Remain24 As Single
                        Remain24 = CType(Math.Ceiling(srcRect.Width / destRect.Width), Single)

                        Dim TempRect As New Rectangle(0, 0, CInt(Math.Ceiling(srcRect.Width / Remain24)), CInt(Math.Ceiling(srcRect.Height / Remain24)))


                        Dim myTempBmap As New Bitmap(TempRect.Width, TempRect.Height, mBitmap.PixelFormat)
                        Dim tg As Graphics = Graphics.FromImage(myTempBmap)
                        tg.InterpolationMode = mInterp
                        tg.DrawImage(mBitmap, TempRect, srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, GraphicsUnit.Pixel)
                        DrawParam.DestGraphics.InterpolationMode = mInterp
                        DrawParam.DestGraphics.DrawImage(myTempBmap, destRect, TempRect.X, TempRect.Y, TempRect.Width, TempRect.Height, GraphicsUnit.Pixel, IA)
                End Select

            Else
                Console.Beep()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns a copy of this layer whose bitmap is cut to the cells overlapping the extent; the
    ''' copy's world box is set to the extent itself rather than to cell edges. Example: MinX 0,
    ''' XResolution 10 and an extent from 25 to 75 give columns 2 to 8, a six-pixel-wide bitmap
    ''' covering 20 to 80, while the copy's MinX and MaxX are 25 and 75.
    ''' </summary>
    Public Function ClipToExtents(ByVal extents As Extents) As GK_RasterLayer
        Dim startColumn = GetStartColumn(Me, extents)
        Dim endColumn = GetEndColumn(Me, extents)
        Dim startRow = GetStartRow(Me, extents)
        Dim endRow = GetEndRow(Me, extents)

        Dim xll As Double = Me.MinX + (startColumn * Me.XResolution)
        Dim yll As Double = Me.MinX + ((endColumn + 1) * Me.XResolution)
        Dim xur As Double = Me.MaxY - (startRow * Me.YResolution)
        Dim yur As Double = Me.MaxY - ((endRow + 1) * Me.YResolution)

        Dim rows = endRow - startRow
        Dim columns = endColumn - startColumn
        Dim Gout As GK_RasterLayer = DirectCast(Me.Clone(), GK_RasterLayer)
        ' Width and height are end minus start, and Bitmap.Clone needs this rectangle to lie
        ' inside the source image.
        Dim subImage As Rectangle = New Rectangle(startColumn, startRow, columns, rows)
        Dim newBMP As Bitmap = Me.emBitmap.Clone(subImage, Me.emBitmap.PixelFormat)
        Gout.emBitmap = newBMP
        Gout.RasterWidth = newBMP.Width
        Gout.RasterHeight = newBMP.Height
        Gout.MinX = extents.MinX
        Gout.MaxX = extents.MaxX
        Gout.MaxY = extents.MaxY
        Gout.MinY = extents.MinY
        Gout.CenterX = (Gout.MaxX + Gout.MinX) / 2
        Gout.CenterY = (Gout.MaxY + Gout.MinY) / 2
        Return Gout
    End Function
    ''' <summary>
    ''' Column holding the extent's left edge, rounded down; an extent starting left of the raster
    ''' gives 0. Example: MinX 0, XResolution 10 and extent MinX 25 give 2.
    ''' </summary>
    Private Function GetStartColumn(ByVal raster As GK_RasterLayer, ByVal extent As Extents) As Integer
        If extent.MinX < raster.MinX Then
            Return 0
        Else
            Return CInt(Math.Floor(((extent.MinX - raster.MinX) / raster.XResolution)))
        End If
    End Function

    ''' <summary>
    ''' Row of the extent's bottom edge counted down from MaxY, rounded up; an extent reaching below
    ''' the raster gives RasterHeight. Example: MaxY 1000, YResolution 10 and extent MinY 935 give
    ''' 7.
    ''' </summary>
    Private Function GetEndRow(ByVal raster As GK_RasterLayer, ByVal extent As Extents) As Integer
        If extent.MinY < raster.MinY Then
            Return raster.RasterHeight
        Else
            Dim maxY = raster.MaxY
            Return CInt(Math.Ceiling((maxY - extent.MinY) / raster.YResolution))
        End If
    End Function
    ''' <summary>
    ''' Picks the grid smoothing for the source format: both single-band groups run the same 3x3
    ''' smoothing without null filling and with a bitmap rebuild, multiband sources are left as they
    ''' are, and IsDirty is set in every case.
    ''' </summary>
    Public Sub LowPass3x3()
        Select Case mRasterSource
            Case Structures.LayerSource.BMPFile, Structures.LayerSource.TIFFile, Structures.LayerSource.ARXFile
                LowPass3x3OnGridData(False, True)
            Case Structures.LayerSource.Surfer6Grid
                LowPass3x3OnGridData(False, True)
            Case Structures.LayerSource.MB_TIFFile

            Case Structures.LayerSource.MB_BMPFile

        End Select
        _IsDirty = True
    End Sub
    ''' <summary>
    ''' As LowPass3x3 with a 5x5 window; here floating-point TIFF surfaces are included and ARX
    ''' files are not, and other sources only get IsDirty set.
    ''' </summary>
    Public Sub LowPass5x5()
        Select Case mRasterSource
            Case Structures.LayerSource.BMPFile, Structures.LayerSource.TIFFile
                LowPass5x5OnGridData(False, True)
            Case Structures.LayerSource.Surfer6Grid, Structures.LayerSource.TIFFloatSurface
                LowPass5x5OnGridData(False, True)
        End Select
        _IsDirty = True
    End Sub
    ''' <summary>
    ''' Median filtering runs for bitmap, TIFF and Surfer grid sources only; IsDirty is set
    ''' regardless.
    ''' </summary>
    Public Sub MedianFilter3x3()
        Select Case mRasterSource
            Case Structures.LayerSource.BMPFile
                MedianFilter3x3OnGridData()
            Case Structures.LayerSource.TIFFile
                MedianFilter3x3OnGridData()
            Case Structures.LayerSource.Surfer6Grid
                MedianFilter3x3OnGridData()
        End Select
        _IsDirty = True
    End Sub
    Public Sub MedianFilter5x5()
        Select Case mRasterSource
            Case Structures.LayerSource.BMPFile
                MedianFilter5x5OnGridData()
            Case Structures.LayerSource.TIFFile
                MedianFilter5x5OnGridData()

            Case Structures.LayerSource.Surfer6Grid
                MedianFilter5x5OnGridData()
        End Select
        _IsDirty = True
    End Sub
    ''' <summary>
    ''' Median-filters an 8-bit indexed bitmap in place through its locked bits, with a progress
    ''' window. Results go into the same buffer the windows read, so windows further along see
    ''' already-filtered pixels from earlier rows and columns.
    ''' </summary>
    Private Sub MedianFilter5x5OnEightBitData()
        Dim ImageData1 As System.Drawing.Imaging.BitmapData
        Dim s1t As Integer 'start of the row two above
        Dim s2t As Integer 'start of the row one above
        Dim s3t As Integer 'start of the target row
        Dim s4t As Integer 'start of the row one below
        Dim s5t As Integer 'start of the row two below
        Dim newval As Integer
        Dim I As Integer
        Dim J As Integer
        Dim mybytes(24) As Byte
        ImageData1 = mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)

        Dim myWidth As Integer = mBitmap.Width
        Dim myHeight As Integer = mBitmap.Height
        Dim colLeft2 As Integer
        Dim colRight2 As Integer
        Dim rowUp2 As Integer
        Dim rowDown2 As Integer
        Dim colLeft1 As Integer
        Dim colRight1 As Integer
        Dim rowUp1 As Integer
        Dim rowDown1 As Integer
        With ImageData1

            Dim ProgForm As New frmProgress()

            CommonFunctions.CenterForm(ProgForm)
            ProgForm.Label1.Text = "Filtering Data"
            ProgForm.Show()

            For J = 0 To myHeight
                ProgForm.ProgressBar1.Value = CInt((J / myHeight) * 100)
                System.Windows.Forms.Application.DoEvents()
                ' rowUp and rowDown give how many rows up or down the outer window rows reach;
                ' near the top and bottom they shrink so those window rows fold back onto nearer
                ' rows.
                If J = 0 Then
                    rowUp2 = 0
                    rowUp1 = 0
                End If
                If J = 1 Then
                    rowUp2 = 1
                    rowUp1 = 0
                End If
                If J >= 2 Then
                    rowUp2 = 2
                    rowUp1 = 1
                End If
                If J = myHeight - 1 Then
                    rowDown2 = 0
                    rowDown1 = 0
                End If
                If J = myHeight - 2 Then
                    rowDown2 = 0
                    rowDown1 = 1
                End If
                If J < myHeight - 2 Then
                    rowDown2 = 2
                    rowDown1 = 1
                End If

                ' Byte offsets of the five window rows; each bitmap row starts Stride bytes after
                ' the previous one because rows are padded.
                s1t = (J * .Stride) - (.Stride * rowUp2)
                s2t = (J * .Stride) - (.Stride * rowUp1)
                s3t = J * .Stride
                s4t = (J * .Stride) + (.Stride * rowDown1)
                s5t = (J * .Stride) + (.Stride * rowDown2)
                For I = 0 To myWidth
                    ' colLeft and colRight pull the outer window columns back toward the target
                    ' near the edges; at column 0 both left reads land on the target column
                    ' itself.
                    If I = 0 Then
                        colLeft2 = 2
                        colLeft1 = 1
                    End If
                    If I = 1 Then
                        colLeft2 = 1
                        colLeft1 = 0
                    End If
                    If I >= 2 And I < myWidth - 3 Then
                        colLeft2 = 0
                        colLeft1 = 0
                    End If
                    If I = myWidth - 1 Then
                        colRight2 = 2
                        colRight1 = 1
                    End If
                    If I = myWidth - 2 Then
                        colRight2 = 1
                        colRight1 = 0
                    End If
                    If I > 2 And I <= myWidth - 3 Then
                        colRight2 = 0
                        colRight1 = 0
                    End If

                    mybytes(0) = ReadByte(.Scan0, I + s1t - 2 + colLeft2)
                    mybytes(1) = ReadByte(.Scan0, I + s1t - 1 + colLeft1)
                    mybytes(2) = ReadByte(.Scan0, I + s1t)
                    mybytes(3) = ReadByte(.Scan0, I + s1t + 1 - colRight1)
                    mybytes(4) = ReadByte(.Scan0, I + s1t + 2 - colRight2)

                    mybytes(5) = ReadByte(.Scan0, I + s2t - 2 + colLeft2)
                    mybytes(6) = ReadByte(.Scan0, I + s2t - 1 + colLeft1)
                    mybytes(7) = ReadByte(.Scan0, I + s2t)
                    mybytes(8) = ReadByte(.Scan0, I + s2t + 1 - colRight1)
                    mybytes(9) = ReadByte(.Scan0, I + s2t + 2 - colRight2)

                    mybytes(10) = ReadByte(.Scan0, I + s3t - 2 + colLeft2)
                    mybytes(11) = ReadByte(.Scan0, I + s3t - 1 + colLeft1)
                    mybytes(12) = ReadByte(.Scan0, I + s3t)
                    mybytes(13) = ReadByte(.Scan0, I + s3t + 1 - colRight1)
                    mybytes(14) = ReadByte(.Scan0, I + s3t + 2 - colRight2)

                    mybytes(15) = ReadByte(.Scan0, I + s4t - 2 + colLeft2)
                    mybytes(16) = ReadByte(.Scan0, I + s4t - 1 + colLeft1)
                    mybytes(17) = ReadByte(.Scan0, I + s4t)
                    mybytes(18) = ReadByte(.Scan0, I + s4t + 1 - colRight1)
                    mybytes(19) = ReadByte(.Scan0, I + s4t + 2 - colRight2)

                    mybytes(20) = ReadByte(.Scan0, I + s5t - 2 + colLeft2)
                    mybytes(21) = ReadByte(.Scan0, I + s5t - 1 + colLeft1)
                    mybytes(22) = ReadByte(.Scan0, I + s5t)
                    mybytes(23) = ReadByte(.Scan0, I + s5t + 1 - colRight1)
                    mybytes(24) = ReadByte(.Scan0, I + s5t + 2 - colRight2)
                    ' A null centre stays null; otherwise the sorted window's 13th value (index 12
                    ' of 25) is the median. Null neighbours are sorted in with the data.
                    If mybytes(12) <> ByteNullVal Then

                        Array.Sort(mybytes)
                        newval = (J * .Stride) + (I * 1)
                        WriteByte(.Scan0, newval, mybytes(12))
                    Else


                        newval = (J * .Stride) + (I * 1)
                        WriteByte(.Scan0, newval, ByteNullVal)

                    End If
                Next I
            Next J
            _IsDirty = True
            ProgForm.Close()
            mBitmap.UnlockBits(ImageData1)
        End With

    End Sub
    ''' <summary>
    ''' Replaces each grid cell with the median of its 3x3 neighbourhood, then rebuilds the bitmap
    ''' over the new range and restores the palette. Results go into a separate array, so every
    ''' window sees the unfiltered values.
    ''' </summary>
    Private Sub MedianFilter3x3OnGridData()
        Dim RightOff As Integer 'offset to the column right of the target pixel, zero on the east edge
        Dim LeftOff As Integer 'offset to the column left of the target pixel, zero on the west edge
        Dim pixT As Integer 'the row above the target pixel
        Dim pixM As Integer 'the row of the target pixel
        Dim pixB As Integer 'the row below the target pixel

        Dim mybytes(8) As Single 'array for storing pixels to be sorted to find median- so this is basically a subraster

        Dim i As Integer 'indexes (used to index through columns and rows of the source array)
        Dim j As Integer

        Dim TopOff As Integer  'Variable to hold value to tell code whether we are on the top edge

        Dim BottomOff As Integer ' Variable to Hold Values which tell code whether we are on the bottom edge

        Dim StartVal As Single = Single.PositiveInfinity
        Dim endval As Single = Single.NegativeInfinity
        Dim mypal As ColorPalette
        mypal = GetColorPalette(256)
        mypal = mBitmap.Palette
        ' Upper bounds, not counts: a 100 by 50 grid gives 99 and 49, and the loops run to them
        ' inclusive.
        Dim numCols As Integer = mRasterVals.GetUpperBound(0)  'find last column in raster pixel values
        Dim numRows As Integer = mRasterVals.GetUpperBound(1)  'same for rows
        Dim newVals(numCols, numRows) As Single 'array which will hold the values for the new raster which will replace the current

        Dim ProgForm As New frmProgress()

        CommonFunctions.CenterForm(ProgForm)
        ProgForm.Label1.Text = "Filtering Data"
        ProgForm.Show()
        For j = 0 To numRows 'for each row
            ProgForm.ProgressBar1.Value = CInt((j / numRows) * 100) 'just increase the value of the progressbar(visual thing only)- dont worry about it
            System.Windows.Forms.Application.DoEvents() 'makes the program not lock when processing all this data (i'm serious, without this line the code locks)
            If j > 0 Then 'if we are below the top edge
                TopOff = 1 'well we are no longer top edge, so TopOff equals one, so in following lines indexes will not go below zero.
            Else
                TopOff = 0 'if we are on the edge , TopOff is zero, causing following lines in some cases not to index below zero
            End If
            If j < numRows Then 'if we are still above the southern edge
                BottomOff = 1 ' BottomOff will equal one, so no below numrows will ever be indexed
            Else
                BottomOff = 0 'if we are at the edge, BottomOff will equal zero, making no index below numrows
            End If
            pixT = j - TopOff
            pixM = j
            pixB = j + BottomOff
            For i = 0 To numCols 'then for the current row, move through each column

                If i = 0 Then
                    LeftOff = 0
                Else
                    LeftOff = 1

                End If
                If i < numCols Then
                    RightOff = 1
                Else
                    RightOff = 0

                End If
                mybytes(0) = mRasterVals(i - LeftOff, pixT)
                mybytes(1) = mRasterVals(i, pixT)
                mybytes(2) = mRasterVals(i + RightOff, pixT)

                mybytes(3) = mRasterVals(i - LeftOff, pixM)
                mybytes(4) = mRasterVals(i, pixM)
                mybytes(5) = mRasterVals(i + RightOff, pixM)

                mybytes(6) = mRasterVals(i - LeftOff, pixB)
                mybytes(7) = mRasterVals(i, pixB)
                mybytes(8) = mRasterVals(i + RightOff, pixB)


                ' Null centres stay null. Otherwise element 4 of the sorted nine, the fifth
                ' smallest, is the median, with null neighbours sorted in like data. At the edges
                ' the offsets are zero, so the centre row or column counts twice; a corner window
                ' holds the corner cell four times.
                If mybytes(4) <> SingleNullVal Then
                    Array.Sort(Of Single)(mybytes)
                    newVals(i, j) = mybytes(4)
                    ' StartVal and endval collect the output range that scales the new bitmap.
                    If mybytes(4) > endval Then
                        endval = mybytes(4)
                    End If
                    If mybytes(4) < StartVal Then
                        StartVal = mybytes(4)
                    End If
                Else

                    newVals(i, j) = SingleNullVal
                End If
            Next i
        Next j
        ProgForm.Close()
        _IsDirty = True
        mRasterVals = newVals
        ' Create8BitBitmapFromSingleArray installs a greyscale palette, so the palette saved at
        ' the start is put back after the histogram is recomputed.
        mBitmap = Create8BitBitmapFromSingleArray(mRasterVals, StartVal, endval, False)
        HistogramData.CalculateHistogram()
        mBitmap.Palette = mypal
    End Sub
    ''' <summary>
    ''' 5x5 median counterpart of MedianFilter3x3OnGridData, without a progress window; the middle
    ''' of the 25 sorted values becomes the cell.
    ''' </summary>
    Private Sub MedianFilter5x5OnGridData()
        Dim pixT2 As Integer 'the row two above the target pixel
        Dim pixT1 As Integer 'the row one above the target pixel
        Dim pixM As Integer 'the row of the target pixel
        Dim colLeft1 As Integer 'left offset correction near the west edge
        Dim colLeft2 As Integer 'left offset correction near the west edge
        Dim colRight1 As Integer 'right offset correction near the east edge
        Dim colRight2 As Integer 'right offset correction near the east edge
        Dim pixB1 As Integer 'the row one below the target pixel
        Dim pixB2 As Integer 'the row two below the target pixel
        Dim mybytes(24) As Single
        Dim I As Integer
        Dim J As Integer
        Dim StartVal As Single = Single.PositiveInfinity
        Dim endval As Single = Single.NegativeInfinity

        Dim mypal As ColorPalette
        mypal = GetColorPalette(256)
        mypal = mBitmap.Palette

        Dim numCols As Integer = mRasterVals.GetUpperBound(0)
        Dim numRows As Integer = mRasterVals.GetUpperBound(1)
        Dim newVals(numCols, numRows) As Single
        Dim rowUp2 As Integer
        Dim rowDown1 As Integer
        Dim rowDown2 As Integer
        Dim rowUp1 As Integer

        For J = 0 To numRows
            ' Near the top the reach shrinks so outer window rows repeat nearer rows: on row 1,
            ' pixT2 is row 0 and pixT1 is row 1 itself.
            If J = 0 Then
                rowUp2 = 0
                rowUp1 = 0
            End If
            If J = 1 Then
                rowUp2 = 1
                rowUp1 = 0
            End If
            If J >= 2 Then
                rowUp2 = 2
                rowUp1 = 1
            End If
            If J = numRows - 1 Then
                rowDown2 = 0
                rowDown1 = 0
            End If
            If J = numRows - 2 Then
                rowDown2 = 0
                rowDown1 = 1
            End If
            If J < numRows - 2 Then
                rowDown2 = 2
                rowDown1 = 1
            End If

            pixT2 = J - rowUp2
            pixT1 = J - rowUp1
            pixM = J
            pixB1 = J + rowDown1
            pixB2 = J + rowDown2
            For I = 0 To numCols
                ' Column corrections work the same way: at column 0 colLeft2 is 2 and colLeft1 is
                ' 1, so both left reads land on column 0.
                If I = 0 Then
                    colLeft2 = 2
                    colLeft1 = 1
                End If
                If I = 1 Then
                    colLeft2 = 1
                    colLeft1 = 0
                End If
                If I >= 2 And I < numCols - 3 Then
                    colLeft2 = 0
                    colLeft1 = 0
                End If
                If I = numCols - 1 Then
                    colRight2 = 2
                    colRight1 = 1
                End If
                If I = numCols - 2 Then
                    colRight2 = 1
                    colRight1 = 0
                End If
                If I > 2 And I <= numCols - 3 Then
                    colRight2 = 0
                    colRight1 = 0
                End If

                mybytes(0) = mRasterVals(I - 2 + colLeft2, pixT2)
                mybytes(1) = mRasterVals(I - 1 + colLeft1, pixT2)
                mybytes(2) = mRasterVals(I, pixT2)
                mybytes(3) = mRasterVals(I + 1 - colRight1, pixT2)
                mybytes(4) = mRasterVals(I + 2 - colRight2, pixT2)

                mybytes(5) = mRasterVals(I - 2 + colLeft2, pixT1)
                mybytes(6) = mRasterVals(I - 1 + colLeft1, pixT1)
                mybytes(7) = mRasterVals(I, pixT1)
                mybytes(8) = mRasterVals(I + 1 - colRight1, pixT1)
                mybytes(9) = mRasterVals(I + 2 - colRight2, pixT1)

                mybytes(10) = mRasterVals(I - 2 + colLeft2, pixM)
                mybytes(11) = mRasterVals(I - 1 + colLeft1, pixM)
                mybytes(12) = mRasterVals(I, pixM)
                mybytes(13) = mRasterVals(I + 1 - colRight1, pixM)
                mybytes(14) = mRasterVals(I + 2 - colRight2, pixM)

                mybytes(15) = mRasterVals(I - 2 + colLeft2, pixB1)
                mybytes(16) = mRasterVals(I - 1 + colLeft1, pixB1)
                mybytes(17) = mRasterVals(I, pixB1)
                mybytes(18) = mRasterVals(I + 1 - colRight1, pixB1)
                mybytes(19) = mRasterVals(I + 2 - colRight2, pixB1)

                mybytes(20) = mRasterVals(I - 2 + colLeft2, pixB2)
                mybytes(21) = mRasterVals(I - 1 + colLeft1, pixB2)
                mybytes(22) = mRasterVals(I, pixB2)
                mybytes(23) = mRasterVals(I + 1 - colRight1, pixB2)
                mybytes(24) = mRasterVals(I + 2 - colRight2, pixB2)
                ' Null centres stay null; otherwise index 12 of the sorted 25 is the median.
                If mybytes(12) <> SingleNullVal Then

                    Array.Sort(Of Single)(mybytes)
                    newVals(I, J) = mybytes(12)
                    If mybytes(12) > endval Then
                        endval = mybytes(12)
                    End If
                    If mybytes(12) < StartVal Then
                        StartVal = mybytes(12)
                    End If


                Else

                    newVals(I, J) = SingleNullVal
                End If
            Next I
        Next J
        _IsDirty = True
        mRasterVals = newVals
        mBitmap = Create8BitBitmapFromSingleArray(mRasterVals, StartVal, endval, False)
        HistogramData.CalculateHistogram()
        mBitmap.Palette = mypal

    End Sub
    ''' <summary>
    ''' Mean filter over a 3x3 window that ignores null cells. With FillNulls False every data cell
    ''' becomes the mean of the non-null cells around it and nulls stay null; with FillNulls True
    ''' data cells are kept and only null cells are filled. CreateBitmap rebuilds the display image
    ''' over the new range.
    ''' </summary>
    Public Sub LowPass3x3OnGridData(ByVal FillNulls As Boolean, ByVal CreateBitmap As Boolean)

        Dim pixT As Integer
        Dim pixM As Integer
        Dim pixB As Integer
        Dim tempavg As Single
        Dim TopOff As Integer
        Dim ActualCount As Integer
        Dim i As Integer
        Dim mybytes(8) As Single
        Dim LeftOff As Integer
        Dim RightOff As Integer
        Dim I2 As Integer
        Dim J2 As Integer
        Dim BottomOff As Integer
        Dim NewVals(,) As Single
        Dim mypal As ColorPalette
        mypal = GetColorPalette(256)
        mypal = mBitmap.Palette
        ' Without a data grid the values are rebuilt from the 8-bit bitmap through mImageValues,
        ' which must already hold the right range.
        If mRasterVals Is Nothing Then
            mRasterVals = CreateSingleArrayfromBitmap(mBitmap)
        End If

        Dim mxCol As Integer = mRasterVals.GetUpperBound(0)
        Dim myRow As Integer = mRasterVals.GetUpperBound(1)
        ReDim NewVals(mxCol, myRow)
        For J2 = 0 To myRow
            System.Windows.Forms.Application.DoEvents()
            If J2 > 0 Then
                TopOff = 1
            Else
                TopOff = 0
            End If
            If J2 < myRow Then
                BottomOff = 1
            Else
                BottomOff = 0
            End If
            pixT = J2 - TopOff
            pixM = J2
            pixB = J2 + BottomOff
            For I2 = 0 To mxCol
                If I2 = 0 Then
                    LeftOff = 0
                Else
                    LeftOff = 1
                End If

                If I2 < mxCol Then
                    RightOff = 1
                Else
                    RightOff = 0
                End If

                mybytes(0) = mRasterVals(I2 - LeftOff, pixT)
                mybytes(1) = mRasterVals(I2, pixT)
                mybytes(2) = mRasterVals(I2 + RightOff, pixT)
                mybytes(3) = mRasterVals(I2 - LeftOff, pixM)
                mybytes(4) = mRasterVals(I2, pixM)
                mybytes(5) = mRasterVals(I2 + RightOff, pixM)
                mybytes(6) = mRasterVals(I2 - LeftOff, pixB)
                mybytes(7) = mRasterVals(I2, pixB)
                mybytes(8) = mRasterVals(I2 + RightOff, pixB)
                tempavg = 0
                ActualCount = 0

                ' Sum and count of the non-null cells in the window. Example: values 1 to 9 with
                ' none null give 45 / 9 = 5 for the centre.
                For i = 0 To 8
                    If mybytes(i) <> SingleNullVal Then
                        ActualCount += 1
                        tempavg += mybytes(i)
                    End If
                Next i
                If FillNulls = True Then
                    If mybytes(4) = SingleNullVal Then
                        ' A null cell is filled only when more than one window cell holds data.
                        ' Example: a null centre with neighbours 2, 4 and 6 becomes 4; with a
                        ' single neighbour it stays null.
                        If ActualCount > 1 Then
                            NewVals(I2, J2) = tempavg / ActualCount
                        Else
                            NewVals(I2, J2) = SingleNullVal
                        End If
                    Else
                        NewVals(I2, J2) = mybytes(4)
                    End If
                Else
                    If mybytes(4) <> SingleNullVal Then
                        NewVals(I2, J2) = tempavg / ActualCount
                    Else
                        NewVals(I2, J2) = SingleNullVal
                    End If
                End If

            Next I2
        Next J2
        mRasterVals = NewVals
        _IsDirty = True
        If CreateBitmap = True Then
            ' MinValue and MaxValue go in as ByRef arguments; Visual Basic copies a property
            ' passed ByRef back after the call, so both end up holding the range computed from the
            ' new grid.
            mBitmap = Create8BitBitmapFromSingleArray(mRasterVals, MinValue, MaxValue, True)
            mBitmap.Palette = mypal
            HistogramData.CalculateHistogram()
        End If

    End Sub
    ''' <summary>
    ''' 5x5 version of LowPass3x3OnGridData with the same FillNulls and CreateBitmap rules; edge
    ''' handling matches MedianFilter5x5OnGridData.
    ''' </summary>
    Public Sub LowPass5x5OnGridData(ByVal FillNulls As Boolean, ByVal CreateBitmap As Boolean)

        Dim pixT2 As Integer 'the row two above the target pixel
        Dim pixT1 As Integer 'the row one above the target pixel
        Dim pixM As Integer 'the row of the target pixel
        Dim colRight2 As Integer 'right offset correction near the east edge
        Dim colRight1 As Integer 'right offset correction near the east edge
        Dim pixB1 As Integer 'the row one below the target pixel
        Dim pixB2 As Integer 'the row two below the target pixel
        Dim tempavg As Single
        Dim j As Integer
        Dim ActualCount As Integer
        Dim i As Integer
        Dim k As Integer
        Dim mybytes(24) As Single
        Dim colLeft1 As Integer
        Dim colLeft2 As Integer
        Dim rowUp2 As Integer
        Dim rowDown2 As Integer
        Dim rowUp1 As Integer
        Dim rowDown1 As Integer
        Dim NewVals(,) As Single
        Dim mypal As ColorPalette = Nothing
        ' The palette is only saved when a bitmap will be rebuilt.
        If CreateBitmap = True Then
            mypal = GetColorPalette(256)
            mypal = mBitmap.Palette

        End If

        If mRasterVals Is Nothing Then
            mRasterVals = CreateSingleArrayfromBitmap(mBitmap)
        End If

        Dim mxCol As Integer = mRasterVals.GetUpperBound(0)
        Dim myRow As Integer = mRasterVals.GetUpperBound(1)
        ReDim NewVals(mxCol, myRow)

        For j = 0 To myRow
            If j = 0 Then
                rowUp2 = 0
                rowUp1 = 0
            End If
            If j = 1 Then
                rowUp2 = 1
                rowUp1 = 0
            End If
            If j >= 2 Then
                rowUp2 = 2
                rowUp1 = 1
            End If
            If j = myRow - 1 Then
                rowDown2 = 0
                rowDown1 = 0
            End If
            If j = myRow - 2 Then
                rowDown2 = 0
                rowDown1 = 1
            End If
            If j < myRow - 2 Then
                rowDown2 = 2
                rowDown1 = 1
            End If

            pixT2 = j - rowUp2
            pixT1 = j - rowUp1
            pixM = j
            pixB1 = j + rowDown1
            pixB2 = j + rowDown2
            For i = 0 To mxCol
                If i = 0 Then
                    colLeft2 = 2
                    colLeft1 = 1
                End If
                If i = 1 Then
                    colLeft2 = 1
                    colLeft1 = 0
                End If
                If i >= 2 And i < mxCol - 3 Then
                    colLeft2 = 0
                    colLeft1 = 0
                End If
                If i = mxCol - 1 Then
                    colRight2 = 2
                    colRight1 = 1
                End If
                If i = mxCol - 2 Then
                    colRight2 = 1
                    colRight1 = 0
                End If
                If i > 2 And i <= mxCol - 3 Then
                    colRight2 = 0
                    colRight1 = 0
                End If

                mybytes(0) = mRasterVals(i - 2 + colLeft2, pixT2)
                mybytes(1) = mRasterVals(i - 1 + colLeft1, pixT2)
                mybytes(2) = mRasterVals(i, pixT2)
                mybytes(3) = mRasterVals(i + 1 - colRight1, pixT2)
                mybytes(4) = mRasterVals(i + 2 - colRight2, pixT2)
                mybytes(5) = mRasterVals(i - 2 + colLeft2, pixT1)
                mybytes(6) = mRasterVals(i - 1 + colLeft1, pixT1)
                mybytes(7) = mRasterVals(i, pixT1)
                mybytes(8) = mRasterVals(i + 1 - colRight1, pixT1)
                mybytes(9) = mRasterVals(i + 2 - colRight2, pixT1)
                mybytes(10) = mRasterVals(i - 2 + colLeft2, pixM)
                mybytes(11) = mRasterVals(i - 1 + colLeft1, pixM)
                mybytes(12) = mRasterVals(i, pixM)
                mybytes(13) = mRasterVals(i + 1 - colRight1, pixM)
                mybytes(14) = mRasterVals(i + 2 - colRight2, pixM)
                mybytes(15) = mRasterVals(i - 2 + colLeft2, pixB1)
                mybytes(16) = mRasterVals(i - 1 + colLeft1, pixB1)
                mybytes(17) = mRasterVals(i, pixB1)
                mybytes(18) = mRasterVals(i + 1 - colRight1, pixB1)
                mybytes(19) = mRasterVals(i + 2 - colRight2, pixB1)
                mybytes(20) = mRasterVals(i - 2 + colLeft2, pixB2)
                mybytes(21) = mRasterVals(i - 1 + colLeft1, pixB2)
                mybytes(22) = mRasterVals(i, pixB2)
                mybytes(23) = mRasterVals(i + 1 - colRight1, pixB2)
                mybytes(24) = mRasterVals(i + 2 - colRight2, pixB2)
                tempavg = 0
                ActualCount = 0
                For k = 0 To 24
                    If mybytes(k) <> SingleNullVal Then
                        ActualCount += 1
                        tempavg += mybytes(k)
                    End If
                Next k
                If FillNulls = True Then
                    If mybytes(12) = SingleNullVal Then
                        If ActualCount > 1 Then
                            NewVals(i, j) = tempavg / ActualCount
                        Else
                            NewVals(i, j) = SingleNullVal
                        End If
                    Else
                        NewVals(i, j) = mybytes(12)
                    End If
                Else
                    If mybytes(12) <> SingleNullVal Then
                        NewVals(i, j) = tempavg / ActualCount
                    Else
                        NewVals(i, j) = SingleNullVal
                    End If
                End If

            Next i
        Next j
        _IsDirty = True
        mRasterVals = NewVals
        If CreateBitmap = True Then
            ' The backing fields are passed ByRef, so the rebuild writes the grid's new minimum
            ' and maximum into MinValue and MaxValue.
            mBitmap = Me.Create8BitBitmapFromSingleArray(mRasterVals, _MinValue, _MaxValue, True)
            mBitmap.Palette = mypal

            HistogramData.CalculateHistogram()
        End If

    End Sub
    ''' <summary>
    ''' Clamps or deletes cells past a threshold: Lower acts on values below ThresholdValue, Upper
    ''' on values above it. Replaced cells become null when DeleteCells is True, otherwise the
    ''' threshold itself. Example with Lower and threshold 10: cells 5, 12 and null become 10 (or
    ''' null), 12 and null.
    ''' </summary>
    Public Sub ApplyThreshold(ByVal ThresholdValue As Double, ByVal LowerOrUpper As Structures.ThresholdSet, ByVal DeleteCells As Boolean)

        Dim i As Integer
        Dim j As Integer
        Dim mxCol As Integer
        Dim myRow As Integer
        Dim NewVals As Single
        Dim OldVals As Single
        Dim endval As Single = Single.MinValue
        Dim StartVal As Single = Single.MaxValue
        Dim mypal As ColorPalette
        If DeleteCells = True Then
            NewVals = SingleNullVal
        Else
            NewVals = CSng(ThresholdValue)
        End If
        mypal = GetColorPalette(256)
        mypal = mBitmap.Palette
        mxCol = mRasterVals.GetUpperBound(0)
        myRow = mRasterVals.GetUpperBound(1)
        Select Case LowerOrUpper
            Case Structures.ThresholdSet.Lower
                For j = 0 To myRow
                    For i = 0 To mxCol
                        OldVals = mRasterVals(i, j)
                        ' Null cells are skipped entirely and do not touch the range.
                        If OldVals <> SingleNullVal Then
                            If OldVals < ThresholdValue Then
                                OldVals = NewVals
                            End If
                            ' Only non-null results count toward the new range; if every cell ends
                            ' up null, StartVal and endval keep their starting extremes.
                            If OldVals <> SingleNullVal Then
                                StartVal = System.Math.Min(OldVals, StartVal)
                                endval = System.Math.Max(OldVals, endval)
                            End If
                            mRasterVals(i, j) = OldVals
                        End If
                    Next i

                Next j

            Case Structures.ThresholdSet.Upper
                For j = 0 To myRow
                    For i = 0 To mxCol
                        OldVals = mRasterVals(i, j)
                        If OldVals <> SingleNullVal Then
                            If OldVals > ThresholdValue Then
                                OldVals = NewVals
                            End If
                            If OldVals <> SingleNullVal Then
                                StartVal = System.Math.Min(OldVals, StartVal)
                                endval = System.Math.Max(OldVals, endval)
                            End If
                            mRasterVals(i, j) = OldVals
                        End If
                    Next i
                Next j
        End Select
        ' The new range is stored, the palette-to-value table rebuilt from it, and the bitmap
        ' rebuilt without recomputing the range, so all three agree.
        _MinValue = StartVal
        _MaxValue = endval
        Call CalcImageValueArray(StartVal, endval)
        _IsDirty = True
        mBitmap = Create8BitBitmapFromSingleArray(mRasterVals, StartVal, endval, False)
        ' A histogram created here gets its source layer but, unlike one made by the HistogramData
        ' getter, no source map.
        If _HistogramData Is Nothing Then
            _HistogramData = New HistogramData()
            _HistogramData.SourceRasterLayer = Me
        End If
        _HistogramData.CalculateHistogram()
        ' The palette saved at the start replaces the greyscale one set by the rebuild.
        mBitmap.Palette = mypal

    End Sub
    ''' <summary>
    ''' Applies one arithmetic operation with a constant to every non-null cell, then rebuilds the
    ''' range, the value table and the bitmap. The result is computed in Double and narrowed back to
    ''' Single. A zero divisor is not rejected: cells become infinite (NaN for a zero cell), and
    ''' those values enter the range. Replace sets every non-null cell to the constant.
    ''' </summary>
    Public Sub PerformMathOperationOnLayer(ByVal OperatorToUse As Structures.MathOperator, ByVal OperatorValue As Double)
        Dim i As Integer

        Dim mxCol As Integer
        Dim OldVals As Single
        Dim endval As Single = Single.MinValue
        Dim StartVal As Single = Single.MaxValue
        Dim mypal As ColorPalette
        mypal = GetColorPalette(256)
        mypal = mBitmap.Palette
        mxCol = mRasterVals.GetUpperBound(0)

        For j As Integer = 0 To mRasterVals.GetUpperBound(1)
            For i = 0 To mxCol
                OldVals = mRasterVals(i, j)
                If OldVals <> SingleNullVal Then
                    Select Case OperatorToUse
                        Case MathOperator.Add
                            ' Example: Multiply with OperatorValue 2.5 turns a cell of 4 into 10.
                            OldVals = OldVals + OperatorValue
                        Case MathOperator.Subtract
                            OldVals = OldVals - OperatorValue
                        Case MathOperator.Multiply
                            OldVals = OldVals * OperatorValue
                        Case MathOperator.Divide
                            OldVals = OldVals / OperatorValue
                        Case MathOperator.Replace
                            OldVals = OperatorValue
                    End Select
                    StartVal = System.Math.Min(OldVals, StartVal)
                    endval = System.Math.Max(OldVals, endval)
                    mRasterVals(i, j) = OldVals

                End If
            Next i

        Next j
        ' Range, value table and bitmap are rebuilt from the same StartVal and endval, as in
        ' ApplyThreshold.
        _MinValue = StartVal
        _MaxValue = endval
        Call CalcImageValueArray(StartVal, endval)
        mBitmap = Create8BitBitmapFromSingleArray(mRasterVals, StartVal, endval, False)
        HistogramData.CalculateHistogram()
        mBitmap.Palette = mypal
        _IsDirty = True

    End Sub


    ''' <summary>
    ''' Value at a world point by bilinear weighting of the four surrounding cells, with the
    ''' fractional pixel position rounded to a grid of SubGridSize steps. Null cells among the four
    ''' take the mean of the others; four nulls give null.
    ''' </summary>
    Private Function AreaMappedDataValue(ByVal CurrentX As Double, ByVal CurrentY As Double, ByVal SubGridSize As Integer) As Single

        Dim SubGridXPix As Integer
        Dim SubGridYPix As Integer

        Dim XPixFVal As Double = XPixLocFromWorldCoordFloat(CurrentX)
        Dim YPixFVal As Double = YPixLocFromWorldCoordFloat(CurrentY)
        ' Fractional position inside the cell, in SubGridSize steps. CInt rounds, so with
        ' SubGridSize 4 a fraction of 0.9 gives 4 and the whole weight moves to the next column or
        ' row.
        SubGridXPix = CInt((XPixFVal - Math.Floor(XPixFVal)) * SubGridSize)
        SubGridYPix = CInt((YPixFVal - Math.Floor(YPixFVal)) * SubGridSize)
        Dim XPix As Integer = CInt(Math.Floor(XPixFVal))
        Dim YPix As Integer = CInt(Math.Floor(YPixFVal))
        Dim vals(3) As Single
        ' vals(0) is the cell itself, vals(1) the one below, vals(2) the one to the right and
        ' vals(3) the diagonal; cells off the grid read as null.
        vals(0) = GetRasterVal(XPix, YPix)
        vals(1) = GetRasterVal(XPix, YPix + 1)
        vals(2) = GetRasterVal(XPix + 1, YPix)
        vals(3) = GetRasterVal(XPix + 1, YPix + 1)

        Dim Avg As Single = 0
        Dim FoundNull As Boolean = False
        Dim AllNull As Boolean = True
        Dim ActualCount As Integer
        For Each Cell As Single In vals
            If Cell = SingleNullVal Then
                FoundNull = True
            Else
                ActualCount += 1
                Avg += Cell
                AllNull = False
            End If
        Next
        Dim mul1, mul2, mul3, mul4 As Single
        If AllNull = True Then
            Return SingleNullVal
        End If
        If FoundNull = True Then
            For I As Integer = 0 To 3
                If vals(I) = SingleNullVal Then vals(I) = Avg / ActualCount
            Next
        End If

        ' Each weight is the area of the opposite sub-rectangle, and the four weights add up to
        ' SubGridSize squared. Example: SubGridSize 4, X step 1, Y step 2 and vals 10, 20, 30, 40
        ' give weights 6, 6, 2 and 2, and (60 + 120 + 60 + 80) / 16 = 20.
        mul1 = (SubGridSize - SubGridXPix) * (SubGridSize - SubGridYPix) * vals(0)
        mul2 = (SubGridXPix) * (SubGridSize - SubGridYPix) * vals(2)
        mul3 = (SubGridYPix) * (SubGridSize - SubGridXPix) * vals(1)
        mul4 = SubGridXPix * SubGridYPix * vals(3)
        Dim Tot As Single = mul1 + mul2 + mul3 + mul4
        Return 1 / SubGridSize ^ 2 * Tot
    End Function

    ''' <summary>
    ''' Bounds-checked grid read: coordinates outside the array give SingleNullVal instead of an
    ''' exception.
    ''' </summary>
    Private Function GetRasterVal(ByVal X As Integer, ByVal Y As Integer) As Single
        If X >= mRasterVals.GetLowerBound(0) And X <= mRasterVals.GetUpperBound(0) And _
            Y >= mRasterVals.GetLowerBound(1) And Y <= mRasterVals.GetUpperBound(1) Then
            Return mRasterVals(X, Y)

        Else
            Return SingleNullVal
        End If

    End Function
    ''' <summary>
    ''' First encoder whose MIME type matches exactly, or Nothing when none does.
    ''' </summary>
    Private Function GetEncoderInfo(ByVal mimetype As String) As ImageCodecInfo
        Dim j As Integer
        Dim encoders() As ImageCodecInfo
        encoders = ImageCodecInfo.GetImageEncoders()
        For j = 0 To encoders.Length - 1
            If (encoders(j).MimeType = mimetype) Then
                Return encoders(j)
            End If
        Next j
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds text descriptions of the installed GDI+ decoders and encoders in a local buffer. Each
    ''' entry ends with two NewLine pairs, and the Substring call drops the last four characters,
    ''' that is, the final two line breaks.
    ''' </summary>
    Private Sub GetEncodersAndDecoders()

        ' Get decoders.
        Dim codecDecoders() As ImageCodecInfo = ImageCodecInfo.GetImageDecoders()

        ' Get encoders.
        Dim codecEncoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()

        ' Write information about decoders.
        Dim buffer As String = ""
        buffer += "Built-in GDI+ Image Decoders:" & ControlChars.NewLine & ControlChars.NewLine

        For j As Integer = 0 To codecDecoders.GetUpperBound(0)
            With codecDecoders(j)
                buffer += "Codec Name:  " & .CodecName & ControlChars.NewLine

                buffer += "Dll Name:  " & CType(IIf(.DllName <> String.Empty, .DllName, "N/A"), String) & ControlChars.NewLine
                buffer += "File Extension(s):  " & .FilenameExtension & ControlChars.NewLine
                buffer += "Format Description:  " & .FormatDescription & ControlChars.NewLine
                buffer += "Mime Type:  " & .MimeType & ControlChars.NewLine

                buffer += "Version:  " & .Version & ControlChars.NewLine & ControlChars.NewLine

            End With
        Next

        buffer = buffer.Substring(0, buffer.Length - 4)

        ' Write information about encoders.
        buffer = ""
        buffer += "Built-in GDI+ Image Encoders:" & ControlChars.NewLine & ControlChars.NewLine

        For j As Integer = 0 To codecEncoders.GetUpperBound(0)
            With codecEncoders(j)
                buffer += "Codec Name:  " & .CodecName & ControlChars.NewLine
                buffer += "Dll Name:  " & CType(IIf(.DllName <> String.Empty, .DllName, "N/A"), String) & ControlChars.NewLine
                buffer += "File Extension(s):  " & .FilenameExtension & ControlChars.NewLine
                buffer += "Format Description:  " & .FormatDescription & ControlChars.NewLine
                buffer += "Mime Type:  " & .MimeType & ControlChars.NewLine
                buffer += "Version:  " & .Version & ControlChars.NewLine & ControlChars.NewLine

            End With
        Next
        buffer = buffer.Substring(0, buffer.Length - 4)
    End Sub

    ''' <summary>
    ''' Reads the parameter list GDI+ reports for the TIFF codec through a one-pixel bitmap and
    ''' describes each parameter's value count, type and category GUID.
    ''' </summary>
    Private Sub GetSupportedParameters()
        Dim bm As New Bitmap(1, 1)
        Dim myImageCodecInfo As Imaging.ImageCodecInfo = GetEncoder(Imaging.ImageFormat.Tiff)
        Dim myEncoderParamList As Imaging.EncoderParameter()

        myEncoderParamList = bm.GetEncoderParameterList(myImageCodecInfo.Clsid).Param

        ' --> 1. Loop through the EncoderParameters
        Dim results As New System.Text.StringBuilder()
        For i As Integer = 0 To myEncoderParamList.Length - 1
            results.Append("Param " & i & " holds " & myEncoderParamList(i).NumberOfValues & " items of type " & _
                            myEncoderParamList(i).Type.ToString() & ControlChars.CrLf & "Guid category: " _
                            & myEncoderParamList(i).Encoder.Guid.ToString() & ControlChars.CrLf)
        Next

    End Sub

    ''' <summary>
    ''' Codec whose format GUID matches, searched among the installed decoders; Nothing when none
    ''' matches.
    ''' </summary>
    Private Function GetEncoder(ByVal format As Imaging.ImageFormat) As Imaging.ImageCodecInfo

        Dim codecs As Imaging.ImageCodecInfo() = Imaging.ImageCodecInfo.GetImageDecoders()

        Dim codec As Imaging.ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing

    End Function
    ''' <summary>
    ''' GDI+ exposes ColorPalette objects only through a bitmap, so a 1x1 indexed bitmap is made
    ''' with enough bits for nColors: up to 2 gives 1 bit, up to 16 gives 4 bits, anything larger 8
    ''' bits with 256 entries. The palette read is a copy, so it stays usable after the bitmap is
    ''' disposed.
    ''' </summary>
    Public Function GetColorPalette(ByVal nColors As Integer) As ColorPalette
        ' retrieves a palette object
        ' need to create a bmp with required index first
        Dim bmp As Bitmap
        Dim pal As ColorPalette
        Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format1bppIndexed
        If nColors > 2 Then pf = Imaging.PixelFormat.Format4bppIndexed
        If nColors > 16 Then pf = Imaging.PixelFormat.Format8bppIndexed

        bmp = New Bitmap(1, 1, pf)
        pal = bmp.Palette
        bmp.Dispose()

        Return pal

    End Function
    ''' <summary>
    ''' Turns an 8-bit indexed bitmap back into a data grid through mImageValues: index 10 in a
    ''' table running from 0 in steps of 2 gives 20. Indices at or above ByteNullVal become
    ''' SingleNullVal.
    ''' </summary>
    Public Function CreateSingleArrayfromBitmap(ByVal BitmapIn As System.Drawing.Bitmap) As Single(,)
        ' Forces a full collection before the large array is allocated.
        GC.GetTotalMemory(True)
        GC.Collect(4)
        Dim SingleArray(BitmapIn.Width - 1, BitmapIn.Height - 1) As Single
        Dim i As Integer
        Dim j As Integer
        Dim Value As Byte
        Dim ImageData As System.Drawing.Imaging.BitmapData 'Data object used to store the raster samples 

        ImageData = BitmapIn.LockBits(New Rectangle(0, 0, BitmapIn.Width, BitmapIn.Height), _
            System.Drawing.Imaging.ImageLockMode.ReadOnly, _
            System.Drawing.Imaging.PixelFormat.Format8bppIndexed)

        ' The locked pixels are copied into a managed buffer with one Marshal.Copy; row j starts
        ' at j * Stride because rows are padded to Stride bytes.
        Dim Buffer(ImageData.Stride * ImageData.Height - 1) As Byte

        Marshal.Copy(ImageData.Scan0, Buffer, 0, Buffer.Length)

        For j = 0 To ImageData.Height - 1
            For i = 0 To ImageData.Width - 1
                Value = Buffer((j * ImageData.Stride) + i)

                If Value < ByteNullVal Then
                    SingleArray(i, j) = mImageValues(Value)
                Else
                    SingleArray(i, j) = SingleNullVal
                End If
            Next
        Next
        BitmapIn.UnlockBits(ImageData)
        Return SingleArray
    End Function
    ''' <summary>
    ''' Builds an 8-bit indexed greyscale bitmap from a grid. With CalcMaxAndMin True the range
    ''' comes from the grid's non-null cells and is written back through the ByRef MinVal and
    ''' MaxVal; otherwise the given range is used and values outside it are clamped.
    ''' </summary>
    Public Function Create8BitBitmapFromSingleArray(ByVal SingleArray(,) As Single, ByRef MinVal As Single, ByRef MaxVal As Single, ByVal CalcMaxAndMin As Boolean) As System.Drawing.Bitmap

        ' Upper bounds, so the bitmap is one larger in each direction: a (99, 49) array gives 100
        ' by 50 pixels.
        Dim Xsize As Integer = SingleArray.GetUpperBound(0)
        Dim Ysize As Integer = SingleArray.GetUpperBound(1)
        Dim newBitmap As New Bitmap(Xsize + 1, Ysize + 1, PixelFormat.Format8bppIndexed)
        Dim myBits As BitmapData = newBitmap.LockBits(New Rectangle(0, 0, newBitmap.Width, newBitmap.Height), _
                System.Drawing.Imaging.ImageLockMode.ReadWrite, _
                System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
        Dim pal As ColorPalette
        Dim IndexVal As Double
        Dim i As Integer
        Dim j As Integer
        Dim ValRange As Double
        Dim ImageValue As Byte
        Dim ScanPosition As Integer
        Dim CurVal As Single
        Dim Buffer(myBits.Stride * myBits.Height - 1) As Byte

        Marshal.Copy(myBits.Scan0, Buffer, 0, Buffer.Length)
        If CalcMaxAndMin = True Then
            MaxVal = Single.MinValue
            MinVal = Single.MaxValue
            For i = 0 To Ysize
                For j = 0 To Xsize
                    CurVal = SingleArray(j, i)
                    If CurVal <> SingleNullVal Then
                        If CurVal > MaxVal Then
                            MaxVal = CurVal
                        End If
                        If CurVal < MinVal Then
                            MinVal = CurVal
                        End If
                    End If


                Next
            Next
        End If
        pal = newBitmap.Palette
        ' Index j shows grey level j, and index 255, the null index, is white.
        For j = 0 To 255
            pal.Entries(j) = Color.FromArgb(j, j, j)
        Next

        pal.Entries(255) = Color.FromArgb(255, 255, 255)

        newBitmap.Palette = pal
        ' Each index step spans one 254th of the range, so data maps to indices 0 to 254. A flat
        ' grid has its maximum raised by 1%: a minimum and maximum of 100 become 100 and 101, a
        ' step of 1/254.
        ValRange = (MaxVal - MinVal) / 254
        If MaxVal = MinVal Then
            MaxVal += (MaxVal * 0.01)
            ValRange = (MaxVal - MinVal) / 254
        End If
        For i = 0 To Ysize 'loop through the rows 
            For j = 0 To Xsize 'through each column 
                IndexVal = SingleArray(j, i)  'get the value at that position 
                If IndexVal = SingleNullVal Then
                    ImageValue = ByteNullVal 'set the value to the mask value 
                    ScanPosition = i * myBits.Stride + j 'set the position to be printed based on stride and index 
                    Buffer(ScanPosition) = ImageValue  'save that pixel to my buffer 
                Else
                    ' This sum is zero for an all-zero flat grid, where the 1% raise leaves the
                    ' range empty; such cells are written as null in the bitmap and also in
                    ' SingleArray, which is the caller's own array.
                    If MaxVal + MinVal + ValRange = 0 Then
                        IndexVal = SingleNullVal
                        SingleArray(j, i) = SingleNullVal
                        ImageValue = ByteNullVal     'set the value to the mask value 
                        ScanPosition = i * myBits.Stride + j      'set the position to be printed based on stride and index 
                        Buffer(ScanPosition) = ImageValue   'save that pixel to my buffer 
                    Else
                        ' Infinite values are swapped for SingleNullVal here and then clamped like
                        ' any other value, since the null test above has already let them through.
                        If Single.IsInfinity(IndexVal) = True Then IndexVal = SingleNullVal
                        'the value is not the mask so 
                        If IndexVal > MaxVal Then IndexVal = MaxVal
                        If IndexVal < MinVal Then IndexVal = MinVal
                        ' CByte rounds half to even. Example: minimum 0, maximum 508, step 2:
                        ' value 101 gives 50.5 and index 50, value 103 gives 51.5 and index 52.
                        ImageValue = CByte(((IndexVal - MinVal) / ValRange))   'get the color value 
                        ScanPosition = i * myBits.Stride + j   'get the position 
                        Buffer(ScanPosition) = ImageValue   'put the value into the buffer 
                    End If

                End If

            Next
        Next
        'the buffer is filed now copy it to the bitmap 
        Marshal.Copy(Buffer, 0, myBits.Scan0, Buffer.Length)
        newBitmap.UnlockBits(myBits)
        Return newBitmap
    End Function


    ''' <summary>
    ''' Screen colour of the bitmap pixel under a world point; white when CanGetValue is False,
    ''' there is no bitmap, or the point is off the image.
    ''' </summary>
    Public Function GetRasterColor(ByVal WorldCoordX As Double, ByVal WorldCoordY As Double) As Color
        Dim RX As Integer, RY As Integer
        RX = XPixLocFromWorldCoord(WorldCoordX)
        RY = YPixLocFromWorldCoord(WorldCoordY)
        If Not (mBitmap Is Nothing) And mCanGetValue = True Then
            If RX < 0 Or RX > emBitmap.Width - 1 Or RY < 0 Or RY > emBitmap.Height - 1 Then
                Return System.Drawing.Color.White
            End If
            Return mBitmap.GetPixel(RX, RY)
        Else
            Return System.Drawing.Color.White
        End If
    End Function
    ''' <summary>
    ''' Value under a world point. A present data grid answers directly; otherwise an 8-bit image
    ''' answers through mImageValues and also puts that value in BandVals. RGB images return
    ''' SingleNullVal as the value and put red, green and blue in BandVals. RasName and Units always
    ''' receive the layer's name and units.
    ''' </summary>
    Public Function GetRasterValue(ByVal WorldCoordX As Double, ByVal WorldCoordY As Double, ByRef RasName As String, ByRef Units As String, ByRef ImgType As System.Drawing.Imaging.PixelFormat, ByRef BandVals() As Single) As Single
        Dim RX As Integer, RY As Integer

        Dim bVal As Byte
        Dim RedVal24 As Byte
        Dim GreenVal24 As Byte
        Dim BlueVal24 As Byte
        Dim bvals(0) As Byte
        ' Decoded compressed views (JPEG 2000, SID, ECW) only cover the current view, so their
        ' pixel positions come from the Extracted transforms.
        If mRasterSource = Structures.LayerSource.JPEG2000 Or mRasterSource = Structures.LayerSource.SIDFile Or mRasterSource = Structures.LayerSource.ECWFile Then
            RX = XPixLocFromWorldCoordExtracted(WorldCoordX)
            RY = YPixLocFromWorldCoordExtracted(WorldCoordY)
        Else
            RX = XPixLocFromWorldCoord(WorldCoordX)
            RY = YPixLocFromWorldCoord(WorldCoordY)
        End If
        RasName = mLayerName
        Units = mUnits
        If Not (mBitmap Is Nothing) Then
            Dim ImgData As BitmapData
            Dim MyPosition As Integer
            Dim ex As Exception
            ' If reading the bitmap's format or width throws, the query returns null.
            Try
                ImgType = mBitmap.PixelFormat
                Dim myWidth As Integer = emBitmap.Width
            Catch ex
                Return SingleNullVal
            End Try

            ' Points outside RasterWidth and RasterHeight return null before any pixel is read.
            If RX < 0 Or RX > RasterWidth - 1 Or RY < 0 Or RY > RasterHeight - 1 Then
                Return SingleNullVal
            End If
            Dim mycell As Single
            'Return the unmapped raster value from the area mapped raster value
            If mRasterVals Is Nothing = False Then
                mycell = mRasterVals(RX, RY)
                If mycell = SingleNullVal Then
                    Return SingleNullVal
                Else
                    Return mycell
                End If

            End If
            Select Case mBitmap.PixelFormat

                Case PixelFormat.Format8bppIndexed
                    ' If the bits can't be locked, the query returns null.
                    Try
                        ImgData = mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), _
                            System.Drawing.Imaging.ImageLockMode.ReadOnly, _
                            System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
                    Catch ex
                        Return SingleNullVal
                    End Try

                    ' Row RY begins RY * Stride bytes in, with one byte per pixel.
                    MyPosition = (RY * ImgData.Stride) + RX
                    bVal = Runtime.InteropServices.Marshal.ReadByte(ImgData.Scan0, MyPosition)
                    mBitmap.UnlockBits(ImgData)
                    ImgType = mBitmap.PixelFormat
                    ReDim BandVals(0)
                    If bVal < ByteNullVal Then
                        BandVals(0) = CType(mImageValues(bVal), Single)
                        Return CType(mImageValues(bVal), Single)
                    Else
                        BandVals(0) = SingleNullVal
                        Return SingleNullVal
                    End If
                Case PixelFormat.Format24bppRgb
                    ImgData = mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), _
                        System.Drawing.Imaging.ImageLockMode.ReadOnly, _
                        System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                    ' GDI+ stores 24-bit pixels as blue, green, red, three bytes each; a position
                    ' past the locked data leaves all three at zero.
                    MyPosition = (RY * ImgData.Stride) + (RX * 3)
                    If MyPosition < ImgData.Stride * ImgData.Height Then
                        BlueVal24 = Runtime.InteropServices.Marshal.ReadByte(ImgData.Scan0, MyPosition)
                        GreenVal24 = Runtime.InteropServices.Marshal.ReadByte(ImgData.Scan0, MyPosition + 1)
                        RedVal24 = Runtime.InteropServices.Marshal.ReadByte(ImgData.Scan0, MyPosition + 2)
                    End If
                    mBitmap.UnlockBits(ImgData)
                    ReDim BandVals(2)
                    BandVals(0) = RedVal24
                    BandVals(1) = GreenVal24
                    BandVals(2) = BlueVal24
                    Return SingleNullVal
                Case PixelFormat.Format32bppArgb
                    ImgData = mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), _
                        System.Drawing.Imaging.ImageLockMode.ReadOnly, _
                        System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                    ' 32-bit ARGB pixels take four bytes in blue, green, red, alpha order; alpha
                    ' is not read.
                    MyPosition = (RY * ImgData.Stride) + (RX * 4)
                    Dim BlueVal As Byte = Runtime.InteropServices.Marshal.ReadByte(ImgData.Scan0, MyPosition)
                    Dim GreenVal As Byte = Runtime.InteropServices.Marshal.ReadByte(ImgData.Scan0, MyPosition + 1)
                    Dim RedVal As Byte = Runtime.InteropServices.Marshal.ReadByte(ImgData.Scan0, MyPosition + 2)
                    mBitmap.UnlockBits(ImgData)
                    ReDim BandVals(2)
                    BandVals(0) = RedVal
                    BandVals(1) = GreenVal
                    BandVals(2) = BlueVal
                    Return SingleNullVal
                Case PixelFormat.Format48bppRgb
                    ImgData = mBitmap.LockBits(New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), _
                        System.Drawing.Imaging.ImageLockMode.ReadOnly, _
                        System.Drawing.Imaging.PixelFormat.Format48bppRgb)
                    MyPosition = (RY * ImgData.Stride) + (RX * 6)
                    ' 48-bit pixels hold three 16-bit channels. ReadInt16 is signed, and And with
                    ' the Integer &HFFFF widens it first, so a raw 0xFFFF reads as 65535 rather
                    ' than -1.
                    Dim BlueVal As Integer = Runtime.InteropServices.Marshal.ReadInt16(ImgData.Scan0, MyPosition) And &HFFFF
                    Dim GreenVal As Integer = Runtime.InteropServices.Marshal.ReadInt16(ImgData.Scan0, MyPosition + 2) And &HFFFF
                    Dim RedVal As Integer = Runtime.InteropServices.Marshal.ReadInt16(ImgData.Scan0, MyPosition + 4) And &HFFFF
                    mBitmap.UnlockBits(ImgData)
                    ReDim BandVals(2)
                    BandVals(0) = RedVal
                    BandVals(1) = GreenVal
                    BandVals(2) = BlueVal
                    Return SingleNullVal
            End Select
        End If
        Return SingleNullVal
    End Function
    ''' <summary>
    ''' Samples the raster along a polyline and returns the points that hold data as a new XYZ line;
    ''' a Nothing line gives Nothing.
    ''' </summary>
    Public Function GetProfileLine(ByVal LineIn As GK_XYZLine, ByVal CurrDrawParam As drawParameters) As GK_XYZLine
        Dim NewPixels() As CommonFunctions.PointD
        Dim I As Integer
        Dim J As Integer
        Dim vertz As New GK_XYZLine(CurrDrawParam)
        Dim XVal As Double
        Dim YVal As Double
        Dim ZVal As Double
        Dim RasName As String, Units As String
        Dim ImgType As System.Drawing.Imaging.PixelFormat
        Dim BandVals(0) As Single
        RasName = ""
        Units = ""
        If LineIn Is Nothing = False Then

            With LineIn
                ' The input line is rescaled to CurrDrawParam before its vertices are read.
                .ChangeScalingFactors(CurrDrawParam)
                For I = 0 To .PointCount - 2
                    NewPixels = MyLineDDA(.xVertices(I), .yVertices(I), .xVertices(I + 1), .yVertices(I + 1), Me.XResolution, Me.YResolution)
                    ' Each segment's last point is skipped because it is the next segment's first;
                    ' the line's final vertex is sampled once after the loop. Points returning
                    ' SingleNullVal, which includes every RGB pixel when there is no data grid,
                    ' add no vertex.
                    For J = 0 To NewPixels.Length - 2
                        XVal = NewPixels(J).X
                        YVal = NewPixels(J).Y
                        ZVal = Me.GetRasterValue(XVal, YVal, RasName, Units, ImgType, BandVals)
                        If ZVal <> SingleNullVal Then
                            vertz.AddVertice(CurrDrawParam, XVal, YVal, ZVal)
                        End If
                    Next
                Next
            End With
            ZVal = Me.GetRasterValue(LineIn.xVertices(LineIn.xVertices.Length - 1), LineIn.yVertices(LineIn.xVertices.Length - 1), RasName, Units, ImgType, BandVals)
            If ZVal <> SingleNullVal Then
                vertz.AddVertice(CurrDrawParam, LineIn.xVertices(LineIn.xVertices.Length - 1), LineIn.yVertices(LineIn.yVertices.Length - 1), ZVal)
            End If
            Return vertz
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Builds a new layer with the same bounds, statistics, band settings, matrix and
    ''' interpolation. Bitmap, ImageValues and RasterVals are copied, while BandOrder and IA are the
    ''' very instances this layer holds. Index becomes 0 and IsDirty True; members not set here,
    ''' such as TagName, BandData, TransparencyDisabled and SIDJP2Display, keep constructor
    ''' defaults. A layer without a bitmap raises NullReferenceException at mBitmap.Clone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim myGeoRas As New GK_RasterLayer
        With myGeoRas
            .LayerName = mLayerName
            .Index = 0
            .Visible = Visible
            .RasterWidth = RasterWidth
            .RasterHeight = RasterHeight
            .XResolution = XResolution
            .YResolution = YResolution
            .UpperLeftX = UpperLeftX
            .UpperLeftY = UpperLeftY
            .LowerRightX = LowerRightX
            .LowerRightY = LowerRightY
            .CenterX = CenterX
            .CenterY = CenterY
            .DecimalPrecision = DecimalPrecision
            .ImgUTMZone = ImgUTMZone
            .PCSType = PCSType
            .MapType = MapType
            .Units = Units
            .MinValue = MinValue
            .MeanValue = MeanValue
            .MaxValue = MaxValue
            .STDDev = STDDev
            .mTotalUnits = TotalUnits
            .emBitmap = CType(mBitmap.Clone, System.Drawing.Bitmap)
            .CanGetValue = CanGetValue
            .RasRect = RasRect
            .mRasterSource = mRasterSource
            .mBandOrder = BandOrder
            .BandCount = mBandCount
            .RasterColorMatrix = ColorMatrixFromMatrixArray()
            ' Replaces the ImageAttributes set up by the constructor, emBitmap and the
            ' RasterColorMatrix setter above with this layer's own instance.
            .IA = IA
            .InterpolationMode = mInterp

            .IsDirty = True
            If mImageValues Is Nothing = False Then
                ReDim .ImageValues(mImageValues.GetUpperBound(0))
                Array.Copy(mImageValues, .ImageValues, mImageValues.Length)
            End If
            If mRasterVals Is Nothing = False Then
                ReDim .RasterVals(mRasterVals.GetUpperBound(0), mRasterVals.GetUpperBound(1))
                ' Array.Copy walks both two-dimensional arrays in the same element order, so equal
                ' bounds give an exact copy.
                Array.Copy(mRasterVals, 0, .RasterVals, 0, mRasterVals.Length)
            End If
        End With
        Return myGeoRas
    End Function
    ''' <summary>
    ''' Column under world X: floor((x - UpperLeftX) / XResolution), computed in Single. Example:
    ''' UpperLeftX 1000, XResolution 10: x 1035 gives 3 and x 995 gives -1, so points left of the
    ''' raster come out negative. Infinite input gives 0.
    ''' </summary>
    Public Function XPixLocFromWorldCoord(ByVal x As Double) As Integer
        If Double.IsInfinity(x) Or Double.IsNegativeInfinity(x) Then
            Return 0
        Else
            Return CInt(Math.Floor((CType(((x - mUpperLeftX) / mxResolution), Single))))
        End If
    End Function
    ''' <summary>
    ''' Row under world Y, counted down from the top: floor((UpperLeftY - Y) / YResolution).
    ''' Example: UpperLeftY 5000, YResolution 10 and Y 4985 give 1.
    ''' </summary>
    Public Function YPixLocFromWorldCoord(ByVal Y As Double) As Integer
        If Double.IsInfinity(Y) Or Double.IsNegativeInfinity(Y) Then
            Return 0
        Else
            Return CInt(Math.Floor(CType(-((Y - mUpperLeftY) / myResolution), Single)))
        End If
    End Function
    ''' <summary>
    ''' Column inside the decoded compressed view; it returns 0 whenever the stored view left edge
    ''' is exactly 0, its value before any decode.
    ''' </summary>
    Public Function XPixLocFromWorldCoordExtracted(ByVal x As Double) As Integer
        If mUpperLeftXExtracted <> 0 Then
            If Double.IsInfinity(x) Or Double.IsNegativeInfinity(x) Then
                Return 0
            Else
                Return CInt(Math.Floor((CType(((x - mUpperLeftXExtracted) / mxResolutionExtracted), Single))))
            End If
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Row inside the decoded compressed view, with the same zero rule for the stored view top.
    ''' </summary>
    Public Function YPixLocFromWorldCoordExtracted(ByVal Y As Double) As Integer
        If mUpperLeftYExtracted <> 0 Then
            If Double.IsInfinity(Y) Or Double.IsNegativeInfinity(Y) Then
                Return 0
            Else
                Return CInt(Math.Floor(CType(-((Y - mUpperLeftYExtracted) / myResolutionExtracted), Single)))
            End If
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Unrounded column position; its fraction tells AreaMappedDataValue how far into the cell the
    ''' point lies.
    ''' </summary>
    Public Function XPixLocFromWorldCoordFloat(ByVal x As Double) As Double
        Return ((x - mUpperLeftX) / mxResolution)
    End Function
    Public Function YPixLocFromWorldCoordFloat(ByVal Y As Double) As Double
        Return -((Y - mUpperLeftY) / myResolution)
    End Function

    ''' <summary>
    ''' Resample a 24 bit image by bi-linear interpolation, first between rows, then between columns
    ''' </summary>
    ''' <param name="BitmapIn">Bitmap to be resampled</param>
    ''' <returns>Resampled image</returns>
    ''' <remarks>Improve performance by storing image values into array</remarks>
    Private Function ResampleBitmap24(ByVal BitmapIn As System.Drawing.Bitmap) As System.Drawing.Bitmap
        Dim bmDat(,) As Single = Nothing
        Dim bmDatNew(,) As Single = Nothing
        Dim widthScale As Single
        Dim HeightScale As Single
        widthScale = (bmDat.GetLength(0) - 1) / bmDatNew.GetLength(0)
        HeightScale = (bmDat.GetLength(1) - 1) / bmDatNew.GetLength(1)
        Dim iX As Long, iY As Long
        Dim LastCol As Long = bmDatNew.GetUpperBound(0) - 1
        Dim iX2 As Long, iYL As Long, iXL As Long
        Dim wXH As Single, wYH As Single
        Dim red As Long, green As Long, blue As Long
        Dim RedR1 As Single, RedL2 As Single, RedR2 As Single
        Dim GreenR1 As Single, GreenL2 As Single, GreenR2 As Single
        Dim BlueR1 As Single, BlueL2 As Single, BlueR2 As Single
        Dim RedLeft As Long, GreenLeft As Long, RedRight As Long, GreenRight As Long, BlueRight As Long

        'Do loop to bi-linear interpolation to resample the image
        For iY = 0 To bmDatNew.GetUpperBound(1) - 1
            Dim YOf As Single = iY * HeightScale
            iYL = Int(YOf)
            wYH = YOf - iYL

            For iX = 0 To LastCol
                Dim XOf As Single = iX * widthScale
                iXL = Int(XOf)
                wXH = XOf - iXL
                iXL = iXL * 3

                Dim BlueL1 As Single = bmDat(iXL, iYL)
                Dim GreenL1 As Single = bmDat(iXL + 1, iYL)
                Dim RedL1 As Single = bmDat(iXL + 2, iYL)
                BlueR1 = bmDat(iXL + 3, iYL)
                GreenR1 = bmDat(iXL + 4, iYL)
                RedR1 = bmDat(iXL + 5, iYL)
                BlueL2 = bmDat(iXL, iYL + 1)
                GreenL2 = bmDat(iXL + 1, iYL + 1)
                RedL2 = bmDat(iXL + 2, iYL + 1)
                BlueR2 = bmDat(iXL + 3, iYL + 1)
                GreenR2 = bmDat(iXL + 4, iYL + 1)
                RedR2 = bmDat(iXL + 5, iYL + 1)

                RedLeft = RedL1 * (1 - wYH) + RedL2 * wYH
                GreenLeft = GreenL1 * (1 - wYH) + GreenL2 * wYH
                Dim BlueLeft As Long = BlueL1 * (1 - wYH) + BlueL2 * wYH
                RedRight = RedR1 * (1 - wYH) + RedR2 * wYH
                GreenRight = GreenR1 * (1 - wYH) + GreenR2 * wYH
                BlueRight = BlueR1 * (1 - wYH) + BlueR2 * wYH

                red = RedLeft * (1 - wXH) + RedRight * wXH
                green = GreenLeft * (1 - wXH) + GreenRight * wXH
                blue = BlueLeft * (1 - wXH) + BlueRight * wXH

                If red < 0 Then red = 0
                If red > 255 Then red = 255
                If green < 0 Then green = 0
                If green > 255 Then green = 255
                If blue < 0 Then blue = 0
                If blue > 255 Then blue = 255

                iX2 = iX * 3
                bmDatNew(iX2, iY) = blue
                bmDatNew(iX2 + 1, iY) = green
                bmDatNew(iX2 + 2, iY) = red

            Next 'iX
        Next 'iY
        Return Nothing
    End Function

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


    ''' <summary>
    ''' Last column inside the extent, counted from MinX. An extent reaching right of the raster
    ''' gives the full width.
    ''' </summary>
    Private Function GetEndColumn(ByVal raster As GK_RasterLayer, ByVal extent As Extents) As Integer
        If extent.MaxX > raster.MaxX Then
            Return raster.RasterWidth
        Else
            Return CInt(Math.Ceiling((extent.MaxX - raster.MinX) / raster.XResolution))
        End If
    End Function

    ''' <summary>
    ''' First row inside the extent, counted downward from MaxY. An extent starting above the raster
    ''' gives 0.
    ''' </summary>
    Private Function GetStartRow(ByVal raster As GK_RasterLayer, ByVal extent As Extents) As Integer
        If extent.MaxY > raster.MaxY Then
            Return 0
        Else
            Return CInt(Math.Floor((raster.MaxY - extent.MaxY) / raster.YResolution))
        End If
    End Function

    ''' <summary>
    ''' World points from (x0, y0) to (x1, y1), both ends included, spaced at most one cell apart
    ''' (XRes across, YRes up and down).
    ''' </summary>
    Private Function MyLineDDA(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal XRes As Double, ByVal YRes As Double) As CommonFunctions.PointD()
        ' Example: from (0, 0) to (35, 0) with XRes 10 gives 4 steps and points at 0, 8.75, 17.5,
        ' 26.25 and 35. Equal ends still give one step, so two identical points come back.
        Dim Steps As Integer = CInt(Math.Ceiling(Math.Max(Math.Abs(x1 - x0) / XRes, Math.Abs(y1 - y0) / YRes)))
        If Steps < 1 Then Steps = 1
        Dim Pts(Steps) As CommonFunctions.PointD
        For I As Integer = 0 To Steps
            Pts(I).X = x0 + (x1 - x0) * I / Steps
            Pts(I).Y = y0 + (y1 - y0) * I / Steps
        Next
        Return Pts
    End Function

    ''' <summary>
    ''' Decodes the part of a JPEG 2000 image that the view shows, at about screen resolution. The
    ''' bitmap covers the whole view, so destRect becomes the view and SubDestRect the bitmap.
    ''' </summary>
    Private Function DrawJP2Bitmap(ByVal DrawParam As drawParameters, ByRef destRect As Rectangle, ByRef SubDestRect As Rectangle) As Bitmap
        Return DrawCompressedBitmap(True, DrawParam, destRect, SubDestRect)
    End Function

    ''' <summary>
    ''' As DrawJP2Bitmap, for a MrSID image.
    ''' </summary>
    Private Function DrawSIDBitmap(ByVal DrawParam As drawParameters, ByRef destRect As Rectangle, ByRef SubDestRect As Rectangle) As Bitmap
        Return DrawCompressedBitmap(False, DrawParam, destRect, SubDestRect)
    End Function

    'Decoder run shared by DrawJP2Bitmap and DrawSIDBitmap; Nothing when the view can't be decoded
    Private Function DrawCompressedBitmap(ByVal IsJP2 As Boolean, ByVal DrawParam As drawParameters, ByRef destRect As Rectangle, ByRef SubDestRect As Rectangle) As Bitmap
        Dim Ext As New GKCompressedImage.Extractor
        Try
            ' JPEG 2000 and SID files go through the same extractor, differing only in how it
            ' opens them.
            If IsJP2 Then Ext.OpenJP2(mLayerName) Else Ext.OpenSID(mLayerName)
            ' Band order is passed on only when all three slots exist.
            If mBandOrder IsNot Nothing AndAlso mBandOrder.Length > 2 Then
                Ext.Bands.Red = mBandOrder(0)
                Ext.Bands.Green = mBandOrder(1)
                Ext.Bands.Blue = mBandOrder(2)
            End If
            Ext.DisplayType = _SIDJP2Display
            ' Magnification is screen pixels per source pixel: view width in pixels times the
            ' source cell size, divided by the view's world width. Example: 1000 pixels across
            ' 5000 world units with a cell size of 1 gives 0.2. It is then raised to the
            ' extractor's minimum.
            Dim Mag As Double = DrawParam.DestGraphicsWidth * Math.Abs(Ext.XRes) / DrawParam.grScaleWidth
            Mag = Math.Max(Ext.MinMagnification, Mag)
            Ext.Extract(DrawParam.grScaleLeft, DrawParam.grScaleTop, DrawParam.grScaleRight, DrawParam.grScaleBottom, Mag)
            Dim ViewBitmap As Bitmap = Ext.Bitmap
            destRect = New Rectangle(0, 0, DrawParam.DestGraphicsWidth, DrawParam.DestGraphicsHeight)
            SubDestRect = New Rectangle(0, 0, ViewBitmap.Width, ViewBitmap.Height)
            Return ViewBitmap
        Catch ex As GKCompressedImage.ExtractorErrorsException
            ' Only extractor errors are caught and turned into Nothing; other exceptions still
            ' propagate, and Close runs either way.
            Return Nothing
        Finally
            Ext.Close()
        End Try
    End Function


    ''' <summary>
    ''' Cuts the layer down to the box around its cells that hold data. A null cell is 1.70141E+38
    ''' in RasterVals; without RasterVals it is palette index 255 in an 8 bit image, or black in an
    ''' RGB image (the colour key of each). Bounds, size and bitmap follow the cut.
    ''' </summary>
    Public Sub CropNullAreas()
        If mBitmap Is Nothing Then Exit Sub
        Dim W As Integer = mBitmap.Width, H As Integer = mBitmap.Height
        ' Bytes per pixel from the format's bit depth; 1-bit and 4-bit images give 0 and are left
        ' alone.
        Dim BytesPerPixel As Integer = Image.GetPixelFormatSize(mBitmap.PixelFormat) \ 8
        If BytesPerPixel < 1 Then Exit Sub
        Dim SrcData As BitmapData = mBitmap.LockBits(New Rectangle(0, 0, W, H), ImageLockMode.ReadOnly, mBitmap.PixelFormat)
        Dim SrcBytes(SrcData.Stride * H - 1) As Byte
        ' All pixels are copied out once, so the scan and the copy below work on a managed array
        ' after the bitmap is unlocked.
        Marshal.Copy(SrcData.Scan0, SrcBytes, 0, SrcBytes.Length)
        Dim SrcStride As Integer = SrcData.Stride
        mBitmap.UnlockBits(SrcData)

        ' Left and Top start past the far edges and Right and Bottom at -1, so the first data
        ' pixel sets all four; Right still at -1 afterwards means no data, and nothing changes.
        Dim Left As Integer = W, Top As Integer = H, Right As Integer = -1, Bottom As Integer = -1
        For Y As Integer = 0 To H - 1
            For X As Integer = 0 To W - 1
                Dim HasData As Boolean
                ' mRasterVals is indexed with bitmap coordinates, so it has to match the bitmap
                ' size.
                If mRasterVals IsNot Nothing Then
                    HasData = mRasterVals(X, Y) <> SingleNullVal
                ElseIf BytesPerPixel = 1 Then
                    HasData = SrcBytes(Y * SrcStride + X) <> ByteNullVal
                Else
                    Dim P As Integer = Y * SrcStride + X * BytesPerPixel
                    ' Only the first three bytes of each pixel are tested, so alpha in 32-bit
                    ' images does not count as data.
                    HasData = SrcBytes(P) <> 0 Or SrcBytes(P + 1) <> 0 Or SrcBytes(P + 2) <> 0
                End If
                If HasData Then
                    Left = Math.Min(Left, X) : Right = Math.Max(Right, X)
                    Top = Math.Min(Top, Y) : Bottom = Math.Max(Bottom, Y)
                End If
            Next
        Next
        If Right < 0 Then Exit Sub
        Dim NewW As Integer = Right - Left + 1, NewH As Integer = Bottom - Top + 1
        ' Data already touching all four edges leaves nothing to cut.
        If NewW = W And NewH = H Then Exit Sub

        Dim NewBmp As New Bitmap(NewW, NewH, mBitmap.PixelFormat)
        If BytesPerPixel = 1 Then NewBmp.Palette = mBitmap.Palette
        Dim DstData As BitmapData = NewBmp.LockBits(New Rectangle(0, 0, NewW, NewH), ImageLockMode.WriteOnly, NewBmp.PixelFormat)
        Dim DstBytes(DstData.Stride * NewH - 1) As Byte
        For Y As Integer = 0 To NewH - 1
            ' Each output row copies NewW pixels starting at column Left of source row Y + Top;
            ' destination rows start at the new bitmap's own Stride.
            Array.Copy(SrcBytes, (Y + Top) * SrcStride + Left * BytesPerPixel, DstBytes, Y * DstData.Stride, NewW * BytesPerPixel)
        Next
        Marshal.Copy(DstBytes, 0, DstData.Scan0, DstBytes.Length)
        NewBmp.UnlockBits(DstData)

        If mRasterVals IsNot Nothing Then
            Dim NewVals(NewW - 1, NewH - 1) As Single
            For Y As Integer = 0 To NewH - 1
                For X As Integer = 0 To NewW - 1
                    NewVals(X, Y) = mRasterVals(X + Left, Y + Top)
                Next
            Next
            mRasterVals = NewVals
        End If

        ' Setting through emBitmap rather than mBitmap re-derives the colour key from the cropped
        ' image and updates RasRect.
        emBitmap = NewBmp
        ' The box moves by whole cells: Left 3 with XResolution 10 moves UpperLeftX 30 right, and
        ' Top 2 with YResolution 10 moves UpperLeftY 20 down.
        mUpperLeftX += Left * mxResolution
        mUpperLeftY -= Top * myResolution
        mRasterWidth = NewW
        mRasterHeight = NewH
        mLowerRightX = mUpperLeftX + NewW * mxResolution
        mLowerRightY = mUpperLeftY - NewH * myResolution
        mCenterX = (mUpperLeftX + mLowerRightX) / 2
        mCenterY = (mUpperLeftY + mLowerRightY) / 2
        _IsDirty = True
    End Sub


    ''' <summary>
    ''' Reprojects a data layer in place from UTM zone FromZone (the zone its coordinates are in) to
    ''' the map's zone (mUTMZone), keeping the cell size: each new cell takes the value of the
    ''' source cell under its centre (nearest, so values are not blended); cells off the source
    ''' are null. With RebuildBitmap the display bitmap is rebuilt from the new values with the
    ''' same palette.
    ''' </summary>
    Public Sub ReprojectDataRaster(ByVal FromZone As Integer, ByVal RebuildBitmap As Boolean)
        ' Nothing happens without a data grid or when the layer is already in the map's zone.
        If mRasterVals Is Nothing Or FromZone = CommonFunctions.mUTMZone Then Exit Sub
        Dim CornersX() As Double = {mUpperLeftX, mLowerRightX, mLowerRightX, mUpperLeftX}
        Dim CornersY() As Double = {mUpperLeftY, mUpperLeftY, mLowerRightY, mLowerRightY}
        ' The four corners are moved to the target zone and their bounding box becomes the new
        ' raster area, so the result can be larger than the source and padded with nulls.
        For I As Integer = 0 To 3
            CommonFunctions.ChangeUTMZone(CornersX(I), CornersY(I), FromZone, CommonFunctions.mUTMZone)
        Next
        Dim NewLeft As Double = CornersX.Min, NewTop As Double = CornersY.Max
        ' Cell counts round up: a box 1003 wide with cell size 10 gives 101 columns.
        Dim NewW As Integer = CInt(Math.Ceiling((CornersX.Max - NewLeft) / mxResolution))
        Dim NewH As Integer = CInt(Math.Ceiling((NewTop - CornersY.Min) / myResolution))
        Dim SrcW As Integer = mRasterVals.GetUpperBound(0) + 1, SrcH As Integer = mRasterVals.GetUpperBound(1) + 1
        Dim NewVals(NewW - 1, NewH - 1) As Single
        For Y As Integer = 0 To NewH - 1
            For X As Integer = 0 To NewW - 1
                ' Each output cell centre is taken back to the source zone and floored to a source
                ' cell, so every output cell gets exactly one source value or null and no gaps
                ' open between cells.
                Dim WX As Double = NewLeft + (X + 0.5) * mxResolution
                Dim WY As Double = NewTop - (Y + 0.5) * myResolution
                CommonFunctions.ChangeUTMZone(WX, WY, CommonFunctions.mUTMZone, FromZone)
                Dim SX As Integer = CInt(Math.Floor((WX - mUpperLeftX) / mxResolution))
                Dim SY As Integer = CInt(Math.Floor((mUpperLeftY - WY) / myResolution))
                If SX >= 0 And SX < SrcW And SY >= 0 And SY < SrcH Then
                    NewVals(X, Y) = mRasterVals(SX, SY)
                Else
                    NewVals(X, Y) = SingleNullVal
                End If
            Next
        Next
        mRasterVals = NewVals
        mUpperLeftX = NewLeft
        mUpperLeftY = NewTop
        mRasterWidth = NewW
        mRasterHeight = NewH
        mLowerRightX = NewLeft + NewW * mxResolution
        mLowerRightY = NewTop - NewH * myResolution
        mCenterX = (mUpperLeftX + mLowerRightX) / 2
        mCenterY = (mUpperLeftY + mLowerRightY) / 2
        mImgUTMZone = CommonFunctions.mUTMZone
        If RebuildBitmap And mBitmap IsNot Nothing Then
            Dim Pal As ColorPalette = mBitmap.Palette
            ' The stored range is used for the rebuild, so the display scale stays as it was
            ' before reprojection.
            Dim MinVal As Single = CSng(_MinValue), MaxVal As Single = CSng(_MaxValue)
            ' emBitmap re-derives the colour key from the new image before the saved palette is
            ' put back.
            emBitmap = Create8BitBitmapFromSingleArray(mRasterVals, MinVal, MaxVal, False)
            mBitmap.Palette = Pal
        End If
        _IsDirty = True
    End Sub

    ''' <summary>
    ''' True when the raster's georeferenced box overlaps the view of DrawParams.
    ''' </summary>
    Public Function IsInViewPort(ByVal DrawParams As drawParameters) As Boolean
        ' Boxes that only touch count as overlapping, since each test is a strict comparison: a
        ' raster ending at X 100 is in a view starting at 100.
        Return Not (LowerRightX < DrawParams.grScaleLeft Or UpperLeftX > DrawParams.grScaleRight Or UpperLeftY < DrawParams.grScaleBottom Or LowerRightY > DrawParams.grScaleTop)
    End Function
End Class
