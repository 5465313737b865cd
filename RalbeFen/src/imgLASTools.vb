Imports System.IO

Partial Public Class imgLASTools
    ''' <summary>
    ''' Holds the progress form most recently created by ShowProgress. HideProgress needs it set
    ''' and clears it.
    ''' </summary>
    Private prgFrm As frmProgress
    Public MaxX As Double
    Public MinX As Double
    Public MaxY As Double
    Public MinY As Double
    Public MaxZ As Double
    Public MinZ As Double
    ''' <summary>
    ''' Returns a List(of items) that are files whose bounds overlap our field of view. These
    ''' are the files we need to read.
    ''' </summary>
    ''' <param name="FileNames"></param>
    ''' <param name="DestinationFileName"></param>
    ''' <param name="ExtentsToExtract"></param>
    ''' <param name="DesiredResolution"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFilesUnderMBR(FileNames() As String,
                                     DestinationFileName As String,
                                     ExtentsToExtract As Extents,
                                     DesiredResolution As Double,
                                     IncludedClasses As List(Of Integer),
                                     ConvertToFeet As Boolean) As List(Of String)
        ' Only the public header and variable length records of each file are read, never
        ' point data. The result keeps the order of FileNames and is empty when FileNames is
        ' empty or nothing overlaps.
        Dim FS As FileStream
        Dim BR As BinaryReader
        Dim LasFiles As New List(Of LASFileInfo)
        Dim FilesOfInterest As New List(Of String)

        ' FileMode.Open throws when a name does not exist, and that exception leaves this
        ' method. Only a failed header read is handled per file.
        For Each lasFile In FileNames
            Dim LasFileInfo As New LASFileInfo
            LasFileInfo.LasFileName = lasFile
            FS = New FileStream(lasFile, FileMode.Open, FileAccess.Read)
            BR = New BinaryReader(FS)
            ' 0 means the whole 227-byte public header was read. 1 means an exception occurred
            ' while reading it, such as a file shorter than the header.
            Dim ErrCode As Integer = LasFileInfo.ReadPublicHeader(BR)
            If ErrCode = 0 Then
                'Read the Variable Length Records
                Try
                    LasFileInfo.ReadVarLengthRecords(BR)
                Catch
                    FS.Close()
                    Throw
                End Try
                ' LAS stores bounds as min and max. Extents uses corners with Y growing
                ' upward, so upper-left is (MinX, MaxY) and lower-right is (MaxX, MinY).
                ' Header X 100 to 200 and Y 500 to 600 give UL (100, 600) and LR (200, 500).
                Dim LasExtents As New Extents
                LasExtents.UpperLeftX = LasFileInfo.MinX
                LasExtents.LowerRightX = LasFileInfo.MaxX
                LasExtents.LowerRightY = LasFileInfo.MinY
                LasExtents.UpperLeftY = LasFileInfo.MaxY
                ' A file whose bounds fail this test is read but left out of the result.
                If ContainsDataForCroppedOutput(LasExtents, ExtentsToExtract) Then
                    LasFiles.Add(LasFileInfo)
                    FilesOfInterest.Add(LasFileInfo.LasFileName)
                End If
                ' Closed before the next file, so only one LAS file is open at a time.
                FS.Close()
            Else
                ' The stream has to be closed before the delete below. A FileStream opened
                ' this way shares the file for reading only, so deleting it while open would
                ' fail.
                FS.Close()
                'User Error handling
                Dim FI As New FileInfo(lasFile)
                ' Shown once for each unreadable file and modal, so the loop waits for an
                ' answer. A corrupt file is never returned, whichever button is chosen.
                Dim WhatToDo As DialogResult = MessageBox.Show("The LAS file " & lasFile & " is corrupt and cannot be read. Would you like to delete it?",
                                                               "FYI", MessageBoxButtons.YesNo)
                If WhatToDo = DialogResult.Yes Then
                    ' Declining keeps the file on disk, so it is offered for deletion again on
                    ' the next call.
                    If FI.Exists Then FI.Delete()
                End If
            End If
        Next
        Return FilesOfInterest
    End Function

    ''' <summary>
    ''' Opens each LAZ path with its associated program and waits for it to finish. A file
    ''' counts as extracted only when a .las with the same base name exists beside it
    ''' afterwards; the exit code plays no part. Returns True only if every input succeeded,
    ''' which includes an empty array.
    ''' </summary>
    Private Function UnZipLAZFiles(InputFiles() As String) As Boolean
        Dim FileIndex As Integer
        Dim Results() As Boolean
        ' GetTempPath ends with a separator, so GetDirectoryName only strips it: a temp path
        ' of C:\Temp\ gives C:\Temp\TempLas.
        Dim TempFolder As String = Path.Combine(Path.GetDirectoryName(Path.GetTempPath), "TempLas")
        Dim TempDir As New DirectoryInfo(TempFolder)
        If Not TempDir.Exists Then
            TempDir.Create()
        End If
        ' One slot per input. For an empty array GetUpperBound is -1, which gives a
        ' zero-length array.
        ReDim Results(InputFiles.GetUpperBound(0))
        Dim ExtractedCount As Integer = 0
        For Each lazFile In InputFiles
            If (New FileInfo(lazFile)).Exists Then
                ' In .NET Framework, starting a file path goes through the shell, so the
                ' program used is whatever is registered for .laz on the machine.
                Dim UnzipProcess As Process = Process.Start(lazFile)
                Dim ProcessID As Integer = UnzipProcess.Id
                ' Blocks the calling thread until the program exits, so files are extracted
                ' strictly one after another.
                UnzipProcess.WaitForExit()
                If UnzipProcess.HasExited Then
                    Dim ExitCode As Integer = UnzipProcess.ExitCode
                End If
                ' ChangeExtension keeps folder and base name: D:\data\tile1.laz is checked as
                ' D:\data\tile1.las. A .las that was already there before extraction also
                ' counts as success.
                If (New FileInfo(Path.ChangeExtension(lazFile, "las"))).Exists Then
                    ExtractedCount += 1
                    ' Only successes are counted, so after failures the message can end below
                    ' the total, for example "Extracted LAZ 3 of 5".
                    ShowProgress("Extracted LAZ " & ExtractedCount & " of " & InputFiles.Count)
                    Application.DoEvents()
                    Results(FileIndex) = True
                Else
                    Results(FileIndex) = False
                End If
            Else
                Results(FileIndex) = False
            End If
            ' Advanced for every input, success or not, so Results(i) always matches
            ' InputFiles(i).
            FileIndex += 1
        Next
        For Each Result In Results
            If Not Result Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Deletes the .las beside each LAZ name whether or not UnZipLAZFiles created it. A
    ''' same-named .las that existed beforehand is removed too.
    ''' </summary>
    Private Sub CleanUpLASFiles(LAZFiles() As String)
        For Each lazFile In LAZFiles
            Dim LasFileName As String = Path.ChangeExtension(lazFile, "las")
            Dim FI As New FileInfo(LasFileName)
            If FI.Exists Then
                FI.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Grids every point of the LAS files (LAZ files are extracted first and their .las removed
    ''' afterwards) over the files' joint bounds. Returns Nothing when no point falls in.
    ''' </summary>
    Public Function ReadLASToRaster(FileNames() As String,
                                    DestinationFileName As String,
                                    DesiredResolution As Double,
                                    IncludedClasses As List(Of Integer),
                                    ConvertToFeet As Boolean) As GK_RasterLayer
        Return RasterizeLASFiles(FileNames, DestinationFileName, Nothing, DesiredResolution, IncludedClasses, ConvertToFeet)
    End Function

    ''' <summary>
    ''' Grids the points of those LAS files whose bounds overlap ExtentsToExtract (see
    ''' GetFilesUnderMBR) over ExtentsToExtract only. Returns Nothing when no point falls in.
    ''' </summary>
    Public Function ExtractRasterByExtentsFromLASFiles(FileNames() As String,
                                                       DestinationFileName As String,
                                                       ExtentsToExtract As Extents,
                                                       DesiredResolution As Double,
                                                       IncludedClasses As List(Of Integer),
                                                       ConvertToFeet As Boolean) As GK_RasterLayer
        Return RasterizeLASFiles(FileNames, DestinationFileName, ExtentsToExtract, DesiredResolution, IncludedClasses, ConvertToFeet)
    End Function

    ''' <summary>
    ''' True when the two rectangles overlap (upper-left / lower-right corners, Y growing upward).
    ''' </summary>
    Private Function ContainsDataForCroppedOutput(DataExtents As Extents, CropExtents As Extents) As Boolean
        Return DataExtents.UpperLeftX <= CropExtents.LowerRightX AndAlso DataExtents.LowerRightX >= CropExtents.UpperLeftX AndAlso
               DataExtents.LowerRightY <= CropExtents.UpperLeftY AndAlso DataExtents.UpperLeftY >= CropExtents.LowerRightY
    End Function

    ''' <summary>
    ''' Each cell holds the mean elevation of the points of the included classes (all classes when
    ''' the list is empty) that fall in it; empty cells hold the null value 1.70141E+38. Z is
    ''' turned from meters to feet when asked. The layer is named DestinationFileName and comes
    ''' back as a Surfer grid source, so the map writes its values straight to that grid.
    ''' </summary>
    Private Function RasterizeLASFiles(FileNames() As String, DestinationFileName As String, CropExtents As Extents,
                                       DesiredResolution As Double, IncludedClasses As List(Of Integer),
                                       ConvertToFeet As Boolean) As GK_RasterLayer
        Dim LAZFiles As New List(Of String)
        Dim LASFiles As New List(Of String)
        For Each InFile In FileNames
            If Path.GetExtension(InFile).ToUpper = ".LAZ" Then
                LAZFiles.Add(InFile)
                LASFiles.Add(Path.ChangeExtension(InFile, "las"))
            Else
                LASFiles.Add(InFile)
            End If
        Next
        If LAZFiles.Count > 0 Then UnZipLAZFiles(LAZFiles.ToArray)
        LASFiles = LASFiles.FindAll(Function(f) File.Exists(f))

        If CropExtents IsNot Nothing Then
            LASFiles = GetFilesUnderMBR(LASFiles.ToArray, DestinationFileName, CropExtents, DesiredResolution, IncludedClasses, ConvertToFeet)
            MinX = CropExtents.UpperLeftX : MaxX = CropExtents.LowerRightX
            MinY = CropExtents.LowerRightY : MaxY = CropExtents.UpperLeftY
        Else
            MinX = Double.MaxValue : MaxX = Double.MinValue
            MinY = Double.MaxValue : MaxY = Double.MinValue
            For Each lasFile In LASFiles
                Dim Info As New LASFileInfo
                If Info.ReadHeader(lasFile) = 0 Then
                    MinX = Math.Min(MinX, Info.MinX) : MaxX = Math.Max(MaxX, Info.MaxX)
                    MinY = Math.Min(MinY, Info.MinY) : MaxY = Math.Max(MaxY, Info.MaxY)
                End If
            Next
        End If
        If LASFiles.Count = 0 OrElse MaxX < MinX OrElse MaxY < MinY Then
            If LAZFiles.Count > 0 Then CleanUpLASFiles(LAZFiles.ToArray)
            Return Nothing
        End If

        Dim Cols As Integer = Math.Max(1, CInt(Math.Ceiling((MaxX - MinX) / DesiredResolution)))
        Dim Rows As Integer = Math.Max(1, CInt(Math.Ceiling((MaxY - MinY) / DesiredResolution)))
        Dim Sums(Cols - 1, Rows - 1) As Double
        Dim Counts(Cols - 1, Rows - 1) As Integer
        Dim PointCount As Integer = 0
        MinZ = Double.MaxValue : MaxZ = Double.MinValue

        Dim FileCount As Integer = 0
        For Each lasFile In LASFiles
            FileCount += 1
            ShowProgress("Reading LAS " & FileCount & " of " & LASFiles.Count)
            Dim FS As New FileStream(lasFile, FileMode.Open, FileAccess.Read)
            Dim BR As New BinaryReader(FS)
            Dim Info As New LASFileInfo
            If Info.ReadPublicHeader(BR) = 0 Then
                Dim Format As Integer = AscW(Info.PointDataFormatID)
                Dim StdLength As Integer = New Integer() {20, 28, 26, 34}(Math.Min(Format, 3))
                FS.Position = Info.OffsetToPointData
                For PtIdx = 1 To Info.NumberOfPointRecords
                    Dim X, Y, Z As Integer
                    Dim PtClass As Byte
                    Select Case Format
                        Case 1
                            Dim P As New POINTDATARECORDFORMAT1 : P.Read(BR)
                            X = P.X : Y = P.Y : Z = P.Z : PtClass = P.Classification
                        Case 2
                            Dim P As New POINTDATARECORDFORMAT2 : P.Read(BR)
                            X = P.X : Y = P.Y : Z = P.Z : PtClass = P.Classification
                        Case 3
                            Dim P As New POINTDATARECORDFORMAT3 : P.Read(BR)
                            X = P.X : Y = P.Y : Z = P.Z : PtClass = P.Classification
                        Case Else
                            Dim P As New POINTDATARECORDFORMAT0 : P.Read(BR)
                            X = P.X : Y = P.Y : Z = P.Z : PtClass = P.Classification
                    End Select
                    ' Extra bytes beyond the standard record are skipped.
                    If Info.PointDataRecordLength > StdLength Then FS.Position += Info.PointDataRecordLength - StdLength
                    ' Bits 0 to 4 hold the ASPRS class; bits 5 to 7 are flags.
                    If IncludedClasses IsNot Nothing AndAlso IncludedClasses.Count > 0 AndAlso Not IncludedClasses.Contains(PtClass And &H1F) Then Continue For
                    Dim RealX As Double = X * Info.XScaleFactor + Info.XOffset
                    Dim RealY As Double = Y * Info.YScaleFactor + Info.YOffset
                    Dim RealZ As Double = Z * Info.ZScaleFactor + Info.ZOffset
                    If ConvertToFeet Then RealZ = RealZ * 3.280839895
                    If RealX < MinX OrElse RealX > MaxX OrElse RealY < MinY OrElse RealY > MaxY Then Continue For
                    Dim iC As Integer = Math.Min(Cols - 1, CInt(Math.Floor((RealX - MinX) / DesiredResolution)))
                    Dim iR As Integer = Math.Min(Rows - 1, CInt(Math.Floor((MaxY - RealY) / DesiredResolution)))
                    Sums(iC, iR) += RealZ
                    Counts(iC, iR) += 1
                    PointCount += 1
                Next
            End If
            FS.Close()
            HideProgress()
        Next
        If LAZFiles.Count > 0 Then CleanUpLASFiles(LAZFiles.ToArray)
        If PointCount = 0 Then Return Nothing

        Dim RVals(Cols - 1, Rows - 1) As Single
        For iR = 0 To Rows - 1
            For iC = 0 To Cols - 1
                If Counts(iC, iR) = 0 Then
                    RVals(iC, iR) = SingleNullVal
                Else
                    RVals(iC, iR) = CSng(Sums(iC, iR) / Counts(iC, iR))
                    MinZ = Math.Min(MinZ, RVals(iC, iR))
                    MaxZ = Math.Max(MaxZ, RVals(iC, iR))
                End If
            Next
        Next

        Dim Ras As New GK_RasterLayer
        Dim MinVal As Single = CSng(MinZ)
        Dim MaxVal As Single = CSng(MaxZ)
        With Ras
            .RasterVals = RVals
            .XResolution = DesiredResolution
            .YResolution = DesiredResolution
            .RasterWidth = Cols
            .RasterHeight = Rows
            .UpperLeftX = MinX
            .UpperLeftY = MaxY
            .LowerRightX = MinX + Cols * DesiredResolution
            .LowerRightY = MaxY - Rows * DesiredResolution
            .LayerName = DestinationFileName
            .Units = If(ConvertToFeet, "ft", "m")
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
            .RasterSource = Structures.LayerSource.Surfer6Grid
            .IsDirty = True
        End With
        Return Ras
    End Function

    Private Sub ShowProgress(Operation As String)
        ' A new form is created on every call. prgFrm then refers only to the newest one, and
        ' that is the one HideProgress hides.
        If prgFrm IsNot Nothing Then prgFrm.Close()
        prgFrm = New frmProgress
        ' Centres on the primary screen's working area: with a height of 1040 and a form 200
        ' high, Top is 420.
        prgFrm.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height / 2) - (prgFrm.Height / 2))
        prgFrm.Left = CInt((Screen.PrimaryScreen.WorkingArea.Width / 2) - (prgFrm.Width / 2))
        prgFrm.Show()
        prgFrm.Label1.Text = Operation
        ' Lets the form paint before the caller goes back to blocking work on this thread.
        Application.DoEvents()
    End Sub

    Private Sub HideProgress()
        ' Needs a prior ShowProgress; with prgFrm Nothing this line throws.
        prgFrm.Hide()
        prgFrm = Nothing
        Application.DoEvents()
    End Sub
End Class
''' <summary>
''' Public header and variable length records of one LAS file. ReadPublicHeader fills the fields
''' in the byte order of the header.
''' </summary>
Public Class LASFileInfo
    'PUBLIC HEADER BLOCK
    Public LasFileName As String 'not part of the public header block but handy to include here so that the LASFile name comes with our extents.

    Public FileSignature() As Char  'char 4bytes - must contain 'LASF' or we should reject the file.
    Public FileSourceID As Integer 'unsigned short - 2 bytes - Valid values are 1 to 65535. 0 reserved for instances where this value is not used.
    Public GlobalEncoding As Integer 'unsigned short - 2 bytes - This field is mandatory in LAS1.2 but was reserved as an unused padding in 1.1.
    Public GUID1 As Integer 'unsigned long - Optional. GUID data 1 - Intended but not required to be used as a Globally Unique Identifier.
    Public GUID2 As Integer ' unsigned short - 2 bytes  - Optional. GUID data 2 - Intended but not required to be used as a Globally Unique Identifier.
    Public GUID3 As Integer ' unsigned short - 2 bytes  - Optional. GUID data 3 - Intended but not required to be used as a Globally Unique Identifier.
    Public GUID4() As Char  ' unsigned char - 8 bytes  - Optional. GUID data 4 - Intended but not required to be used as a Globally Unique Identifier.
    Public VersionMajor As Char 'unsigned char - 1 byte - LAS version.
    Public VersionMinor As Char 'unsigned char - 1 byte - LAS version.
    Public SystemID() As Char ' char - 32 bytes - Identifying the system or method that generated this file (e.g. lidar sensor or generator represented a elevation grid, contour set, or interpolation of an existing LAS file).
    Public GeneratingSoftware() As Char 'char - 32 bytes - TerraScan, Microstation Descartes module, etc.
    Public FileCreationDayofYear As Integer ' unsigned short - 2 bytes - Julian date of file creation
    Public FileCreationYear As Integer ' unsigned short - 2 bytes - A four digit integer representing the year
    Public HeaderSize As Integer ' unsigned short - 2 bytes - Must be equal to the actual number of bytes from the start of the global header through the end of the public user header block (if present). If this field was intentionally changed or a public user header block added then this field must be changed to reflect the new length.
    Public OffsetToPointData As Integer 'unsigned int - 4 bytes - The actual number of bytes from the beginning of the file to the first field of the first point record. If the space between the Public Header Block and the beginning of the Point Data is used, then the Offset to the Point Data field must be changed to reflect this.
    Public VarLengthRecCount As Integer ' unsigned int - 4 bytes - Number of Variable Length Records following the Public Header Block.
    Public PointDataFormatID As Char 'unsigned char - 1 byte - The numeric code representing the point record format.
    Public PointDataRecordLength As Integer ' unsigned short - 2 bytes - The size, in bytes, of the Point Data Record(s). If this number is different than the standard LAS format record length for the format specified then extra bytes will be treated as user-specific, ‘extra bytes’ (See Section 4.4: Extra Bytes). For example, by extending format 1 by five bytes would result in a Point Data Record Length of 33 bytes.
    Public NumberOfPointRecords As Integer ' unsigned int - 4 bytes - The total number of Point Records.
    Public NumberOfPointsByReturn() As Integer = New Integer(4) {} '5 times unsigned int - 20 bytes - The number of point records of each return (up to five returns if available).
    Public XScaleFactor As Double 'double - 8 bytes - Scale factors for each direction
    Public YScaleFactor As Double 'double - 8 bytes - Scale factors for each direction
    Public ZScaleFactor As Double 'double - 8 bytes - Scale factors for each direction
    Public XOffset As Double 'double - 8 bytes - Flood Protection Offset. All x coordinate values will be <[(offset value - actual x value) / scale value]. Suggest setting to minimum value rounded to nearest meter
    Public YOffset As Double 'double - 8 bytes - Flood Protection Offset. All y coordinate values will be <[(offset value - actual y value) / scale value]. Suggest setting to minimum value rounded to nearest meter
    Public ZOffset As Double 'double - 8 bytes - Flood Protection Offset. All z coordinate values will be <[(offset value - actual z value) / scale value]. Suggest setting to minimum value rounded to nearest meter
    Public MaxX As Double 'double - 8 bytes - These fields contain the maximum and minimum extents of all points.
    Public MinX As Double 'double - 8 bytes - These fields contain the maximum and minimum extents of all points.
    Public MaxY As Double 'double - 8 bytes - These fields contain the maximum and minimum extents of all points.
    Public MinY As Double 'double - 8 bytes - These fields contain the maximum and minimum extents of all points.
    Public MaxZ As Double 'double - 8 bytes - These fields contain the maximum and minimum extents of all points.
    Public MinZ As Double 'double - 8 bytes - These fields contain the maximum and minimum extents of all points.

    Public VarLenRecs As List(Of LASVarLengthRecord)

    ''' <summary>
    ''' Standalone version of the per-file steps in GetFilesUnderMBR. Returns 0 or 1 as
    ''' ReadPublicHeader does; a missing file throws from the FileStream constructor instead of
    ''' returning 1.
    ''' </summary>
    Public Function ReadHeader(FileName As String) As Integer
        Dim FS As New FileStream(FileName, FileMode.Open, FileAccess.Read)
        Dim BR As New BinaryReader(FS)
        Dim ErrCode As Integer = ReadPublicHeader(BR)
        If ErrCode = 0 Then
            'Read the Variable Length Records
            Try
                ReadVarLengthRecords(BR)
            Catch
                FS.Close()
                Throw
            End Try
        End If
        FS.Close()
        Return ErrCode
    End Function
    ''' <summary>
    ''' The reads must stay in exactly this order and width. The header has no field tags, so
    ''' one skipped or resized read shifts every later field. The reads total 227 bytes: 4 + 2 +
    ''' 2 + 4 + 2 + 2 + 8 + 1 + 1 + 32 + 32 + 2 + 2 + 2 + 4 + 4 + 1 + 2 + 4 + 20 + 96.
    ''' </summary>
    Public Function ReadPublicHeader(br As BinaryReader) As Integer
        Try
            ' ReadChars and ReadChar decode with the reader's encoding, UTF-8 when none is
            ' given, so each takes one byte only while that byte is below 128. The fixed-width
            ' text and GUID fields are read as raw bytes to keep their widths exact.
            FileSignature = br.ReadChars(4)
            ' Unsigned 16-bit values (0 to 65535) widen into Integer without loss.
            FileSourceID = br.ReadUInt16
            GlobalEncoding = br.ReadUInt16
            GUID1 = br.ReadInt32
            GUID2 = br.ReadUInt16
            GUID3 = br.ReadUInt16
            GUID4 = System.Text.Encoding.ASCII.GetChars(br.ReadBytes(8))
            ' The version bytes become the characters with those codes. Version 1.2 arrives as
            ' the characters with codes 1 and 2, not "1" and "2".
            VersionMajor = br.ReadChar
            VersionMinor = br.ReadChar
            SystemID = System.Text.Encoding.ASCII.GetChars(br.ReadBytes(32))
            GeneratingSoftware = System.Text.Encoding.ASCII.GetChars(br.ReadBytes(32))
            FileCreationDayofYear = br.ReadUInt16
            FileCreationYear = br.ReadUInt16
            HeaderSize = br.ReadUInt16
            OffsetToPointData = br.ReadInt32
            VarLengthRecCount = br.ReadInt32
            PointDataFormatID = br.ReadChar
            PointDataRecordLength = br.ReadUInt16
            NumberOfPointRecords = br.ReadInt32
            ' Five counts, one for each return number from 1 to 5, filling the five-slot array
            ' from its declaration.
            NumberOfPointsByReturn(0) = br.ReadInt32
            NumberOfPointsByReturn(1) = br.ReadInt32
            NumberOfPointsByReturn(2) = br.ReadInt32
            NumberOfPointsByReturn(3) = br.ReadInt32
            NumberOfPointsByReturn(4) = br.ReadInt32

            ' Scale and offset turn stored integer coordinates into real ones: real = stored *
            ' scale + offset.
            XScaleFactor = br.ReadDouble
            YScaleFactor = br.ReadDouble
            ZScaleFactor = br.ReadDouble
            XOffset = br.ReadDouble
            YOffset = br.ReadDouble
            ZOffset = br.ReadDouble
            ' In the file each axis stores its maximum before its minimum.
            MaxX = br.ReadDouble
            MinX = br.ReadDouble
            MaxY = br.ReadDouble
            MinY = br.ReadDouble
            MaxZ = br.ReadDouble
            MinZ = br.ReadDouble
            Return 0 'signal good read
        Catch ex As Exception
            Return 1 'signal corrupt file
        End Try
    End Function
    ''' <summary>
    ''' Replaces any earlier list. Reads VarLengthRecCount records back to back starting at
    ''' HeaderSize, where the public header ends. A count of 0 leaves
    ''' an empty list.
    ''' </summary>
    Public Sub ReadVarLengthRecords(BR As BinaryReader)
        VarLenRecs = New List(Of LASVarLengthRecord)
        BR.BaseStream.Seek(HeaderSize, SeekOrigin.Begin)
        'Read the total number of Variable Length Records consecutively.
        For Cnt = 1 To VarLengthRecCount
            Dim ThisVarLengthRec As New LASVarLengthRecord
            ThisVarLengthRec.Read(BR)
            VarLenRecs.Add(ThisVarLengthRec)
        Next
    End Sub

End Class

''' <summary>
''' One variable length record: a fixed 54-byte header (2 + 16 + 2 + 2 + 32) followed by
''' RecLengthAferHeader payload bytes.
''' </summary>
Public Class LASVarLengthRecord
    Public Reserved As Integer 'unsigned short - 2 bytes
    Public UserID As String 'char[16] - 16 bytes. Will be registered with LAS specification managers. The User ID must be NULL terminated if it does not fill the entire field.
    Public RecordID As Integer 'unsigned short - 2 bytes - The Record ID is dependent upon the User ID and is managed by the owner of the User ID.
    Public RecLengthAferHeader As Integer 'unsigned short - 2 bytes - The number of bytes for the record after the Record Header.
    Public Description As String 'char[32] - 32 bytes - Optional, null terminated text description of the data.
    Public ExtraBytes() As Byte
    Sub New()

    End Sub
    Public Sub Read(br As BinaryReader)
        Reserved = br.ReadUInt16
        Dim BytesRead() As Byte = br.ReadBytes(16)
        UserID = ByteArrayToString(BytesRead)
        RecordID = br.ReadUInt16
        RecLengthAferHeader = br.ReadUInt16
        BytesRead = br.ReadBytes(32)
        Description = ByteArrayToString(BytesRead)
        ' The payload is 0 to 65535 bytes; a length of 100 makes the whole record 154 bytes.
        ' ReadBytes returns fewer bytes instead of throwing when the stream ends early, so a
        ' truncated last record shows up as a short array.
        ExtraBytes = br.ReadBytes(RecLengthAferHeader)
    End Sub

End Class

''' <summary>
''' Format 0 point record, 20 bytes. When PointDataRecordLength is larger, Read leaves the extra
''' bytes unread and the caller has to skip them before the next record.
''' </summary>
Public Class POINTDATARECORDFORMAT0
    Public X As Integer  'long - 4 bytes - X coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Y As Integer 'long - 4 bytes - Y coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Z As Integer 'long - 4 bytes - Z coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Intensity As Integer 'unsigned short - 2 bytes - The reflected pulse strength of the point.
    Public ReturnByte As Byte 'unsigned char - 1 byte - Bits 0, 1 and 2: return number; Bits 3, 4 and 5: number of returns for a given pulse; Bit 6: scan direction; Bit 7: edge of flight line.
    Public Classification As Byte 'unsigned char - 1 byte - Standard ASPRS classification or user specific values. See labels on page 11 and Section 4.8: Classification Field for additional information.
    Public ScanAngle As Byte 'signed char - 1 byte - Range: -90 to +90 – Left side of aircraft flight line is negative
    Public UserData As Byte 'unsigned char - 1 byte - This field may be used at the users discretion.
    Public PointSourceID As Integer 'unsigned short - 2 bytes - The file from which this point originated. Valid values are 1 to 65535 (inclusive); 0 (zero) is reserved and should not be used by software for user data. This information can be included to track the specific file to which this point belongs. Useful in conjunction with the file signature and ID to link points to files in a project. LAS V1.1

    'Source: The American Society of Photogrammetry and Remote Sensing - LAS Specification Version 1.2 May 2008. Revision C
    Public Sub Read(BR As BinaryReader)
        ' Stored coordinates are scaled integers. With XScaleFactor 0.01 and XOffset 500000, a
        ' stored X of 123456 is 500000 + 1234.56 = 501234.56.
        X = BR.ReadInt32
        Y = BR.ReadInt32
        Z = BR.ReadInt32
        Intensity = BR.ReadUInt16
        ' ReturnByte 18 (binary 00010010) gives return number 18 And 7 = 2, and number of
        ' returns (18 >> 3) And 7 = 2.
        ReturnByte = BR.ReadByte
        Classification = BR.ReadByte
        ' Read as an unsigned Byte, so a negative angle comes back as 256 plus the angle: -10
        ' is 246.
        ScanAngle = BR.ReadByte
        UserData = BR.ReadByte
        PointSourceID = BR.ReadUInt16
    End Sub
End Class


''' <summary>
''' Format 1 is format 0 plus GPSTime, 28 bytes.
''' </summary>
Public Class POINTDATARECORDFORMAT1
    Public X As Integer  'long - 4 bytes - X coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Y As Integer 'long - 4 bytes - Y coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Z As Integer 'long - 4 bytes - Z coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Intensity As Integer 'unsigned short - 2 bytes - The reflected pulse strength of the point.
    Public ReturnByte As Byte 'unsigned char - 1 byte - Bits 0, 1 and 2: return number; Bits 3, 4 and 5: number of returns for a given pulse; Bit 6: scan direction; Bit 7: edge of flight line.
    Public Classification As Byte 'unsigned char - 1 byte - Standard ASPRS classification or user specific values. See labels on page 11 and Section 4.8: Classification Field for additional information.
    Public ScanAngle As Byte 'signed char - 1 byte - Range: -90 to +90 – Left side of aircraft flight line is negative
    Public UserData As Byte 'unsigned char - 1 byte - This field may be used at the users discretion.
    Public PointSourceID As Integer 'unsigned short - 2 bytes - The file from which this point originated. Valid values are 1 to 65535 (inclusive); 0 (zero) is reserved and should not be used by software for user data. LAS V1.1
    Public GPSTime As Double  'double - 8 bytes - GPS Time associated with the return time of a specific pulse.

    'Source: The American Society of Photogrammetry and Remote Sensing - LAS Specification Version 1.2 May 2008. Revision C
    Public Sub Read(BR As BinaryReader)
        X = BR.ReadInt32
        Y = BR.ReadInt32
        Z = BR.ReadInt32
        Intensity = BR.ReadUInt16
        ReturnByte = BR.ReadByte
        Classification = BR.ReadByte
        ScanAngle = BR.ReadByte
        UserData = BR.ReadByte
        PointSourceID = BR.ReadUInt16
        GPSTime = BR.ReadDouble
    End Sub
End Class


''' <summary>
''' Format 2 is format 0 plus red, green and blue, 26 bytes.
''' </summary>
Public Class POINTDATARECORDFORMAT2
    Public X As Integer  'long - 4 bytes - X coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Y As Integer 'long - 4 bytes - Y coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Z As Integer 'long - 4 bytes - Z coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Intensity As Integer 'unsigned short - 2 bytes - The reflected pulse strength of the point.
    Public ReturnByte As Byte 'unsigned char - 1 byte - Bits 0, 1 and 2: return number; Bits 3, 4 and 5: number of returns for a given pulse; Bit 6: scan direction; Bit 7: edge of flight line.
    Public Classification As Byte 'unsigned char - 1 byte - Standard ASPRS classification or user specific values. See labels on page 11 and Section 4.8: Classification Field for additional information.
    Public ScanAngle As Byte 'signed char - 1 byte - Range: -90 to +90 – Left side of aircraft flight line is negative
    Public UserData As Byte 'unsigned char - 1 byte - This field may be used at the users discretion.
    Public PointSourceID As Integer 'unsigned short - 2 bytes - The file from which this point originated. Valid values are 1 to 65535 (inclusive); 0 (zero) is reserved and should not be used by software for user data. LAS V1.1
    Public RedVal As Integer ' unsigned short - 2 bytes - The red image value associated with this point.
    Public GreenVal As Integer  'unsigned short - 2 bytes - The green image value associated with this point.
    Public BlueVal As Integer  'unsigned short - 2 bytes - The blue image value associated with this point.
    'Source: The American Society of Photogrammetry and Remote Sensing - LAS Specification Version 1.2 May 2008. Revision C
    Public Sub Read(BR As BinaryReader)
        X = BR.ReadInt32
        Y = BR.ReadInt32
        Z = BR.ReadInt32
        Intensity = BR.ReadUInt16
        ReturnByte = BR.ReadByte
        Classification = BR.ReadByte
        ScanAngle = BR.ReadByte
        UserData = BR.ReadByte
        PointSourceID = BR.ReadUInt16
        RedVal = BR.ReadUInt16
        GreenVal = BR.ReadUInt16
        BlueVal = BR.ReadUInt16
    End Sub
End Class


''' <summary>
''' Format 3 is format 1 plus red, green and blue, 34 bytes; GPSTime comes before the colours.
''' </summary>
Public Class POINTDATARECORDFORMAT3
    Public X As Integer  'long - 4 bytes - X coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Y As Integer 'long - 4 bytes - Y coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Z As Integer 'long - 4 bytes - Z coordinate [As Integer is ok because a 32 bit signed integer can represent a number as big as 2,147,483,647 and as negative as -2,147,483,648]
    Public Intensity As Integer 'unsigned short - 2 bytes - The reflected pulse strength of the point.
    Public ReturnByte As Byte 'unsigned char - 1 byte - Bits 0, 1 and 2: return number; Bits 3, 4 and 5: number of returns for a given pulse; Bit 6: scan direction; Bit 7: edge of flight line.
    Public Classification As Byte 'unsigned char - 1 byte - Standard ASPRS classification or user specific values. See labels on page 11 and Section 4.8: Classification Field for additional information.
    Public ScanAngle As Byte 'signed char - 1 byte - Range: -90 to +90 – Left side of aircraft flight line is negative
    Public UserData As Byte 'unsigned char - 1 byte - This field may be used at the users discretion.
    Public PointSourceID As Integer 'unsigned short - 2 bytes - The file from which this point originated. Valid values are 1 to 65535 (inclusive); 0 (zero) is reserved and should not be used by software for user data. LAS V1.1
    Public GPSTime As Double   'double - 8 bytes - GPS Time associated with the return time of a specific pulse.
    Public RedVal As Integer ' unsigned short - 2 bytes - The red image value associated with this point.
    Public GreenVal As Integer  'unsigned short - 2 bytes - The green image value associated with this point.
    Public BlueVal As Integer   'unsigned short - 2 bytes - The blue image value associated with this point.

    'Source: The American Society of Photogrammetry and Remote Sensing - LAS Specification Version 1.2 May 2008. Revision C
    Public Sub Read(BR As BinaryReader)
        X = BR.ReadInt32
        Y = BR.ReadInt32
        Z = BR.ReadInt32
        Intensity = BR.ReadUInt16
        ReturnByte = BR.ReadByte
        Classification = BR.ReadByte
        ScanAngle = BR.ReadByte
        UserData = BR.ReadByte
        PointSourceID = BR.ReadUInt16
        GPSTime = BR.ReadDouble
        RedVal = BR.ReadUInt16
        GreenVal = BR.ReadUInt16
        BlueVal = BR.ReadUInt16
    End Sub
End Class
