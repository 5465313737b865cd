Option Compare Text

Imports System.IO

Partial Public Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

#Region "Menu items of the node menus"
    ' Each item below leads to the job its text names, through the map calls ucDataTree uses for
    ' the same items.

    Private Sub MenuExpBMP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExpBMP.Click
        ' mActiveLayer is the selected entry's full path, built on selection from _TreeStartPath
        ' and the node's FullPath, so each export here acts on that entry.
        _DestMapControl.SaveImageAsBMP(mActiveLayer, "NotSet", Nothing, Nothing)
    End Sub

    Private Sub MenuExpJPG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExpJPG.Click
        _DestMapControl.SaveImageAsJPG(mActiveLayer, "NotSet", Nothing, Nothing)
    End Sub

    Private Sub MenuExpTIF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExpTIF.Click
        _DestMapControl.SaveImageAsTIFW(mActiveLayer, "NotSet", Nothing, Nothing)
    End Sub

    Private Sub mnuMBRasterAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBRasterAttributes.Click
        _DestMapControl.SetRasterAttributes(mActiveLayer)
    End Sub

    Private Sub mnuBandSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBandSel.Click
        ' The band order is changed first and the map is redrawn after, so the new order shows at
        ' once.
        _DestMapControl.ChangeBandOrder(mActiveLayer)
        _DestMapControl.DrawMap()
    End Sub

    ''' <summary>
    ''' The surface is written beside its source with the GKT_RAS extension.
    ''' </summary>
    Private Sub GKRasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GKRasterToolStripMenuItem.Click
        ' ChangeExtension swaps only the last extension, e.g. "C:\F\dem.tif" becomes
        ' "C:\F\dem.GKT_RAS"; the source path itself is the second argument.
        _DestMapControl.SaveRasterToGKT_RAS(Path.ChangeExtension(mActiveLayer, ".GKT_RAS"), mActiveLayer, False)
    End Sub

    Private Sub ESRIFloatGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ESRIFloatGridToolStripMenuItem.Click
        ' The form gets only the map control; mActiveLayer is not passed to it.
        Dim frm As New frmExpRastersAsBinaryFloatGrid
        frm.BoundMapControl = _DestMapControl
        frm.ShowDialog()
    End Sub

    Private Sub Surfer7GridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Surfer7GridToolStripMenuItem.Click
        Dim lyr As GK_RasterLayer = _DestMapControl.GetAccessToRaster(mActiveLayer)
        ' Without a loaded layer or its raster values the handler returns before any dialog opens.
        If lyr Is Nothing OrElse lyr.RasterVals Is Nothing Then Exit Sub
        Dim SaveDLG As New SaveFileDialog
        SaveDLG.Filter = "Grid Files (*.grd)|*.grd"
        SaveDLG.Title = "Create a Surfer 7 Grid File"
        SaveDLG.OverwritePrompt = True
        SaveDLG.InitialDirectory = Path.GetDirectoryName(mActiveLayer)
        ' The dialog starts in the layer's folder with "_S7" added to its name, e.g.
        ' "C:\F\dem.tif" suggests "dem_S7", and the filter gives it the .grd extension.
        SaveDLG.FileName = Path.GetFileNameWithoutExtension(mActiveLayer) & "_S7"
        If SaveDLG.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim GridFileMaker As New SurferOperations.SurferLib
            ' The grid is written from lyr's values only after the user confirms a file name.
            GridFileMaker.SaveSurfer7Grid(lyr, lyr.RasterVals, SaveDLG.FileName)
        End If
    End Sub

    Private Sub ConvertSHPToKMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertSHPToKMLToolStripMenuItem.Click
        GK_GDAL.GdalVector.ShpToKml(mActiveLayer, Nothing)
    End Sub

    Private Sub tsYieldExportToSHP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsYieldExportToSHP.Click
        ' The shapefile is written beside the source, e.g. "C:\F\yield.BYF" becomes
        ' "C:\F\yield.shp".
        _DestMapControl.SaveLayerAsSHP(mActiveLayer, Path.ChangeExtension(mActiveLayer, ".shp"), False, False)
    End Sub

    ''' <summary>
    ''' Drops the loaded yield layer and reads it again from its file, in both maps.
    ''' </summary>
    Private Sub tsYieldReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsYieldReload.Click
        Dim Ext As String = Path.GetExtension(mActiveLayer).ToUpper
        ' Each map removes the layer before its file is read again; _SecondaryMap is optional and
        ' skipped when Nothing.
        _DestMapControl.RemoveLayer(mActiveLayer)
        If _SecondaryMap IsNot Nothing Then _SecondaryMap.RemoveLayer(mActiveLayer)
        ' ".GKT_YLD" goes to the log reader; any other extension, e.g. ".BYF", goes to the binary
        ' sites reader.
        If Ext = ".GKT_YLD" Then
            _DestMapControl.LoadWinMobileYieldLog(mActiveLayer)
            If _SecondaryMap IsNot Nothing Then _SecondaryMap.LoadWinMobileYieldLog(mActiveLayer)
        Else
            _DestMapControl.LoadBinaryYieldSitesFile(mActiveLayer)
            If _SecondaryMap IsNot Nothing Then _SecondaryMap.LoadBinaryYieldSitesFile(mActiveLayer)
        End If
        _DestMapControl.DrawMap()
        If _SecondaryMap IsNot Nothing Then _SecondaryMap.DrawMap()
    End Sub

    ''' <summary>
    ''' Opens a .BYF yield file in the yield editor with the farm's Default.set (written from the
    ''' resource when missing), then reloads the edited file, as ucDataTree does.
    ''' </summary>
    Private Sub tsYieldLoadInEditor_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles tsYieldLoadInEditor.Click
        ' Other yield files leave the handler without notice.
        If Path.GetExtension(mActiveLayer).ToUpper <> ".BYF" Then Exit Sub
        Dim mEditor As New YieldEditor
        ' FarmFolder is joined without a separator, so it must end in a backslash for Default.set
        ' to land inside the folder.
        Dim mSetFile As New FileInfo(_DestMapControl.FarmFolder & "Default.set")
        If Not mSetFile.Exists Then
            ' The resource is written only when the file is missing, so later runs reuse the
            ' existing file with any changes made to it.
            Dim myDefaultSet() As Byte = My.Resources._Default.ToArray
            File.WriteAllBytes(mSetFile.FullName, myDefaultSet)
        End If
        ' The same path is given as input and output, so the editor works on the yield file and
        ' the set file in place.
        mEditor.OpenYieldEditor(mActiveLayer, mActiveLayer, mSetFile.FullName, mSetFile.FullName)
        Dim Draw As GK_DrawingLayer = _DestMapControl.GetAccessToDrawing(mActiveLayer)
        ' IsDirty is cleared to mark the loaded copy as unchanged before it is removed and
        ' replaced by the edited file.
        If Draw IsNot Nothing Then Draw.IsDirty = False
        _DestMapControl.RemoveLayer(mActiveLayer)
        ' Only the primary map is reloaded here, unlike tsYieldReload, which also updates
        ' _SecondaryMap.
        _DestMapControl.LoadBinaryYieldSitesFile(mActiveLayer)
        _DestMapControl.DrawMap()
    End Sub
#End Region

End Class
