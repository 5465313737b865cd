' Computes per-pixel raster products from bitmap buffers and also buffers selected drawing objects
' into a new polygon layer. Three raster methods share one pattern. Each locks the input (and an
' optional mask) and copies the bytes into managed arrays. It writes one Single per pixel into a
' caller-allocated OutArray and tracks MinVal and MaxVal over valid pixels. It then stretches
' those values into an 8bpp grayscale bitmap. ShowProgress must run before the pixel loops,
' because they update prgFrm every row, and CloseProgress after them. SingleNullVal and
' ByteNullVal mark no-data in the array and in the output image. The buffering path reads
' SelectedDrawingObjects and DrawingCollection, then adds, saves and announces the new layer.
Imports System.Math
Imports DevComponents.DotNetBar
Imports System.Windows.Forms
Imports GK_GDAL
Imports DevComponents.DotNetBar.Super
Imports BitMiracle.LibTiff.Classic
Imports System.Collections.Generic
Imports Google.KML
Imports OSGeo
Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl
#Region "Members"
#End Region
    ''' <summary>
    ''' Computes the enhanced vegetation index from three channels of a 24bpp view of InBMP. Each
    ''' value goes to OutArray(column, row), MinVal and MaxVal return the range of valid values, and
    ''' the function returns a grayscale image stretched over that range. OutArray must already be
    ''' at least Width by Height; it is never resized here. The three offsets are byte positions
    ''' inside a 3-byte pixel, and in a Format24bppRgb buffer blue sits at 0, green at 1 and red at
    ''' 2.
    ''' </summary>
    Private Function EVICreate(ByVal InBMP As Bitmap, ByRef MinVal As Single, ByRef MaxVal As Single, ByVal NIROffset As Integer, ByVal REDColorOffset As Integer, ByVal BLUEColorOffset As Integer, ByRef OutArray(,) As Single, Optional ByVal MaskBitmap As Bitmap = Nothing) As Bitmap
        ' Create an array of Single for the NDVI image first...
        ' then a bitmap to return.
        EVICreate = New Bitmap(InBMP.Width, InBMP.Height, Imaging.PixelFormat.Format8bppIndexed)

        Dim X As Integer
        Dim NIRValue As Single
        Dim RedValue As Single
        Dim BlueValue As Single
        Dim EVIValue As Single
        Dim bmData As System.Drawing.Imaging.BitmapData
        Dim bmBits() As Byte

        'This variable has to be a constant from a weight of 1 to 6
        'A weight of 1 is the default CV for a multispectral image, however higher
        'values (up to a value of 6) should be tested for each image and climate.
        Dim v As Single = 1
        ' With v, Soil, c1 and c2 the index is 2.5 × (NIR − Red) / (1 + NIR + 6·Red − 7.5·Blue).
        Dim Soil As Single = 6
        Dim c1 As Single = 7.5
        Dim c2 As Single = 2.5

        ' The progress form must exist before the loop, because each finished row writes to
        ' prgFrm.ProgressBar1.
        ShowProgress("Calculating EVI", MapPicture)

        ' Starting at opposite infinities lets the first valid pixel set both bounds; if no pixel
        ' is valid, both stay infinite.
        MaxVal = Single.NegativeInfinity
        MinVal = Single.PositiveInfinity

        Dim MDat As System.Drawing.Imaging.BitmapData = Nothing
        Dim SBits() As Byte = Nothing
        ' The mask is always locked as 24bpp, whatever its stored format, so mask indexing below
        ' uses 3 bytes per pixel and the mask's own stride. The mask must be at least as large as
        ' InBMP, or the index runs past SBits.
        If (MaskBitmap IsNot Nothing) Then
            MDat = MaskBitmap.LockBits(New System.Drawing.Rectangle(0, 0, MaskBitmap.Width, MaskBitmap.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            Dim scan0 As IntPtr = MDat.Scan0
            Dim stride As Int32 = MDat.Stride
            Dim Bytes As Int32 = stride * MDat.Height
            ReDim SBits(Bytes - 1)
            Runtime.InteropServices.Marshal.Copy(scan0, SBits, 0, Bytes)
        End If

        ' Locking with Format24bppRgb makes GDI+ present any input as 3-byte pixels, so E * 3 and
        ' the byte offsets hold for every input format. The copy includes the padding at the end
        ' of each row.
        bmData = InBMP.LockBits(New System.Drawing.Rectangle(0, 0, InBMP.Width, InBMP.Height), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format24bppRgb)
        Dim Scan As IntPtr = bmData.Scan0
        Dim Stri As Int32 = bmData.Stride
        Dim Byts As Int32 = Stri * bmData.Height
        ReDim bmBits(Byts - 1)
        Runtime.InteropServices.Marshal.Copy(Scan, bmBits, 0, Byts)

        Dim E As Integer
        Dim PInd, SPInd As Integer
        For X = 0 To InBMP.Height - 1
            For E = 0 To InBMP.Width - 1
                ' A row starts at X * Stride, because the stride can exceed Width * 3 due to row
                ' padding. With stride 300, pixel E = 10 on row X = 2 starts at 600 + 30 = 630.
                PInd = X * bmData.Stride + (E * 3)
                RedValue = bmBits(PInd + REDColorOffset)
                NIRValue = bmBits(PInd + NIROffset)
                BlueValue = bmBits(PInd + BLUEColorOffset)
                ' Without a mask, the values read above stand. With a mask, a zero green byte
                ' (offset 1) at the same pixel of the mask blanks all three bands.
                If MaskBitmap Is Nothing Then
                    PInd = X * bmData.Stride + (E * 3)
                    RedValue = bmBits(PInd + REDColorOffset)
                    NIRValue = bmBits(PInd + NIROffset)
                    BlueValue = bmBits(PInd + BLUEColorOffset)
                Else
                    SPInd = (X * MDat.Stride) + (E * 3) + 1
                    If (SBits(SPInd) = Nothing) Then
                        NIRValue = Nothing
                        RedValue = Nothing
                        BlueValue = Nothing
                    End If
                End If

                ' Nothing compares to a Single as 0, so a pixel becomes no-data when any band
                ' reads 0 (which includes every masked pixel) or when the denominator is exactly
                ' zero. Such pixels get SingleNullVal and take no part in MinVal or MaxVal.
                If NIRValue = Nothing Or RedValue = Nothing Or BlueValue = Nothing Or (v + NIRValue + Soil * RedValue - c1 * BlueValue) = 0 Then
                    EVIValue = SingleNullVal
                Else
                    ' Example: NIR 200, Red 50, Blue 30 gives a denominator of 1 + 200 + 300 − 225
                    ' = 276, so the value is 2.5 × 150 / 276 ≈ 1.359.
                    EVIValue = c2 * ((NIRValue - RedValue) / (v + NIRValue + Soil * RedValue - c1 * BlueValue))
                    If EVIValue > MaxVal Then
                        MaxVal = EVIValue
                    End If
                    If EVIValue < MinVal Then
                        MinVal = EVIValue
                    End If
                End If
                ' OutArray is indexed column first and row second, the reverse of the loop
                ' nesting.
                OutArray(E, X) = EVIValue
            Next E
            ' The percentage comes from the number of finished rows. DoEvents lets the bar repaint
            ' and the form handle messages, so other event handlers can run while this method is
            ' mid-way.
            prgFrm.ProgressBar1.Value = Convert.ToInt32((X / InBMP.Height) * 100)
            Call Application.DoEvents()
        Next X

        CloseProgress()
        ' The input and the mask are unlocked before the output is touched. SBits is never copied
        ' back, so the mask bitmap is left unchanged.
        InBMP.UnlockBits(bmData)
        If (MaskBitmap IsNot Nothing) Then
            MaskBitmap.UnlockBits(MDat)
        End If
        ' The output bytes are copied into a managed array, filled there and written back in one
        ' copy at the end.
        Dim outdat As System.Drawing.Imaging.BitmapData = EVICreate.LockBits(New Rectangle(0, 0, EVICreate.Width, EVICreate.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
        Dim Pal As Imaging.ColorPalette = EVICreate.Palette
        Dim ScanS As IntPtr = outdat.Scan0
        Dim Strid As Int32 = outdat.Stride
        Dim Bytess As Int32 = Strid * outdat.Height
        Dim Arrayb() As Byte
        ReDim Arrayb(Bytess - 1)

        Runtime.InteropServices.Marshal.Copy(ScanS, Arrayb, 0, Bytess)

        ' Builds a linear grey ramp, so byte value n shows as grey level n, with entry 255 white.
        For E = 0 To 255
            Pal.Entries(E) = Color.FromArgb(E, E, E)
        Next E

        Pal.Entries(255) = Color.FromArgb(255, 255, 255)

        EVICreate.Palette = Pal
        Dim ByteValue As Byte
        Dim ArrayValue As Double
        Dim Inters As Double
        ' Dividing by 254 maps valid values onto 0..254. Example: MinVal −0.5 and MaxVal 2.04 give
        ' Inters 0.01, so 1.359 maps to (1.859) / 0.01 ≈ 185.9, which becomes 186.
        Inters = (MaxVal - MinVal) / 254.0F

        ' When every valid value is equal, Inters is zero and the stretch is skipped. The output
        ' then keeps the bytes it was copied with from the new bitmap.
        If Inters <> 0.0 Then
            For X = 0 To InBMP.Height - 1
                For E = 0 To InBMP.Width - 1
                    ArrayValue = OutArray(E, X)
                    ' No-data pixels get ByteNullVal rather than a stretched level.
                    If ArrayValue = SingleNullVal Then
                        ByteValue = ByteNullVal
                        PInd = X * outdat.Stride + E
                        Arrayb(PInd) = ByteValue
                    Else

                        ' Clamping keeps the quotient inside 0..254, because Convert.ToByte throws
                        ' for values that round outside 0..255.
                        If ArrayValue > MaxVal Then
                            ArrayValue = MaxVal
                        End If

                        If ArrayValue < MinVal Then
                            ArrayValue = MinVal
                        End If

                        ' Convert.ToByte rounds to the nearest integer, with ties going to even,
                        ' so MaxVal itself maps to exactly 254.
                        ByteValue = Convert.ToByte((ArrayValue - MinVal) / Inters)
                        PInd = X * outdat.Stride + E
                        Arrayb(PInd) = ByteValue
                    End If
                Next E
            Next X
        End If

        ' The filled buffer is copied back before UnlockBits, because only unlocking commits the
        ' bytes to the bitmap.
        Runtime.InteropServices.Marshal.Copy(Arrayb, 0, ScanS, (Bytess))
        EVICreate.UnlockBits(outdat)
    End Function
    ''' <summary>
    ''' Copies one channel of InBMP unchanged into OutArray and returns a stretched grayscale image,
    ''' under the same contract as EVICreate. It branches on the input's real pixel format, and only
    ''' 24bppRgb, 32bppArgb and 48bppRgb are handled. For any other format, OutArray is not written,
    ''' MinVal and MaxVal stay infinite, and the stretch guard below skips all pixels. ChannelOffset
    ''' counts bytes in the 8-bit formats and 16-bit samples in 48bpp.
    ''' </summary>
    Private Function SingleBandCreate(ByVal InBMP As Bitmap, ByRef MinVal As Single, ByRef MaxVal As Single, ByVal ChannelOffset As Integer, ByRef OutArray(,) As Single, Optional ByVal MaskBitmap As Bitmap = Nothing) As Bitmap
        ' Create an array of Single for the image first...
        ' then a bitmap to return.
        SingleBandCreate = New Bitmap(InBMP.Width, InBMP.Height, Imaging.PixelFormat.Format8bppIndexed)

        Dim X As Integer
        Dim ChannelValue As Single
        Dim bmData As System.Drawing.Imaging.BitmapData

        ' Must precede the loops, which write to prgFrm on every row.
        ShowProgress("Creating Image", MapPicture)

        MaxVal = Single.NegativeInfinity
        MinVal = Single.PositiveInfinity

        Dim MDat As System.Drawing.Imaging.BitmapData = Nothing
        Dim SBits() As Byte = Nothing
        ' The mask is locked as 24bpp in every case, so its index below always uses E * 3, even
        ' when the input uses 4 bytes or 16-bit samples per pixel.
        If (MaskBitmap IsNot Nothing) Then
            MDat = MaskBitmap.LockBits(New Rectangle(0, 0, MaskBitmap.Width, MaskBitmap.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            Dim scan0 As IntPtr = MDat.Scan0
            Dim stride As Int32 = MDat.Stride
            Dim Bytes As Int32 = stride * MDat.Height
            ReDim SBits(Bytes - 1)
            Runtime.InteropServices.Marshal.Copy(scan0, SBits, 0, Bytes)
        End If

        Dim E As Integer
        Dim PInd, SPInd As Integer
        ' Each case locks the input in its own format, so no conversion happens and the pixel size
        ' differs per case.
        Select Case InBMP.PixelFormat
            Case Imaging.PixelFormat.Format24bppRgb
                bmData = InBMP.LockBits(New System.Drawing.Rectangle(0, 0, InBMP.Width, InBMP.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                Dim Scan0 As IntPtr = bmData.Scan0
                Dim Stride As Int32 = bmData.Stride
                Dim Bytes As Int32 = Stride * bmData.Height
                Dim Inbits(Bytes - 1) As Byte
                Runtime.InteropServices.Marshal.Copy(Scan0, Inbits, 0, Bytes)

                For X = 0 To InBMP.Height - 1
                    For E = 0 To InBMP.Width - 1
                        ' 24bpp: 3 bytes per pixel, with blue, green and red at offsets 0, 1 and
                        ' 2.
                        PInd = X * bmData.Stride + (E * 3)
                        ChannelValue = Inbits(PInd + ChannelOffset)
                        If MaskBitmap Is Nothing Then
                            PInd = X * bmData.Stride + (E * 3)
                            ChannelValue = Inbits(PInd + ChannelOffset)
                        Else
                            ' A zero green byte in the mask marks the pixel as excluded.
                            SPInd = (X * MDat.Stride) + (E * 3) + 1
                            If (SBits(SPInd) = Nothing) Then
                                ChannelValue = Nothing
                            End If
                        End If

                        ' A channel reading of 0 is treated exactly like a masked pixel. It is
                        ' stored as SingleNullVal, and Continue For skips the min and max update.
                        If ChannelValue = Nothing Then
                            OutArray(E, X) = SingleNullVal
                            Continue For
                        End If

                        OutArray(E, X) = ChannelValue

                        ' Only non-null stored values reach the range tracking.
                        If OutArray(E, X) > MaxVal Then
                            MaxVal = OutArray(E, X)
                        End If
                        If OutArray(E, X) < MinVal Then
                            MinVal = OutArray(E, X)
                        End If
                    Next E
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((X / InBMP.Height) * 100)
                    Call Application.DoEvents()
                Next X
                InBMP.UnlockBits(bmData)
            ' 32bppArgb: 4 bytes per pixel, in memory order blue, green, red, alpha, so
            ' ChannelOffset runs 0..3.
            Case Imaging.PixelFormat.Format32bppArgb
                bmData = InBMP.LockBits(New System.Drawing.Rectangle(0, 0, InBMP.Width, InBMP.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppArgb)
                Dim Scan0 As IntPtr = bmData.Scan0
                Dim Stride As Int32 = bmData.Stride
                Dim Bytes As Int32 = Stride * bmData.Height
                Dim btInbits(Bytes - 1) As Byte
                Runtime.InteropServices.Marshal.Copy(Scan0, btInbits, 0, Bytes)

                For X = 0 To InBMP.Height - 1
                    For E = 0 To InBMP.Width - 1
                        ' Pixels are 4 bytes apart here, but the mask index below still steps by
                        ' 3.
                        PInd = X * bmData.Stride + (E * 4)
                        ChannelValue = btInbits(PInd + ChannelOffset)
                        If MaskBitmap Is Nothing Then
                            PInd = X * bmData.Stride + (E * 4)
                            ChannelValue = btInbits(PInd + ChannelOffset)
                        Else
                            SPInd = (X * MDat.Stride) + (E * 3) + 1
                            If (SBits(SPInd) = Nothing) Then
                                ChannelValue = Nothing
                            End If
                        End If

                        If ChannelValue = Nothing Then
                            OutArray(E, X) = SingleNullVal
                            Continue For
                        End If

                        OutArray(E, X) = ChannelValue

                        If OutArray(E, X) > MaxVal Then
                            MaxVal = OutArray(E, X)
                        End If
                        If OutArray(E, X) < MinVal Then
                            MinVal = OutArray(E, X)
                        End If
                    Next E
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((X / InBMP.Height) * 100)
                    Call Application.DoEvents()
                Next X
                InBMP.UnlockBits(bmData)
            ' 48bpp: the buffer is copied as Int16, so Bytes here counts 16-bit samples, not
            ' bytes.
            Case Imaging.PixelFormat.Format48bppRgb
                bmData = InBMP.LockBits(New System.Drawing.Rectangle(0, 0, InBMP.Width, InBMP.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format48bppRgb)
                Dim Scan0 As IntPtr = bmData.Scan0
                Dim Stride As Int32 = bmData.Stride
                ' Stride / 2 is a floating division converted back to Int32. It is exact because
                ' GDI+ strides are multiples of four.
                Dim Bytes As Int32 = Stride / 2 * bmData.Height
                Dim btInbits(Bytes - 1) As Int16
                Runtime.InteropServices.Marshal.Copy(Scan0, btInbits, 0, Bytes)

                For X = 0 To InBMP.Height - 1
                    For E = 0 To InBMP.Width - 1
                        ' Example: stride 1200 bytes gives 600 samples per row, and pixel E on row
                        ' X starts at X * 600 + E * 3 samples.
                        PInd = X * (bmData.Stride \ 2) + (E * 3)
                        ChannelValue = btInbits(PInd + ChannelOffset)
                        If MaskBitmap Is Nothing Then
                            PInd = X * (bmData.Stride \ 2) + (E * 3)
                            ChannelValue = btInbits(PInd + ChannelOffset)
                        Else
                            SPInd = (X * MDat.Stride) + (E * 3) + 1
                            If (SBits(SPInd) = Nothing) Then
                                ChannelValue = Nothing
                            End If
                        End If

                        If ChannelValue = Nothing Then
                            OutArray(E, X) = SingleNullVal
                            Continue For
                        End If

                        OutArray(E, X) = ChannelValue

                        If OutArray(E, X) > MaxVal Then
                            MaxVal = OutArray(E, X)
                        End If
                        If OutArray(E, X) < MinVal Then
                            MinVal = OutArray(E, X)
                        End If
                    Next E
                    ' Progress is reported per row, the same as the other two cases.
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((X / InBMP.Height) * 100)
                    Call Application.DoEvents()
                Next X
                InBMP.UnlockBits(bmData)
        End Select

        ' Closed once, after whichever case ran.
        CloseProgress()

        If (MaskBitmap IsNot Nothing) Then
            MaskBitmap.UnlockBits(MDat)
        End If

        ' The output is filled in a managed copy and written back in one operation.
        Dim OutDat As System.Drawing.Imaging.BitmapData = SingleBandCreate.LockBits(New System.Drawing.Rectangle(0, 0, SingleBandCreate.Width, SingleBandCreate.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
        Dim Pal As Imaging.ColorPalette = SingleBandCreate.Palette
        Dim ScanS As IntPtr = OutDat.Scan0
        Dim Strid As Int32 = OutDat.Stride
        Dim Bytess As Int32 = Strid * OutDat.Height
        Dim Arrayb() As Byte
        ReDim Arrayb(Bytess - 1)

        Runtime.InteropServices.Marshal.Copy(ScanS, Arrayb, 0, Bytess)

        For E = 0 To 255
            Pal.Entries(E) = Color.FromArgb(E, E, E)
        Next E

        Pal.Entries(255) = Color.FromArgb(255, 255, 255)

        SingleBandCreate.Palette = Pal
        Dim ByteValue As Byte
        Dim ArrayValue As Double
        Dim Inters As Double
        ' Example: MinVal 20 and MaxVal 274 give Inters 1, so a channel value of 100 maps to byte
        ' 80.
        Inters = (MaxVal - MinVal) / 254.0F

        ' Also skips the stretch when Inters is infinite. That is the case when no pixel was valid
        ' (MaxVal −∞, MinVal +∞) or the input format had no case.
        If Inters <> 0.0 AndAlso Not Double.IsInfinity(Inters) Then
            For X = 0 To InBMP.Height - 1
                For E = 0 To InBMP.Width - 1
                    ArrayValue = OutArray(E, X)
                    If ArrayValue = SingleNullVal Then
                        ByteValue = ByteNullVal
                        ' No-data pixels take ByteNullVal rather than a stretched grey.
                        PInd = X * OutDat.Stride + E
                        Arrayb(PInd) = ByteValue
                    Else

                        If ArrayValue > MaxVal Then
                            ArrayValue = MaxVal
                        End If

                        If ArrayValue < MinVal Then
                            ArrayValue = MinVal
                        End If

                        ' Values are clamped above, so the rounded result stays within 0..254.
                        ByteValue = Convert.ToByte((ArrayValue - MinVal) / Inters)
                        PInd = X * OutDat.Stride + E
                        Arrayb(PInd) = ByteValue
                    End If
                Next E
            Next X
        End If

        ' Writes the stretched buffer back before unlocking the output.
        Runtime.InteropServices.Marshal.Copy(Arrayb, 0, ScanS, (Bytess))
        SingleBandCreate.UnlockBits(OutDat)
    End Function
    ''' <summary>
    ''' Computes a visible-band vegetation index from red, green and blue channels. It has the same
    ''' contract, format cases, mask rule and stretch as SingleBandCreate. Offsets are bytes in
    ''' 8-bit formats and 16-bit samples in 48bpp.
    ''' </summary>
    Private Function VVICreate(ByVal InBMP As Bitmap, ByRef MinVal As Single, ByRef MaxVal As Single, ByVal RedOffset As Integer, ByVal GreenOffset As Integer, ByVal BlueOffset As Integer, ByRef OutArray(,) As Single, Optional ByVal MaskBitmap As Bitmap = Nothing) As Bitmap

        ' Create an array of Single for the image first...
        ' then a bitmap to return.
        VVICreate = New Bitmap(InBMP.Width, InBMP.Height, Imaging.PixelFormat.Format8bppIndexed)

        Dim X As Integer
        Dim RedValue As Single
        Dim GreenValue As Single
        Dim BlueValue As Single
        Dim bmData As System.Drawing.Imaging.BitmapData
        Dim bmBits() As Byte

        ' Opens the progress form that the row loops update.
        ShowProgress("Calculating Vis Veg Index", MapPicture)

        ' Opposite infinities let the first valid pixel set both bounds.
        MaxVal = Single.NegativeInfinity
        MinVal = Single.PositiveInfinity

        Dim MDat As System.Drawing.Imaging.BitmapData = Nothing
        Dim SBits() As Byte = Nothing
        ' The mask is locked as 24bpp, so its pixels are always 3 bytes apart.
        If (MaskBitmap IsNot Nothing) Then
            MDat = MaskBitmap.LockBits(New Rectangle(0, 0, MaskBitmap.Width, MaskBitmap.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
            Dim scan0 As IntPtr = MDat.Scan0
            Dim stride As Int32 = MDat.Stride
            Dim Bytes As Int32 = stride * MDat.Height
            ReDim SBits(Bytes - 1)
            Runtime.InteropServices.Marshal.Copy(scan0, SBits, 0, Bytes)
        End If

        Dim VVIValue As Single
        Dim E As Integer
        Dim PInd, SPInd As Integer

        ' Each case locks the input in its own format, so pixel size differs per case.
        Select Case InBMP.PixelFormat
            Case Imaging.PixelFormat.Format24bppRgb
                bmData = InBMP.LockBits(New System.Drawing.Rectangle(0, 0, InBMP.Width, InBMP.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
                Dim Scan As IntPtr = bmData.Scan0
                Dim Stri As Int32 = bmData.Stride
                Dim Byts As Int32 = Stri * bmData.Height
                ReDim bmBits(Byts - 1)
                Runtime.InteropServices.Marshal.Copy(Scan, bmBits, 0, Byts)

                For X = 0 To InBMP.Height - 1
                    For E = 0 To InBMP.Width - 1
                        ' 24bpp: 3 bytes per pixel, with the offsets selecting bytes inside it.
                        PInd = X * bmData.Stride + (E * 3)
                        RedValue = bmBits(PInd + RedOffset)
                        GreenValue = bmBits(PInd + GreenOffset)
                        BlueValue = bmBits(PInd + BlueOffset)
                        If MaskBitmap Is Nothing Then
                            PInd = X * bmData.Stride + (E * 3)
                            RedValue = bmBits(PInd + RedOffset)
                            GreenValue = bmBits(PInd + GreenOffset)
                            BlueValue = bmBits(PInd + BlueOffset)
                        Else
                            ' A zero green byte in the mask blanks all three channels.
                            SPInd = (X * MDat.Stride) + (E * 3) + 1
                            If (SBits(SPInd) = Nothing) Then
                                RedValue = Nothing
                                GreenValue = Nothing
                                BlueValue = Nothing
                            End If
                        End If


                        Dim Gamma As Single = 1
                        Dim BFact As Integer = 10


                        ' A pixel is no-data only when all three channels are zero, unlike
                        ' EVICreate, where any zero band blanks the pixel. Masked pixels have all
                        ' three zeroed, so they always land here.
                        If RedValue = Nothing And GreenValue = Nothing And BlueValue = Nothing Then
                            VVIValue = SingleNullVal
                        Else
                            ' Each factor 1 − (s − ref) / (s + ref) equals 2·ref / (s + ref). The
                            ' references are 40 for red, 60 for green and 10 for blue, and every
                            ' channel is shifted by 10. A factor is 1 when the shifted channel
                            ' equals its reference, above 1 below it, and below 1 above it.
                            ' Example: R 30, G 50, B 0 gives 1 × 1 × 1 × 100 = 100. R 100, G 150,
                            ' B 80 gives 0.533 × 0.545 × 0.2 × 100 ≈ 5.82.
                            Dim rs As Single = RedValue + BFact
                            Dim gs As Single = GreenValue + BFact
                            Dim bs As Single = BlueValue + BFact
                            Dim Ldown As Single = 30 + BFact
                            Dim Lup As Single = 50 + BFact
                            Dim bottom As Single = 0 + BFact
                            Dim dr As Single = 1.0F - (rs - Ldown) / (rs + Ldown)
                            Dim dg As Single = 1.0F - (gs - Lup) / (gs + Lup)
                            Dim db As Single = 1.0F - (bs - bottom) / (bs + bottom)

                            ' Gamma 1 leaves the product unchanged, and the factor of 100 sets the
                            ' scale.
                            VVIValue = dr * dg * db * (1.0F / Gamma) * 100
                            If VVIValue > MaxVal Then
                                MaxVal = VVIValue
                            End If
                            If VVIValue < MinVal Then
                                MinVal = VVIValue
                            End If
                        End If
                        ' No-data pixels still write SingleNullVal here, which the stretch
                        ' recognises later.
                        OutArray(E, X) = VVIValue
                    Next E
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((X / InBMP.Height) * 100)
                    Call Application.DoEvents()
                Next X
                InBMP.UnlockBits(bmData)
            ' 32bppArgb: 4 bytes per pixel, blue, green, red, alpha in memory.
            Case Imaging.PixelFormat.Format32bppArgb
                bmData = InBMP.LockBits(New System.Drawing.Rectangle(0, 0, InBMP.Width, InBMP.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format32bppArgb)
                Dim Scan As IntPtr = bmData.Scan0
                Dim Stri As Int32 = bmData.Stride
                Dim Byts As Int32 = Stri * bmData.Height
                Dim btBmBits((Byts - 1)) As Byte
                Runtime.InteropServices.Marshal.Copy(Scan, btBmBits, 0, Byts)

                For X = 0 To InBMP.Height - 1
                    For E = 0 To InBMP.Width - 1
                        ' The pixel index steps by 4, while the mask index below keeps stepping by
                        ' 3.
                        PInd = X * bmData.Stride + (E * 4)
                        RedValue = btBmBits(PInd + RedOffset)
                        GreenValue = btBmBits(PInd + GreenOffset)
                        BlueValue = btBmBits(PInd + BlueOffset)
                        If MaskBitmap Is Nothing Then
                            PInd = X * bmData.Stride + (E * 4)
                            RedValue = btBmBits(PInd + RedOffset)
                            GreenValue = btBmBits(PInd + GreenOffset)
                        Else
                            SPInd = (X * MDat.Stride) + (E * 3) + 1
                            If (SBits(SPInd) = Nothing) Then
                                RedValue = Nothing
                                GreenValue = Nothing
                                BlueValue = Nothing
                            End If
                        End If


                        Dim Gamma As Single = 1
                        Dim BFact As Integer = 10


                        ' As in the 24bpp case, only an all-zero pixel is no-data.
                        If RedValue = Nothing And GreenValue = Nothing And BlueValue = Nothing Then
                            VVIValue = SingleNullVal
                        Else
                            Dim rs As Single = RedValue + BFact
                            Dim gs As Single = GreenValue + BFact
                            Dim bs As Single = BlueValue + BFact
                            Dim Ldown As Single = 30 + BFact
                            Dim Lup As Single = 50 + BFact
                            Dim bottom As Single = 0 + BFact
                            Dim dr As Single = 1.0F - (rs - Ldown) / (rs + Ldown)
                            Dim dg As Single = 1.0F - (gs - Lup) / (gs + Lup)
                            Dim db As Single = 1.0F - (bs - bottom) / (bs + bottom)

                            VVIValue = dr * dg * db * (1.0F / Gamma) * 100
                            If VVIValue > MaxVal Then
                                MaxVal = VVIValue
                            End If
                            If VVIValue < MinVal Then
                                MinVal = VVIValue
                            End If
                        End If
                        OutArray(E, X) = VVIValue
                    Next E
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((X / InBMP.Height) * 100)
                    Call Application.DoEvents()
                Next X
                InBMP.UnlockBits(bmData)
            ' 48bpp: samples are read as Int16, and Byts is a count of samples.
            Case Imaging.PixelFormat.Format48bppRgb
                bmData = InBMP.LockBits(New System.Drawing.Rectangle(0, 0, InBMP.Width, InBMP.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format48bppRgb)
                Dim Scan As IntPtr = bmData.Scan0
                Dim Stri As Int32 = bmData.Stride
                Dim Byts As Int32 = Stri / 2 * bmData.Height
                Dim iBmBits(Byts - 1) As Int16
                Runtime.InteropServices.Marshal.Copy(Scan, iBmBits, 0, Byts)

                For X = 0 To InBMP.Height - 1
                    For E = 0 To InBMP.Width - 1
                        ' Rows are Stride \ 2 samples long, and pixels are 3 samples apart.
                        PInd = X * (bmData.Stride \ 2) + (E * 3)
                        RedValue = iBmBits(PInd + RedOffset)
                        GreenValue = iBmBits(PInd + GreenOffset)
                        BlueValue = iBmBits(PInd + BlueOffset)
                        If MaskBitmap Is Nothing Then
                            PInd = X * (bmData.Stride \ 2) + (E * 3)
                            RedValue = iBmBits(PInd + RedOffset)
                            GreenValue = iBmBits(PInd + GreenOffset)
                            BlueValue = iBmBits(PInd + BlueOffset)
                        Else
                            SPInd = (X * MDat.Stride) + (E * 3) + 1
                            If (SBits(SPInd) = Nothing) Then
                                RedValue = Nothing
                                GreenValue = Nothing
                                BlueValue = Nothing
                            End If
                        End If

                        ' The same no-data rule and formula as the 8-bit cases, applied to 16-bit
                        ' sample values.
                        If RedValue = Nothing And GreenValue = Nothing And BlueValue = Nothing Then
                            VVIValue = SingleNullVal
                        Else
                            Dim Gamma As Single = 1
                            Dim BFact As Integer = 10

                            Dim rs As Single = RedValue + BFact
                            Dim gs As Single = GreenValue + BFact
                            Dim bs As Single = BlueValue + BFact
                            Dim Ldown As Single = 30 + BFact
                            Dim Lup As Single = 50 + BFact
                            Dim bottom As Single = 0 + BFact
                            Dim dr As Single = 1.0F - (rs - Ldown) / (rs + Ldown)
                            Dim dg As Single = 1.0F - (gs - Lup) / (gs + Lup)
                            Dim db As Single = 1.0F - (bs - bottom) / (bs + bottom)

                            VVIValue = dr * dg * db * (1.0F / Gamma) * 100

                            If VVIValue > MaxVal Then
                                MaxVal = VVIValue
                            End If
                            If VVIValue < MinVal Then
                                MinVal = VVIValue
                            End If
                        End If
                        OutArray(E, X) = VVIValue
                    Next E
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((X / InBMP.Height) * 100)
                    Call Application.DoEvents()
                Next X
                InBMP.UnlockBits(bmData)
        End Select

        ' Closes progress once, after whichever format case ran.
        CloseProgress()
        ' The mask is unlocked without writing SBits back.
        If (MaskBitmap IsNot Nothing) Then
            MaskBitmap.UnlockBits(MDat)
        End If
        Dim outdat As System.Drawing.Imaging.BitmapData = VVICreate.LockBits(New Rectangle(0, 0, VVICreate.Width, VVICreate.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
        Dim Pal As Imaging.ColorPalette = VVICreate.Palette
        Dim ScanS As IntPtr = outdat.Scan0
        Dim Strid As Int32 = outdat.Stride
        Dim Bytess As Int32 = Strid * outdat.Height
        Dim Arrayb() As Byte
        ReDim Arrayb(Bytess - 1)

        Runtime.InteropServices.Marshal.Copy(ScanS, Arrayb, 0, Bytess)

        For E = 0 To 255
            Pal.Entries(E) = Color.FromArgb(E, E, E)
        Next E

        Pal.Entries(255) = Color.FromArgb(255, 255, 255)

        VVICreate.Palette = Pal
        Dim ByteValue As Byte
        Dim ArrayValue As Double
        Dim Inters As Double
        ' Valid values map onto 0..254, as in the other two methods.
        Inters = (MaxVal - MinVal) / 254.0F

        ' Skips the stretch when all valid values are equal, or when no value was valid and the
        ' range is infinite.
        If Inters <> 0.0 AndAlso Not Double.IsInfinity(Inters) Then
            For X = 0 To InBMP.Height - 1
                For E = 0 To InBMP.Width - 1
                    ArrayValue = OutArray(E, X)
                    If ArrayValue = SingleNullVal Then
                        ByteValue = ByteNullVal
                        PInd = X * outdat.Stride + E
                        Arrayb(PInd) = ByteValue
                    Else

                        If ArrayValue > MaxVal Then
                            ArrayValue = MaxVal
                        End If

                        If ArrayValue < MinVal Then
                            ArrayValue = MinVal
                        End If

                        ' The clamp above keeps the rounded byte within 0..254.
                        ByteValue = Convert.ToByte((ArrayValue - MinVal) / Inters)
                        PInd = X * outdat.Stride + E
                        Arrayb(PInd) = ByteValue
                    End If
                Next E
            Next X
        End If

        ' Writes the buffer back, then unlocks to commit it.
        Runtime.InteropServices.Marshal.Copy(Arrayb, 0, ScanS, (Bytess))
        VVICreate.UnlockBits(outdat)

    End Function
    ''' <summary>
    ''' Buffer Methods for Polygons
    ''' </summary>
    Public Function CreateBufferPolygonFromPolygon(ByVal pts() As RalbeFen.Structures.PointZ, ByVal BuffDistMeters As Single) As RalbeFen.Structures.PointZ()
        ' Creates a NetTopologyInterface for each call and returns its result unchanged.
        Dim GKNetTopInterface As New NetTopologyInterface
        Return GKNetTopInterface.GetBufferPolygonFromPolygon(pts, BuffDistMeters)
    End Function
    ''' <summary>
    ''' Buffers every selected drawing object by BuffDistMeters into a new layer named OutLayerName.
    ''' It then adds that layer, saves it as a shapefile and raises LayerAdded. If nothing is
    ''' selected, or any selected item's layer cannot be found, it shows a message and returns
    ''' before the layer is added, so any buffers already built are dropped.
    ''' </summary>
    Public Sub BufferSelectedItems(ByVal LayerName As String,
                                   ByVal BuffDistMeters As Double,
                                   ByVal OutLayerName As String)
        Dim GKNetTopInterface As New NetTopologyInterface
        Dim pts() As Structures.PointZ
        Dim OutPts() As Structures.PointZ = Nothing
        Dim OutGKPoly As GK_DrawingObject

        ' The new layer is marked as shapefile-sourced, and its table has only a GKT_IDX column,
        ' with one row added per buffered object.
        Dim GKPolygonLayer As New GK_DrawingLayer(OutLayerName)
        GKPolygonLayer.LayerSource = Structures.LayerSource.SHPFile
        Dim GKLData As New System.Data.DataTable(OutLayerName)
        GKLData.Columns.Add("GKT_IDX")
        GKPolygonLayer.LayerDataTable = GKLData
        GKPolygonLayer.Visible = True

        Dim SelObjEnum As Generic.Dictionary(Of Integer, SelectedDrawingObject).Enumerator
        Dim SelObjs As KeyValuePair(Of Integer, SelectedDrawingObject)
        Dim GKDrawingLayer As GK_DrawingLayer
        Dim DrawObj As GK_DrawingObject

        ' An empty selection skips all work and only shows a message.
        If SelectedDrawingObjects.Count > 0 Then

            SelObjEnum = SelectedDrawingObjects.GetEnumerator
            Do While SelObjEnum.MoveNext
                SelObjs = SelObjEnum.Current
                ' Layers are looked up by the name stored on the selection entry, then the object
                ' by its drawing index.
                GKDrawingLayer = DrawingCollection.Item(SelObjs.Value.LayerName)
                If GKDrawingLayer IsNot Nothing Then
                    DrawObj = GKDrawingLayer.Item(SelObjs.Value.DrawingIndex)
                Else
                    MessageBox.Show("Couldn't Find a Layer With a Selected Items.")
                    Exit Sub
                End If

                pts = DrawObj.Vertices
                ' Both results are reset for each item, so a skipped type cannot reuse the
                ' previous item's buffer.
                OutGKPoly = Nothing
                OutPts = Nothing

                ' Point types buffer only their first vertex. Lines and polygons pass every
                ' vertex. A PolyPolygon returns a whole drawing object instead of points. Line,
                ' MultiPatch and MultiPoint produce nothing and are skipped.
                Select Case DrawObj.ObjType
                    Case Structures.DrawObjectType.Point, Structures.DrawObjectType.PointZ
                        OutPts = GKNetTopInterface.GetBufferPolygonFromPoint(pts(0), BuffDistMeters)
                    Case Structures.DrawObjectType.PolyLine, Structures.DrawObjectType.PolyLineZ
                        OutPts = GKNetTopInterface.GetBufferPolygonFromLine(pts, BuffDistMeters)
                    Case Structures.DrawObjectType.Polygon, Structures.DrawObjectType.PolygonZ
                        OutPts = GKNetTopInterface.GetBufferPolygonFromPolygon(pts, BuffDistMeters)
                    Case Structures.DrawObjectType.PolyPolygon
                        ' The assignment casts DrawObj to GK_PolyPolygon at run time, which works
                        ' because the ObjType case matched.
                        Dim GKPPolyForBuff As GK_PolyPolygon = DrawObj
                        OutGKPoly = GKNetTopInterface.GetBufferPolygonFromPolyPolygon(GKPPolyForBuff, BuffDistMeters)
                    Case Structures.DrawObjectType.Line
                        Exit Select
                    Case Structures.DrawObjectType.MultiPatch

                        Exit Select
                    Case Structures.DrawObjectType.MultiPoint

                        Exit Select


                End Select

                ' A point array from the buffer is wrapped in a new GK_Polygon belonging to the
                ' output layer.
                If OutPts IsNot Nothing Then
                    Dim GPoly As New GK_Polygon
                    GPoly.Vertices = OutPts
                    ' Extents are recalculated once the vertices are set, so the bounds match the
                    ' buffer ring.
                    GPoly.CalcDrawingObjectExtents()
                    GPoly.Parent = GKPolygonLayer.LayerName
                    GPoly.ObjType = Structures.DrawObjectType.Polygon
                    Dim TempDist As Double = GPoly.Circumference
                    Dim AreaD As Double = GPoly.Area

                    ' A negative signed area means the ring runs in the opposite direction.
                    ' Reversing the vertices flips the sign, so each stored ring from this path
                    ' has a non-negative area.
                    If AreaD < 0 Then
                        Array.Reverse(GPoly.Vertices)
                        AreaD = GPoly.Area
                    End If
                    ' Fill, line colour, fill colour and pen width are copied from the source
                    ' object.
                    GPoly.FillPolys = DrawObj.FillPolys
                    GPoly.LineColor = DrawObj.LineColor
                    GPoly.FillColor = DrawObj.FillColor
                    GPoly.PenWidth = DrawObj.PenWidth


                    GKPolygonLayer.Add(GPoly)
                    ' A data row is added for each object, keeping the table in step with the
                    ' layer's items.
                    Dim DR As DataRow = GKPolygonLayer.LayerDataTable.NewRow
                    DR.Item("GKT_IDX") = GKPolygonLayer.Count + 1
                    GKPolygonLayer.LayerDataTable.Rows.Add(DR)

                ElseIf OutGKPoly IsNot Nothing Then
                    ' The PolyPolygon buffer can come back as either type, so it is cast according
                    ' to its ObjType before styling.
                    If OutGKPoly.ObjType = Structures.DrawObjectType.PolyPolygon Then
                        Dim GPolyPoly As GK_PolyPolygon = OutGKPoly
                        GPolyPoly.Parent = GKPolygonLayer.LayerName
                        GPolyPoly.FillPolys = DrawObj.FillPolys
                        GPolyPoly.LineColor = DrawObj.LineColor
                        GPolyPoly.FillColor = DrawObj.FillColor
                        GPolyPoly.PenWidth = DrawObj.PenWidth
                        GKPolygonLayer.Add(GPolyPoly)
                        Dim DR As DataRow = GKPolygonLayer.LayerDataTable.NewRow
                        DR.Item("GKT_IDX") = GKPolygonLayer.Count + 1
                        GKPolygonLayer.LayerDataTable.Rows.Add(DR)
                    Else
                        Dim GPoly As GK_Polygon = OutGKPoly
                        GPoly.Parent = GKPolygonLayer.LayerName
                        GPoly.FillPolys = DrawObj.FillPolys
                        GPoly.LineColor = DrawObj.LineColor
                        GPoly.FillColor = DrawObj.FillColor
                        GPoly.PenWidth = DrawObj.PenWidth
                        GKPolygonLayer.Add(GPoly)
                        Dim DR As DataRow = GKPolygonLayer.LayerDataTable.NewRow
                        DR.Item("GKT_IDX") = GKPolygonLayer.Count + 1
                        GKPolygonLayer.LayerDataTable.Rows.Add(DR)
                    End If
                End If

            Loop
            ' The layer joins the collection only after every selected item has been processed. It
            ' is then saved as a shapefile and announced through LayerAdded.
            DrawingCollection.Add(GKPolygonLayer)
            SaveLayerAsSHP(GKPolygonLayer.LayerName, GKPolygonLayer.LayerName, False, False)
            RaiseEvent LayerAdded(GKPolygonLayer.LayerName)
        Else
            MessageBox.Show("No Items were selected to be buffered.")
        End If

    End Sub


End Class
