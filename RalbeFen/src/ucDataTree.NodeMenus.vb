Imports RalbeFen.Structures

Partial Public Module Structures

    ''' <summary>
    ''' Node kinds that the click handler of the data tree (ucDataTree.NodeClick) tests the node's Tag
    ''' against. The tree loader tags each node with its LayerSource, so a kind that the tree
    ''' holds takes the LayerSource value of its file type; kinds this tree never tags get values
    ''' above the LayerSource range and so match no node. WMTS is one of those, so that WMS nodes
    ''' keep the WMS menu that AfterSelect gives them.
    ''' </summary>
    Public Enum enuItemType
        Folder = LayerSource.Directory
        Shapefile = LayerSource.SHPFile
        DEM = LayerSource.TIFFile
        MultibandRaster = LayerSource.MB_TIFFile
        ArcGrid = LayerSource.ARXFile
        EcwCompressedImage = LayerSource.ECWFile
        WMTS = 110
        RasterBounding = 101
        PourointRaster = 102
        DEMBasin = 103
        DEMWatershped = 104
        ShapeNoFild = 105
        ShapeFile_SinglePoint = 106
        CHANGING = 107
        LayoutTemplate_Landscape = 108
        LayoutTemplate_Portrait = 109
    End Enum

End Module

Partial Public Class ucDataTree

    ''' <summary>
    ''' Positions of the node icons in the tree's ImageList (ImageFileType, see the designer).
    ''' </summary>
    Private Enum enuTreeItemType
        BoundingRaster = 2 'TIFImage
        DEMRaster = 2 'TIFImage
        ArcGrid = 3 'RXIIcon
        WMTSImage = 4
        DEMBasinRaster = 5 'SurferG
        DEMWatershedded = 5 'SurferG
        WorkspaceFolder = 11 'CLSDFOLD
    End Enum

    ''' <summary>
    ''' Result of MapDisplayControl.GetLayerInfo: -1 when the path is not a layer of the map.
    ''' </summary>
    Private Enum eResult
        Failure = -1
    End Enum

    ''' <summary>
    ''' Trims a data raster to its mean plus or minus three standard deviations: cells above or
    ''' below are set to that limit (MapDisplayControl.ApplyThresholdToRaster), null cells stay
    ''' null. Used on the bands extracted from an image before they are smoothed and saved.
    ''' </summary>
    Private Sub TrimMinMaxValAt3SD(ByVal LayerName As String)
        CommonFunctions.TrimMinMaxValAt3SD(_DestMapControl, LayerName)
    End Sub

#Region "Menu items of the node menus"
    ' Each item below leads to the job its text names, through the same map calls the
    ' neighbouring items use.

    Private Sub mnuMBRasterAttributes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMBRasterAttributes.Click
        _DestMapControl.SetRasterAttributes(mActiveLayer)
    End Sub

    Private Sub mnuBandSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBandSel.Click
        _DestMapControl.ChangeBandOrder(mActiveLayer)
        _DestMapControl.DrawMap()
    End Sub

    Private Sub OpenInYieldEditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenInYieldEditorToolStripMenuItem.Click
        tsYieldLoadInEditor_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Exports the loaded surfaces as an ESRI binary float grid through
    ''' frmExpRastersAsBinaryFloatGrid (MapDisplayControl.SaveRastersAsBIPFloatGrid).
    ''' </summary>
    Private Sub ESRIFloatGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ESRIFloatGridToolStripMenuItem.Click
        Dim frm As New frmExpRastersAsBinaryFloatGrid
        frm.BoundMapControl = _DestMapControl
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Clears the yield-editor flag (YEflag) of every site of the selected yield file, writes the
    ''' file back and reloads it in the map.
    ''' </summary>
    Private Sub ResetAllFlaggedPointsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetAllFlaggedPointsToolStripMenuItem.Click
        Dim Ext As String = System.IO.Path.GetExtension(mActiveLayer).ToUpper
        If Ext <> ".BYF" And Ext <> ".GKT_BYF" Then Exit Sub
        Dim YE As New YieldEditor
        Dim Sites As List(Of YieldEditor.BinaryYieldSite) = YE.ReadYieldSitesYEFormat(mActiveLayer)
        For i As Integer = 0 To Sites.Count - 1
            Dim Site As YieldEditor.BinaryYieldSite = Sites(i)
            Site.YEflag = 0
            Sites(i) = Site
        Next
        _DestMapControl.RemoveLayer(mActiveLayer)
        YE.WriteYieldSitesYEFormat(mActiveLayer, Sites)
        _DestMapControl.LoadBinaryYieldSitesFile(mActiveLayer)
        _DestMapControl.DrawMap()
    End Sub
    ''' <summary>
    ''' Saves the selected surface as a Surfer 7 grid (SurferLib.SaveSurfer7Grid) under a name the
    ''' user picks, beside the layer by default.
    ''' </summary>
    Private Sub Surfer7GridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Surfer7GridToolStripMenuItem.Click
        Dim lyr As GK_RasterLayer = _DestMapControl.GetAccessToRaster(mActiveLayer)
        If lyr Is Nothing OrElse lyr.RasterVals Is Nothing Then Exit Sub
        Dim SaveDLG As New SaveFileDialog
        SaveDLG.Filter = "Grid Files (*.grd)|*.grd"
        SaveDLG.Title = "Create a Surfer 7 Grid File"
        SaveDLG.OverwritePrompt = True
        SaveDLG.InitialDirectory = System.IO.Path.GetDirectoryName(mActiveLayer)
        SaveDLG.FileName = System.IO.Path.GetFileNameWithoutExtension(mActiveLayer) & "_S7"
        If SaveDLG.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim GridFileMaker As New SurferOperations.SurferLib
            GridFileMaker.SaveSurfer7Grid(lyr, lyr.RasterVals, SaveDLG.FileName)
        End If
    End Sub
#End Region


End Class
