' Turns cursor positions into display text and pixel readouts for a map control, draws focus
' outlines on a device context, and moves, renames, copies or recycles the files that make up
' Surfer grid and SHP layers. UpdateStatBarCoords formats the easting and northing in the mode
' held in mCursorCoord, queries each visible layer in RasterCollection, and reports the results
' through FoundPixVal and MouseMove events. The file set methods build every companion file name
' from the main file by swapping its extension. They refuse to go on when a key destination file
' already exists, then move or copy each file on its own. After a move or rename, the matching
' entry in RasterCollection or DrawingCollection is renamed, and LayerRemoved is raised before
' LayerAdded.
Imports System.ComponentModel
Imports System.Drawing.Imaging

Partial Public Class MapDisplayControl
  Inherits System.Windows.Forms.UserControl
#Region " Windows Form Designer generated code "

#End Region

  ''' <summary>
  ''' Builds the two coordinate strings for the cursor, reads a value from every visible raster
  ''' layer, and raises FoundPixVal for each hit. MouseMove is raised once at the end. North and
  ''' East are map coordinates in the zone mUTMZone, and PicX and PicY are passed through to
  ''' MouseMove unchanged.
  ''' </summary>
  Private Sub UpdateStatBarCoords(ByVal North As Double, ByVal East As Double, ByVal PicX As Integer, ByVal PicY As Integer)
    Dim aLayer As GK_RasterLayer
    Dim aLayerName As String = ""
    Dim UnitString As String = ""
    Dim MyData As Double
    Dim NorthStr As String = ""
    Dim EastStr As String = ""
    Dim tmpLon As Double, tmpLat As Double
    Dim DMS() As Double
    Dim PixFormat As PixelFormat
    Dim FoundMSG As Boolean
    Dim DbgMsg As String = ""
    Dim Vals(0) As Single
    ' When mCursorCoord matches none of the cases, both strings stay empty and MouseMove still
    ' carries them.
    Select Case mCursorCoord
      Case CursorCoordType.LLDDDdddddddd
        ' tmpLon and tmpLat start as the easting and northing and ConvertUTMtoGEO turns them into
        ' longitude and latitude.
        tmpLon = East
        tmpLat = North
        Call ConvertUTMtoGEO(tmpLon, tmpLat, mUTMZone)
        ' The "###" part prints no leading zero. A latitude of 45.123456789 becomes "Lat:
        ' 45.12345679°", and 0.5 becomes "Lat: .50000000°".
        NorthStr = "Lat: " + Format(tmpLat, "###.00000000") + Chr(176)
        EastStr = "Lon: " + Format(tmpLon, "###.00000000") + Chr(176)
      Case CursorCoordType.LLDDDMMmmmmmm
        tmpLon = East
        tmpLat = North
        ConvertUTMtoGEO(tmpLon, tmpLat, mUTMZone)
        ' degtodegmin returns whole degrees in element 0 and minutes in element 1. Only the
        ' minutes are rounded, to 4 places.
        DMS = degtodegmin(tmpLat)
        NorthStr = "Lat: " + CStr(DMS(0)) + Chr(176) + " " + CStr(Math.Round(DMS(1), 4)) + "'"
        DMS = degtodegmin(tmpLon)
        EastStr = "Lon: " + CStr(DMS(0)) + Chr(176) + " " + CStr(Math.Round(DMS(1), 4)) + "'"
      Case CursorCoordType.LLDDDMMSSssss
        tmpLon = East
        tmpLat = North
        Call ConvertUTMtoGEO(tmpLon, tmpLat, mUTMZone)
        DMS = degtodegminsec(tmpLat)
        ' A Nothing result from degtodegminsec leaves that string empty, so only the other axis
        ' shows.
        If Not DMS Is Nothing Then
          NorthStr = "Lat: " + CStr(DMS(0)) + Chr(176) + " " + CStr(DMS(1)) + "' " + CStr(Math.Round(DMS(2), 2)) + Chr(34)
        End If
        DMS = degtodegminsec(tmpLon)
        If Not DMS Is Nothing Then
          EastStr = "Lon: " + CStr(DMS(0)) + Chr(176) + " " + CStr(DMS(1)) + "' " + CStr(Math.Round(DMS(2), 2)) + Chr(34)
        End If
      Case CursorCoordType.UTM
        ' The grouping format turns a northing of 5123456.789 into "N: 5,123,456.79".
        NorthStr = "N: " + Format(North, "#,###,###.00")
        EastStr = "E: " + Format(East, "#,###,###.00")
    End Select
    ' MyData, DbgMsg and FoundMSG carry over between layers. After the loop, MyData holds the
    ' value of the last visible layer, and DbgMsg holds the message of the last layer that
    ' produced a hit.
    For Each aLayer In RasterCollection
      If aLayer.Visible Then
        ' The Select below reads PixFormat and Vals after this call. If PixFormat is not set here,
        ' it keeps its default value, which matches none of the four cases, so the layer is
        ' skipped.
        MyData = aLayer.GetRasterValue(East, North, aLayerName, UnitString, PixFormat, Vals)
        Select Case PixFormat
          Case PixelFormat.Format8bppIndexed
            ' An 8-bit null cell is turned into 0. Nothing is raised for it, and the 0 also keeps
            ' the tooltip hidden if this is the last visible layer.
            If MyData = SingleNullVal Then
              MyData = 0
            Else
              FoundMSG = True
              DbgMsg = FormatNumberCommasAndDecimals(MyData, aLayer.DecimalPrecision, "", UnitString)
              RaiseEvent FoundPixVal(aLayerName, Math.Round(MyData, aLayer.DecimalPrecision), DbgMsg, UnitString)
            End If
          Case PixelFormat.Format24bppRgb
            ' Vals starts with one element (upper bound 0), so the colour branches need the call
            ' to have filled at least three. Vals of {200, 100, 50} give the text "200-100-50",
            ' with element 0 read as red and element 2 as blue.
            If Vals.GetUpperBound(0) > 1 Then
              FoundMSG = True
              Dim B As Integer = CInt(Vals(2))
              Dim G As Integer = CInt(Vals(1))
              Dim R As Integer = CInt(Vals(0))
              DbgMsg = CStr(R) + "-" + CStr(G) + "-" + CStr(B)
              RaiseEvent FoundPixVal(aLayerName, Math.Round(MyData), DbgMsg, UnitString)
            End If

          Case PixelFormat.Format32bppArgb
            If Vals.GetUpperBound(0) > 1 Then
              FoundMSG = True
              Dim B As Integer = CInt(Vals(2))
              Dim G As Integer = CInt(Vals(1))
              Dim R As Integer = CInt(Vals(0))

              DbgMsg = CStr(R) + "-" + CStr(G) + "-" + CStr(B)
              RaiseEvent FoundPixVal(aLayerName, Math.Round(MyData), DbgMsg, UnitString)
            End If

          Case PixelFormat.Format48bppRgb
            If Vals.GetUpperBound(0) > 1 Then
              FoundMSG = True
              Dim B As Integer = CInt(Vals(2))
              Dim G As Integer = CInt(Vals(1))
              Dim R As Integer = CInt(Vals(0))
              DbgMsg = CStr(R) + "-" + CStr(G) + "-" + CStr(B)
              RaiseEvent FoundPixVal(aLayerName, Math.Round(MyData), DbgMsg, UnitString)
            End If
        End Select

      End If
    Next

    ' When no layer produced a hit, one FoundPixVal with an empty name and zero is raised, so each
    ' cursor move yields at least one FoundPixVal.
    If Not FoundMSG Then
      DbgMsg = ""
      RaiseEvent FoundPixVal("", 0.0R, "", "")
    End If
    RaiseEvent MouseMove(North, East, PicX, PicY, NorthStr, EastStr)
    ' The tooltip depends on the last visible layer's value being non-zero, while its text is the
    ' last hit message. With two visible layers, where the second returns 0, the tooltip is
    ' removed even if the first layer produced a hit.
    If mShowToolTips And MyData <> 0 Then
      Me.MapToolTip.SetToolTip(Me, DbgMsg)
    Else
      Me.MapToolTip.RemoveAll()
    End If

  End Sub
  ''' <summary>
  ''' Works only with at least one selected drawing object. Otherwise it shows a message and nothing
  ''' is created.
  ''' </summary>
  Public Sub ExtractRasterToPolygonTrigger()
    Dim TmpRasterName As String
    Dim TmpRaster As GK_RasterLayer
    If SelectedDrawingObjects.Count > 0 Then
      ' The temporary name uses the current raster count: with 3 rasters loaded it is "Temp-3".
      ' The returned name is used for both the lookup and the event.
      TmpRasterName = ExtractRasterFromRGBBitmap("Temp-" + CStr(RasterCollection.Count), Me.IESource, System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic)
      TmpRaster = RasterCollection.Item(TmpRasterName)
      If Not TmpRaster Is Nothing Then
        TmpRaster.LowPass5x5()
      End If
      ' The event is raised with the returned name even when the lookup found no layer and no
      ' smoothing was applied.
      RaiseEvent NewTempImageCreated(TmpRasterName)
    Else
      MessageBox.Show("No Polygons Selected")
    End If

  End Sub

  ''' <summary>
  ''' Draws the outline of r as one polyline on the given device context.
  ''' </summary>
  Private Sub DrawFocusRectangle(ByVal DesthDC As IntPtr, ByVal r As Rectangle)

    Dim Pts(4) As Point

    Pts(0).X = r.Left
    Pts(0).Y = r.Top

    Pts(1).X = r.Right
    Pts(1).Y = r.Top

    Pts(2).X = r.Right
    Pts(2).Y = r.Bottom

    Pts(3).X = r.Left
    Pts(3).Y = r.Bottom

    ' The fifth point repeats the first so the path returns to its start and the left edge is
    ' drawn.
    Pts(4).X = r.Left
    Pts(4).Y = r.Top

    Call apiPolyline(DesthDC, Pts, Pts.Length)

  End Sub
  Private Sub DrawFocusLine(ByVal DesthDC As IntPtr, ByVal StartX As Integer, ByVal StartY As Integer, ByVal StopX As Integer, ByVal StopY As Integer)

    Dim Pts(1) As Point

    Pts(0).X = StartX
    Pts(0).Y = StartY
    Pts(1).X = StopX
    Pts(1).Y = StopY

    Call apiPolyline(DesthDC, Pts, Pts.Length)

  End Sub
  ''' <summary>
  ''' Draws the given points as one connected path, in order, with no closing segment added.
  ''' </summary>
  Private Sub DrawFocusLine(ByVal DesthDC As IntPtr, ByVal Points() As Point)
    Call apiPolyline(DesthDC, Points, Points.Length)
  End Sub
  ''' <summary>
  ''' Each read stores the canvas handle in hWndCanvas and a DC from GetDC in hDC, replacing the
  ''' values held before, and returns that DC.
  ''' </summary>
  Public ReadOnly Property hdcMap() As IntPtr
    Get
      hWndCanvas = Me.MapPicture.Handle
      hDC = GetDC(hWndCanvas)
      Return hDC
    End Get
  End Property

  ''' <summary>
  ''' Moves the grid, its .gdw, .COL_TAB and .xml files to the name in NewFileName. If a raster
  ''' layer is open under OldFileName, it is renamed to match. Returns False with a message when a
  ''' destination collision is found, otherwise True.
  ''' </summary>
  Public Function MoveSurferGridFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
    Dim Folder As String
    Dim Oldw, Oldb, Oldc, Oldx As String
    Dim Neww, Newb, Newc, Newx As String
    Dim finfOld As IO.FileInfo
    Dim finfNew As IO.FileInfo
    Dim bOldFilesExist As Boolean
    Dim bNewFilesExist As Boolean
    Dim aLayer As GK_RasterLayer
    Folder = IO.Path.GetDirectoryName(OldFileName)

    Oldb = OldFileName
    Oldw = IO.Path.ChangeExtension(OldFileName, ".gdw")
    Oldc = IO.Path.ChangeExtension(OldFileName, ".COL_TAB")
    Oldx = IO.Path.ChangeExtension(OldFileName, ".xml")
    ' The moved files take both the folder and the file name from NewFileName.
    Folder = IO.Path.GetDirectoryName(NewFileName)
    ' GetDirectoryName of a root path already ends in "\". For example, "D:\x.grd" gives "D:\", so
    ' the separator is added only when missing. With OldFileName "C:\a.grd" and NewFileName
    ' "D:\grids\b.grd", Newb is "D:\grids\b.grd".
    If Not Folder.EndsWith("\") Then Folder += "\"
    Newb = Folder + IO.Path.GetFileName(NewFileName)
    Neww = IO.Path.ChangeExtension(Newb, ".gdw")
    Newc = IO.Path.ChangeExtension(Newb, ".COL_TAB")
    Newx = IO.Path.ChangeExtension(Newb, ".xml")

    finfOld = New IO.FileInfo(Oldb)
    bOldFilesExist = finfOld.Exists
    finfOld = New IO.FileInfo(Oldw)
    bOldFilesExist = bOldFilesExist And finfOld.Exists
    finfOld = New IO.FileInfo(Oldc)
    bOldFilesExist = bOldFilesExist And finfOld.Exists
    ' The destination checks combine with Or, so any one of the grid, .gdw or .COL_TAB already at
    ' the new name blocks the move. The .xml file is not part of this check.
    finfNew = New IO.FileInfo(Newb)
    bNewFilesExist = finfNew.Exists
    finfNew = New IO.FileInfo(Neww)
    bNewFilesExist = bNewFilesExist Or finfNew.Exists
    finfNew = New IO.FileInfo(Newc)
    bNewFilesExist = bNewFilesExist Or finfNew.Exists
    If bNewFilesExist Then
      MessageBox.Show("One of the Files in this Surfer File Set Already Exists")
      Return False
    End If

    finfOld = New IO.FileInfo(Oldb)
    finfNew = New IO.FileInfo(Newb)
    ' Each file moves only if it exists and its target is free. A missing companion is skipped,
    ' and a MoveTo that throws leaves the files before it already moved and the layer entry
    ' unchanged.
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(Newb)

    finfOld = New IO.FileInfo(Oldw)
    finfNew = New IO.FileInfo(Neww)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(Neww)

    finfOld = New IO.FileInfo(Oldc)
    finfNew = New IO.FileInfo(Newc)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(Newc)

    finfOld = New IO.FileInfo(Oldx)
    finfNew = New IO.FileInfo(Newx)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(Newx)

    ' The lookup key is OldFileName exactly as passed, so a layer loaded under a differently
    ' written path is not renamed.
    aLayer = RasterCollection.Item(OldFileName)
    If Not aLayer Is Nothing Then
      ' IsDirty is read before the name change and the collection rename, so the value restored at
      ' the end is the one from before both.
      Dim bWasDirty As Boolean = aLayer.IsDirty
      aLayer.LayerName = NewFileName
      RasterCollection.Rename(OldFileName, NewFileName)
      RaiseEvent LayerRemoved(OldFileName)
      RaiseEvent LayerAdded(NewFileName)
      ' The layer keeps the dirty state it had before the move.
      aLayer.IsDirty = bWasDirty
    End If
    Return True

  End Function

  ''' <summary>
  ''' This works like the move above. The layer keeps
  ''' its existing LayerName; only the collection entry is renamed.
  ''' </summary>
  Public Function RenameSurferGridFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
    ' Uses the same existence checks and move rules as the move above. Here the order is grid,
    ' .COL_TAB, .gdw, then .xml.
    Dim OldFolder As String
    Dim OldGridw, OldGridb, OldGridc, OldGridx As String
    Dim NewGridw, NewGridb, NewGridc, NewGridx As String
    Dim finfOld As IO.FileInfo
    Dim finfNew As IO.FileInfo
    Dim OldFilesExist As Boolean, NewFilesExist As Boolean
    Dim Layer As GK_RasterLayer
    OldFolder = IO.Path.GetDirectoryName(OldFileName)

    OldGridb = OldFileName
    OldGridw = IO.Path.ChangeExtension(OldFileName, ".gdw")
    OldGridc = IO.Path.ChangeExtension(OldFileName, ".COL_TAB")
    OldGridx = IO.Path.ChangeExtension(OldFileName, ".xml")

    Dim NewFolder As String
    NewFolder = IO.Path.GetDirectoryName(NewFileName)
    If Not NewFolder.EndsWith("\") Then NewFolder += "\"

    NewGridb = NewFolder + IO.Path.GetFileName(NewFileName)
    NewGridw = IO.Path.ChangeExtension(NewGridb, ".gdw")
    NewGridc = IO.Path.ChangeExtension(NewGridb, ".COL_TAB")
    NewGridx = IO.Path.ChangeExtension(NewGridb, ".xml")

    finfOld = New IO.FileInfo(OldGridb)
    OldFilesExist = finfOld.Exists
    finfOld = New IO.FileInfo(OldGridw)
    OldFilesExist = OldFilesExist And finfOld.Exists
    finfOld = New IO.FileInfo(OldGridc)
    OldFilesExist = OldFilesExist And finfOld.Exists

    finfNew = New IO.FileInfo(NewGridb)
    NewFilesExist = finfNew.Exists
    finfNew = New IO.FileInfo(NewGridw)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    finfNew = New IO.FileInfo(NewGridc)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    If NewFilesExist Then
      MessageBox.Show("One of the Files in this Surfer Grid File Set Already Exists")
      Return False
    End If

    finfOld = New IO.FileInfo(OldGridb)
    finfNew = New IO.FileInfo(NewGridb)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewGridb)

    finfOld = New IO.FileInfo(OldGridc)
    finfNew = New IO.FileInfo(NewGridc)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewGridc)

    finfOld = New IO.FileInfo(OldGridw)
    finfNew = New IO.FileInfo(NewGridw)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewGridw)

    finfOld = New IO.FileInfo(OldGridx)
    finfNew = New IO.FileInfo(NewGridx)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewGridx)

    ' The layer is renamed only in RasterCollection, and the removal event is raised before the
    ' addition for the same layer.
    Layer = RasterCollection.Item(OldFileName)
    If Not Layer Is Nothing Then
      RasterCollection.Rename(OldFileName, NewFileName)
      RaiseEvent LayerRemoved(OldFileName)
      RaiseEvent LayerAdded(NewFileName)
    End If
    Return True

  End Function
  ''' <summary>
  ''' Copies the grid and its three companions to DestFileName without touching any collection.
  ''' Unlike the move, the destination path is used as given, without rebuilding its folder.
  ''' </summary>
  Public Function CopySurferGridFileSet(ByVal SourceFileName As String, ByVal DestFileName As String) As Boolean
    Dim sFolder, dFolder As String
    Dim fOldGridw, fOldGridb, fOldGridc, fOldGridx As String
    Dim fNewGridw, fNewGridb, fNewGridc, fNewGridx As String
    Dim finfOld As IO.FileInfo
    Dim finfNew As IO.FileInfo
    Dim OldFilesExist As Boolean, NewFilesExist As Boolean
    sFolder = IO.Path.GetDirectoryName(SourceFileName)

    fOldGridb = SourceFileName
    fOldGridw = IO.Path.ChangeExtension(SourceFileName, ".gdw")
    fOldGridc = IO.Path.ChangeExtension(SourceFileName, ".COL_TAB")
    fOldGridx = IO.Path.ChangeExtension(SourceFileName, ".xml")

    dFolder = IO.Path.GetDirectoryName(DestFileName)

    fNewGridb = DestFileName
    fNewGridw = IO.Path.ChangeExtension(DestFileName, ".gdw")
    fNewGridc = IO.Path.ChangeExtension(DestFileName, ".COL_TAB")
    fNewGridx = IO.Path.ChangeExtension(DestFileName, ".xml")

    finfOld = New IO.FileInfo(fOldGridb)
    OldFilesExist = finfOld.Exists
    finfOld = New IO.FileInfo(fOldGridw)
    OldFilesExist = OldFilesExist And finfOld.Exists
    finfOld = New IO.FileInfo(fOldGridc)
    OldFilesExist = OldFilesExist And finfOld.Exists

    finfNew = New IO.FileInfo(fNewGridb)
    NewFilesExist = finfNew.Exists
    finfNew = New IO.FileInfo(fNewGridw)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    finfNew = New IO.FileInfo(fNewGridc)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    ' Only destination collisions stop the copy. A missing source file is skipped at its own copy
    ' step, and the method still returns True.
    If NewFilesExist Then
      MessageBox.Show("One of the Files in this Surfer File Set Already Exists")
      Return False
    End If

    finfOld = New IO.FileInfo(fOldGridb)
    finfNew = New IO.FileInfo(fNewGridb)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewGridb)

    finfOld = New IO.FileInfo(fOldGridw)
    finfNew = New IO.FileInfo(fNewGridw)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewGridw)

    finfOld = New IO.FileInfo(fOldGridc)
    finfNew = New IO.FileInfo(fNewGridc)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewGridc)

    finfOld = New IO.FileInfo(fOldGridx)
    finfNew = New IO.FileInfo(fNewGridx)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewGridx)

    Return True

  End Function

  ''' <summary>
  ''' Passes each file of the grid set that exists to Recycle, then calls RemoveLayer with FileName
  ''' whether or not any file was found. Returns True whenever it finishes.
  ''' </summary>
  Public Function SendSurferGridSetToRecycleBin(ByVal FileName As String) As Boolean
    Dim sFolder As String
    Dim fOldGridw, fOldGridb, fOldGridc, fOldGridx As String

    sFolder = IO.Path.GetDirectoryName(FileName)

    fOldGridb = FileName
    fOldGridw = IO.Path.ChangeExtension(FileName, ".gdw")
    fOldGridc = IO.Path.ChangeExtension(FileName, ".COL_TAB")
    fOldGridx = IO.Path.ChangeExtension(FileName, ".xml")

    Dim finfOld As New IO.FileInfo(fOldGridb)
    If finfOld.Exists Then Recycle(fOldGridb)
    finfOld = New IO.FileInfo(fOldGridw)
    If finfOld.Exists Then Recycle(fOldGridw)
    finfOld = New IO.FileInfo(fOldGridc)
    If finfOld.Exists Then Recycle(fOldGridc)
    finfOld = New IO.FileInfo(fOldGridx)
    If finfOld.Exists Then Recycle(fOldGridx)

    RemoveLayer(FileName)
    Return True

  End Function

  ''' <summary>
  ''' This covers the shapefile set: .shp, .shx, .dbf and their companion files. The blocking
  ''' existence checks (all three at the source, none at the destination) look only at the first
  ''' three.
  ''' </summary>
  Public Function MoveSHPFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
    ' Destination names come straight from NewFileName with each companion extension swapped in.
    ' For example, "D:\roads2.shp" gives "D:\roads2.dbf", "D:\roads2.prj" and so on.
    Dim Folder As String
    Dim OldShpb, OldShpx, OldShpd, OldShpv, OldShpw, OldShpz, OldShpc, OldShpr, OldShpt, OldShpj As String
    Dim NewShpb, NewShpx, NewShpd, NewShpv, NewShpw, NewShpz, NewShpc, NewShpr, NewShpt, NewShpj As String
    Dim finfOld As IO.FileInfo
    Dim finfNew As IO.FileInfo
    Dim bOldFilesExist As Boolean
    Dim bNewFilesExist As Boolean
    Dim aLayer As GK_DrawingLayer
    Folder = IO.Path.GetDirectoryName(OldFileName)

    OldShpb = OldFileName
    OldShpx = IO.Path.ChangeExtension(OldFileName, ".shx")
    OldShpd = IO.Path.ChangeExtension(OldFileName, ".dbf")
    OldShpv = IO.Path.ChangeExtension(OldFileName, ".GKT_VAF")
    OldShpz = IO.Path.ChangeExtension(OldFileName, ".sbx")
    OldShpc = IO.Path.ChangeExtension(OldFileName, ".sbn")
    OldShpr = IO.Path.ChangeExtension(OldFileName, ".prj")
    OldShpt = IO.Path.ChangeExtension(OldFileName, ".xml")
    OldShpj = IO.Path.ChangeExtension(OldFileName, ".jda")

    Folder = IO.Path.GetDirectoryName(NewFileName)
    ' As in the grid move, the new name here comes from NewFileName itself.
    NewShpb = NewFileName
    NewShpx = IO.Path.ChangeExtension(NewFileName, ".shx")
    NewShpd = IO.Path.ChangeExtension(NewFileName, ".dbf")
    NewShpv = IO.Path.ChangeExtension(NewFileName, ".GKT_VAF")
    NewShpz = IO.Path.ChangeExtension(NewFileName, ".sbx")
    NewShpc = IO.Path.ChangeExtension(NewFileName, ".sbn")
    NewShpr = IO.Path.ChangeExtension(NewFileName, ".prj")
    NewShpt = IO.Path.ChangeExtension(NewFileName, ".xml")
    NewShpj = IO.Path.ChangeExtension(NewFileName, ".jda")

    finfOld = New IO.FileInfo(OldShpb)
    bOldFilesExist = finfOld.Exists
    finfOld = New IO.FileInfo(OldShpx)
    bOldFilesExist = bOldFilesExist And finfOld.Exists
    finfOld = New IO.FileInfo(OldShpd)
    bOldFilesExist = bOldFilesExist And finfOld.Exists
    ' Unlike the grid methods, a missing .shp, .shx or .dbf at the source ends the move with False
    ' and no message, before anything is touched.
    If Not bOldFilesExist Then Return False

    finfNew = New IO.FileInfo(NewShpb)
    bNewFilesExist = finfNew.Exists
    finfNew = New IO.FileInfo(NewShpx)
    bNewFilesExist = bNewFilesExist Or finfNew.Exists
    finfNew = New IO.FileInfo(NewShpd)
    bNewFilesExist = bNewFilesExist Or finfNew.Exists
    ' A clash at the destination is reported, and nothing is moved.
    If bNewFilesExist Then
      MessageBox.Show("One of the Files in this SHP File Set Already Exists in the Destination Folder")
      Return False
    End If


    finfOld = New IO.FileInfo(OldShpb)
    finfNew = New IO.FileInfo(NewShpb)
    ' After the three checked files, the optional companions (.GKT_VAF, .sbx, .sbn, .prj, .xml,
    ' .jda) move only when present, and any that already exist at the target stay in place.
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpb)

    finfOld = New IO.FileInfo(OldShpx)
    finfNew = New IO.FileInfo(NewShpx)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpx)

    finfOld = New IO.FileInfo(OldShpd)
    finfNew = New IO.FileInfo(NewShpd)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpd)

    finfOld = New IO.FileInfo(OldShpv)
    finfNew = New IO.FileInfo(NewShpv)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpv)

    finfOld = New IO.FileInfo(OldShpz)
    finfNew = New IO.FileInfo(NewShpz)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpz)

    finfOld = New IO.FileInfo(OldShpc)
    finfNew = New IO.FileInfo(NewShpc)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpc)

    finfOld = New IO.FileInfo(OldShpr)
    finfNew = New IO.FileInfo(NewShpr)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpr)

    finfOld = New IO.FileInfo(OldShpt)
    finfNew = New IO.FileInfo(NewShpt)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpt)

    finfOld = New IO.FileInfo(OldShpj)
    finfNew = New IO.FileInfo(NewShpj)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpj)

    ' An open drawing layer under OldFileName gets both its LayerName and its data table name
    ' updated, then its collection key.
    aLayer = DrawingCollection.Item(OldFileName)
    If Not aLayer Is Nothing Then
      aLayer.LayerName = NewFileName
      ' The table name is the bare file name. "D:\data\roads2.shp" gives "roads2".
      aLayer.LayerDataTable.TableName = IO.Path.GetFileNameWithoutExtension(NewFileName)
      DrawingCollection.Rename(OldFileName, NewFileName)
      RaiseEvent LayerRemoved(OldFileName)
      RaiseEvent LayerAdded(NewFileName)
    End If
    Return True

  End Function

  ''' <summary>
  ''' Moves the same SHP set as MoveSHPFileSet plus a .txt companion, and keeps the layer's
  ''' LayerName. Only the collection key and the data table name change.
  ''' </summary>
  Public Function RenameSHPFileSet(ByVal OldFileName As String, ByVal NewFileName As String) As Boolean
    Dim OldShpFolder, NewShpFolder As String
    Dim OldShpb, OldShpx, OldShpd, OldShpv, OldShpw, OldShpz, OldShpc, OldShpr, OldShpt, OldShpj As String
    Dim NewShpb, NewShpx, NewShpd, NewShpv, NewShpw, NewShpz, NewShpc, NewShpr, NewShpt, NewShpj As String
    Dim finfOld As IO.FileInfo
    Dim finfNew As IO.FileInfo
    Dim OldFilesExist As Boolean
    Dim NewFilesExist As Boolean
    Dim Layer As GK_DrawingLayer
    OldShpFolder = IO.Path.GetDirectoryName(OldFileName)

    OldShpb = OldFileName
    OldShpx = IO.Path.ChangeExtension(OldFileName, ".shx")
    OldShpd = IO.Path.ChangeExtension(OldFileName, ".dbf")
    OldShpv = IO.Path.ChangeExtension(OldFileName, ".GKT_VAF")
    OldShpz = IO.Path.ChangeExtension(OldFileName, ".sbx")
    OldShpc = IO.Path.ChangeExtension(OldFileName, ".sbn")
    OldShpr = IO.Path.ChangeExtension(OldFileName, ".prj")
    OldShpt = IO.Path.ChangeExtension(OldFileName, ".xml")
    OldShpj = IO.Path.ChangeExtension(OldFileName, ".jda")
    ' The .txt companion is moved last, after .jda, under the same exists-and-free rule.
    OldShpw = IO.Path.ChangeExtension(OldFileName, ".txt")

    NewShpFolder = IO.Path.GetDirectoryName(NewFileName)
    NewShpb = NewFileName
    NewShpx = IO.Path.ChangeExtension(NewFileName, ".shx")
    NewShpd = IO.Path.ChangeExtension(NewFileName, ".dbf")
    NewShpv = IO.Path.ChangeExtension(NewFileName, ".GKT_VAF")
    NewShpz = IO.Path.ChangeExtension(NewFileName, ".sbx")
    NewShpc = IO.Path.ChangeExtension(NewFileName, ".sbn")
    NewShpr = IO.Path.ChangeExtension(NewFileName, ".prj")
    NewShpt = IO.Path.ChangeExtension(NewFileName, ".xml")
    NewShpj = IO.Path.ChangeExtension(NewFileName, ".jda")
    NewShpw = IO.Path.ChangeExtension(NewFileName, ".txt")

    finfOld = New IO.FileInfo(OldShpb)
    OldFilesExist = finfOld.Exists
    finfOld = New IO.FileInfo(OldShpx)
    OldFilesExist = OldFilesExist And finfOld.Exists
    finfOld = New IO.FileInfo(OldShpd)
    OldFilesExist = OldFilesExist And finfOld.Exists
    ' A missing .shp, .shx or .dbf returns False silently, before any destination check or move.
    If Not OldFilesExist Then Return False


    finfNew = New IO.FileInfo(NewShpb)
    NewFilesExist = finfNew.Exists
    finfNew = New IO.FileInfo(NewShpx)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    finfNew = New IO.FileInfo(NewShpd)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    If NewFilesExist Then
      MessageBox.Show("One of the Files in this SHP File Set Already Exists in the Destination Folder")
      Return False
    End If

    finfOld = New IO.FileInfo(OldShpb)
    finfNew = New IO.FileInfo(NewShpb)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpb)

    finfOld = New IO.FileInfo(OldShpx)
    finfNew = New IO.FileInfo(NewShpx)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpx)

    finfOld = New IO.FileInfo(OldShpd)
    finfNew = New IO.FileInfo(NewShpd)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpd)

    finfOld = New IO.FileInfo(OldShpv)
    finfNew = New IO.FileInfo(NewShpv)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpv)

    finfOld = New IO.FileInfo(OldShpz)
    finfNew = New IO.FileInfo(NewShpz)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpz)

    finfOld = New IO.FileInfo(OldShpc)
    finfNew = New IO.FileInfo(NewShpc)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpc)

    finfOld = New IO.FileInfo(OldShpr)
    finfNew = New IO.FileInfo(NewShpr)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpr)

    finfOld = New IO.FileInfo(OldShpt)
    finfNew = New IO.FileInfo(NewShpt)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpt)

    finfOld = New IO.FileInfo(OldShpj)
    finfNew = New IO.FileInfo(NewShpj)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpj)

    finfOld = New IO.FileInfo(OldShpw)
    finfNew = New IO.FileInfo(NewShpw)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.MoveTo(NewShpw)

    ' The collection key changes before the table name, and both change before the events, so
    ' LayerAdded handlers see the new key and table name.
    Layer = DrawingCollection.Item(OldFileName)
    If Not Layer Is Nothing Then
      DrawingCollection.Rename(OldFileName, NewFileName)
      Layer.LayerDataTable.TableName = IO.Path.GetFileNameWithoutExtension(NewFileName)
      RaiseEvent LayerRemoved(OldFileName)
      RaiseEvent LayerAdded(NewFileName)
    End If
    Return True

  End Function
  ''' <summary>
  ''' The source and the destination are checked first. Files are then copied one by one, and a
  ''' file already present at the destination is left unchanged.
  ''' </summary>
  Public Function CopySHPFileSet(ByVal SourceFileName As String, ByVal DestFileName As String) As Boolean
    ' Both collision checks must pass before any copy. The layer collections are not touched, so
    ' the copy does not appear as a layer.
    Dim sFolder, OldShpFolder, NewShpFolder As String
    Dim fOldShpb, fOldShpx, fOldShpd, fOldShpv, fOldShpw, fOldShpz, fOldShpc, fOldShpr, fOldShpt, fOldShpj As String
    Dim fNewShpb, fNewShpx, fNewShpd, fNewShpv, fNewShpw, fNewShpz, fNewShpc, fNewShpr, fNewShpt, fNewShpj As String
    Dim finfOld As IO.FileInfo
    Dim finfNew As IO.FileInfo
    Dim OldFilesExist As Boolean, NewFilesExist As Boolean
    Dim Layer As GK_DrawingLayer

    OldShpFolder = IO.Path.GetDirectoryName(SourceFileName)

    fOldShpb = SourceFileName
    fOldShpx = IO.Path.ChangeExtension(SourceFileName, ".shx")
    fOldShpd = IO.Path.ChangeExtension(SourceFileName, ".dbf")
    fOldShpv = IO.Path.ChangeExtension(SourceFileName, ".GKT_VAF")
    fOldShpz = IO.Path.ChangeExtension(SourceFileName, ".sbx")
    fOldShpc = IO.Path.ChangeExtension(SourceFileName, ".sbn")
    fOldShpr = IO.Path.ChangeExtension(SourceFileName, ".prj")
    fOldShpt = IO.Path.ChangeExtension(SourceFileName, ".xml")
    fOldShpw = IO.Path.ChangeExtension(SourceFileName, ".txt")
    fOldShpj = IO.Path.ChangeExtension(SourceFileName, ".jda")

    NewShpFolder = IO.Path.GetDirectoryName(DestFileName)

    fNewShpb = DestFileName
    fNewShpx = IO.Path.ChangeExtension(DestFileName, ".shx")
    fNewShpd = IO.Path.ChangeExtension(DestFileName, ".dbf")
    fNewShpv = IO.Path.ChangeExtension(DestFileName, ".GKT_VAF")
    fNewShpz = IO.Path.ChangeExtension(DestFileName, ".sbx")
    fNewShpc = IO.Path.ChangeExtension(DestFileName, ".sbn")
    fNewShpr = IO.Path.ChangeExtension(DestFileName, ".prj")
    fNewShpt = IO.Path.ChangeExtension(DestFileName, ".xml")
    fNewShpw = IO.Path.ChangeExtension(DestFileName, ".txt")
    fNewShpj = IO.Path.ChangeExtension(DestFileName, ".jda")

    finfOld = New IO.FileInfo(fOldShpb)
    OldFilesExist = finfOld.Exists
    finfOld = New IO.FileInfo(fOldShpx)
    OldFilesExist = OldFilesExist And finfOld.Exists
    finfOld = New IO.FileInfo(fOldShpd)
    OldFilesExist = OldFilesExist And finfOld.Exists
    ' A source missing any of its three core files returns False with no message, while a
    ' destination clash shows one. Callers cannot tell the two apart from the Boolean alone.
    If Not OldFilesExist Then Return False

    finfNew = New IO.FileInfo(fNewShpb)
    NewFilesExist = finfNew.Exists
    finfNew = New IO.FileInfo(fNewShpx)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    finfNew = New IO.FileInfo(fNewShpd)
    NewFilesExist = NewFilesExist Or finfNew.Exists
    If NewFilesExist Then
      MessageBox.Show("One of the Files in this SHP File Set Already Exists")
      Return False
    End If

    finfOld = New IO.FileInfo(fOldShpb)
    finfNew = New IO.FileInfo(fNewShpb)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpb)

    finfOld = New IO.FileInfo(fOldShpx)
    finfNew = New IO.FileInfo(fNewShpx)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpx)

    finfOld = New IO.FileInfo(fOldShpd)
    finfNew = New IO.FileInfo(fNewShpd)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpd)

    finfOld = New IO.FileInfo(fOldShpv)
    finfNew = New IO.FileInfo(fNewShpv)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpv)

    finfOld = New IO.FileInfo(fOldShpz)
    finfNew = New IO.FileInfo(fNewShpz)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpz)

    finfOld = New IO.FileInfo(fOldShpc)
    finfNew = New IO.FileInfo(fNewShpc)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpc)

    finfOld = New IO.FileInfo(fOldShpr)
    finfNew = New IO.FileInfo(fNewShpr)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpr)

    finfOld = New IO.FileInfo(fOldShpr)
    finfNew = New IO.FileInfo(fNewShpr)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpr)

    finfOld = New IO.FileInfo(fOldShpt)
    finfNew = New IO.FileInfo(fNewShpt)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpt)

    finfOld = New IO.FileInfo(fOldShpj)
    finfNew = New IO.FileInfo(fNewShpj)
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpj)

    finfOld = New IO.FileInfo(fOldShpw)
    finfNew = New IO.FileInfo(fNewShpw)
    ' The .txt companion is copied last, only when present and not already at the destination.
    If finfOld.Exists And Not finfNew.Exists Then finfOld.CopyTo(fNewShpw)

    Return True

  End Function

End Class
