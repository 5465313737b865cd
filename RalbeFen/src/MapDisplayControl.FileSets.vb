' Manages each map data file together with its same-named companion files (world files, .GKT_VAF,
' .COL_TAB, .prj and others), so the set can be checked, renamed, moved, copied or recycled as one
' unit. The copy, rename and move methods build each companion path by swapping the extension of
' the main path. They refuse with a message box and return False if any target name is already
' taken. Otherwise they move or copy the main file first and the companion second. When a loaded
' layer is found under the old path, the rename and move methods re-key it in RasterCollection or
' DrawingCollection and raise LayerRemoved and then LayerAdded so listeners can rebuild their
' lists. The recycle methods can call RemoveLayer before handing the files to WinAPI.Recycle.
Option Strict Off

Imports ICSharpCode
Imports System
Imports System.Collections.Generic
Imports System.Drawing.drawing2d
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Math
Imports System.IO
Imports NetTopologySuite
Imports OSGeo.OSR
Imports OSGeo.GDAL
Imports OSGeo.OGR
Partial Public Class MapDisplayControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns True when none of the eight candidate files exist, so True means the base name is
    ''' free, not that it is used. Example: for C:\maps\roads.shp, if only C:\maps\roads.prj exists,
    ''' the PRJ branch is reached and the result is False. The .xml and .jda files that
    ''' SendSHPFileSetToRecycleBin also recycles are not checked here.
    ''' </summary>
    Public Function CheckIfSHPNamesAreUsed(ByVal FileName As String) As Boolean

        ' FilePath is used only to build the VAF path by concatenation; for C:\maps\roads.shp this
        ' gives C:\maps\roads.GKT_VAF, the same result as ChangeExtension.
        Dim FilePath As String = IO.Path.GetDirectoryName(FileName)

        Dim SHPFullName As String = FileName
        ' ChangeExtension replaces only the last extension, so roads.v2.shp becomes roads.v2.shx.
        Dim SHXFullName As String = IO.Path.ChangeExtension(FileName, ".shx")
        Dim DBFFullName As String = IO.Path.ChangeExtension(FileName, ".dbf")
        Dim VAFFullName As String = FilePath + "\" + IO.Path.GetFileNameWithoutExtension(FileName) + ".GKT_VAF"
        Dim SBXFullName As String = IO.Path.ChangeExtension(FileName, ".sbx")
        Dim SBNFullName As String = IO.Path.ChangeExtension(FileName, ".sbn")
        Dim PRJFullName As String = IO.Path.ChangeExtension(FileName, ".prj")
        Dim TXTFullName As String = IO.Path.ChangeExtension(FileName, ".txt")

        Dim NameIsFree As Boolean

        ' The ElseIf chain stops at the first file found; the order only decides which test ends
        ' the search, not the result.
        If New FileInfo(SHPFullName).Exists Then
            NameIsFree = False
        ElseIf New FileInfo(SHXFullName).Exists Then
            NameIsFree = False
        ElseIf New FileInfo(DBFFullName).Exists Then
            NameIsFree = False
        ElseIf New FileInfo(VAFFullName).Exists Then
            NameIsFree = False
        ElseIf New FileInfo(SBXFullName).Exists Then
            NameIsFree = False
        ElseIf New FileInfo(SBNFullName).Exists Then
            NameIsFree = False
        ElseIf New FileInfo(PRJFullName).Exists Then
            NameIsFree = False
        ElseIf New FileInfo(TXTFullName).Exists Then
            NameIsFree = False
        Else
            NameIsFree = True
        End If

        Return NameIsFree


    End Function

    ''' <summary>
    ''' Always returns True. RemoveLayer runs before any file is recycled, and LayerRemoved is
    ''' raised at the end even when UnloadTheLayer is False or neither file existed.
    ''' </summary>
    Public Function SendCSVFileSetToRecycleBin(ByVal FileName As String, ByVal UnloadTheLayer As Boolean) As Boolean

        Dim FilePath As String = IO.Path.GetDirectoryName(FileName)

        Dim CSVFullName As String = FileName
        Dim VAFFullName As String = FilePath + "\" + IO.Path.GetFileNameWithoutExtension(FileName) + ".GKT_VAF"

        If UnloadTheLayer Then
            RemoveLayer(FileName)
        End If

        ' Each file is tested on its own, so a missing .GKT_VAF does not stop the CSV from being
        ' recycled, and a missing CSV does not stop the .GKT_VAF.
        If New FileInfo(CSVFullName).Exists Then
            WinAPI.Recycle(CSVFullName)
        End If

        If New FileInfo(VAFFullName).Exists Then
            WinAPI.Recycle(VAFFullName)
        End If

        RaiseEvent LayerRemoved(FileName)

        Return True

    End Function

    ''' <summary>
    ''' Copies a CSV and its .GKT_VAF attribute file under a new name. The layer collections are not
    ''' touched; only the two events are raised.
    ''' </summary>
    Public Function CopyCSVFileSet(ByVal SourceFileName As String, ByVal NewFileName As String) As Boolean

        Dim S_FilePath As String = IO.Path.GetDirectoryName(SourceFileName)
        Dim S_CSVFullName As String = SourceFileName
        Dim S_VAFFullName As String = IO.Path.ChangeExtension(SourceFileName, ".GKT_VAF")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_CSVFullName As String = NewFileName
        Dim N_VAFFullName As String = IO.Path.ChangeExtension(NewFileName, ".GKT_VAF")

        Dim N_File As New FileInfo(N_CSVFullName)
        Dim N_VAF As New FileInfo(N_VAFFullName)
        ' The empty Then branch means the copy goes ahead only when neither target exists; if
        ' either one exists, nothing is copied.
        If Not N_File.Exists And Not N_VAF.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this DBF File Set Already Exists")
            Return False
        End If

        Dim S_File2 As New FileInfo(S_CSVFullName)
        Dim N_File2 As New FileInfo(N_CSVFullName)
        ' A missing source CSV is skipped without a message, and the method still returns True.
        If S_File2.Exists And Not N_File2.Exists Then
            S_File2.CopyTo(N_CSVFullName)
        End If
        Dim S_VAF2 As New FileInfo(S_VAFFullName)
        Dim N_VAF2 As New FileInfo(N_VAFFullName)
        ' The layer events are tied to the .GKT_VAF copy. A CSV with no attribute file is copied
        ' but no event is raised.
        If S_VAF2.Exists And Not N_VAF2.Exists Then
            S_VAF2.CopyTo(N_VAFFullName)
            RaiseEvent LayerRemoved(S_CSVFullName)
            RaiseEvent LayerAdded(N_CSVFullName)
        End If


        Return True

    End Function

    ''' <summary>
    ''' Follows the same unload, recycle, notify order as SendCSVFileSetToRecycleBin, with the .dbf
    ''' as the main file. It returns True in every case.
    ''' </summary>
    Public Function SendDBFFileSetToRecycleBin(ByVal FileName As String, ByVal UnloadTheLayer As Boolean) As Boolean

        Dim FilePath As String = IO.Path.GetDirectoryName(FileName)

        Dim DBFFullName As String = FileName
        Dim VAFFullName As String = FilePath + "\" + IO.Path.GetFileNameWithoutExtension(FileName) + ".GKT_VAF"

        If UnloadTheLayer Then
            RemoveLayer(FileName)
        End If

        If New FileInfo(DBFFullName).Exists Then
            WinAPI.Recycle(DBFFullName)
        End If

        If New FileInfo(VAFFullName).Exists Then
            WinAPI.Recycle(VAFFullName)
        End If

        RaiseEvent LayerRemoved(FileName)


        Return True

    End Function

    ''' <summary>
    ''' Same flow as CopyCSVFileSet with a .dbf as the main file. Events are raised only when a
    ''' .GKT_VAF was copied beside it.
    ''' </summary>
    Public Function CopyDBFFileSet(ByVal SourceFileName As String, ByVal NewFileName As String) As Boolean

        Dim S_FilePath As String = IO.Path.GetDirectoryName(SourceFileName)
        Dim S_DBFFullName As String = SourceFileName
        ' For C:\data\parcels.dbf this yields C:\data\parcels.GKT_VAF, the same path the recycle
        ' method builds by concatenation.
        Dim S_VAFFullName As String = IO.Path.ChangeExtension(SourceFileName, ".GKT_VAF")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_DBFFullName As String = NewFileName
        Dim N_VAFFullName As String = IO.Path.ChangeExtension(NewFileName, ".GKT_VAF")

        Dim N_DBF As New FileInfo(N_DBFFullName)
        Dim N_VAF As New FileInfo(N_VAFFullName)
        If Not N_DBF.Exists And Not N_VAF.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this DBF File Set Already Exists")
            Return False
        End If

        ' The fresh FileInfo objects read the disk again after the pre-check. A target created in
        ' between causes that copy to be skipped instead of overwritten.
        Dim S_DBF2 As New FileInfo(S_DBFFullName)
        Dim N_DBF2 As New FileInfo(N_DBFFullName)
        If S_DBF2.Exists And Not N_DBF2.Exists Then
            S_DBF2.CopyTo(N_DBFFullName)
        End If
        Dim S_VAF2 As New FileInfo(S_VAFFullName)
        Dim N_VAF2 As New FileInfo(N_VAFFullName)
        If S_VAF2.Exists And Not N_VAF2.Exists Then
            S_VAF2.CopyTo(N_VAFFullName)
            RaiseEvent LayerRemoved(S_DBFFullName)
            RaiseEvent LayerAdded(N_DBFFullName)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Covers ten possible members of a shapefile set, including .xml, .jda and .txt. Every member
    ''' that exists is recycled; absent ones are skipped without error.
    ''' </summary>
    Public Function SendSHPFileSetToRecycleBin(ByVal FileName As String, ByVal UnloadTheLayer As Boolean) As Boolean

        Dim FilePath As String = IO.Path.GetDirectoryName(FileName)

        Dim SHPFullName As String = FileName
        Dim SHXFullName As String = IO.Path.ChangeExtension(FileName, ".shx")
        Dim DBFFullName As String = IO.Path.ChangeExtension(FileName, ".dbf")
        Dim VAFFullName As String = FilePath + "\" + IO.Path.GetFileNameWithoutExtension(FileName) + ".GKT_VAF"
        Dim SBXFullName As String = IO.Path.ChangeExtension(FileName, ".sbx")
        Dim SBNFullName As String = IO.Path.ChangeExtension(FileName, ".sbn")
        Dim PRJFullName As String = IO.Path.ChangeExtension(FileName, ".prj")
        ' ChangeExtension gives roads.xml for roads.shp, not roads.shp.xml, so only the base-name
        ' form is matched.
        Dim XMLFullName As String = IO.Path.ChangeExtension(FileName, ".xml")
        Dim JDAFullName As String = IO.Path.ChangeExtension(FileName, ".jda")
        Dim TXTFullName As String = IO.Path.ChangeExtension(FileName, ".txt")

        ' Unloading happens before the files are recycled, so the layer is gone from the control
        ' before its files are.
        If UnloadTheLayer Then
            RemoveLayer(FileName)
        End If

        If New FileInfo(SHPFullName).Exists Then
            WinAPI.Recycle(SHPFullName)
        End If

        If New FileInfo(SHXFullName).Exists Then
            WinAPI.Recycle(SHXFullName)
        End If

        If New FileInfo(DBFFullName).Exists Then
            WinAPI.Recycle(DBFFullName)
        End If

        If New FileInfo(VAFFullName).Exists Then
            WinAPI.Recycle(VAFFullName)
        End If

        If New FileInfo(SBXFullName).Exists Then
            WinAPI.Recycle(SBXFullName)
        End If

        If New FileInfo(SBNFullName).Exists Then
            WinAPI.Recycle(SBNFullName)
        End If

        If New FileInfo(PRJFullName).Exists Then
            WinAPI.Recycle(PRJFullName)
        End If

        If New FileInfo(XMLFullName).Exists Then
            WinAPI.Recycle(XMLFullName)
        End If

        If New FileInfo(JDAFullName).Exists Then
            WinAPI.Recycle(JDAFullName)
        End If

        If New FileInfo(TXTFullName).Exists Then
            WinAPI.Recycle(TXTFullName)
        End If

        ' Raised whether or not the layer was unloaded, and whether or not any file was found.
        RaiseEvent LayerRemoved(FileName)

        Return True

    End Function

    ''' <summary>
    ''' Renames an image and its .jgw world file. Unlike the other rename methods, it moves the
    ''' image back when the world-file move fails.
    ''' </summary>
    Public Function RenameJPGFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_JPGFullName As String = OldFileName
        Dim O_JPGWFullName As String = IO.Path.ChangeExtension(OldFileName, ".jgw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_JPGFullName As String = NewFileName
        Dim N_JPGWFullName As String = IO.Path.ChangeExtension(NewFileName, ".jgw")

        Dim N_JPG As New FileInfo(N_JPGFullName)
        Dim N_JPGW As New FileInfo(N_JPGWFullName)
        ' Both new names must be free. For example, if the target photo.jpg does not exist but
        ' photo.jgw does, the rename is refused before any file moves.
        If Not N_JPG.Exists And Not N_JPGW.Exists Then
        Else
            Dim msg = MessageBox.Show("One of the Files in this JPG File Set Already Exists")
            Return False
        End If

        ' FileInfo.MoveTo updates the object's own path, so after a successful move F_JPG points
        ' at the new name. The Catch relies on this to move the image back to O_JPGFullName.
        Dim F_JPG As New FileInfo(O_JPGFullName)
        Dim F_JPGW As New FileInfo(O_JPGWFullName)
        ' Records whether the image actually left its old name, so the Catch only tries to undo a
        ' move that happened.
        Dim JPGMoved As Boolean = False
        Try
            If F_JPG.Exists Then
                F_JPG.MoveTo(N_JPGFullName)
                JPGMoved = True
            End If
            If F_JPGW.Exists Then
                ' This move sits inside the Try, so a failure here moves the image back to its old
                ' name and returns False, and the layer below keeps its old name.
                F_JPGW.MoveTo(N_JPGWFullName)
            End If
        Catch ex As Exception
            If JPGMoved Then
                ' An error while moving the image back is swallowed, so the user still gets the
                ' in-use message and the caller gets False.
                Try
                    F_JPG.MoveTo(O_JPGFullName)
                Catch ex2 As Exception
                End Try
            End If
            Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
            Return False
        End Try

        ' RasterCollection is indexed by full path. Nothing means the image is not loaded; the
        ' files are then renamed but no layer event is raised.
        Dim layer1 As GK_RasterLayer = RasterCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            ' The layer's own name is changed before the collection key, so both hold NewFileName
            ' when listeners handle the removal of the old path and the addition of the new one.
            layer1.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Copies an image and its .jgw under a new name without adding the copy to RasterCollection.
    ''' </summary>
    Public Function CopyJPGFileSet(ByVal SourceFileName As String, ByVal NewFileName As String) As Boolean

        Dim S_FilePath As String = IO.Path.GetDirectoryName(SourceFileName)
        Dim S_JPGFullName As String = SourceFileName
        Dim S_JPGWFullName As String = IO.Path.ChangeExtension(SourceFileName, ".jgw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_JPGFullName As String = NewFileName
        Dim N_JPGWFullName As String = IO.Path.ChangeExtension(NewFileName, ".jgw")

        Dim N_JPG As New FileInfo(N_JPGFullName)
        Dim N_JPGW As New FileInfo(N_JPGWFullName)
        If Not N_JPG.Exists And Not N_JPGW.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this JPG File Set Already Exists")
            Return False
        End If

        Dim S_JPG2 As New FileInfo(S_JPGFullName)
        Dim N_JPG2 As New FileInfo(N_JPGFullName)
        If S_JPG2.Exists And Not N_JPG2.Exists Then
            S_JPG2.CopyTo(N_JPGFullName)
        End If
        Dim S_JPGW2 As New FileInfo(S_JPGWFullName)
        Dim N_JPGW2 As New FileInfo(N_JPGWFullName)
        ' The layer events are raised only when a world file was copied, so an image without a
        ' .jgw is copied without notification.
        If S_JPGW2.Exists And Not N_JPGW2.Exists Then
            S_JPGW2.CopyTo(N_JPGWFullName)
            RaiseEvent LayerRemoved(S_JPGFullName)
            RaiseEvent LayerAdded(N_JPGFullName)
        End If

        Return True

    End Function


    ''' <summary>
    ''' Same steps as RenameJPGFileSet but without rollback. The world-file move is outside the Try,
    ''' so an exception there reaches the caller after the image has already moved.
    ''' </summary>
    Public Function MoveJPGFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_JPGFullName As String = OldFileName
        Dim O_JPGWFullName As String = IO.Path.ChangeExtension(OldFileName, ".jgw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_JPGFullName As String = NewFileName
        Dim N_JPGWFullName As String = IO.Path.ChangeExtension(NewFileName, ".jgw")

        Dim N_JPG As New FileInfo(N_JPGFullName)
        Dim N_JPGW As New FileInfo(N_JPGWFullName)
        If Not N_JPG.Exists And Not N_JPGW.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this JPG File Set Already Exists")
            Return False
        End If

        Dim S_JPG As New FileInfo(O_JPGFullName)
        Dim S_JPGW As New FileInfo(O_JPGWFullName)
        Dim D_JPG As New FileInfo(N_JPGFullName)
        Dim D_JPGW As New FileInfo(N_JPGWFullName)
        ' D_JPG and D_JPGW are new objects created after the pre-check, so these tests look at the
        ' disk again and skip a target that appeared in the meantime.
        If S_JPG.Exists And Not D_JPG.Exists Then
            Try
                S_JPG.MoveTo(N_JPGFullName)
            Catch ex As Exception
                Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try
        End If
        If S_JPGW.Exists And Not D_JPGW.Exists Then
            S_JPGW.MoveTo(N_JPGWFullName)
        End If

        ' The layer is re-keyed only when the image was loaded under OldFileName.
        Dim layer1 As GK_RasterLayer = RasterCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            layer1.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If
        
        Return True

    End Function

    ''' <summary>
    ''' Always unloads the layer first, then recycles the image and its .jgw. No LayerRemoved is
    ''' raised here, unlike the SID, DBF, CSV and SHP recycle methods.
    ''' </summary>
    Public Function SendJPGFileSetToRecycleBin(ByVal FileName As String) As Boolean

        Dim FilePath As String = IO.Path.GetDirectoryName(FileName)

        Dim JPGFullName As String = FileName
        Dim JPGWFullName As String = IO.Path.ChangeExtension(FileName, ".jgw")

        RemoveLayer(FileName)

        If New FileInfo(JPGFullName).Exists Then
            WinAPI.Recycle(JPGFullName)
        End If

        If New FileInfo(JPGWFullName).Exists Then
            WinAPI.Recycle(JPGWFullName)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Renames a MrSID image and its .sdw world file, then re-keys any loaded raster layer.
    ''' </summary>
    Public Function RenameSIDFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_SIDFullName As String = OldFileName
        Dim O_SDWFullName As String = IO.Path.ChangeExtension(OldFileName, ".sdw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_SIDFullName As String = NewFileName
        Dim N_SDWFullName As String = IO.Path.ChangeExtension(NewFileName, ".sdw")

        Dim N_SID As New FileInfo(N_SIDFullName)
        Dim N_SDW As New FileInfo(N_SDWFullName)
        If Not N_SID.Exists And Not N_SDW.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this JPG File Set Already Exists")
            Return False
        End If

        Dim F_SID As New FileInfo(O_SIDFullName)
        Dim F_SDW As New FileInfo(O_SDWFullName)
        ' N_SID.Exists was already read in the pre-check. FileInfo keeps that value until Refresh,
        ' so this test reuses the earlier False.
        If F_SID.Exists And Not N_SID.Exists Then
            Try
                F_SID.MoveTo(N_SIDFullName)
            Catch ex As Exception
                Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If
        ' The .sdw move is outside the Try, so a failure here reaches the caller after the image
        ' has been renamed.
        If F_SDW.Exists And Not N_SDW.Exists Then
            F_SDW.MoveTo(N_SDWFullName)
        End If

        Dim layer1 As GK_RasterLayer = RasterCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            layer1.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If
        
        Return True

    End Function

    ''' <summary>
    ''' Copies the image and its .sdw. No layer event is raised, unlike the JPG and BMP copy
    ''' methods.
    ''' </summary>
    Public Function CopySIDFileSet(ByVal SourceFileName As String, ByVal NewFileName As String) As Boolean

        Dim S_FilePath As String = IO.Path.GetDirectoryName(SourceFileName)
        Dim S_SIDFullName As String = SourceFileName
        Dim S_SDWFullName As String = IO.Path.ChangeExtension(SourceFileName, ".sdw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_SIDFullName As String = NewFileName
        Dim N_SDWFullName As String = IO.Path.ChangeExtension(NewFileName, ".sdw")

        Dim N_SID As New FileInfo(N_SIDFullName)
        Dim N_SDW As New FileInfo(N_SDWFullName)
        If Not N_SID.Exists And Not N_SDW.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this JPG File Set Already Exists")
            Return False
        End If

        Dim S_SID2 As New FileInfo(S_SIDFullName)
        Dim N_SID2 As New FileInfo(N_SIDFullName)
        If S_SID2.Exists And Not N_SID2.Exists Then
            S_SID2.CopyTo(N_SIDFullName)
        End If
        Dim S_SDW2 As New FileInfo(S_SDWFullName)
        Dim N_SDW2 As New FileInfo(N_SDWFullName)
        If S_SDW2.Exists And Not N_SDW2.Exists Then
            S_SDW2.CopyTo(N_SDWFullName)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Same steps as RenameSIDFileSet, except that the target checks use FileInfo objects created
    ''' after the pre-check.
    ''' </summary>
    Public Function MoveSIDFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_SIDFullName As String = OldFileName
        Dim O_SDWFullName As String = IO.Path.ChangeExtension(OldFileName, ".sdw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_SIDFullName As String = NewFileName
        Dim N_SDWFullName As String = IO.Path.ChangeExtension(NewFileName, ".sdw")

        Dim N_SID As New FileInfo(N_SIDFullName)
        Dim N_SDW As New FileInfo(N_SDWFullName)
        If Not N_SID.Exists And Not N_SDW.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this JPG File Set Already Exists")
            Return False
        End If

        Dim S_SID As New FileInfo(O_SIDFullName)
        Dim S_SDW As New FileInfo(O_SDWFullName)
        Dim D_SID As New FileInfo(N_SIDFullName)
        Dim D_SDW As New FileInfo(N_SDWFullName)
        If S_SID.Exists And Not D_SID.Exists Then
            Try
                S_SID.MoveTo(N_SIDFullName)
            Catch ex As Exception
                Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try
        End If
        If S_SDW.Exists And Not D_SDW.Exists Then
            S_SDW.MoveTo(N_SDWFullName)
        End If

        ' The raster layer is found by the old path and re-keyed to the new one, then listeners
        ' get the removal and the addition.
        Dim layer1 As GK_RasterLayer = RasterCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            layer1.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If
    
        Return True

    End Function

    ''' <summary>
    ''' Unloads the layer, recycles the .sid and .sdw if they exist, then raises LayerRemoved.
    ''' SIDFullName is the same string as FileName.
    ''' </summary>
    Public Function SendSIDFileSetToRecycleBin(ByVal FileName As String) As Boolean

        Dim FilePath As String = IO.Path.GetDirectoryName(FileName)

        Dim SIDFullName As String = FileName
        Dim SDWFullName As String = IO.Path.ChangeExtension(FileName, ".sdw")

        RemoveLayer(FileName)

        If New FileInfo(SIDFullName).Exists Then
            WinAPI.Recycle(SIDFullName)
        End If

        If New FileInfo(SDWFullName).Exists Then
            WinAPI.Recycle(SDWFullName)
        End If

        RaiseEvent LayerRemoved(SIDFullName)

        Return True

    End Function

    ''' <summary>
    ''' Renames a BMP and its .bpw world file.
    ''' </summary>
    Public Function RenameBMPFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        ' The image is moved inside a Try, so a file in use yields a message and False before the
        ' .bpw is touched. The .bpw move is not guarded.
        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_BMPFullName As String = OldFileName
        Dim O_BPWFullName As String = IO.Path.ChangeExtension(OldFileName, ".bpw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_BMPFullName As String = NewFileName
        Dim N_BPWFullName As String = IO.Path.ChangeExtension(NewFileName, ".bpw")

        Dim N_BMP As New FileInfo(N_BMPFullName)
        Dim N_BPW As New FileInfo(N_BPWFullName)
        If Not N_BMP.Exists And Not N_BPW.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this BMP File Set Already Exists")
            Return False
        End If

        Dim F_BMP As New FileInfo(O_BMPFullName)
        Dim F_BPW As New FileInfo(O_BPWFullName)
        ' N_BMP.Exists reuses the value cached by the pre-check, so this test is always True at
        ' this point.
        If F_BMP.Exists And Not N_BMP.Exists Then
            Try
                F_BMP.MoveTo(N_BMPFullName)
            Catch ex As Exception
                Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If
        If F_BPW.Exists And Not N_BPW.Exists Then
            F_BPW.MoveTo(N_BPWFullName)
        End If

        ' A raster layer found under the old name has its name and collection key changed before
        ' the events go out.
        Dim layer1 As GK_RasterLayer = RasterCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            layer1.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If
      
        Return True

    End Function

    ''' <summary>
    ''' Renames a .dbf and its .GKT_VAF. The layer is looked up in DrawingCollection, not
    ''' RasterCollection, because table layers are kept there.
    ''' </summary>
    Public Function RenameDBFFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_DBFFullName As String = OldFileName
        Dim O_VAFFullName As String = IO.Path.ChangeExtension(OldFileName, ".GKT_VAF")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_DBFFullName As String = NewFileName
        Dim N_VAFFullName As String = IO.Path.ChangeExtension(NewFileName, ".GKT_VAF")

        Dim N_File As New FileInfo(N_DBFFullName)
        Dim N_VAF As New FileInfo(N_VAFFullName)
        If Not N_File.Exists And Not N_VAF.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this DBF File Set Already Exists")
            Return False
        End If

        Dim F_File As New FileInfo(O_DBFFullName)
        Dim F_VAF As New FileInfo(O_VAFFullName)
        ' The .GKT_VAF is moved only after the .dbf move succeeds. If the .dbf move fails, the
        ' method returns before the attribute file is touched.
        If F_File.Exists And Not N_File.Exists Then
            Try
                F_File.MoveTo(N_DBFFullName)
            Catch ex As Exception
                Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try
        End If
        If F_VAF.Exists And Not N_VAF.Exists Then
            F_VAF.MoveTo(N_VAFFullName)
        End If

        ' Only a loaded drawing layer is renamed. With no layer under OldFileName, the files move
        ' and no event is raised.
        Dim layer1 As GK_DrawingLayer = DrawingCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            layer1.LayerName = NewFileName
            DrawingCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If
       
        Return True

    End Function


    ''' <summary>
    ''' Renames an ASCII grid and its .COL_TAB companion. The layer is handled through
    ''' RasterCollection like the image formats.
    ''' </summary>
    Public Function RenameASCFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_ASCFullName As String = OldFileName
        Dim O_COLTABFullName As String = IO.Path.ChangeExtension(OldFileName, ".COL_TAB")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_ASCFullName As String = NewFileName
        Dim N_COLTABFullName As String = IO.Path.ChangeExtension(NewFileName, ".COL_TAB")

        Dim N_File As New FileInfo(N_ASCFullName)
        Dim N_COLTAB As New FileInfo(N_COLTABFullName)
        If Not N_File.Exists And Not N_COLTAB.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this ASC File Set Already Exists")
            Return False
        End If

        Dim F_File As New FileInfo(O_ASCFullName)
        Dim F_COLTAB As New FileInfo(O_COLTABFullName)
        ' The grid file moves first. The .COL_TAB follows only if the grid move did not throw.
        If F_File.Exists And Not N_File.Exists Then
            Try
                F_File.MoveTo(N_ASCFullName)
            Catch ex As Exception
                Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try

        End If
        If F_COLTAB.Exists And Not N_COLTAB.Exists Then
            F_COLTAB.MoveTo(N_COLTABFullName)
        End If

        ' The grid layer is looked up by its old full path; Nothing leaves the collections
        ' unchanged.
        Dim layer1 As GK_RasterLayer = RasterCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            layer1.LayerName = NewFileName
            RasterCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If
        
        Return True

    End Function


    ''' <summary>
    ''' Renames a CSV and its .GKT_VAF, keeping the matching DrawingCollection entry and its
    ''' LayerName in step with the new path.
    ''' </summary>
    Public Function RenameCSVFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean

        Dim O_FilePath As String = IO.Path.GetDirectoryName(OldFileName)
        Dim O_CSVFullName As String = OldFileName
        Dim O_VAFFullName As String = IO.Path.ChangeExtension(OldFileName, ".GKT_VAF")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_CSVFullName As String = NewFileName
        Dim N_VAFFullName As String = IO.Path.ChangeExtension(NewFileName, ".GKT_VAF")

        Dim N_File As New FileInfo(N_CSVFullName)
        Dim N_VAF As New FileInfo(N_VAFFullName)
        If Not N_File.Exists And Not N_VAF.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this CSV File Set Already Exists")
            Return False
        End If

        Dim F_File As New FileInfo(O_CSVFullName)
        Dim F_VAF As New FileInfo(O_VAFFullName)
        ' A CSV in use aborts the rename before the .GKT_VAF is moved, so the pair keeps its old
        ' name.
        If F_File.Exists And Not N_File.Exists Then
            Try
                F_File.MoveTo(N_CSVFullName)
            Catch ex As Exception
                Dim dlg2 = MessageBox.Show("File Currently In Use Cannot Rename")
                Return False
            End Try
        End If
        If F_VAF.Exists And Not N_VAF.Exists Then
            F_VAF.MoveTo(N_VAFFullName)
        End If

        ' The same re-keying and event order as RenameDBFFileSet, since CSV layers also live in
        ' DrawingCollection.
        Dim layer1 As GK_DrawingLayer = DrawingCollection(OldFileName)
        If Not (layer1 Is Nothing) Then
            layer1.LayerName = NewFileName
            DrawingCollection.Rename(OldFileName, NewFileName)
            RaiseEvent LayerRemoved(OldFileName)
            RaiseEvent LayerAdded(NewFileName)
        End If
        
        Return True

    End Function

    ''' <summary>
    ''' Copies a bitmap and its .bpw under a new name, refusing if either target already exists.
    ''' </summary>
    Public Function CopyBMPFileSet(ByVal SourceFileName As String, ByVal NewFileName As String) As Boolean

        Dim S_FilePath As String = IO.Path.GetDirectoryName(SourceFileName)
        Dim S_BMPFullName As String = SourceFileName
        Dim S_BPWFullName As String = IO.Path.ChangeExtension(SourceFileName, ".bpw")

        Dim N_FilePath As String = IO.Path.GetDirectoryName(NewFileName)
        Dim N_BMPFullName As String = NewFileName
        Dim N_BPWFullName As String = IO.Path.ChangeExtension(NewFileName, ".bpw")

        Dim N_BMP As New FileInfo(N_BMPFullName)
        Dim N_BPW As New FileInfo(N_BPWFullName)
        If Not N_BMP.Exists And Not N_BPW.Exists Then
        Else
            Dim msg = MessageBox.Show("One Or More of the Files in this BMP File Set Already Exists")
            Return False
        End If

        Dim S_BMP2 As New FileInfo(S_BMPFullName)
        Dim N_BMP2 As New FileInfo(N_BMPFullName)
        If S_BMP2.Exists And Not N_BMP2.Exists Then
            S_BMP2.CopyTo(N_BMPFullName)
        End If
        Dim S_BPW2 As New FileInfo(S_BPWFullName)
        Dim N_BPW2 As New FileInfo(N_BPWFullName)
        ' The .bpw is copied only when the source has one, and a missing one is skipped without a
        ' message.
        If S_BPW2.Exists And Not N_BPW2.Exists Then
            S_BPW2.CopyTo(N_BPWFullName)
        End If

        ' Unlike the other copy methods, both events are raised after every copy that passes the
        ' pre-check, whether or not any file was copied.
        RaiseEvent LayerRemoved(SourceFileName)
        RaiseEvent LayerAdded(NewFileName)

        Return True

    End Function

End Class
