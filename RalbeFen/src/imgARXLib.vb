' Reads a multi-channel raster file into ARXChannelRaster objects. Read_ARX_File opens the file,
' and ReadMainHeader reads the revision numbers, the EPSG code, the channel count and one Int32
' start offset per channel. Each ARXChannelRaster then seeks to its own offset and reads a channel
' header, a 255-entry colour table, 255 rate values and 8-bit pixel rows. The channel turns the
' pixels into an in-memory 8-bit BMP and, while copying them, counts how often each palette index
' occurs. Those counts drive its minimum, maximum, mean and area. The shared BinaryReader stays
' open only for the duration of Read_ARX_File.
Imports System
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Graphics
Imports System.Drawing.Imaging

Public Class imgARXLib

    Dim ARXFile As IO.FileStream
    Dim BR As IO.BinaryReader
    Dim ACR() As ARXChannelRaster
    Dim RateCRasters() As GK_RasterLayer

    Private mHeadMajNum As Int16
    Private mHeadMajorRev As Byte
    Private mHeadMinorRev As Byte
    Private mHeadEPSGCode As Int32
    Private mHeadChannelCount As Byte
    Private mHeadChannelOffsets() As Int32


    Public ReadOnly Property FileRevision As String
        Get
            ' Joins the three header numbers with no separator, so 1, 0 and 5 read as "105".
            Return mHeadMajNum.ToString & mHeadMajorRev.ToString & mHeadMinorRev.ToString
        End Get
    End Property

    Public Property EPSGCode As Integer
        Get
            Return mHeadEPSGCode
        End Get
        Set(ByVal value As Integer)
            mHeadEPSGCode = value
        End Set
    End Property

    Public Property ChannelCount As Byte
        Get
            Return mHeadChannelCount
        End Get
        Set(ByVal value As Byte)
            mHeadChannelCount = value
        End Set
    End Property

    Public Function Read_ARX_File(ByVal FileName As String) As ARXChannelRaster()
        ARXFile = New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        BR = New IO.BinaryReader(ARXFile)

        ' The Finally closes reader and file even when a header or channel read throws; the
        ' exception still reaches the caller.
        Try
        Call ReadMainHeader()

        ReDim ACR(0 To mHeadChannelCount - 1)
        ReDim RateCRasters(0 To mHeadChannelCount - 1)

        ' Channel i reads from the i-th header offset, and each gets a GK_RasterLayer in
        ' RateCRasters whose PCSType and ImgUTMZone come from the one file-wide EPSG code.
        For i = 0 To mHeadChannelCount - 1
            ACR(i) = New ARXChannelRaster
            ACR(i).ReadChannel(mHeadChannelOffsets(i), BR)
            RateCRasters(i) = New GK_RasterLayer
            Call EPSG_ToDatumAndZone(mHeadEPSGCode, RateCRasters(i).PCSType, RateCRasters(i).ImgUTMZone)
        Next

        Finally
        BR.Close()
        BR = Nothing
        ARXFile.Close()
        ARXFile = Nothing
        End Try

        Return ACR
    End Function

    Private Sub EPSG_ToDatumAndZone(ByVal EPSG As Integer, ByRef EmptyDatum As Integer, _
                                    ByRef EmptyUTMZone As Integer)
        ' Integer division keeps the hundreds and above; EPSG 32615 gives 32600 and zone 15.
        EmptyDatum = (EPSG \ 100) * 100
        EmptyUTMZone = EPSG - EmptyDatum
    End Sub

    ''' <summary>
    ''' Field order and widths are fixed: Int16, two bytes, Int32, one count byte, then that many
    ''' Int32 offsets, all read little-endian by BinaryReader.
    ''' </summary>
    Private Sub ReadMainHeader()
        mHeadMajNum = BR.ReadInt16
        mHeadMajorRev = BR.ReadByte
        mHeadMinorRev = BR.ReadByte
        mHeadEPSGCode = BR.ReadInt32
        mHeadChannelCount = BR.ReadByte
        ReDim mHeadChannelOffsets(0 To mHeadChannelCount - 1)
        For i = 0 To mHeadChannelCount - 1
            mHeadChannelOffsets(i) = BR.ReadInt32
        Next

    End Sub


End Class

