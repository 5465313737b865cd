Option Compare Text

Imports System.Runtime.InteropServices
Imports System.IO

Namespace SurferOperations
    ''' <summary>
    ''' Reads and writes grids in the classic binary format (ID "DSBB", Int16 sizes, Single values)
    ''' and the tagged format (ID "DSRB", Int32 tags, Double values) as GK_RasterLayer objects with
    ''' an 8-bit indexed bitmap and a colour table kept in a ".COL_TAB" file beside the grid.
    ''' LoadSurferGrid reads the four-character ID and hands the file name to the matching loader.
    ''' The save methods write headers and values in the same order the loaders read them, including
    ''' the bottom-row-first value order. All methods share the FS, SR, SW and prgFrm fields, so the
    ''' class is not meant for overlapping calls. ShowProgress must run before any loop that updates
    ''' prgFrm, and HideProgress clears it afterwards.
    ''' </summary>
    Public Class SurferLib

#Region "Surfer 7 Specific Tag Definations"
        ' ** Tag Header Definitions

        ' "GrdS" grid section
        Private Class S7GridSection
            ''' <summary>
            ''' The field order matches the byte order used by ReadGridSection: two Int32 counts
            ''' followed by eight Doubles, 72 bytes in all.
            ''' </summary>
            Public NumRows As Integer
            Public NumCols As Integer
            Public xLowerLeft As Double
            Public yLowerLeft As Double
            Public xSize As Double
            Public ySize As Double
            Public zMin As Double
            Public zMax As Double
            Public Rotation As Double
            Public BlankValue As Double

            Public Sub New()

            End Sub

            ''' <summary>
            ''' Reads from the current stream position, so the caller must already have consumed the
            ''' grid tag's ID and size. The 72 bytes read here equal the section size that
            ''' SaveSurfer7Grid writes after the grid tag.
            ''' </summary>
            Public Sub ReadGridSection(ByVal br As BinaryReader)
                NumRows = br.ReadInt32
                NumCols = br.ReadInt32
                xLowerLeft = br.ReadDouble
                yLowerLeft = br.ReadDouble
                xSize = br.ReadDouble
                ySize = br.ReadDouble
                zMin = br.ReadDouble
                zMax = br.ReadDouble

                Rotation = br.ReadDouble
                BlankValue = br.ReadDouble

            End Sub

            Public Sub WriteGridSection(ByVal bw As BinaryWriter, ByVal Ras As GK_RasterLayer)

            End Sub

        End Class

        ''' <summary>
        ''' An 8-byte block prefix: an Int32 ID followed by an Int32 byte count for the block that
        ''' follows.
        ''' </summary>
        Private Class S7Tag
            Public ID As Integer
            Public Size As Integer


            Public Sub New()

            End Sub

            ''' <summary>
            ''' Seeks to an absolute offset first, so the reader's previous position is lost;
            ''' afterwards the stream sits 8 bytes past that offset.
            ''' </summary>
            Public Sub ReadTag(ByVal SrcBR As BinaryReader, ByVal OffSetFromFileBeg As Integer)
                SrcBR.BaseStream.Seek(OffSetFromFileBeg, SeekOrigin.Begin)
                ID = SrcBR.ReadInt32
                Size = SrcBR.ReadInt32
            End Sub

            ' Reads Tag From Current File Position
            Public Sub ReadTagCurrPos(ByVal SrcBR As BinaryReader)
                ID = SrcBR.ReadInt32
                Size = SrcBR.ReadInt32
            End Sub


            ''' <summary>
            ''' Mirrors ReadTag: seeks to the absolute offset, then writes the ID and the size as
            ''' two Int32 values.
            ''' </summary>
            Public Sub WriteTag(ByVal SrcBW As BinaryWriter, ByVal OffSetFromFileBeg As Integer)
                SrcBW.BaseStream.Seek(OffSetFromFileBeg, SeekOrigin.Begin)
                SrcBW.Write(ID)
                SrcBW.Write(Size)
            End Sub

        End Class

#Region "Surfer 7 Tags"
        ''' <summary>
        ''' These IDs are compared with the Int32 read from a tag's first four bytes in
        ''' LoadSurfer7Grid, and S7GridTag and S7DataTag are written as tag IDs by SaveSurfer7Grid.
        ''' </summary>
        Private Const S7HeaderTag As Integer = &H42525344 '   "DSRB" - Tag ID
        Private Const S7GridTag As Integer = &H44495247 ' "GRID" - Tag ID
        Private Const S7DataTag As Integer = &H41544144 'Data Tag - PInot Defined 
        Private Const S7FaultInfo As Integer = &H49544C46 'FaultInfo Tag Ver7 'NOT DEFINED


#End Region
#End Region

        ''' <summary>
        ''' Shared by every load and save method; each method replaces these with its own stream, so
        ''' a second call made before the first finishes would overwrite them.
        ''' </summary>
        Dim FS As FileStream
        Dim SR As BinaryReader
        Dim SW As BinaryWriter

        ''' <summary>
        ''' Created by ShowProgress and set to Nothing by HideProgress; the row loops update its
        ''' bar, so they must run between those two calls.
        ''' </summary>
        Dim prgFrm As frmProgress
#Region "Load Grid"

        ' Loads A Grid Based On Surfer Format Conventions
        Public Function LoadSurferGrid(ByVal Filename As String) As GK_RasterLayer
            ' Returns Nothing without showing a message when the file is missing.
            Dim tFI As System.IO.FileInfo = New System.IO.FileInfo(Filename)
            If tFI.Exists = False Then Return Nothing

            Try

                ' The read-only open is used only when ReadOnly is the sole attribute, because the
                ' test compares for equality rather than checking a flag.
                If tFI.Attributes = FileAttributes.ReadOnly Then
                    FS = New FileStream(Filename,
                                 FileMode.Open, System.Security.AccessControl.FileSystemRights.Read,
                                 FileShare.Read, 1024, FileOptions.None)
                Else
                    FS = New FileStream(Filename, FileMode.Open)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.ToString)
                Return Nothing
            End Try

            ' Only the first four characters are read, then both streams are closed, so the
            ' version-specific loader can reopen the file by name.
            SR = New BinaryReader(FS)

            Dim FileType As String = New String(SR.ReadChars(4))
            SR.Close()
            FS.Close()

            ' Under Option Compare Text this match ignores case, so an ID such as "dsbb" also
            ' selects the classic loader.
            Select Case FileType
                Case "DSRB"
                    Return LoadSurfer7Grid(Filename)
                Case "DSBB"
                    Return LoadSurfer6Grid(Filename)
                Case Else
                    MessageBox.Show("Unknown Surfer GRD format")
                    Return Nothing
            End Select

        End Function
#End Region

#Region "Save Grid"



        <CLSCompliant(False)>
        Public Function CreateGridFromSurfer(ByVal InFileName As String, ByVal OutFileName As String, ByVal ULX As Double, ByVal ULY As Double, _
                                         ByVal Width As Integer, ByVal Height As Integer, ByVal xRes As Double, ByVal yRes As Double, _
                                         ByVal Algorith As Surfer.SrfGridAlgorithm) As Boolean

            ' Returns False when the automation application cannot be created or when GridData
            ' throws; any error is shown in a message box.
            Dim SurferApp As Surfer.IApplication = Nothing
            CreateGridFromSurfer = False

            Try
                SurferApp = New Surfer.Application
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Create Grid Failed")
                CreateGridFromSurfer = False
            End Try


            ' The document is added and the application hidden before gridding, and afterwards
            ' every document is closed without saving and the application quits.
            If Not SurferApp Is Nothing Then
                Dim objplotdoc As Surfer.IPlotDocument = SurferApp.Documents.Add(Surfer.SrfDocTypes.srfDocPlot)
                SurferApp.Visible = False

                Try
                    ' The extents passed are node (cell centre) positions. For example, with ULX
                    ' 100, xRes 10 and Width 5, the x nodes run from 105 to 145; the y nodes run
                    ' from ULY minus (Height minus 0.5) rows down to ULY minus half a row.
                    SurferApp.GridData(InFileName, 0, 0, 0, , , , , Width, Height, ULX + xRes / 2, ULX + (Width - 0.5) * xRes, ULY - (Height - 0.5) * yRes, ULY - yRes / 2, Algorith, , , , , , , , , , , , , , , , , , , , , , , , , , , , , , , , , , , OutFileName, Surfer.SrfGridFormat.srfGridFmtBinary, , , , , , )
                    CreateGridFromSurfer = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                    CreateGridFromSurfer = False
                End Try


                SurferApp.Documents.CloseAll(Surfer.SrfSaveTypes.srfSaveChangesNo)
                SurferApp.Quit()

            End If
        End Function


#End Region

        Public Sub UpdateGeoReference(ByVal FileName As String, ByVal RasterWidth As Short, ByVal RasterHeight As Short, _
                                         ByVal UpperLeftX As Double, ByVal UpperLeftY As Double, ByVal LowerRightX As Double, ByVal LowerRightY As Double)
            Dim tFI As System.IO.FileInfo = New System.IO.FileInfo(FileName)
            If tFI.Exists = False Then
                MessageBox.Show("This file must be saved before adjusting properties.")
                Exit Sub
            End If

            ' The reader and the writer share one stream, so the read of the ID leaves the
            ' position at which the header writes begin.
            FS = New FileStream(FileName, FileMode.Open)
            SR = New BinaryReader(FS)
            SW = New BinaryWriter(FS)

            SW.BaseStream.Seek(0, SeekOrigin.Begin)
            Dim FileID As String = New String(SR.ReadChars(4))
            Select Case FileID
                Case "DSRB"
                ' For the tagged "DSRB" format nothing is written, and the file is left unchanged.
                Case "DSBB"
                    ' After the ID: the first and last nodes (cell centres), half a cell in from the corners
                    Dim HalfX As Double = (LowerRightX - UpperLeftX) / RasterWidth / 2
                    ' This is the inverse of the loader's half-cell shift. For example, UpperLeftX
                    ' 0, LowerRightX 4 and RasterWidth 4 give HalfX 0.5, so 0.5 and 3.5 are
                    ' written as the first and last x nodes.
                    Dim HalfY As Double = (UpperLeftY - LowerRightY) / RasterHeight / 2
                    SW.Write(Convert.ToInt16(RasterWidth))
                    SW.Write(Convert.ToInt16(RasterHeight))
                    SW.Write(UpperLeftX + HalfX)
                    SW.Write(LowerRightX - HalfX)
                    SW.Write(LowerRightY + HalfY)
                    SW.Write(UpperLeftY - HalfY)

            End Select
            SR.Close()
            FS.Close()

        End Sub

#Region "Surfer6 Load and Save"
        ' Loads The Classic Surfer grid
        Public Function LoadSurfer6Grid(ByVal FileName As String) As GK_RasterLayer
            ' Holds palette indices 0 to 255. Each entry is set to its own index, whichever
            ' palette branch runs.
            Dim ColuVals(255) As Double
            ' This stream is local, but SR is the shared field, so SR must be closed together with
            ' tFS on every exit path.
            Dim tFS As New FileStream(FileName, FileMode.Open)
            SR = New BinaryReader(tFS)

            Dim tStr As String = New String(SR.ReadChars(4))
            If tStr <> "DSBB" Then
                MessageBox.Show("Not a Valid Surfer 6 Grid")
                SR.Close()
                tFS.Close()
                Return Nothing
            End If


            Dim tRas As New GK_RasterLayer

            Dim tMax As Double = 0D
            Dim tMin As Double = 0D

            ' *** Load Basic Header Info
            With tRas
                .RasterSource = Structures.LayerSource.Surfer6Grid
                ' Header order after the ID: Int16 width and height, then the x node range, the y
                ' node range and the z range as Doubles.
                .RasterWidth = SR.ReadInt16
                .RasterHeight = SR.ReadInt16
                .UpperLeftX = SR.ReadDouble
                .LowerRightX = SR.ReadDouble
                .LowerRightY = SR.ReadDouble
                .UpperLeftY = SR.ReadDouble


                Dim xSpan As Double = .LowerRightX - .UpperLeftX
                Dim ySpan As Double = .UpperLeftY - .LowerRightY

                ' The header holds the first and last nodes (cell centres).
                .XResolution = xSpan / (tRas.RasterWidth - 1)
                ' Dividing by count minus one turns the node span into a cell size. For example,
                ' width 4 with nodes at 0.5 and 3.5 gives a span of 3 and a resolution of 1; the
                ' half-cell shift below then gives edges at 0 and 4. A width or height of 1 makes
                ' this divisor zero.
                .YResolution = ySpan / (tRas.RasterHeight - 1)

                .UpperLeftX -= .XResolution / 2 ' From the centre out to the edge of the cell
                .UpperLeftY += .YResolution / 2
                xSpan += .XResolution
                ySpan += .YResolution

                .LowerRightX = .UpperLeftX + xSpan
                .LowerRightY = .UpperLeftY - ySpan

                .DecimalPrecision = 2

                ' The z range stored in the header drives the byte scaling below; values outside
                ' it are clamped rather than rejected.
                tMin = SR.ReadDouble
                tMax = SR.ReadDouble

                .Units = ""
                .Visible = True
                .CenterX = .UpperLeftX + xSpan * 0.5
                .CenterY = .LowerRightY - ySpan * 0.5

                .LayerName = FileName
                .CanGetValue = True
            End With


            Dim NewBMP As New Bitmap(tRas.RasterWidth, tRas.RasterHeight, Imaging.PixelFormat.Format8bppIndexed)

            Dim tBMData As Imaging.BitmapData = NewBMP.LockBits(New Rectangle(0, 0, NewBMP.Width, NewBMP.Height), _
                                                       Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)
            Dim tBMPCols As Imaging.ColorPalette = NewBMP.Palette


            ' A header z range of exactly 0 to 0 is replaced by 0 to 1000, so the scaling still
            ' has a span to divide.
            If tMin = 0 And tMax = 0 Then
                tMin = 0
                tMax = 1000
            End If

            Dim tFillVal As Single = 0
            Dim FillValue As Byte


            ' Values are indexed (column, row). They are kept unscaled here and stored in
            ' RasterVals after the bitmap is built.
            Dim ImgVals(,) As Single = New Single(tRas.RasterWidth - 1, tRas.RasterHeight - 1) {}
            Dim tBlnHeader As Boolean


            ' The colour table file shares the grid's name with the extension ".COL_TAB". When it
            ' is absent, a grey ramp is used and a default table is saved at the end.
            Dim tFI As New System.IO.FileInfo(System.IO.Path.ChangeExtension(FileName, ".COL_TAB"))
            If tFI.Exists Then
                Dim fs As FileStream
                If tFI.Attributes = FileAttributes.ReadOnly Then
                    fs = New FileStream(System.IO.Path.ChangeExtension(FileName, ".COL_TAB"), FileMode.Open, System.Security.AccessControl.FileSystemRights.Read, FileShare.Read, 8, FileOptions.None)
                Else
                    fs = New FileStream(System.IO.Path.ChangeExtension(FileName, ".COL_TAB"), FileMode.OpenOrCreate)
                End If

                Dim br As New BinaryReader(fs)

                If NewBMP.PixelFormat = Imaging.PixelFormat.Format8bppIndexed Then
                    tBMPCols = NewBMP.Palette
                    ' The file starts with an Int32 entry count, capped here at 256 entries. Each
                    ' entry is four bytes (red, green, blue, reserved), and the reserved byte is
                    ' ignored.
                    Dim tVals As Integer = Math.Min(br.ReadInt32, Math.Min(ColuVals.Length, tBMPCols.Entries.Length))
                    Dim tRGBQuad As Structures.RGBQuad
                    For I = 0 To tVals - 1
                        ' these are actually RGBQUAD structures
                        tRGBQuad.Red = br.ReadByte
                        tRGBQuad.Green = br.ReadByte
                        tRGBQuad.Blue = br.ReadByte
                        tRGBQuad.Reserved = br.ReadByte

                        ColuVals(I) = I
                        tBMPCols.Entries(I) = Color.FromArgb(tRGBQuad.Red, tRGBQuad.Green, tRGBQuad.Blue)

                    Next
                    ' How do We know which one is NoData??
                    tBMPCols.Entries(255) = Color.FromArgb(255, 255, 255)
                End If

                br.Close()
                fs.Close()

            Else

                ' The fallback palette maps each index to an equal grey; index 255 is also set to
                ' white because blank cells use that index.
                For i = 0 To 255
                    tBMPCols.Entries(i) = Color.FromArgb(i, i, i)
                    ColuVals(i) = i
                Next
                tBMPCols.Entries(255) = Color.FromArgb(255, 255, 255)
                ' Marks that a default colour table must be loaded and written to ".COL_TAB" after
                ' the bitmap is built.
                tBlnHeader = True
            End If


            NewBMP.Palette = tBMPCols

            ' A flat z range is widened by 0.01, so the multiplier below is never zero.
            If tMax = tMin Then tMin = tMax - 0.01
            ' Divides the range into 254 steps, so valid values map to 0 to 254 and index 255 is
            ' left for blanks. For example, a range of 0 to 508 gives a multiplier of 2, and a
            ' value of 100 becomes byte 50.
            Dim multiplier As Double = (tMax - tMin) / 254
            Dim tVal As Double = 0D
            Dim ImageVal As Single
            ShowProgress("Loading Surfer Grid")

            ' Stride can be wider than RasterWidth because rows are padded, so the buffer covers
            ' the full locked area and is indexed by stride.
            Dim I1DLenght As Integer = tBMData.Stride * tBMData.Height
            Dim tCellVals(I1DLenght - 1) As Byte

            ' Get The pointer to the image

            Dim Tscan0 As System.IntPtr = tBMData.Scan0
            ' The locked pixels are copied into a managed array, filled, and copied back before
            ' UnlockBits.
            System.Runtime.InteropServices.Marshal.Copy(Tscan0, tCellVals, 0, I1DLenght)
            ' Read Cell Values Here
            For cellrow As Integer = tRas.RasterHeight - 1 To 0 Step -1
                ' Rows are read from the last bitmap row upward, so the first value row in the
                ' file becomes the bottom row of the image.
                For cellcol As Integer = 0 To tRas.RasterWidth - 1
                    Dim tPtr As System.IntPtr = tFS.Position
                    ImageVal = SR.ReadSingle

                    ImgVals(cellcol, cellrow) = ImageVal
                    If ImageVal = SingleNullVal Then
                        FillValue = 255
                        ' One byte per pixel in 8bpp, so the offset is the row times the stride
                        ' plus the column.
                        Dim ct1dex As Integer = cellrow * tBMData.Stride + cellcol
                        tCellVals(ct1dex) = FillValue

                    Else
                        If ImageVal > tMax Then ImageVal = tMax
                        If ImageVal < tMin Then ImageVal = tMin

                        ' After clamping, the quotient lies between 0 and 254 and is rounded to
                        ' the nearest byte when it is assigned.
                        FillValue = (ImageVal - tMin) / multiplier
                        Dim ct1dex As Integer = cellrow * tBMData.Stride + cellcol
                        tCellVals(ct1dex) = FillValue
                    End If

                Next
                ' Progress is the share of rows done. For example, 50 rows with cellrow 25 gives
                ' 50 percent.
                prgFrm.ProgressBar1.Value = Convert.ToInt32((tRas.RasterHeight - cellrow) / tRas.RasterHeight * 100)
            Next

            System.Runtime.InteropServices.Marshal.Copy(tCellVals, 0, Tscan0, I1DLenght)

            NewBMP.UnlockBits(tBMData)
            tRas.emBitmap = NewBMP


            ' Only a newly built grey palette is replaced by the default table and saved. An
            ' existing ".COL_TAB" file is left as it was.
            If tBlnHeader Then
                tRas.LoadColorPalFromFile(CommonFunctions.mDefColorTable)
                tRas.SaveColorPalToFile(System.IO.Path.ChangeExtension(FileName, ".COL_TAB"))
            End If

            SR.Close()
            tFS.Close()

            ' Uses the same clamped z range that scaled the bitmap.
            tRas.CalcImageValueArray(tMin, tMax)
            tRas.RasterSource = Structures.LayerSource.Surfer6Grid ' Version 6 of Surfer Binary Grid;
            tRas.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor

            HideProgress()
            tRas.RasterVals = ImgVals
            Return tRas

        End Function
#End Region

#Region "Surfer 7 Load and Save"

        ''' <summary>
        ''' Reads the tagged layout: a header tag and an Int32 version, then a grid tag with its
        ''' 72-byte section, then a data tag followed by one Double per cell.
        ''' </summary>
        Public Function LoadSurfer7Grid(ByVal FileName As String) As GK_RasterLayer

            Dim tFI As New System.IO.FileInfo(System.IO.Path.ChangeExtension(FileName, ".COL_TAB"))
            Dim ColuVals(255) As Double

            FS = New FileStream(FileName, FileMode.Open)
            SR = New BinaryReader(FS)


            Dim tHead As New S7Tag
            ' Offset 0: the header tag's ID and size. The version read next immediately follows
            ' these 8 bytes.
            tHead.ReadTag(SR, 0)

            Dim iVer As Integer = SR.ReadInt32

            ' Both the header ID and a version of exactly 1 are required; otherwise the streams
            ' are closed and Nothing is returned.
            If tHead.ID <> S7HeaderTag Or iVer <> 1 Then
                MessageBox.Show("Not a Valid Surfer 7 Grid")
                SR.Close()
                FS.Close()
                Return Nothing
            End If


#Region "Load Blocks"
            Dim tRas As New GK_RasterLayer
            Dim tTag As New S7Tag
            Dim tGridSec As New S7GridSection

            ' Reads the tag that follows the version. Only the grid tag fills in the raster's size
            ' and extents.
            tTag.ReadTagCurrPos(SR)

            Select Case tTag.ID
                Case S7GridTag ' ***** GRID BLOCK
                    With tRas
                        .RasterSource = Structures.LayerSource.Surfer7Grid
                        ' The layer's extents come from the lower left node and the cell size. For
                        ' example, xLowerLeft 105, xSize 10 and NumCols 5 give UpperLeftX 100 and
                        ' LowerRightX 150.
                        tGridSec.ReadGridSection(SR)

                        ' The lower left node is the centre of its cell.
                        .UpperLeftX = tGridSec.xLowerLeft - tGridSec.xSize / 2
                        .LowerRightY = tGridSec.yLowerLeft - tGridSec.ySize / 2
                        .XResolution = tGridSec.xSize
                        .YResolution = tGridSec.ySize

                        .RasterWidth = tGridSec.NumCols
                        .RasterHeight = tGridSec.NumRows

                        Dim ColSize As Double = .RasterWidth * .XResolution
                        Dim rowSize As Double = .RasterHeight * .YResolution

                        ' The upper and right edges are derived from the cell counts rather than
                        ' read from the file.
                        .UpperLeftY = .LowerRightY + rowSize
                        .LowerRightX = .UpperLeftX + ColSize


                        .DecimalPrecision = 2

                        .Units = ""
                        .Visible = True
                        .CenterX = .UpperLeftX + ColSize * 0.5
                        .CenterY = .LowerRightY - rowSize * 0.5
                        .LayerName = FileName
                        .CanGetValue = True

                    End With 'trAS
            End Select
#End Region

            Dim TmpBMP As New Bitmap(tRas.RasterWidth, tRas.RasterHeight, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
            Dim tBMData As Imaging.BitmapData = TmpBMP.LockBits(New Rectangle(0, 0, TmpBMP.Width, TmpBMP.Height), _
                                                       Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)

            ' Get The pointer to the image

            Dim Tscan0 As System.IntPtr = tBMData.Scan0
            Dim I1DLenght As Integer = tBMData.Stride * tBMData.Height
            Dim tpixelVals(I1DLenght - 1) As Byte

            System.Runtime.InteropServices.Marshal.Copy(Tscan0, tpixelVals, 0, I1DLenght)

            Dim tBMPCols As Imaging.ColorPalette = TmpBMP.Palette

            ' *** Load Band
            Dim tFillVal As Single
            Dim FillValue As Byte
            Dim ImgVals(,) As Single

            ' A z range of exactly 0 to 0 is treated as 0 to 1000, the same as in the classic
            ' loader.
            If tGridSec.zMin = 0 And tGridSec.zMax = 0 Then
                tGridSec.zMin = 0
                tGridSec.zMax = 1000
            End If
            ImgVals = New Single(tRas.RasterWidth - 1, tRas.RasterHeight - 1) {}

            Dim NewPalette As Boolean

            ' With no ".COL_TAB" file, a grey ramp is built and NewPalette makes the default table
            ' load before saving.
            If Not tFI.Exists Then
                For i = 0 To 255
                    tBMPCols.Entries(i) = Color.FromArgb(i, i, i)
                    ColuVals(i) = i
                Next
                tBMPCols.Entries(255) = Color.FromArgb(255, 255, 255)
                NewPalette = True
            Else


                ' The entry count and the four-byte entries are read the same way as in
                ' LoadSurfer6Grid, and index 255 is again forced to white.
                Dim fs As New FileStream(System.IO.Path.ChangeExtension(FileName, ".COL_TAB"), FileMode.OpenOrCreate)
                Dim br As New BinaryReader(fs)


                If TmpBMP.PixelFormat = Imaging.PixelFormat.Format8bppIndexed Then
                    tBMPCols = TmpBMP.Palette
                    Dim tVals As Integer = Math.Min(br.ReadInt32, Math.Min(ColuVals.Length, tBMPCols.Entries.Length))
                    Dim tRGBQuad As Structures.RGBQuad
                    For i = 0 To tVals - 1
                        tRGBQuad.Red = br.ReadByte
                        tRGBQuad.Green = br.ReadByte
                        tRGBQuad.Blue = br.ReadByte
                        tRGBQuad.Reserved = br.ReadByte

                        ColuVals(i) = i
                        tBMPCols.Entries(i) = Color.FromArgb(tRGBQuad.Red, tRGBQuad.Green, tRGBQuad.Blue)
                    Next
                    tBMPCols.Entries(255) = Color.FromArgb(255, 255, 255)
                End If


                br.Close()
                fs.Close()
            End If

            TmpBMP.Palette = tBMPCols

            ' A flat range is widened so that the multiplier is not zero; the same 254-step
            ' scaling leaves index 255 for blanks.
            If tGridSec.zMax = tGridSec.zMin Then tGridSec.zMin = tGridSec.zMax - 0.01
            Dim multiplier As Double = (tGridSec.zMax - tGridSec.zMin) / 254
            Dim tVal As Double
            Dim ImageVal As Single

            ShowProgress("Loading Surfer Grid")
            ' Skips the data tag's ID and size, so the next read is the first cell value.
            tTag.ReadTagCurrPos(SR) ' The DATA tag before the values
            ' Value rows are stored bottom first, matching the order SaveSurfer7Grid writes them.
            For cellrow As Integer = tRas.RasterHeight - 1 To 0 Step -1
                For cellcol As Integer = 0 To tRas.RasterWidth - 1
                    Dim tPtr As System.IntPtr = FS.Position
                    ImageVal = SR.ReadDouble
                    ImgVals(cellcol, cellrow) = ImageVal

                    ' Blank cells are matched by exact equality with the blank value from the grid
                    ' section, and they get palette index 255.
                    If ImageVal = tGridSec.BlankValue Then
                        FillValue = 255
                        Dim ct1dex As Integer = cellrow * tBMData.Stride + cellcol
                        tpixelVals(ct1dex) = FillValue
                    Else
                        If ImageVal > tGridSec.zMax Then ImageVal = tGridSec.zMax
                        If ImageVal < tGridSec.zMin Then ImageVal = tGridSec.zMin

                        ' Clamped to the z range, then scaled and rounded into 0 to 254.
                        FillValue = (ImageVal - tGridSec.zMin) / multiplier
                        Dim ct1dex As Integer = cellrow * tBMData.Stride + cellcol
                        tpixelVals(ct1dex) = FillValue
                    End If
                Next
                prgFrm.ProgressBar1.Value = Convert.ToInt32((tRas.RasterHeight - cellrow) / tRas.RasterHeight * 100)
            Next

            System.Runtime.InteropServices.Marshal.Copy(tpixelVals, 0, Tscan0, I1DLenght)


            TmpBMP.UnlockBits(tBMData)

            tRas.emBitmap = TmpBMP
            If NewPalette Then
                tRas.LoadColorPalFromFile(CommonFunctions.mDefColorTable)
            End If
            ' Unlike the classic loader, the palette is written back to ".COL_TAB" on every load,
            ' whether or not it was newly built.
            tRas.SaveColorPalToFile(System.IO.Path.ChangeExtension(FileName, ".COL_TAB"))

            SR.Close()
            FS.Close()
            tRas.CalcImageValueArray(tGridSec.zMin, tGridSec.zMax)
            tRas.RasterSource = Structures.LayerSource.Surfer6Grid ' Version 6 of Surfer Binary Grid;

            HideProgress()
            tRas.RasterVals = ImgVals
            Return tRas
        End Function

#End Region

        ''' <summary>
        ''' Rebuilds a classic grid by sampling the layer with GetRasterValue at each cell, instead
        ''' of taking values from an array.
        ''' </summary>
        Public Function SaveSurfer6Grid(ByVal SrcRaster As GK_RasterLayer, ByVal OutputGridName As String) As Boolean

            Dim FillValue As Single = SingleNullVal

            Dim tVal As Double = 0
            Dim dlgtitle As String = ""

            Dim tFI As New System.IO.FileInfo(OutputGridName)
            Dim tValArray(0) As Single

            ' Any existing output grid and its ".gdw" file are deleted first, so the CreateNew
            ' open below does not fail because the file already exists.
            If tFI.Exists Then tFI.Delete()
            tFI = Nothing

            tFI = New System.IO.FileInfo(System.IO.Path.ChangeExtension(OutputGridName, ".gdw"))
            If tFI.Exists Then tFI.Delete()

            Dim LayerName As String
            Try
                ' If the open fails, False is returned before any progress form is shown.
                FS = New FileStream(OutputGridName, FileMode.CreateNew)
                SW = New BinaryWriter(FS)
                LayerName = SrcRaster.LayerName
            Catch ex As Exception
                Return False
            End Try

            ShowProgress("Saving Surfer Grid")

            With SrcRaster

                ' Save Header
                Dim tHeadID As Char() = CType("DSBB", Char())

                SW.Write(tHeadID)
                SW.Write(Convert.ToInt16(.RasterWidth))
                SW.Write(Convert.ToInt16(.RasterHeight))
                ' Edges are stored as node positions half a cell inside, which the loader reverses
                ' by half a cell outward.
                SW.Write(.UpperLeftX + .XResolution / 2) ' The first and last nodes (cell centres)
                SW.Write(.LowerRightX - .XResolution / 2)
                SW.Write(.LowerRightY + .YResolution / 2)
                SW.Write(.UpperLeftY - .YResolution / 2)

                SW.Write(.MinValue)
                SW.Write(.MaxValue)
                Dim iXSpan As Integer = CInt(.LowerRightX - .UpperLeftX)
                Dim iYSpan As Integer = CInt(.UpperLeftY - .LowerRightY)

                For cellrow As Integer = .RasterHeight - 1 To 0 Step -1
                    ' The y for a row is UpperLeftY minus cellrow times YResolution, and x is
                    ' measured from UpperLeftX, both without a half-cell offset. Rows are written
                    ' starting with cellrow RasterHeight minus 1.
                    Dim tY As Double = .UpperLeftY - (cellrow * .YResolution)
                    For cellcol As Integer = 0 To .RasterWidth - 1
                        Dim tX As Double = .UpperLeftX + cellcol * .XResolution
                        tVal = SrcRaster.GetRasterValue(tX, tY, LayerName, dlgtitle, Nothing, tValArray)
                        Dim tSinVal As Single

                        If tVal = SingleNullVal Then
                            tSinVal = FillValue
                        Else
                            tSinVal = tVal
                        End If
                        SW.Write(tSinVal)
                    Next cellcol
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((.RasterHeight - cellrow) / .RasterHeight * 100)
                Next
            End With
            HideProgress()

            SW.Close()
            FS.Close()
            SW = Nothing
            FS = Nothing
            Return True
        End Function

        ''' <summary>
        ''' Writes the header and the values from SingleArray, indexed (column, row) as in
        ''' RasterVals, with rows written from the last one back to row 0.
        ''' </summary>
        Public Function SaveSurfer6Grid(ByVal SrcRaster As GK_RasterLayer, ByVal SingleArray(,) As Single, ByVal OutputGridName As String) As Boolean

            Dim FillValue As Single = SingleNullVal

            Dim tFI As New System.IO.FileInfo(OutputGridName)
            If tFI.Exists Then tFI.Delete()
            tFI = Nothing

            tFI = New System.IO.FileInfo(System.IO.Path.ChangeExtension(OutputGridName, ".gdw"))
            If tFI.Exists Then tFI.Delete()

            Try
                FS = New FileStream(OutputGridName, FileMode.CreateNew)
                SW = New BinaryWriter(FS)
                Dim LayerName As String = SrcRaster.LayerName
            Catch ex As Exception
                Return False
            End Try

            Dim tLayerName As String
            tLayerName = System.IO.Path.GetFileNameWithoutExtension(OutputGridName)

            ShowProgress("Saving " & tLayerName & " Grid")

            ' Save Header
            Dim tHeadID As Char() = CType("DSBB", Char())

            ' When either stored limit is zero, both are recomputed from RasterVals, skipping
            ' cells equal to FillValue, before they are written into the header.
            If SrcRaster.MinValue = 0 Or SrcRaster.MaxValue = 0 Then
                SrcRaster.MinValue = Single.MaxValue
                SrcRaster.MaxValue = Single.MinValue
                For Each tSinle As Single In SrcRaster.RasterVals
                    If tSinle <> FillValue Then
                        If tSinle > SrcRaster.MaxValue Then SrcRaster.MaxValue = tSinle
                        If tSinle < SrcRaster.MinValue Then SrcRaster.MinValue = tSinle
                    End If
                Next
            End If


            With SrcRaster

                SW.Write(tHeadID)
                SW.Write(Convert.ToInt16(.RasterWidth))
                SW.Write(Convert.ToInt16(.RasterHeight))
                SW.Write(.UpperLeftX + .XResolution / 2) ' The first and last nodes (cell centres)
                SW.Write(.LowerRightX - .XResolution / 2)
                SW.Write(.LowerRightY + .YResolution / 2)
                SW.Write(.UpperLeftY - .YResolution / 2)

                SW.Write(.MinValue)
                SW.Write(.MaxValue)
                Dim iXSpan As Integer = CInt(.LowerRightX - .UpperLeftX)
                Dim iYSpan As Integer = CInt(.UpperLeftY - .LowerRightY)

                ' The row order matches LoadSurfer6Grid, so saving and reloading places each row
                ' back at the same index.
                For cellrow As Integer = .RasterHeight - 1 To 0 Step -1
                    For cellcol As Integer = 0 To .RasterWidth - 1
                        Dim tSinVal As Single = SingleArray(cellcol, cellrow)
                        SW.Write(tSinVal)
                    Next cellcol
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((.RasterHeight - cellrow) / .RasterHeight * 100)
                Next
                .IsDirty = False
            End With

            HideProgress()

            SW.Close()
            FS.Close()
            SW = Nothing
            FS = Nothing
            Return True
        End Function

        ''' <summary>
        ''' Writes the tagged layout that LoadSurfer7Grid reads: the header tag and version, the
        ''' grid tag and section, then the data tag and a Double for each value.
        ''' </summary>
        Public Function SaveSurfer7Grid(ByVal SrcRaster As GK_RasterLayer, ByVal SingleArray(,) As Single, ByVal OutputGridName As String) As Boolean

            Dim tFI As New System.IO.FileInfo(OutputGridName)
            If tFI.Exists Then tFI.Delete()
            tFI = Nothing

            tFI = New System.IO.FileInfo(System.IO.Path.ChangeExtension(OutputGridName, ".gdw"))
            If tFI.Exists Then tFI.Delete()

            Try
                FS = New FileStream(OutputGridName, FileMode.CreateNew)
                SW = New BinaryWriter(FS)
                Dim LayerName As String = SrcRaster.LayerName
            Catch ex As Exception
                Return False
            End Try

            Dim tLayerName As String
            tLayerName = System.IO.Path.GetFileNameWithoutExtension(OutputGridName)
            ShowProgress("Saving " & tLayerName & " Grid")

            ' Save Header
            Dim tHeadID As Char() = CType("DSRB", Char())

            With SrcRaster


                ' Header, grid and data sections, each behind its tag and size
                SW.Write(tHeadID)
                ' The header block's size is 4, which covers only the version Int32 that follows.
                SW.Write(4)
                SW.Write(1) ' Version
                SW.Write(S7GridTag)
                ' 72 bytes: two Int32 counts plus eight Doubles, the same amount that
                ' ReadGridSection reads.
                SW.Write(72)
                SW.Write(.RasterHeight)
                SW.Write(.RasterWidth)
                SW.Write(.UpperLeftX + .XResolution / 2) ' The lower left node (cell centre)
                SW.Write(.LowerRightY + .YResolution / 2)
                SW.Write(.XResolution)
                SW.Write(.YResolution)

                SW.Write(.MinValue)
                SW.Write(.MaxValue)
                SW.Write(0.0) ' Rotation
                ' The null value written as the blank value is the value the loader compares
                ' against to give a cell palette index 255.
                SW.Write(CDbl(SingleNullVal)) ' Blank value
                SW.Write(S7DataTag)
                ' Each cell is written as an 8-byte Double, so the block size is the cell count
                ' times 8. For example, a 100 by 50 grid gives 40000.
                SW.Write(.RasterWidth * .RasterHeight * 8)
                Dim iXSpan As Integer = CInt(.LowerRightX - .UpperLeftX)
                Dim iYSpan As Integer = CInt(.UpperLeftY - .LowerRightY)
                .IsDirty = False
                ' Single values are widened to Double as they are written, with rows written
                ' bottom first.
                For cellrow As Integer = .RasterHeight - 1 To 0 Step -1
                    For cellcol As Integer = 0 To .RasterWidth - 1
                        Dim tSinVal As Single = SingleArray(cellcol, cellrow)
                        SW.Write(CDbl(tSinVal))
                    Next cellcol
                    prgFrm.ProgressBar1.Value = Convert.ToInt32((.RasterHeight - cellrow) / .RasterHeight * 100)

                Next
            End With

            HideProgress()

            SW.Close()
            FS.Close()
            SW = Nothing
            FS = Nothing

            Return True
        End Function

#Region "Progress Related Functions"
        ''' <summary>
        ''' Replaces prgFrm with a new form centred on the primary screen's working area, then calls
        ''' DoEvents so that it paints before the long loop begins.
        ''' </summary>
        Private Sub ShowProgress(ByVal Operation As String)
            prgFrm = New frmProgress
            prgFrm.Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (prgFrm.Height / 2)
            prgFrm.Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (prgFrm.Width / 2)
            prgFrm.Show()
            prgFrm.Label1.Text = Operation
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Must follow ShowProgress, because it dereferences prgFrm before setting it to Nothing.
        ''' </summary>
        Private Sub HideProgress()
            prgFrm.Hide()
            prgFrm = Nothing
            Application.DoEvents()
        End Sub
#End Region


    End Class
End Namespace
