' Moves, renames, copies and recycles map data files together with the sidecar files that share
' their base name, then keeps the control's loaded layer collections in step with the new paths.
' Each sidecar path comes from the main path through Path.ChangeExtension, so "C:\maps\a.tif"
' pairs with "C:\maps\a.tfw". The move and rename functions follow one order: refuse if a
' destination file already exists, move the main file, move the sidecar, then rename the loaded
' layer, whose name is its full path, and raise LayerRemoved before LayerAdded. A folder-wide
' unload and the start of GPS-driven marking into a destination layer use the same layer
' collections and mark state. Under Option Compare Text, string "=" and Select Case ignore case,
' but String.StartsWith keeps its own case-sensitive comparison.
Option Compare Text

Imports System.IO

Imports System.Math
Imports BitMiracle.LibTiff.Classic
Imports OSGeo.OSR
Imports OSGeo.GDAL
Imports OSGeo.OGR
Imports DevComponents.DotNetBar2
Imports GK_GDAL


Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

#Region " Definitions "

#End Region

#Region " Layer Management "

    ''' <summary>
    ''' Moves a BMP and its ".bpw" sidecar to a new path and renames the loaded raster layer. It
    ''' returns False only when a destination file already exists or the main file's move throws,
    ''' and in both cases this call has moved nothing. It returns True when no raster layer is found
    ''' under the old path, with no events raised.
    ''' </summary>
    Public Function MoveBMPFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldShapeFile As String
        Dim OldSHXFile As String
        Dim OldTableFile As String
        Dim FilePath As String
        Dim FileTitle As String
        Dim Ext As String
        Dim NewShapeFile As String
        Dim NewSHXFile As String
        Dim NewTableFile As String
        Dim ShapeInfo As FileInfo
        Dim SHXInfo As FileInfo
        Dim TableInfo As FileInfo
        Dim NewShapeInfo As FileInfo
        Dim NewSHXInfo As FileInfo
        Dim NewTableInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer
        Dim Ex As Exception

        DirName = Path.GetDirectoryName(OldFileName)
        OldShapeFile = OldFileName
        ' Path.ChangeExtension replaces only the last extension, so "C:\maps\a.bmp" gives
        ' "C:\maps\a.bpw" and "C:\maps\a.b.bmp" gives "C:\maps\a.b.bpw".
        OldSHXFile = Path.ChangeExtension(OldFileName, ".bpw")


        DirName = Path.GetDirectoryName(NewFileName)
        NewShapeFile = NewFileName
        NewSHXFile = Path.ChangeExtension(NewFileName, ".bpw")


        ShapeInfo = New FileInfo(OldShapeFile)

        SHXInfo = New FileInfo(OldSHXFile)

        If ShapeInfo.Exists = True And SHXInfo.Exists = True Then
            ' Files compose complete file set
        End If

        NewShapeInfo = New FileInfo(NewShapeFile)
        NewSHXInfo = New FileInfo(NewSHXFile)
        ' The destination check runs before any move, so a clash on either file leaves both source
        ' files where they are.
        If NewShapeInfo.Exists = False And NewSHXInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this BMP File Set Already Exists")
            Return False
        End If


        ' Fresh FileInfo objects give a current Exists value, because a FileInfo keeps the state
        ' it first read until Refresh is called.
        ShapeInfo = New FileInfo(OldShapeFile)
        NewShapeInfo = New FileInfo(NewShapeFile)
        If ShapeInfo.Exists = True And NewShapeInfo.Exists = False Then
            Try
                ' A failure here returns before the sidecar is touched, so the set stays whole at
                ' the old path.
                Call ShapeInfo.MoveTo(NewShapeFile)
            Catch ex2 As Exception
                MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If

        SHXInfo = New FileInfo(OldSHXFile)
        NewSHXInfo = New FileInfo(NewSHXFile)
        If SHXInfo.Exists = True And NewSHXInfo.Exists = False Then
            ' This move has no Try; if it throws, the exception leaves the function after the BMP
            ' has already moved, and the layer is not renamed.
            Call SHXInfo.MoveTo(NewSHXFile)
        End If


        ' The layer is looked up by its old full path; both its name and its collection key change
        ' to the new path so later lookups by file path still find it.
        RasterLayer = RasterCollection.Item(OldFileName)
        If RasterLayer IsNot Nothing Then
            RasterLayer.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            ' Listeners receive a removal of the old path followed by an addition of the new path
            ' rather than a single rename notification.
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same flow as MoveBMPFileSet, for a CSV whose sidecar uses the ".GKT_VAF" extension; the
    ''' layer is searched in DrawingCollection instead of RasterCollection, and True is returned
    ''' whether or not a layer was found.
    ''' </summary>
    Public Function MoveCSVFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldShapeFile As String
        Dim OldSHXFile As String
        Dim OldTableFile As String
        Dim FilePath As String
        Dim FileTitle As String
        Dim Ext As String
        Dim NewShapeFile As String
        Dim NewSHXFile As String
        Dim NewTableFile As String
        Dim ShapeInfo As FileInfo
        Dim SHXInfo As FileInfo
        Dim TableInfo As FileInfo
        Dim NewShapeInfo As FileInfo
        Dim NewSHXInfo As FileInfo
        Dim NewTableInfo As FileInfo
        Dim Layer As GK_DrawingLayer

        DirName = Path.GetDirectoryName(OldFileName)
        OldShapeFile = OldFileName
        OldSHXFile = Path.ChangeExtension(OldFileName, ".GKT_VAF")


        DirName = Path.GetDirectoryName(NewFileName)
        NewShapeFile = NewFileName
        NewSHXFile = Path.ChangeExtension(NewFileName, ".GKT_VAF")


        ShapeInfo = New FileInfo(OldShapeFile)

        SHXInfo = New FileInfo(OldSHXFile)

        If ShapeInfo.Exists = True And SHXInfo.Exists = True Then
            ' Files compose complete file set
        End If

        NewShapeInfo = New FileInfo(NewShapeFile)
        NewSHXInfo = New FileInfo(NewSHXFile)
        If NewShapeInfo.Exists = False And NewSHXInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this CSV File Set Already Exists")
            Return False
        End If


        ShapeInfo = New FileInfo(OldShapeFile)
        NewShapeInfo = New FileInfo(NewShapeFile)
        If ShapeInfo.Exists = True And NewShapeInfo.Exists = False Then
            Try
                Call ShapeInfo.MoveTo(NewShapeFile)
            Catch ex2 As Exception
                MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If

        SHXInfo = New FileInfo(OldSHXFile)
        NewSHXInfo = New FileInfo(NewSHXFile)
        If SHXInfo.Exists = True And NewSHXInfo.Exists = False Then
            Call SHXInfo.MoveTo(NewSHXFile)
        End If


        Layer = DrawingCollection.Item(OldFileName)
        If Layer IsNot Nothing Then
            ' Besides the layer name and collection key, the layer's data table is renamed, so all
            ' three stay equal to the file path.
            Layer.LayerDataTable.TableName = NewFileName
            Layer.LayerName = NewFileName
            DrawingCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Same steps as MoveCSVFileSet with the same ".GKT_VAF" sidecar, for DBF files. Unlike the CSV
    ''' version it returns False when no drawing layer is found under the old path, even though by
    ''' then both files have been moved.
    ''' </summary>
    Public Function MoveDBFFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldShapeFile As String
        Dim OldSHXFile As String
        Dim OldTableFile As String
        Dim FilePath As String
        Dim FileTitle As String
        Dim Ext As String
        Dim NewShapeFile As String
        Dim NewSHXFile As String
        Dim NewTableFile As String
        Dim ShapeInfo As FileInfo
        Dim SHXInfo As FileInfo
        Dim TableInfo As FileInfo
        Dim NewShapeInfo As FileInfo
        Dim NewSHXInfo As FileInfo
        Dim NewTableInfo As FileInfo
        Dim Layer As GK_DrawingLayer

        DirName = Path.GetDirectoryName(OldFileName)
        OldShapeFile = OldFileName
        OldSHXFile = Path.ChangeExtension(OldFileName, ".GKT_VAF")


        DirName = Path.GetDirectoryName(NewFileName)
        NewShapeFile = NewFileName
        NewSHXFile = Path.ChangeExtension(NewFileName, ".GKT_VAF")


        ShapeInfo = New FileInfo(OldShapeFile)

        SHXInfo = New FileInfo(OldSHXFile)

        If ShapeInfo.Exists = True And SHXInfo.Exists = True Then
            ' Files compose complete file set
        End If

        NewShapeInfo = New FileInfo(NewShapeFile)
        NewSHXInfo = New FileInfo(NewSHXFile)
        If NewShapeInfo.Exists = False And NewSHXInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this BMP File Set Already Exists")
            Return False
        End If


        ShapeInfo = New FileInfo(OldShapeFile)
        NewShapeInfo = New FileInfo(NewShapeFile)
        If ShapeInfo.Exists = True And NewShapeInfo.Exists = False Then
            Try
                Call ShapeInfo.MoveTo(NewShapeFile)
            Catch ex2 As Exception
                MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If

        SHXInfo = New FileInfo(OldSHXFile)
        NewSHXInfo = New FileInfo(NewSHXFile)
        If SHXInfo.Exists = True And NewSHXInfo.Exists = False Then
            Call SHXInfo.MoveTo(NewSHXFile)
        End If


        Layer = DrawingCollection.Item(OldFileName)
        If Layer IsNot Nothing Then
            Layer.LayerDataTable.TableName = NewFileName
            Layer.LayerName = NewFileName
            DrawingCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Recycles a BMP and its ".bpw" sidecar, each only if it exists, and returns True on every
    ''' path that does not throw. It raises LayerRemoved without calling RemoveLayer, unlike the
    ''' ECW, JP2 and TIF versions below.
    ''' </summary>
    Public Function SendBMPFileSetToRecycleBin(ByVal FileName As String) As Boolean
        Dim DirName As String
        Dim ShapeFile As String
        Dim SHXFile As String
        Dim TableFile As String
        Dim ShapeInfo As FileInfo
        Dim SHXInfo As FileInfo
        Dim TableInfo As FileInfo


        DirName = Path.GetDirectoryName(FileName)
        ShapeFile = FileName
        SHXFile = Path.ChangeExtension(FileName, ".bpw")

        ShapeInfo = New FileInfo(ShapeFile)

        SHXInfo = New FileInfo(SHXFile)

        If ShapeInfo.Exists = True Then
            WinAPI.Recycle(ShapeFile)
        End If

        If SHXInfo.Exists = True Then
            WinAPI.Recycle(SHXFile)
        End If

        ' The event is raised whether or not either file existed.
        RaiseEvent LayerRemoved(FileName)
        Return True
    End Function

    ''' <summary>
    ''' Renames a TIF together with two sidecars, ".tfw" and ".IMG_STA". Either sidecar may be
    ''' absent, since only files that exist are moved.
    ''' </summary>
    Public Function RenameTIFFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldTIFFile As String
        Dim OldTFWFile As String
        Dim OldSTAFile As String
        Dim NewTIFFile As String
        Dim NewTFWFile As String
        Dim NewSTAFile As String
        Dim TIFInfo As FileInfo
        Dim TFWInfo As FileInfo
        Dim STAInfo As FileInfo
        Dim NewTIFInfo As FileInfo
        Dim NewTFWInfo As FileInfo
        Dim NewSTAInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer
        Dim Ex As Exception

        DirName = Path.GetDirectoryName(OldFileName)
        OldTIFFile = OldFileName
        OldTFWFile = Path.ChangeExtension(OldFileName, ".tfw")
        OldSTAFile = Path.ChangeExtension(OldFileName, ".IMG_STA")

        DirName = Path.GetDirectoryName(NewFileName)
        NewTIFFile = NewFileName
        NewTFWFile = Path.ChangeExtension(NewFileName, ".tfw")
        NewSTAFile = Path.ChangeExtension(NewFileName, ".IMG_STA")

        NewTIFInfo = New FileInfo(NewTIFFile)
        NewTFWInfo = New FileInfo(NewTFWFile)
        NewSTAInfo = New FileInfo(NewSTAFile)
        ' All three destination paths must be free; one existing file, such as only the new
        ' ".IMG_STA", blocks the whole rename before anything moves.
        If NewTIFInfo.Exists = False And NewTFWInfo.Exists = False And NewSTAInfo.Exists = False Then
            ' The three moves share one Try, so if the second or third throws, the files moved
            ' before it stay at the new path when False is returned.
            Try
                TIFInfo = New FileInfo(OldTIFFile)
                TFWInfo = New FileInfo(OldTFWFile)
                STAInfo = New FileInfo(OldSTAFile)
                If TIFInfo.Exists = True Then
                    Call TIFInfo.MoveTo(NewTIFFile)
                End If

                If TFWInfo.Exists = True Then
                    Call TFWInfo.MoveTo(NewTFWFile)
                End If

                If STAInfo.Exists = True Then
                    Call STAInfo.MoveTo(NewSTAFile)
                End If

            Catch Ex

                MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        Else
            MessageBox.Show("One Or More of the Files in this TIF File Set Already Exists")
            Return False
        End If

        RasterLayer = RasterCollection.Item(OldFileName)
        If RasterLayer IsNot Nothing Then
            RasterLayer.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
        End If


        ' Unlike the other move functions, these events are raised even when no raster layer was
        ' found under the old path.
        RaiseEvent LayerRemoved(OldFileName)
        RaiseEvent LayerAdded(NewFileName)

        Return True
    End Function

    ''' <summary>
    ''' Copies an ECW and its ".eww" sidecar to a new path; no layer is renamed. Neither copy is
    ''' inside a Try, so an I/O failure propagates to the caller. Returns True when no destination
    ''' file exists, even if neither source file exists.
    ''' </summary>
    Public Function CopyECWFileSet(ByVal SourceFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim SourceECWFile As String
        Dim SourceEWWFile As String
        Dim NewECWFile As String
        Dim NewEWWFile As String
        Dim ECWInfo As FileInfo
        Dim EWWInfo As FileInfo
        Dim NewECWInfo As FileInfo
        Dim NewEWWInfo As FileInfo

        DirName = Path.GetDirectoryName(SourceFileName)
        SourceECWFile = SourceFileName
        SourceEWWFile = Path.ChangeExtension(SourceFileName, ".eww")

        DirName = Path.GetDirectoryName(NewFileName)
        NewECWFile = NewFileName
        NewEWWFile = Path.ChangeExtension(NewFileName, ".eww")

        ECWInfo = New FileInfo(SourceECWFile)
        EWWInfo = New FileInfo(SourceEWWFile)
        If ECWInfo.Exists = True And EWWInfo.Exists = True Then
            ' Files compose complete file set
        End If

        NewECWInfo = New FileInfo(NewECWFile)
        NewEWWInfo = New FileInfo(NewEWWFile)
        If NewECWInfo.Exists = False And NewEWWInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this TIF File Set Already Exists")
            Return False
        End If

        ECWInfo = New FileInfo(SourceECWFile)
        NewECWInfo = New FileInfo(NewECWFile)
        If ECWInfo.Exists = True And NewECWInfo.Exists = False Then
            ' The ECW copy happens whether or not the sidecar exists; a source without ".eww"
            ' yields a lone copied ECW and no LayerAdded event.
            Call ECWInfo.CopyTo(NewECWFile)
        End If

        EWWInfo = New FileInfo(SourceEWWFile)
        NewEWWInfo = New FileInfo(NewEWWFile)
        If EWWInfo.Exists = True And NewEWWInfo.Exists = False Then
            Call EWWInfo.CopyTo(NewEWWFile)
            ' This event is raised only when the .eww copy happens.
            RaiseEvent LayerAdded(NewFileName)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Moves an ECW and its ".eww" sidecar and renames the loaded raster layer, with the same order
    ''' and return rules as MoveBMPFileSet: only the ECW move is guarded, so a failure there returns
    ''' False with nothing moved.
    ''' </summary>
    Public Function MoveECWFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldECWFile As String
        Dim OldEWWFile As String
        Dim NewECWFile As String
        Dim NewEWWFile As String
        Dim ECWInfo As FileInfo
        Dim EWWInfo As FileInfo
        Dim NewECWInfo As FileInfo
        Dim NewEWWInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer
        Dim Ex As Exception

        DirName = Path.GetDirectoryName(OldFileName)
        OldECWFile = OldFileName
        OldEWWFile = Path.ChangeExtension(OldFileName, ".eww")

        DirName = Path.GetDirectoryName(NewFileName)
        NewECWFile = NewFileName
        NewEWWFile = Path.ChangeExtension(NewFileName, ".eww")

        ECWInfo = New FileInfo(OldECWFile)
        EWWInfo = New FileInfo(OldEWWFile)
        If ECWInfo.Exists = True And EWWInfo.Exists = True Then
            ' Files compose complete file set
        End If

        NewECWInfo = New FileInfo(NewECWFile)
        NewEWWInfo = New FileInfo(NewEWWFile)
        If NewECWInfo.Exists = False And NewEWWInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this ECW File Set Already Exists")
            Return False
        End If

        ECWInfo = New FileInfo(OldECWFile)
        NewECWInfo = New FileInfo(NewECWFile)
        If ECWInfo.Exists = True And NewECWInfo.Exists = False Then
            Try
                ECWInfo.MoveTo(NewECWFile)
            Catch ex2 As Exception
                MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If

        EWWInfo = New FileInfo(OldEWWFile)
        NewEWWInfo = New FileInfo(NewEWWFile)
        If EWWInfo.Exists = True And NewEWWInfo.Exists = False Then
            ' An exception from this sidecar move is not caught and propagates after the ECW has
            ' already moved.
            EWWInfo.MoveTo(NewEWWFile)
        End If


        RasterLayer = RasterCollection.Item(OldFileName)
        If RasterLayer IsNot Nothing Then
            RasterLayer.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Moves a JPEG2000 file and its ".j2w" world file. Unlike the other move functions it first
    ''' requires both source files to exist, and it returns True only when a raster layer was found
    ''' and renamed; with no loaded layer it returns False after both files have moved.
    ''' </summary>
    Public Function MoveJP2FileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldJP2File As String
        Dim OldJ2WFile As String
        Dim NewJP2File As String
        Dim NewJ2WFile As String
        Dim JP2Info As FileInfo
        Dim J2WInfo As FileInfo
        Dim NewJP2Info As FileInfo
        Dim NewJ2WInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer
        Dim Ex As Exception

        DirName = Path.GetDirectoryName(OldFileName)
        OldJP2File = OldFileName
        OldJ2WFile = Path.ChangeExtension(OldFileName, ".j2w")

        DirName = Path.GetDirectoryName(NewFileName)
        NewJP2File = NewFileName
        NewJ2WFile = Path.ChangeExtension(NewFileName, ".j2w")

        JP2Info = New FileInfo(OldJP2File)
        J2WInfo = New FileInfo(OldJ2WFile)
        If JP2Info.Exists = False Or J2WInfo.Exists = False Then
            MessageBox.Show("One of the Files in this JPEG2000 File Set Does Not Exist")
            Return False
        End If


        NewJP2Info = New FileInfo(NewJP2File)
        NewJ2WInfo = New FileInfo(NewJ2WFile)
        If NewJP2Info.Exists = False And NewJ2WInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this JPEG2000 File Set Already Exists")
            Return False
        End If


        JP2Info = New FileInfo(OldJP2File)
        NewJP2Info = New FileInfo(NewJP2File)
        If JP2Info.Exists = True And NewJP2Info.Exists = False Then
            Try
                Call JP2Info.MoveTo(NewJP2File)
            Catch ex2 As Exception
                ' The exception's own message is shown as the body, with the fixed text as the
                ' caption.
                MessageBox.Show(ex2.Message, "File Currently In Use Cannot Rename")
                Return False
            End Try
        End If

        J2WInfo = New FileInfo(OldJ2WFile)
        NewJ2WInfo = New FileInfo(NewJ2WFile)
        If J2WInfo.Exists = True And NewJ2WInfo.Exists = False Then
            Call J2WInfo.MoveTo(NewJ2WFile)
        End If


        RasterLayer = RasterCollection.Item(OldFileName)
        If RasterLayer IsNot Nothing Then
            RasterLayer.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unloads the layer through RemoveLayer, then recycles the ECW and its ".eww" sidecar, each
    ''' only if it exists. Returns True on every path that does not throw.
    ''' </summary>
    Public Function SendECWFileSetToRecycleBin(ByVal FileName As String) As Boolean
        Dim DirPath As String
        Dim RasterFile As String
        Dim EWWFile As String
        Dim RasterInfo As FileInfo
        Dim EWWInfo As FileInfo

        DirPath = Path.GetDirectoryName(FileName)

        ' RemoveLayer runs before the existence checks, so the layer is unloaded even when neither
        ' file is on disk.
        RemoveLayer(FileName)

        RasterFile = FileName
        EWWFile = Path.ChangeExtension(FileName, ".eww")

        RasterInfo = New FileInfo(RasterFile)

        EWWInfo = New FileInfo(EWWFile)

        If RasterInfo.Exists = True Then
            WinAPI.Recycle(RasterFile)
        End If

        If EWWInfo.Exists = True Then
            WinAPI.Recycle(EWWFile)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same steps as SendECWFileSetToRecycleBin, with the ".j2w" world file as the sidecar.
    ''' </summary>
    Public Function SendJP2FileSetToRecycleBin(ByVal FileName As String) As Boolean
        Dim DirPath As String
        Dim RasterFile As String
        Dim J2WFile As String
        Dim RasterInfo As FileInfo
        Dim J2WInfo As FileInfo

        DirPath = Path.GetDirectoryName(FileName)

        RemoveLayer(FileName)

        RasterFile = FileName
        J2WFile = Path.ChangeExtension(FileName, ".j2w")

        RasterInfo = New FileInfo(RasterFile)

        J2WInfo = New FileInfo(J2WFile)

        If RasterInfo.Exists = True Then
            WinAPI.Recycle(RasterFile)
        End If

        If J2WInfo.Exists = True Then
            WinAPI.Recycle(J2WFile)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Renames an ECW and its ".eww" sidecar with the flow of MoveECWFileSet except for which move
    ''' is guarded. Here the ECW move is not in a Try and the sidecar move is, so a sidecar failure
    ''' returns False after the ECW has moved and before the layer is renamed.
    ''' </summary>
    Public Function RenameECWFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldECWFile As String
        Dim OldEWWFile As String
        Dim NewECWFile As String
        Dim NewEWWFile As String
        Dim ECWInfo As FileInfo
        Dim EWWInfo As FileInfo
        Dim NewECWInfo As FileInfo
        Dim NewEWWInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer
        Dim Ex As Exception

        DirName = Path.GetDirectoryName(OldFileName)
        OldECWFile = OldFileName
        OldEWWFile = Path.ChangeExtension(OldFileName, ".eww")

        DirName = Path.GetDirectoryName(NewFileName)
        NewECWFile = NewFileName
        NewEWWFile = Path.ChangeExtension(NewFileName, ".eww")

        ECWInfo = New FileInfo(OldECWFile)
        EWWInfo = New FileInfo(OldEWWFile)
        If ECWInfo.Exists = True And EWWInfo.Exists = True Then
            ' Files compose complete file set
        End If

        NewECWInfo = New FileInfo(NewECWFile)
        NewEWWInfo = New FileInfo(NewEWWFile)
        If NewECWInfo.Exists = False And NewEWWInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this ECW File Set Already Exists")
            Return False
        End If

        ECWInfo = New FileInfo(OldECWFile)
        NewECWInfo = New FileInfo(NewECWFile)
        If ECWInfo.Exists = True And NewECWInfo.Exists = False Then
            Call ECWInfo.MoveTo(NewECWFile)
        End If

        EWWInfo = New FileInfo(OldEWWFile)
        NewEWWInfo = New FileInfo(NewEWWFile)
        If EWWInfo.Exists = True And NewEWWInfo.Exists = False Then
            Try
                Call EWWInfo.MoveTo(NewEWWFile)
            Catch ex2 As Exception
                MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If

        RasterLayer = RasterCollection.Item(OldFileName)
        If RasterLayer IsNot Nothing Then
            RasterLayer.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Mirrors RenameECWFileSet for JPEG2000: the main file moves outside the Try, the ".j2w" move
    ''' is inside it, and a caught failure returns False with the main file already at the new path.
    ''' Unlike MoveJP2FileSet it does not require the source files to exist and returns True when no
    ''' layer is loaded.
    ''' </summary>
    Public Function RenameJP2FileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldJP2File As String
        Dim OldJ2WFile As String
        Dim NewJP2File As String
        Dim NewJ2WFile As String
        Dim JP2Info As FileInfo
        Dim J2WInfo As FileInfo
        Dim NewJP2Info As FileInfo
        Dim NewJ2WInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer
        Dim Ex As Exception

        DirName = Path.GetDirectoryName(OldFileName)
        OldJP2File = OldFileName
        OldJ2WFile = Path.ChangeExtension(OldFileName, ".j2w")

        DirName = Path.GetDirectoryName(NewFileName)
        NewJP2File = NewFileName
        NewJ2WFile = Path.ChangeExtension(NewFileName, ".j2w")

        JP2Info = New FileInfo(OldJP2File)
        J2WInfo = New FileInfo(OldJ2WFile)
        If JP2Info.Exists = True And J2WInfo.Exists = True Then
            ' Files compose complete file set
        End If

        NewJP2Info = New FileInfo(NewJP2File)
        NewJ2WInfo = New FileInfo(NewJ2WFile)
        If NewJP2Info.Exists = False And NewJ2WInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this JPG2000 File Set Already Exists")
            Return False
        End If

        JP2Info = New FileInfo(OldJP2File)
        NewJP2Info = New FileInfo(NewJP2File)
        If JP2Info.Exists = True And NewJP2Info.Exists = False Then
            Call JP2Info.MoveTo(NewJP2File)
        End If

        J2WInfo = New FileInfo(OldJ2WFile)
        NewJ2WInfo = New FileInfo(NewJ2WFile)
        If J2WInfo.Exists = True And NewJ2WInfo.Exists = False Then
            Try
                Call J2WInfo.MoveTo(NewJ2WFile)
            Catch ex2 As Exception
                MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If

        RasterLayer = RasterCollection.Item(OldFileName)
        If RasterLayer IsNot Nothing Then
            RasterLayer.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Copies a TIF and its ".tfw" world file to a new path and returns True unless a destination
    ''' already exists. No layer collection is changed and no event is raised, so the copy is not
    ''' loaded; CopyTo exceptions propagate to the caller.
    ''' </summary>
    Public Function CopyTIFFileSet(ByVal SourceFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim SourceTIFFile As String
        Dim SourceTFWFile As String
        Dim NewTIFFile As String
        Dim NewTFWFile As String
        Dim TIFInfo As FileInfo
        Dim TFWInfo As FileInfo
        Dim NewTIFInfo As FileInfo
        Dim NewTFWInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer


        DirName = Path.GetDirectoryName(SourceFileName)
        SourceTIFFile = SourceFileName
        SourceTFWFile = Path.ChangeExtension(SourceFileName, ".tfw")


        DirName = Path.GetDirectoryName(NewFileName)
        NewTIFFile = NewFileName
        NewTFWFile = Path.ChangeExtension(NewFileName, ".tfw")


        TIFInfo = New FileInfo(SourceTIFFile)
        TFWInfo = New FileInfo(SourceTFWFile)
        If TIFInfo.Exists = True And TFWInfo.Exists = True Then

        End If

        NewTIFInfo = New FileInfo(NewTIFFile)
        NewTFWInfo = New FileInfo(NewTFWFile)
        If NewTIFInfo.Exists = False And NewTFWInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this TIF File Set Already Exists")
            Return False
        End If

        TIFInfo = New FileInfo(SourceTIFFile)
        NewTIFInfo = New FileInfo(NewTIFFile)
        If TIFInfo.Exists = True And NewTIFInfo.Exists = False Then
            Call TIFInfo.CopyTo(NewTIFFile)
        End If

        TFWInfo = New FileInfo(SourceTFWFile)
        NewTFWInfo = New FileInfo(NewTFWFile)
        If TFWInfo.Exists = True And NewTFWInfo.Exists = False Then
            Call TFWInfo.CopyTo(NewTFWFile)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Moves a TIF and its ".tfw" world file and renames the loaded raster layer. Only the ".tfw"
    ''' move is guarded; its failure returns False after the TIF has already moved and before the
    ''' layer is renamed.
    ''' </summary>
    Public Function MoveTIFFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
        Dim DirName As String
        Dim OldTIFFile As String
        Dim OldTFWFile As String
        Dim NewTIFFile As String
        Dim NewTFWFile As String
        Dim TIFInfo As FileInfo
        Dim TFWInfo As FileInfo
        Dim NewTIFInfo As FileInfo
        Dim NewTFWInfo As FileInfo
        Dim RasterLayer As GK_RasterLayer


        DirName = Path.GetDirectoryName(OldFileName)
        OldTIFFile = OldFileName
        OldTFWFile = Path.ChangeExtension(OldFileName, ".tfw")


        DirName = Path.GetDirectoryName(NewFileName)
        NewTIFFile = NewFileName
        NewTFWFile = Path.ChangeExtension(NewFileName, ".tfw")


        TIFInfo = New FileInfo(OldTIFFile)
        TFWInfo = New FileInfo(OldTFWFile)
        If TIFInfo.Exists = True And TFWInfo.Exists = True Then

        End If

        NewTIFInfo = New FileInfo(NewTIFFile)
        NewTFWInfo = New FileInfo(NewTFWFile)
        If NewTIFInfo.Exists = False And NewTFWInfo.Exists = False Then
        Else
            MessageBox.Show("One Or More of the Files in this TIF File Set Already Exists")
            Return False
        End If

        TIFInfo = New FileInfo(OldTIFFile)
        NewTIFInfo = New FileInfo(NewTIFFile)
        If TIFInfo.Exists = True And NewTIFInfo.Exists = False Then
            Call TIFInfo.MoveTo(NewTIFFile)
        End If

        TFWInfo = New FileInfo(OldTFWFile)
        NewTFWInfo = New FileInfo(NewTFWFile)
        If TFWInfo.Exists = True And NewTFWInfo.Exists = False Then
            Try
                Call TFWInfo.MoveTo(NewTFWFile)
            Catch ex2 As Exception
                ' The exception's message is shown as the body under a fixed caption.
                MessageBox.Show(ex2.Message, "File Move Error")
                Return False
            End Try

        End If

        RasterLayer = RasterCollection.Item(OldFileName)
        If RasterLayer IsNot Nothing Then
            RasterLayer.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Same steps as SendECWFileSetToRecycleBin, with ".tfw" as the sidecar; the ".IMG_STA" file
    ''' that RenameTIFFileSet carries along is not recycled here.
    ''' </summary>
    Public Function SendTIFFileSetToRecycleBin(ByVal FileName As String) As Boolean
        Dim DirPath As String
        Dim RasterFile As String
        Dim TFWFile As String
        Dim RasterInfo As FileInfo
        Dim TFWInfo As FileInfo

        DirPath = Path.GetDirectoryName(FileName)

        RemoveLayer(FileName)


        RasterFile = FileName
        TFWFile = Path.ChangeExtension(FileName, ".tfw")


        RasterInfo = New FileInfo(RasterFile)

        TFWInfo = New FileInfo(TFWFile)

        If RasterInfo.Exists = True Then
            WinAPI.Recycle(RasterFile)
        End If

        If TFWInfo.Exists = True Then
            WinAPI.Recycle(TFWFile)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Removes every drawing and raster layer whose name, a full file path, lies under the given
    ''' folder or any of its subfolders. The parameter named Path hides System.IO.Path inside this
    ''' method, so Path.TrimEnd is the String method called on the argument.
    ''' </summary>
    Public Sub UnloadAllFilesLoadedFromPath(ByVal Path As String)

        Dim LayerList As New List(Of String)
        Dim LayerList2 As New List(Of String)
        ' Trailing separators are trimmed so "D:\Data\" and "D:\Data" produce the same prefixes;
        ' untrimmed, "D:\Data\" plus "\" would give "D:\Data\\", which no layer path starts with.
        Dim Folder As String = Path.TrimEnd("\"c, "/"c)

        ' Both separators are tested, so paths written with "/" match too. StartsWith here is
        ' case-sensitive, so "d:\data\a.shp" does not match a "D:\Data" argument, and a path in a
        ' subfolder such as "D:\Data\sub\c.shp" does match.
        For Each DrawLayer As GK_DrawingLayer In DrawingCollection
            ' Prefix match ending in a separator: D:\Data matches D:\Data\a.shp but not
            ' D:\Data2\b.shp.
            If DrawLayer.LayerName.StartsWith(Folder & "\") Or DrawLayer.LayerName.StartsWith(Folder & "/") Then
                LayerList.Add(DrawLayer.LayerName)
            End If
        Next
        ' Names are collected first and removed in this second loop, so RemoveLayer never changes
        ' DrawingCollection while the For Each above is enumerating it.
        For Each Layer As String In LayerList
            RemoveLayer(Layer)
        Next

        ' Raster layers get the same two-pass removal with their own list.
        For Each RasterLayer As GK_RasterLayer In RasterCollection
            If RasterLayer.LayerName.StartsWith(Folder & "\") Or RasterLayer.LayerName.StartsWith(Folder & "/") Then
                LayerList2.Add(RasterLayer.LayerName)
            End If
        Next
        For Each Layer As String In LayerList2
            RemoveLayer(Layer)
        Next

    End Sub

#End Region

#Region " Coordinate Routines "

    ''' <summary>
    ''' Begins recording a new feature at the current GPS position into DestLayer, only when GPS is
    ''' running and a current position is available; otherwise the call changes nothing. The
    ''' destination layer's shape type picks whether MarkPoint, MarkLine or MarkPolygon is created,
    ''' each red with pen width 1 and one vertex slot filled from CurrPos.
    ''' </summary>
    Public Sub StartMark(ByVal DestLayer As String, ByVal MarkasIslandInp As Boolean, ByVal OffsetDir As Integer)

        If _GPSIsRunning And CurrPos IsNot Nothing Then
            ' The shape type is compared by its ToString name; under Option Compare Text
            ' "polyline" would also match "PolyLine". For any other type name no mark object is
            ' created, although the marking flags below are already set.
            MarkTypeString = GetSHPType(DestLayer).ToString
            mMarkDestLayer = DestLayer
            Marking = True
            mMarkPaused = False
            MarkAsIsland = MarkasIslandInp
            ' FirstMarkPoint is set before the MarkDataUpdate calls below, so each of them runs
            ' with it True.
            FirstMarkPoint = True

            Select Case MarkTypeString
                Case "Point"
                    MarkType = Structures.DrawObjectType.Point
                    MarkPoint = New GK_Point
                    MarkPoint.LineColor = Color.Red
                    MarkPoint.PenWidth = 1
                    ' A point needs a single vertex; it is filled from CurrPos and StopMark
                    ' follows at once, so a point is finished in the same call that starts it.
                    ReDim MarkPoint.Vertices(0)
                    MarkDataUpdate(CurrPos)
                    StopMark()

                Case "PolyLine"
                    MarkType = Structures.DrawObjectType.PolyLine
                    MarkLine = New GK_PolyLine
                    ' The line is set up as one part, with its count of points per part starting
                    ' at 0 in the one-element array A.
                    Dim A(0) As Integer
                    MarkLine.ObjectCount = 1
                    A(0) = 0
                    MarkLine.LoadNumPointsPerPoly = A
                    MarkLine.LineColor = Color.Red
                    MarkLine.PenWidth = 1
                    ' ReDim to upper bound 0 gives exactly one vertex slot, which MarkDataUpdate
                    ' fills from CurrPos.
                    ReDim MarkLine.Vertices(0)
                    MarkDataUpdate(CurrPos)

                Case "Polygon"
                    MarkType = Structures.DrawObjectType.Polygon
                    MarkPolygon = New GK_Polygon
                    ' Only the polygon also sets ObjType on its object; MarkType is set for all
                    ' three shapes.
                    MarkPolygon.ObjType = Structures.DrawObjectType.Polygon
                    MarkPolygon.LineColor = Color.Red
                    MarkPolygon.PenWidth = 1
                    ReDim MarkPolygon.Vertices(0)
                    MarkDataUpdate(CurrPos)


            End Select
            ' Each bound starts at the opposite extreme of the direction it tracks, so the first
            ' coordinate taken as a minimum or maximum against it wins: Min(Double.MaxValue,
            ' 512000.0) is 512000.0. Upper-left Y starts at Double.MinValue and lower-right Y at
            ' Double.MaxValue, the reverse of X. This reset runs after the MarkDataUpdate calls in
            ' the Select above.
            MarkExt.UpperLeftX = Double.MaxValue
            MarkExt.UpperLeftY = Double.MinValue
            MarkExt.LowerRightX = Double.MinValue
            MarkExt.LowerRightY = Double.MaxValue
        End If


    End Sub

#End Region


End Class