''' <summary>
''' Holds one channel: its georeferencing (Northing and Easting are the upper-left corner), the
''' palette with one rate value per index, the decoded bitmap, and statistics gathered while
''' reading. ReadChannel fills all of these from the stream, and the public setters only overwrite
''' fields without recomputing anything.
''' </summary>
Public Class ARXChannelRaster
    Dim mChannelID As Integer
    Dim mColTabOffset As Integer
    Dim mRateArrayOffset As Integer
    Dim mBitmapBitsOffset As Integer

    Dim mDefRate As Double
    Dim mAssignedChannel As Integer
    Dim mNorthing As Double
    Dim mEasting As Double
    Dim mWidth As Integer
    Dim mHeight As Integer
    Dim mBPSL As Integer
    Dim mXRes As Double
    Dim mYRes As Double

    Dim mNameLen As Byte
    Dim mName As String

    Dim mUnitLen As Byte
    Dim mUnits As String

    Dim mTotal As Double
    Dim mAreaMult As Double

    ''' <summary>
    ''' Indexed by pixel byte value: index k holds the colour, rate value and pixel count for byte
    ''' k. Index 255 is forced to white and left out of the statistics.
    ''' </summary>
    Dim mColors(255) As RGBQuad
    Dim mValues(255) As Double
    Dim mFrequency(255) As Integer

    Dim mArea As Double
    Dim mBMBytes() As Byte
    Dim mBitmap As Bitmap
    ''' <summary>
    ''' These start at the opposite extremes so the first used index sets both; if no pixel uses
    ''' indices 0 to 254 they stay there, and the mean becomes NaN from 0 / 0.
    ''' </summary>
    Dim mMinRate As Double = Double.MaxValue
    Dim mMaxRate As Double = Double.MinValue
    Dim mMeanRate As Double

    Dim mAreaDivisor As Double

    Private Structure RGBQuad
        Dim Blue As Byte
        Dim Green As Byte
        Dim Red As Byte
        Dim Reserved As Byte
    End Structure

    Private Structure BitmapFileHeader
        Dim FileType As Int16
        Dim FileSize As Int32
        Dim Reserved As Int16
        Dim Reserved2 As Int16
        Dim Offset2BMBits As Int32
    End Structure

    Private Structure BitMapInfo
        Dim HeaderSize As Int32
        Dim Width As Int32
        Dim Height As Int32
        Dim Planes As Int16
        Dim BitCount As Int16
        Dim Compression As Int32
        Dim SizeImage As Int32
        Dim xPixelsPerMeter As Int32
        Dim yPixelsPerMeter As Int32
        Dim ColorsUsed As Int32
        Dim ColorsImportant As Int32
    End Structure

    Public ReadOnly Property MinRate As Double
        Get
            Return mMinRate
        End Get
    End Property

    Public ReadOnly Property MeanRate As Double
        Get
            Return mMeanRate
        End Get
    End Property

    Public ReadOnly Property MaxRate As Double
        Get
            Return mMaxRate
        End Get
    End Property

    Public ReadOnly Property Area As Double
        Get
            Return mArea
        End Get
    End Property

    Public Property ChannelName As String
        Get
            ChannelName = mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Public Property Units As String
        Get
            Units = mUnits
        End Get
        Set(ByVal value As String)
            mUnits = value
        End Set
    End Property

    Public Property Values As Double()
        Get
            Return mValues
        End Get
        Set(ByVal value() As Double)
            mValues = value
        End Set
    End Property

    Public Property Width As Integer
        Get
            Width = mWidth
        End Get
        Set(ByVal value As Integer)
            mWidth = value
        End Set
    End Property

    Public Property Height As Integer
        Get
            Height = mHeight
        End Get
        Set(ByVal value As Integer)
            mHeight = value
        End Set
    End Property

    Public Property AssignedChannel As Integer
        Get
            AssignedChannel = mAssignedChannel
        End Get
        Set(ByVal value As Integer)
            mAssignedChannel = value
        End Set
    End Property

    Public Property Northing As Double
        Get
            Northing = mNorthing
        End Get
        Set(ByVal value As Double)
            mNorthing = value
        End Set
    End Property

    Public Property Easting As Double
        Get
            Easting = mEasting
        End Get
        Set(ByVal value As Double)
            mEasting = value
        End Set
    End Property

    Public Property XRes As Double
        Get
            XRes = mXRes
        End Get
        Set(ByVal value As Double)
            mXRes = value
        End Set
    End Property

    Public Property YRes As Double
        Get
            YRes = mYRes
        End Get
        Set(ByVal value As Double)
            mYRes = value
        End Set
    End Property

    Public Property DefRate As Double
        Get
            DefRate = mDefRate
        End Get
        Set(ByVal value As Double)
            mDefRate = value
        End Set
    End Property

    Public Property BitmapBitsOffset As Integer
        Get
            BitmapBitsOffset = mBitmapBitsOffset
        End Get
        Set(ByVal value As Integer)
            mBitmapBitsOffset = value
        End Set
    End Property

    Public Property RateArrayOffset As Integer
        Get
            RateArrayOffset = mRateArrayOffset
        End Get
        Set(ByVal value As Integer)
            mRateArrayOffset = value
        End Set
    End Property

    Public Property ColTabOffset As Integer
        Get
            ColTabOffset = mColTabOffset
        End Get
        Set(ByVal value As Integer)
            mColTabOffset = value
        End Set
    End Property

    Public Property ChannelID As Integer
        Get
            ChannelID = mChannelID
        End Get
        Set(ByVal value As Integer)
            mChannelID = value
        End Set
    End Property

    Public Property rBitmap As Bitmap
        Get
            Return mBitmap
        End Get
        Set(ByVal value As Bitmap)
            mBitmap = value
        End Set
    End Property

    Public ReadOnly Property GetDeskTopRaster As GK_RasterLayer
        Get
            ' Returns Nothing until ReadChannel has built the bitmap. The layer shares this
            ' channel's Bitmap and Values array rather than copying them. The lower-right corner
            ' goes east by Width × XRes and south by Height × YRes; Easting 500000, Width 100 and
            ' XRes 2 give 500200.
            If mBitmap IsNot Nothing Then
                Dim Ras As New GK_RasterLayer
                Ras = New GK_RasterLayer With {.MapType = mName, _
                                               .BandCount = 1, _
                                               .RasterHeight = mHeight, _
                                               .RasterWidth = mWidth, _
                                               .UpperLeftY = mNorthing, _
                                               .UpperLeftX = mEasting, _
                                               .emBitmap = mBitmap, _
                                               .ImageValues = mValues, _
                                               .LowerRightX = mEasting + (mWidth * mXRes), _
                                               .LowerRightY = mNorthing - (mHeight * mYRes), _
                                               .XResolution = mXRes, _
                                               .YResolution = mYRes, _
                                               .Units = mUnits, _
                                               .CanGetValue = True, _
                                               .DefaultRate = mDefRate}
                Return Ras
            Else
                Return Nothing
            End If
        End Get
    End Property


    Public Sub ReadChannel(ByVal StartOffset As Integer, ByVal BR As IO.BinaryReader)
        ' Each channel header starts at an absolute offset, so wherever an earlier channel left
        ' the reader does not matter.
        BR.BaseStream.Seek(StartOffset, IO.SeekOrigin.Begin)
        With BR
            mChannelID = .ReadByte
            mColTabOffset = .ReadInt32
            mRateArrayOffset = .ReadInt32
            mBitmapBitsOffset = .ReadInt32
            mDefRate = .ReadDouble
            mAssignedChannel = .ReadInt32
            mNorthing = .ReadDouble
            mEasting = .ReadDouble
            mWidth = .ReadInt32
            mHeight = .ReadInt32
            mXRes = .ReadDouble
            mYRes = .ReadDouble

            ' The stored length counts one trailing byte, so Length - 1 characters are read and
            ' that byte is skipped.
            mNameLen = .ReadByte
            mName = New String(.ReadChars(mNameLen - 1))
            .ReadByte()

            mUnitLen = .ReadByte
            mUnits = New String(.ReadChars(mUnitLen - 1))
            .ReadByte()

            ' CLng keeps the product from overflowing Int32. The file stores rows unpadded, Width
            ' bytes each, so Width × Height bytes must fit between BitmapBitsOffset and the end of
            ' the file.
            If mWidth < 0 OrElse mHeight < 0 OrElse _
               CLng(mWidth) * mHeight > .BaseStream.Length - mBitmapBitsOffset Then
                Throw New IO.InvalidDataException("Channel raster dimensions exceed the data in the file.")
            End If

            mBPSL = Me.BytesPerScanLine8Bit(mWidth)
        End With

        ' In the mean the two scale factors nearly cancel: for f pixels all of rate v, mTotal is
        ' v·f·10.76364864·PixArea/43560, and the area term is f·PixArea/4046.9548, so MeanRate
        ' comes out within a hair of v. MeanRate is therefore in effect the pixel-weighted average
        ' of the rate values. Area is PixArea times the counted pixels; XRes and YRes of 2 with
        ' 1000 pixels give 4000.
        Dim PixArea As Double = mXRes * mYRes
        mAreaMult = 43560 / (10.76364864 * PixArea)

        mAreaDivisor = 4046.9548437433946


        ' Only 255 triples are stored, in red, green, blue order; Reserved is set to 255 for each.
        BR.BaseStream.Seek(mColTabOffset, IO.SeekOrigin.Begin)
        For i = 0 To 254
            mColors(i).Red = BR.ReadByte
            mColors(i).Green = BR.ReadByte
            mColors(i).Blue = BR.ReadByte
            mColors(i).Reserved = 255
        Next
        mColors(255).Red = 255
        mColors(255).Green = 255
        mColors(255).Blue = 255

        BR.BaseStream.Seek(mRateArrayOffset, IO.SeekOrigin.Begin)
        For i = 0 To 254
            mValues(i) = BR.ReadDouble
        Next
        Dim BMStr As New IO.MemoryStream
        ' This must run before the statistics loop, because it fills mFrequency. The stream is
        ' left open, since a Bitmap made from a stream keeps reading from it.
        Call CreateBitMapStream(BMStr, BR)
        BMStr.Position = 0
        mBitmap = New Bitmap(BMStr)

        ' Counts and totals are never reset, so a second ReadChannel on the same instance adds to
        ' the first one's results.
        For i = 0 To 254
            If mFrequency(i) > 0 Then
                mMinRate = Math.Min(mValues(i), mMinRate)
                mMaxRate = Math.Max(mValues(i), mMaxRate)
                mTotal += mValues(i) / mAreaMult * mFrequency(i)
                mArea += (PixArea * mFrequency(i))
            End If
        Next

        mMeanRate = mTotal / (mArea / mAreaDivisor)

        mBMBytes = Nothing
    End Sub

    ''' <summary>
    ''' Writes an uncompressed, bottom-up 8-bit BMP: a 14-byte file header, a 40-byte info header
    ''' and a 256 × 4-byte palette, which is why the pixel data starts at 1078.
    ''' </summary>
    Private Sub CreateBitMapStream(ByVal MS As IO.MemoryStream, ByVal BR As IO.BinaryReader)
        Dim BW As New IO.BinaryWriter(MS)
        Dim BMFH As BitmapFileHeader
        Dim BMFI As BitMapInfo

        '# Write the File Header
        BMFH.FileType = 19778  'BM
        ' Width 101 and Height 2 pad each scan line to 104 bytes, so FileSize = 1078 + 208 = 1286.
        BMFH.FileSize = 1078 + (mBPSL * mHeight)
        BMFH.Reserved = 0
        BMFH.Reserved2 = 0
        BMFH.Offset2BMBits = 1078

        BW.Write(BMFH.FileType)
        BW.Write(BMFH.FileSize)
        BW.Write(BMFH.Reserved)
        BW.Write(BMFH.Reserved2)
        BW.Write(BMFH.Offset2BMBits)
        ' Pre-sizing fills the stream with zeros, so the padding bytes at each row end stay zero
        ' when only Width bytes are written.
        MS.SetLength(BMFH.FileSize)
        ''**File Header** DONE

        '# Write the Info Header
        BMFI.HeaderSize = 40
        BMFI.Width = mWidth
        BMFI.Height = mHeight
        BMFI.Planes = 1
        BMFI.BitCount = 8
        BMFI.Compression = 0    '0 = No Compression
        BMFI.SizeImage = 0      'Compression = None; 0 Should be used
        BMFI.xPixelsPerMeter = 0
        BMFI.yPixelsPerMeter = 0
        BMFI.ColorsUsed = 256
        BMFI.ColorsImportant = 256


        BW.Write(BMFI.HeaderSize)
        BW.Write(BMFI.Width)
        BW.Write(BMFI.Height)
        BW.Write(BMFI.Planes)
        BW.Write(BMFI.BitCount)
        BW.Write(BMFI.Compression)
        BW.Write(BMFI.SizeImage)
        BW.Write(BMFI.xPixelsPerMeter)
        BW.Write(BMFI.yPixelsPerMeter)
        BW.Write(BMFI.ColorsUsed)
        BW.Write(BMFI.ColorsImportant)
        ''**Info Header Done***

        '# Write the Palette # RGB is saved as BGR
        For j As Integer = 0 To 255
            ' BMP palette entries are stored as blue, green, red, reserved.
            BW.Write(mColors(j).Blue)
            BW.Write(mColors(j).Green)
            BW.Write(mColors(j).Red)
            BW.Write(mColors(j).Reserved)
        Next
        ''** Done

        '# Start Reading the Bitmap Bits
        BR.BaseStream.Seek(mBitmapBitsOffset, IO.SeekOrigin.Begin)

        '# Read 1 Row of Pixels
        '# Increment FreqTable Index
        '# Write BW.InvertY
        Dim i As Integer
        Dim Tmp(0 To mBPSL - 1) As Byte
        For i = 0 To mHeight - 1
            Tmp = BR.ReadBytes(mWidth)
            For Each b As Byte In Tmp

                ' Every byte value is counted, 255 included; the statistics later read only
                ' indices 0 to 254.
                mFrequency(b) += 1
            Next

            ' A BMP with a positive height stores its bottom row first, so file row i goes to slot
            ' Height - i - 1; with Height 2 and 104-byte lines, row 0 lands at 1182.
            BW.Seek(BMFH.Offset2BMBits + ((mHeight - i - 1) * mBPSL), IO.SeekOrigin.Begin)
            BW.Write(Tmp)
        Next
        ''**DONE WITH BITS

    End Sub

    Private Function BytesPerScanLine8Bit(ByVal WidthIn As Integer) As Integer
        ' Rounds up to a multiple of four: 101 gives 104, and 100 stays 100.
        BytesPerScanLine8Bit = (WidthIn + 3) And Not 3
    End Function


End Class
