' Loads ESRI ASCII grids through Read_ESRI_ASCIIGridToRaster and BIL, BIP or BSQ binary grids
' through LoadBilFIle, each into a GK_RasterLayer. LoadBilFIle runs ReadHDRFIle first. That step
' stores byte order, layout, band count, bits per pixel, band row bytes and the 8-bit null in
' fields, and sets size, resolution and upper-left point on the layer. ReadBILtoRaster then
' decodes the pixels using those fields. Both loaders track the min and max, build the display
' bitmap and value array, and show the progress form held in prgFrm. Fields live on the instance,
' so header settings carry over to the next file read by the same object unless that file's header
' overrides them.
Option Compare Text

Partial Public Class imgBILSupport
    Dim StatsPres As Boolean
    Dim WLDFilePres As Boolean

    Dim ByteOrder As String
    Dim Layout As String
    Dim BandGapBytes As Integer
    Dim BandRowBytes As Integer
    Dim BitsPerPixel As Int16
    Dim BandCount As Int16
    Dim ByteNullVal As Byte
    Dim IntNullVal As Integer

    'Stts
    Dim ChanID As Integer
    Dim Min As Double
    Dim Max As Double
    Dim Mean As Double
    Dim StdDev As Double
    Dim PalFile As String
    Dim prgFrm As frmProgress

    ''' <summary>
    ''' Expects six header lines in fixed order (columns, rows, lower-left X, lower-left Y, cell
    ''' size, NoData), each value the line's last word. Numbers parse with the current culture.
    ''' </summary>
    Public Function Read_ESRI_ASCIIGridToRaster(ByVal ASCFile As String) As GK_RasterLayer
        Dim Ras As New GK_RasterLayer
        Dim TRCnt As Integer
        Dim TCCnt As Integer
        Dim SewNorth As Double
        Dim SewEast As Double
        Dim CellSize As Double
        Dim NoDat As Integer


        Dim sr As New IO.StreamReader(ASCFile, System.Text.Encoding.ASCII)
        ' The header is the first six lines, each a keyword and its value apart by white space.
        Dim TStr(5) As String
        For I As Integer = 0 To 5
            ' An empty separator array splits on any white space; only the last word is kept, so
            ' the keyword itself is never checked.
            Dim Words() As String = sr.ReadLine.Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)
            TStr(I) = Words(Words.Length - 1)
        Next

        '# Get NCols
        TCCnt = CInt(TStr(0))

        '# Get NRows
        TRCnt = CInt(TStr(1))

        '# Get LLX
        SewEast = CSng(TStr(2))

        '# Get LLY
        SewNorth = CSng(TStr(3))

        '# Get CellSize
        CellSize = CSng(TStr(4))

        '# Get NoData
        NoDat = CInt(TStr(5))

        ' The same reader goes on at the data. The data is split on spaces and line breaks, so
        ' rows written with a leading space (as GDAL writes them) give no empty tokens.
        ShowProgress("Loading ASCII Grid")

        Dim AData() As String = sr.ReadToEnd.Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        ' CLng keeps the cell count from overflowing Int32, and tokens past Cols × Rows are
        ' ignored. The progress form is already showing, so it is hidden before the throw.
        If TCCnt < 0 OrElse TRCnt < 0 OrElse CLng(TCCnt) * TRCnt > AData.Length Then
            Call HideProgress()
            Throw New IO.InvalidDataException("Grid dimensions exceed the data in the file.")
        End If
        Dim MinVal As Single = Single.MaxValue
        Dim MaxVal As Single = Single.MinValue
        Dim iC As Integer
        Dim iR As Integer
        Dim RVals(0 To TCCnt - 1, 0 To TRCnt - 1) As Single
        For iR = 0 To TRCnt - 1
            For iC = 0 To TCCnt - 1
                ' Tokens run row by row from the top row; with 3 columns, row 1 column 2 is token
                ' 5. RVals is indexed (column, row).
                RVals(iC, iR) = CSng(AData(TCCnt * iR + iC))
                ' The comparison is numeric, so a NoData of -9999 matches cells written as -9999
                ' or -9999.0. Null cells are kept out of MinVal and MaxVal; if every cell is null,
                ' those stay at Single.MaxValue and Single.MinValue.
                If RVals(iC, iR) = NoDat Then
                    RVals(iC, iR) = SingleNullVal
                Else
                    MinVal = Math.Min(RVals(iC, iR), MinVal)
                    MaxVal = Math.Max(RVals(iC, iR), MaxVal)
                End If
            Next
            prgFrm.ProgressBar1.Value = CInt((iR / TRCnt) * 100)
        Next

        Call HideProgress()

        AData = Nothing

        With Ras
            .RasterVals = RVals
            .XResolution = CellSize
            .YResolution = CellSize
            .RasterHeight = TRCnt
            .RasterWidth = TCCnt
            .UpperLeftX = SewEast
            ' The header gives the lower-left corner, so the top edge adds the grid height: Y
            ' 1000, cell size 10 and 50 rows give 1500.
            .UpperLeftY = SewNorth + (.YResolution * .RasterHeight)
            .LowerRightX = .UpperLeftX + (.XResolution * .RasterWidth)
            .LowerRightY = SewNorth

            .LayerName = ASCFile
            .Units = ""
            .CanGetValue = True
            .emBitmap = Create8BitBitmapFromSingleArray(.RasterVals, MinVal, MaxVal, False)

            .MinValue = MinVal
            .MaxValue = MaxVal
            .DecimalPrecision = 1

            .BandCount = 1
            .BandOrder(0) = 1
            .BandOrder(1) = 0
            .BandOrder(2) = 0
            .CalcImageValueArray(MinVal, MaxVal)
            .Visible = True

            .RasterSource = Structures.LayerSource.ESRI_ASC_GRID

            .IsDirty = False

        End With

        Return Ras

    End Function

    ''' <summary>
    ''' Reads key-value pairs from the .HDR file beside the BIL file. Each line is split on LF,
    ''' trimmed and split on spaces and tabs; lines of one character or less are skipped. Keys
    ''' match case-insensitively, and unknown keys are ignored.
    ''' </summary>
    Private Function ReadHDRFIle(ByVal BilFile As String, ByVal DestRas As GK_RasterLayer) As Boolean


        Dim fs As IO.FileStream
        Dim sr As IO.StreamReader
        Dim AllString As String = ""
        Dim SSepck As String
        Dim bits() As String = Nothing
        Dim LineParts() As String = Nothing
        Dim Params() As String = Nothing
        Dim Values() As String = Nothing
        Dim CrLbl As String = ""

        '# Open HDR File
        fs = New IO.FileStream(IO.Path.ChangeExtension(BilFile, ".HDR"), IO.FileMode.Open)
        sr = New IO.StreamReader(fs)

        '# Parse Lines.
        AllString = sr.ReadToEnd
        ' Lines are split on LF only; the Trim below removes any trailing CR.
        bits = AllString.Split(CChar(vbLf))
        Dim ci As Integer
        For ci = 0 To bits.Length - 1
            If bits(ci).Length > 1 Then
                ' Entries are stored at their line index, so skipped lines leave Nothing slots
                ' that the key loop treats as unknown. Each kept line needs at least two words,
                ' since LineParts(1) is read.
                If Params Is Nothing Then
                    ReDim Params(0 To 0)
                    ReDim Values(0 To 0)
                Else
                    ReDim Preserve Params(0 To bits.Length - 1)
                    ReDim Preserve Values(0 To bits.Length - 1)
                End If

                AllString = bits(ci).Trim
                SSepck = " " & vbTab

                LineParts = ParseLine(AllString, SSepck)

                Params(ci) = LineParts(0)
                Values(ci) = LineParts(1)
            End If
        Next

        Try
            sr.Close()
            fs.Close()
        Catch ex As Exception
            'Ignore
        End Try

        For ci = 0 To Params.Length - 1
            If Params(ci) Is Nothing Then
                CrLbl = " "
            Else
                CrLbl = Params(ci).ToUpper
            End If
            ' Keys are applied in file order. NODATA is used only when an earlier line has already
            ' set NBITS to 8. Otherwise ByteNullVal keeps its previous value, which is 0 on a new
            ' instance, so 8-bit zero cells then read as null.
            Select Case CrLbl
                Case "BYTEORDER"
                    ByteOrder = Values(ci)
                Case "LAYOUT"
                    Layout = Values(ci)
                Case "NROWS"
                    DestRas.RasterHeight = CInt(Values(ci))
                Case "NCOLS"
                    DestRas.RasterWidth = CInt(Values(ci))
                Case "NBANDS"
                    BandCount = CShort(Values(ci))
                Case "NBITS"
                    BitsPerPixel = CShort(Values(ci))
                Case "BANDROWBYTES"
                    BandRowBytes = CInt(Values(ci))
                Case "BANDGAPBYTES"
                    BandGapBytes = CInt(Values(ci))
                Case "XDIM"
                    ' CInt and CDbl parse with the current culture and throw on text that does not
                    ' convert.
                    DestRas.XResolution = CDbl(Values(ci))
                Case "YDIM"
                    ' Stored as a positive size; later corner calculations subtract it to move
                    ' south.
                    DestRas.YResolution = Math.Abs(CDbl(Values(ci)))
                Case "ULXMAP"
                    DestRas.UpperLeftX = CDbl(Values(ci))
                Case "ULYMAP"
                    DestRas.UpperLeftY = CDbl(Values(ci))
                Case "NODATA"
                    If BitsPerPixel = 8 Then
                        ByteNullVal = CByte(Values(ci))
                    End If
            End Select
        Next

        Return True

    End Function


    Public Function LoadBilFIle(ByVal BilFIle As String, ByVal ColorTabName As String) As GK_RasterLayer
        Dim tRaster As New GK_RasterLayer

        PalFile = ColorTabName

        '# Read the HDR file
        Call ReadHDRFIle(BilFIle, tRaster)

        '# Determine if the stats file is 
        '# present and read if its there
        Call ReadBilStats(BilFIle, tRaster)

        '# Determine if the prj file is 
        '# present and read if its there 
        Call ReadProjInfo(BilFIle, tRaster)

        Call ReadBILtoRaster(BilFIle, tRaster)

        Return tRaster

    End Function

    ''' <summary>
    ''' Reads the first band of the BIL/BIP/BSQ pixel file into DestRas as cell values, laid out
    ''' by the header fields ReadHDRFIle has set (NBITS 8 = Byte, 16 = Int16, 32 = Single; BYTEORDER
    ''' M is big-endian). ULXMAP/ULYMAP name the centre of the upper-left cell, so the corner is
    ''' half a cell out from it. 8-bit cells equal to NODATA become the null value 1.70141E+38.
    ''' </summary>
    Private Function ReadBILtoRaster(ByVal BilFile As String, ByVal DestRas As GK_RasterLayer) As Boolean
        Dim Cols As Integer = DestRas.RasterWidth
        Dim Rows As Integer = DestRas.RasterHeight
        ' NBITS of 8, 16 and 32 give 1, 2 and 4 bytes per cell.
        Dim BytesPerPix As Integer = BitsPerPixel \ 8
        If BandCount < 1 Then BandCount = 1
        If Layout Is Nothing OrElse Layout = "" Then Layout = "BIL"
        ' Header defaults: one band row is a row of pixels, bands follow each other without gaps.
        Dim RowBytes As Integer = BandRowBytes
        If RowBytes = 0 Then RowBytes = Cols * BytesPerPix

        Dim AllBytes() As Byte = IO.File.ReadAllBytes(BilFile)
        ' Any ByteOrder value beginning with M counts as big-endian; a missing value means
        ' little-endian.
        Dim BigEndian As Boolean = (ByteOrder IsNot Nothing AndAlso ByteOrder.StartsWith("M"))
        Dim MinVal As Single = Single.MaxValue
        Dim MaxVal As Single = Single.MinValue
        Dim RVals(0 To Cols - 1, 0 To Rows - 1) As Single
        Dim PixBytes(0 To 3) As Byte

        ShowProgress("Loading BIL File")
        For iR As Integer = 0 To Rows - 1
            For iC As Integer = 0 To Cols - 1
                Dim Offset As Long
                ' Only the first band is read. With 100 columns, 2-byte cells and 3 bands, row 2
                ' column 5 sits at 2 × 200 × 3 + 10 = 1210 in BIL, 205 × 3 × 2 = 1230 in BIP, and
                ' 205 × 2 = 410 in BSQ.
                Select Case Layout.ToUpper
                    Case "BIP"
                        Offset = (CLng(iR) * Cols + iC) * BandCount * BytesPerPix
                    Case "BSQ"
                        Offset = (CLng(iR) * Cols + iC) * BytesPerPix
                    Case Else
                        Offset = CLng(iR) * RowBytes * BandCount + CLng(iC) * BytesPerPix
                End Select
                Array.Copy(AllBytes, Offset, PixBytes, 0, BytesPerPix)
                ' BitConverter reads in the machine's byte order, so big-endian cells are reversed
                ' first to match a little-endian machine.
                If BigEndian Then Array.Reverse(PixBytes, 0, BytesPerPix)
                Dim Val As Single
                Select Case BitsPerPixel
                    Case 8
                        Val = PixBytes(0)
                        ' Only 8-bit cells are compared with the header NODATA; 16-bit and float
                        ' cells become null only if they already equal SingleNullVal.
                        If PixBytes(0) = ByteNullVal Then Val = SingleNullVal
                    Case 16
                        Val = BitConverter.ToInt16(PixBytes, 0)
                    Case Else
                        Val = BitConverter.ToSingle(PixBytes, 0)
                End Select
                RVals(iC, iR) = Val
                If Val <> SingleNullVal Then
                    MinVal = Math.Min(Val, MinVal)
                    MaxVal = Math.Max(Val, MaxVal)
                End If
            Next
            prgFrm.ProgressBar1.Value = CInt((iR / Rows) * 100)
        Next
        Call HideProgress()

        With DestRas
            .RasterVals = RVals
            ' ULXMAP 1000.5 with XDIM 1 gives a left edge of 1000, and ULYMAP 2000.5 with YDIM 1
            ' gives a top edge of 2001.
            .UpperLeftX = .UpperLeftX - .XResolution / 2
            .UpperLeftY = .UpperLeftY + .YResolution / 2
            .LowerRightX = .UpperLeftX + (.XResolution * .RasterWidth)
            .LowerRightY = .UpperLeftY - (.YResolution * .RasterHeight)

            .LayerName = BilFile
            .Units = ""
            .CanGetValue = True
            .emBitmap = Create8BitBitmapFromSingleArray(.RasterVals, MinVal, MaxVal, False)
            .MinValue = MinVal
            .MaxValue = MaxVal
            .DecimalPrecision = 1

            .BandCount = 1
            .BandOrder(0) = 1
            .BandOrder(1) = 0
            .BandOrder(2) = 0
            .CalcImageValueArray(MinVal, MaxVal)
            ' A palette file, when given, is loaded after the value array is built.
            If PalFile IsNot Nothing AndAlso PalFile <> "" Then .LoadColorPalFromFile(PalFile)
            .Visible = True
            .RasterSource = Structures.LayerSource.ESRIBIL
            .IsDirty = False
        End With

        Return True
    End Function

    ''' <summary>
    ''' Reads the .stx file beside the BIL file as space-separated words and keeps the first five in
    ''' this object's fields, as channel number, minimum, maximum, mean and standard deviation. The
    ''' layer is not changed. When the file is absent it returns False without reading, and the
    ''' local StatsPres hides the field of the same name.
    ''' </summary>
    Private Function ReadBilStats(ByVal BilFile As String, _
                                  ByVal DestRas As GK_RasterLayer) As Boolean
        Dim StatsPres As Boolean = False
        Dim StatsFI As New IO.FileInfo(IO.Path.ChangeExtension(BilFile, ".stx"))
        Dim StatsFS As IO.FileStream
        Dim StatsSR As IO.StreamReader
        Dim AllFile As String

        If StatsFI.Exists = True Then StatsPres = True
        If Not StatsPres Then Return False

        StatsFS = New IO.FileStream(IO.Path.ChangeExtension(BilFile, ".stx"), IO.FileMode.Open)
        StatsSR = New IO.StreamReader(StatsFS)
        AllFile = StatsSR.ReadToEnd
        Dim Params() As String = ParseLine(AllFile, " ")
        ChanID = CInt(Params(0))
        Min = CDbl(Params(1))
        Max = CDbl(Params(2))
        Mean = CDbl(Params(3))
        StdDev = CDbl(Params(4))

        Try
            StatsSR.Close()
            StatsFS.Close()
        Catch ex As Exception

        End Try

        Return StatsPres

    End Function

    ''' <summary>
    ''' Reports whether a .prj file sits beside the BIL file. Its lines are split into key and value
    ''' words held in local arrays, and DestRas is not changed.
    ''' </summary>
    Private Function ReadProjInfo(ByVal BilFile As String, _
                                   ByVal DestRas As GK_RasterLayer) As Boolean


        Dim ProjPres As Boolean
        Dim AllString As String
        Dim Params() As String = Nothing
        Dim VAlues() As String = Nothing

        If New IO.FileInfo(IO.Path.ChangeExtension(BilFile, ".prj")).Exists = True Then

            Dim ProjFS As New IO.FileStream(IO.Path.ChangeExtension(BilFile, ".prj"), _
                                            IO.FileMode.Open)
            Dim ProjSR As New IO.StreamReader(ProjFS)
            Dim LineParts() As String
            AllString = ProjSR.ReadToEnd
            Dim bits() As String = AllString.Split(CChar(vbLf))
            Dim ci As Integer
            For ci = 0 To bits.Length - 1
                If bits(ci).Length > 1 Then
                    If Params Is Nothing Then
                        ReDim Params(0 To 0)
                        ReDim VAlues(0 To 0)
                    Else
                        ReDim Preserve Params(0 To bits.Length - 1)
                        ReDim Preserve VAlues(0 To bits.Length - 1)

                        ' Drops the last character of each line, the CR of a CRLF ending. The
                        ' first qualifying line only sizes the arrays and is never split.
                        AllString = bits(ci).Substring(0, bits(ci).Length - 1)
                        LineParts = ParseLine(AllString, " ")

                        Params(ci) = LineParts(0)
                        If LineParts.Length > 1 Then VAlues(ci) = LineParts(1)
                    End If
                End If
            Next

            ProjPres = True
        Else
            ProjPres = False
        End If

        Return ProjPres

    End Function
    ''' <summary>
    ''' Reads a six-line world file beside the BIL file: X size, two integer cell offsets, Y size
    ''' (made positive), then upper-left X and Y. The offsets shift the upper-left corner by whole
    ''' cells; offset 2, X size 30 and X 1000 give 1060. RasterWidth and RasterHeight must already
    ''' be set for the lower-right corner. The stream opens whether or not the file exists, so a
    ''' missing file throws instead of returning False.
    ''' </summary>
    Private Function ReadWorldFile(ByVal BilFile As String, _
                                    ByVal DestRas As GK_RasterLayer) As Boolean
        Dim WrldFlPres As Boolean = False
        Dim WldFI As New IO.FileInfo(IO.Path.ChangeExtension(BilFile, ".blw"))

        If WldFI.Exists = True Then WrldFlPres = True

        Dim WldFS As New IO.FileStream(IO.Path.ChangeExtension(BilFile, ".blw"), _
                                       IO.FileMode.Open)
        Dim WldSR As New IO.StreamReader(WldFS)
        Dim DblX As Integer
        Dim DblY As Integer

        DestRas.XResolution = CDbl(WldSR.ReadLine)
        DblX = CInt(WldSR.ReadLine)
        DblY = CInt(WldSR.ReadLine)
        DestRas.YResolution = Math.Abs(CDbl(WldSR.ReadLine))
        DestRas.UpperLeftX = CDbl(WldSR.ReadLine)
        DestRas.UpperLeftY = CDbl(WldSR.ReadLine)
        DestRas.UpperLeftX = DestRas.UpperLeftX + (DblX * DestRas.XResolution)
        DestRas.UpperLeftY = DestRas.UpperLeftY + (DblY * DestRas.YResolution)
        DestRas.LowerRightX = DestRas.UpperLeftX + (DestRas.RasterWidth * DestRas.XResolution)
        DestRas.LowerRightY = DestRas.UpperLeftY + (DestRas.RasterHeight * DestRas.YResolution)
        Try
            WldFS.Close()
            WldSR.Close()
        Catch ex As Exception
        End Try

        Return WrldFlPres

    End Function

    Private Function ParseLine(ByVal InS As String, _
                                ByVal ParseChar As String) As String()
        Dim AllBits() As String
        Dim b As Integer
        Dim Params() As String = Nothing

        ' Splits on any character of ParseChar and drops empty pieces, so "NROWS \t 480" with " "
        ' & vbTab gives {"NROWS", "480"}. Returns Nothing when no piece is non-empty.
        AllBits = InS.Split(ParseChar.ToCharArray())
        For b = 0 To AllBits.Length - 1
            If AllBits(b) <> "" Then
                If Params Is Nothing Then
                    ReDim Params(0 To 0)
                Else
                    ReDim Preserve Params(0 To Params.Length)
                End If

                Params(Params.Length - 1) = AllBits(b)
            End If
        Next

        Return Params
    End Function

    Private Sub ShowProgress(ByVal Operation As String)
        prgFrm = New frmProgress
        ' Centres the form on the primary screen's working area; a working height of 1040 and a
        ' form height of 120 give Top 460. DoEvents lets the form paint before the long load.
        prgFrm.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - (prgFrm.Height / 2))
        prgFrm.Left = CInt((Screen.PrimaryScreen.WorkingArea.Width / 2) - (prgFrm.Width / 2))
        prgFrm.Show()
        prgFrm.Label1.Text = Operation
        Application.DoEvents()
    End Sub

    Private Sub HideProgress()
        prgFrm.Hide()
        ' prgFrm is cleared here, so progress bar updates only work between ShowProgress and
        ' HideProgress.
        prgFrm = Nothing
        Application.DoEvents()
    End Sub

End Class
