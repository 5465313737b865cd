Imports System.IO
''' <summary>
''' Holds the header of a multi-band image file and its bands. The header is written from offset 0
''' and padded with zero bytes so it always ends at byte 4096.
''' </summary>
Public Class GK_MBImage

    Dim FIO As FileStream
    Dim BW As BinaryWriter
    Dim BR As BinaryReader

    Private _FileName As String
    ''' <summary>
    ''' First Int32 of the header. ReadHeaderFromStream overwrites it with the value found in the
    ''' file.
    ''' </summary>
    Private FileVersion As Int32 = 1
    Private _ImageSource As ImgSource
    Private _BandCount As Int32
    Private _ImageExtents As New RasterExtents
    Private _BytesForFutureUse() As Byte

    Private _BandID As New Generic.List(Of Int32) 'Each Band Represents a Different Data Type. This is needed to store statistics per band
    Private _BandContents As New Generic.List(Of BandContents)
    Private _BandOffsets As New Generic.List(Of Int32) 'Band Content Offset in Stream
    Private _ImageBands As New Generic.List(Of GK_ImageBand)

    Private _ImageAcqDate As Date
    Private _ImageAcqTime As DateTime

    ''' <summary>
    ''' Stored in the header as a 4-byte Int32, so these numeric values must stay fixed for files
    ''' already written.
    ''' </summary>
    Public Enum ImgSource As Int32
        LANDSAT5 = 1
        LANDSAT7 = 2
        ASTER = 3
        SPOT = 4
        IRS = 5
    End Enum

    Public Enum BandContents As Int32
        BLUE = 1
        GREEN = 2
        RED = 3
        NIR = 4
        MIDNIR = 5
        THERMAL = 6
        HIGH_NIR = 7
    End Enum

    ''' <summary>
    ''' One band record holds BandID and content (8 bytes), two Doubles (16 bytes) and 176 reserved
    ''' bytes, 200 bytes in all. The pixels follow it.
    ''' </summary>
    Public Class GK_ImageBand
        Private _BandID As Int32
        Private _BandDataContents As BandContents
        Private _MeanPixelValue As Double
        Private _StandardDeviation As Double
        Private _BytesForFutureUse(175) As Byte
        Private _BandData(,) As Byte

        'Gets or sets the band ID
        Public Property BandID() As Integer
            Get
                Return _BandID
            End Get
            Set(ByVal value As Integer)
                _BandID = value
            End Set
        End Property

        'Returns or sets the band mean pixel value
        Public Property MeanPixelValue() As Double
            Get
                Return _MeanPixelValue
            End Get
            Set(ByVal value As Double)
                _MeanPixelValue = value
            End Set
        End Property

        'Returns or sets the image band standard deviation
        Public Property StandardDeviation() As Double
            Get
                Return _StandardDeviation
            End Get
            Set(ByVal value As Double)
                _StandardDeviation = value
            End Set
        End Property

        'Returns or sets band data
        Public Property BandData() As Byte(,)
            Get
                Return _BandData
            End Get
            Set(ByVal value As Byte(,))
                _BandData = value
            End Set
        End Property


        'Writes this band to the end of the output stream
        Public Sub WriteToStream(ByVal BinW As BinaryWriter)
            BinW.Write(_BandID)
            BinW.Write(_BandDataContents)
            BinW.Write(_MeanPixelValue)
            BinW.Write(_StandardDeviation)
            BinW.Write(_BytesForFutureUse)

            Dim a As Int32
            Dim b As Int32

            ' Pixels are written with the first index varying fastest. A 2 x 3 array goes out as
            ' (0,0), (1,0), (0,1), (1,1), (0,2), (1,2).
            For b = 0 To _BandData.GetUpperBound(1)
                For a = 0 To _BandData.GetUpperBound(0)
                    BinW.Write(_BandData(a, b))
                Next
            Next

        End Sub

        'Reads the band from the stream
        Public Sub ReadFromStream(ByVal BinR As BinaryReader)
            _BandID = BinR.ReadInt32
            _BandDataContents = BinR.ReadInt32
            _MeanPixelValue = BinR.ReadDouble
            _StandardDeviation = BinR.ReadDouble
            _BytesForFutureUse = BinR.ReadBytes(176)

            Dim a As Int32
            Dim b As Int32

            ' The band record stores no dimensions. BandData must already be allocated with the
            ' bounds it was written with, and the loop fills it in place.
            For b = 0 To _BandData.GetUpperBound(1)
                For a = 0 To _BandData.GetUpperBound(0)
                    _BandData(a, b) = BinR.ReadByte
                Next
            Next

        End Sub

        'Returns a sub image.
        Public Sub ExtractAreaFromBand(ByVal AOI As RasterExtents)

        End Sub

    End Class

    'Writes a MBImage to File in very efficient manner that is FAST!
    Public Sub WriteHeaderToStream(ByVal FileName As String)
        _FileName = FileName

        ' Only the first call opens the file. OpenOrCreate keeps an existing file's bytes, so
        ' anything past the header is left as it was.
        If FIO Is Nothing Then
            FIO = New FileStream(_FileName, FileMode.OpenOrCreate)
        End If

        If BW Is Nothing Then
            BW = New BinaryWriter(FIO)
        End If

        BW.BaseStream.Seek(0, SeekOrigin.Begin)
        BW.Write(FileVersion)
        BW.Write(_ImageSource)
        ' The band loop below indexes _BandID, _BandContents and _BandOffsets up to BandCount - 1.
        ' Each list must hold at least that many entries.
        BW.Write(BandCount)
        BW.Write(_ImageAcqDate.Year)
        BW.Write(_ImageAcqDate.Month)
        BW.Write(_ImageAcqDate.Day)
        ' The hour and minute come from ImageAcqTime, not ImageAcqDate. Seconds are not stored.
        BW.Write(_ImageAcqTime.Hour)
        BW.Write(_ImageAcqTime.Minute)

        ImageExtents.WriteToStream(BW)

        Dim a As Int32

        For a = 0 To BandCount - 1
            BW.Write(_BandID(a))
            BW.Write(_BandContents(a))
            BW.Write(_BandOffsets(a))
        Next

        'Add Trailing Bytes To Each Header
        _BytesForFutureUse = New Byte(4095 - BW.BaseStream.Position) {}
        ' The padding array above is sized so the header ends at byte 4096. The fixed part is 32
        ' bytes of Int32 fields plus 56 bytes of extents, then 12 bytes per band. With 3 bands
        ' that is 124 bytes, so 3972 padding bytes follow. 334 bands fill the 4096 bytes exactly.
        ' With more, the array bound drops below -1 and the allocation throws.
        BW.Write(_BytesForFutureUse)

    End Sub

    'Reads all MBImage Header Stuff from Stream
    Public Sub ReadHeaderFromStream()
        ' The name comes from the FileName property, so it must be set before calling.
        _FileName = FileName

        If FIO Is Nothing Then
            FIO = New FileStream(_FileName, FileMode.OpenOrCreate)
        End If

        If BR Is Nothing Then
            BR = New BinaryReader(FIO)
        End If

        BR.BaseStream.Seek(0, SeekOrigin.Begin)
        FileVersion = BR.ReadInt32
        _ImageSource = BR.ReadInt32
        _BandCount = BR.ReadInt32
        ' The arguments are read left to right, matching the write order: year, month, day, hour,
        ' minute. The time lands in ImageAcqDate, and ImageAcqTime is not set here.
        _ImageAcqDate = New Date(BR.ReadInt32, BR.ReadInt32, BR.ReadInt32, BR.ReadInt32, BR.ReadInt32, 0)

        ImageExtents.ReadFromStream(BR)

        Dim a As Int32

        ' The three lists are filled afresh with the BandCount entries the header holds.
        _BandID.Clear()
        _BandContents.Clear()
        _BandOffsets.Clear()
        For a = 0 To BandCount - 1
            _BandID.Add(BR.ReadInt32)
            _BandContents.Add(BR.ReadInt32)
            _BandOffsets.Add(BR.ReadInt32)
        Next

    End Sub

    'Returns Or sets Image File Name
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property

    'Returns Specified Image Band
    Default ReadOnly Property ImageBands(ByVal Index As Int32) As GK_ImageBand
        Get
            Return _ImageBands(Index)
        End Get
    End Property

    'Returns or sets the image extents
    Public Property ImageExtents() As RasterExtents
        Get
            Return _ImageExtents
        End Get
        Set(ByVal value As RasterExtents)
            _ImageExtents = value
        End Set
    End Property

    'Returns or sets the number of bands
    Public Property BandCount() As Int32
        Get
            Return _BandCount
        End Get
        Set(ByVal value As Int32)
            _BandCount = value
        End Set
    End Property

    'Returns or sets Band ID
    Public Property BandID(ByVal Index As Int32) As Int32
        Get
            Return _BandID(Index)
        End Get
        Set(ByVal value As Int32)
            _BandID(Index) = value
        End Set
    End Property

    'Returns or sets the band content
    Public Property BandContent(ByVal Index As Int32) As BandContents
        Get
            Return _BandContents(Index)
        End Get
        Set(ByVal value As BandContents)
            _BandContents(Index) = value
        End Set
    End Property

    'Returns or sets Band Offset
    Public Property BandOffset(ByVal Index As Int32) As Int32
        Get
            Return _BandOffsets(Index)
        End Get
        Set(ByVal value As Int32)
            _BandOffsets(Index) = value
        End Set
    End Property

    'Returns or set image acquisition date
    Public Property ImageAcqDate() As Date
        Get
            Return _ImageAcqDate
        End Get
        Set(ByVal value As Date)
            _ImageAcqDate = value
        End Set
    End Property

    'Returns or sets image acquisition time
    Public Property ImageAcqTime() As DateTime
        Get
            Return _ImageAcqTime
        End Get
        Set(ByVal value As DateTime)
            _ImageAcqTime = value
        End Set
    End Property

    'Adds a data band to the image on disk
    Public Sub AddBand(ByVal BandDataID As String, ByVal BandExtents As RasterExtents, ByVal BandData(,) As Byte)

        Dim NewBand As New GK_ImageBand
        ' BandID is an Integer, so BandDataID is converted implicitly. A non-numeric string throws
        ' InvalidCastException.
        NewBand.BandID = BandDataID
        NewBand.BandData = BandData
        _ImageBands.Add(NewBand)
        ' The header lists each band; its offset is known once WriteToDisk places it.
        _BandID.Add(NewBand.BandID)
        _BandContents.Add(Nothing)
        _BandOffsets.Add(0)
        _BandCount = _ImageBands.Count

    End Sub

    'Writes the image to disk in most efficient manner possible
    Public Sub WriteToDisk(ByVal FileName As String)


        WriteHeaderToStream(FileName)
        ' The bands follow the header, which is written again with their offsets.
        For a As Int32 = 0 To BandCount - 1
            _BandOffsets(a) = Convert.ToInt32(BW.BaseStream.Position)
            _ImageBands(a).WriteToStream(BW)
        Next
        WriteHeaderToStream(FileName)
        BW.Close()
        BW = Nothing
        FIO = Nothing

    End Sub


End Class
