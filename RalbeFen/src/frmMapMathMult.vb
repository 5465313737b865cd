' Hosts an editor where the user writes a Visual Basic map-algebra script, compiles it at run
' time, and runs it once per grid cell over the bound map's extents to produce one or more output
' rasters. GeneratePrefixAndSuffixCode builds the fixed source that wraps the user's MainFunction,
' and CreateNewScript places it in the editor. CompileScript compiles only the editor text, then
' uses reflection to register every data and display raster with the script's shared collections.
' RunMapMath calls LayerInit and reads the output names, units and precisions. For each cell it
' pushes raster values through SetRasterValue, calls MainFunction, and collects per-layer results,
' minima and maxima. The finished grids become raster layers that are loaded into the map and
' saved as Surfer grids, and a successful compile must come before any run.
Option Compare Text
Imports QWhale.Editor
Imports System.Collections.ObjectModel
Imports System.CodeDom.Compiler
Imports System.Environment
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports QWhale.Common
Imports QWhale.Editor.Dialogs
Imports QWhale.Syntax
Imports QWhale.Syntax.Parsers

Public Class frmMapMathMult


    ''' <summary>
    ''' Path of the last script opened or picked from the recent list; ButtonSaveQuickMath uses its
    ''' base name to suggest the DLL name, and an empty value falls back to a placeholder name.
    ''' </summary>
    Private LoadedFileName As String
    ''' <summary>
    ''' Set by every editor TextChanged event, so each path that loads or replaces the editor text
    ''' clears it afterwards; the new, open, recent-list and closing paths check it to offer a save
    ''' first.
    ''' </summary>
    Private IsDirty As Boolean = False
    ''' <summary>
    ''' Full paths of recent scripts, kept in the same order as the items of tsbRecentScripts, so a
    ''' selected index in that combo indexes straight into this list.
    ''' </summary>
    Private RecScriptsFN As List(Of String)

    ''' <summary>
    ''' Static script methods are invoked on this type, while the OutLayer properties are instance
    ''' members read through the instance field below, so both must come from the current assembly.
    ''' </summary>
    Private scriptType As Type
    Private instance As Object

    ''' <summary>
    ''' Fixed source placed before and after the user's MainFunction; it reaches the editor only
    ''' through CreateNewScript, because CompileScript compiles the editor text alone.
    ''' </summary>
    Private ScriptPrefix As StringBuilder
    Private ScriptSuffix As StringBuilder

    Private OutRasName As String
    Private MasterLayer As String
    Private DestDir As String

    Private CurrentScriptName As String = ""

    ''' <summary>
    ''' Output names, units and decimal precisions as read from the script after LayerInit, indexed
    ''' in parallel with the list of values MainFunction returns.
    ''' </summary>
    Private CustOutLayerNames As List(Of String)
    Private CurrUnits As List(Of String)
    Private CurrPrecision As List(Of Integer)
    Private CurrLayerCount As Integer
    Private LayerNames As String()
    Private LayerDictionary As Dictionary(Of String, String)   'Key is Fullpathan Layername value is short name

    ''' <summary>
    ''' Declared WithEvents so layers added to or removed from the map refresh the raster combo and
    ''' LayerDictionary.
    ''' </summary>
    Private WithEvents CurrMapCtrl As MapDisplayControl
    ''' <summary>
    ''' Full paths of the map's display rasters; assigned only when compiling, so the image combo
    ''' and image registration have nothing to work with before the first compile.
    ''' </summary>
    Private CurrDisplayRasterLayers As List(Of String)
    ''' <summary>
    ''' Full paths of the map's data rasters, rebuilt by GetLayerDictionary and used as that
    ''' dictionary's keys.
    ''' </summary>
    Private CurrRasDataLayers As List(Of String)
    Private CurrDrawDataLayers As List(Of String)
    ''' <summary>
    ''' Grid geometry of the current run in map units. Wide and High are the highest column and row
    ''' indexes, so each output grid holds Wide+1 by High+1 cells.
    ''' </summary>
    Private ULY, ULX, LRX, LRY, XRes, YRes As Double
    Private Wide, High As Integer    'In Pixels

    ''' <summary>
    ''' Last assembly compiled with no errors. It stays Nothing until then and keeps its old value
    ''' after a failed compile, which ButtonSaveQuickMath relies on to tell whether its own compile
    ''' produced a new assembly.
    ''' </summary>
    Dim mAssembly As Assembly

    ''' <summary>
    ''' Must be set before the form loads or InitForm runs, since loading, compiling and running all
    ''' read this control's settings folder and layer lists.
    ''' </summary>
    Property BoundMapControl() As MapDisplayControl
        Get
            Return CurrMapCtrl
        End Get
        Set(ByVal Value As MapDisplayControl)
            CurrMapCtrl = Value
        End Set
    End Property

    Private _Extents As Extents

    ''' <summary>
    ''' Setting the extents copies the four corners into the grid fields; RunMapMath later
    ''' recomputes LRX and LRY from the cell size, so only ULX and ULY carry over unchanged.
    ''' </summary>
    Property MapExtents() As Extents
        Get
            Return _Extents
        End Get
        Set(ByVal Value As Extents)
            _Extents = Value
            ULY = _Extents.UpperLeftY
            ULX = _Extents.UpperLeftX
            LRX = _Extents.LowerRightX
            LRY = _Extents.LowerRightY
        End Set
    End Property

    ''' <summary>
    ''' Fills the raster combo from the map, starts a fresh script from newly generated template
    ''' code, and fixes DestDir, the folder where every output grid is written.
    ''' </summary>
    Sub InitForm(ByVal CurrentFieldFold As String)
        Dim I As Integer

        If CurrentFieldFold Is Nothing Or CurrentFieldFold = "" Then
            MessageBox.Show("Current Field Folder not Specified, try changing fields and starting Map Math Again.")
            Exit Sub
        End If
        RecScriptsFN = New List(Of String)
        FillComboWithRasterList(cmbDataRasters)
        FillComboWithImageList(cmbImageLayer)
        GeneratePrefixAndSuffixCode()
        SyntaxEdit1.AcceptTabs = True
        SyntaxEdit1.AllowDrop = True
        CreateNewScript()
        CurrentScriptName = ""
        DestDir = CurrentFieldFold
        ExpandUserNodes()


        ' Lists the colour tables in the palette folder. The extension test ignores case because
        ' of Option Compare Text, so files ending in .col_tab are included as well.
        cmbColorTab.Items.Clear()
        Dim dirinfo As New DirectoryInfo(CommonFunctions.mPalPath)
        If dirinfo.Exists Then
            Dim palFiles As FileInfo() = dirinfo.GetFiles
            For I = 0 To palFiles.Length - 1
                If palFiles(I).Extension = ".COL_TAB" Then _
                    cmbColorTab.Items.Add(Path.GetFileNameWithoutExtension(palFiles(I).Name))

            Next

        Else
            ' A missing palette folder is created empty, which leaves the combo without items and
            ' FindString below returning -1, so no colour table is selected.
            dirinfo.Create()
        End If
        cmbColorTab.SelectedIndex = cmbColorTab.FindString(Path.GetFileNameWithoutExtension(CommonFunctions.mDefColorTable))
        ' RunMapMath reads the cell size from this combo's text, so a default entry is chosen
        ' here.
        cmbResolution.SelectedIndex = 2
        ' The new-script steps above raised TextChanged, so the flag is cleared last.
        IsDirty = False
    End Sub

    ''' <summary>
    ''' Rebuilds the recent-script list from RecentlyUsed.lst in the Scripts_ML folder, skipping
    ''' blank lines, repeated paths and files that no longer exist; each kept path adds its base
    ''' name to the combo in the same order.
    ''' </summary>
    Private Sub GetMostRecentScripts()
        Dim ScriptDirectory As String
        Dim scriptdir As DirectoryInfo
        Dim MRfile As FileInfo
        Dim FileString As String

        tsbRecentScripts.Items.Clear()
        RecScriptsFN = New List(Of String)
        ' Appends a trailing backslash to the control's settings folder itself; the other methods
        ' build Scripts_ML paths by plain concatenation and rely on this having run, which
        ' frmMapMath_Load ensures.
        If Not (CurrMapCtrl.SettingsFolder.EndsWith("\")) Then CurrMapCtrl.SettingsFolder += "\"
        ScriptDirectory = CurrMapCtrl.SettingsFolder & "Scripts_ML\"
        scriptdir = New DirectoryInfo(ScriptDirectory)
        If Not scriptdir.Exists Then scriptdir.Create()
        MRfile = New FileInfo(ScriptDirectory & "RecentlyUsed.lst")
        If MRfile.Exists Then
            'Lets get a list of the files with Shortnames, so we can view them in the combobox
            'And get which fullnames these shortnames correspond to so we can open them

            Dim fs As New FileStream(MRfile.FullName, FileMode.Open)
            Dim Reader As New StreamReader(fs)
            While Reader.EndOfStream = False
                FileString = Reader.ReadLine
                If Not FileString = "" Then
                    If Not RecScriptsFN.Contains(FileString) Then
                        If New FileInfo(FileString).Exists Then
                            RecScriptsFN.Add(FileString)
                        End If
                    End If
                End If
            End While
            ' Closing the reader also closes the FileStream under it.
            Reader.Close()
            For Each sFile As String In RecScriptsFN
                tsbRecentScripts.Items.Add(Path.GetFileNameWithoutExtension(sFile))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes RecScriptsFN one path per line. The old file is deleted first because
    ''' FileMode.CreateNew throws when the file already exists.
    ''' </summary>
    Private Sub SaveMostRecentScripts()
        Dim ScriptDirectory As String
        Dim scriptdir As DirectoryInfo
        Dim MRfile As FileInfo

        ScriptDirectory = CurrMapCtrl.SettingsFolder & "Scripts_ML\"
        scriptdir = New DirectoryInfo(ScriptDirectory)
        If Not scriptdir.Exists Then scriptdir.Create()
        MRfile = New FileInfo(ScriptDirectory & "RecentlyUsed.lst")
        If MRfile.Exists Then
            MRfile.Delete()
        End If
        Dim fs As New FileStream(MRfile.FullName, FileMode.CreateNew)
        Dim Writer As New StreamWriter(fs)
        For Each sFile As String In RecScriptsFN
            Writer.WriteLine(sFile)
        Next
        Writer.Flush()
        Writer.Close()
    End Sub

    ''' <summary>
    ''' Collapses every outline region, then expands only those at the lines where the class
    ''' declaration and the main function signature are found, leaving the template's other regions
    ''' folded. Position.Y is read right after a successful Find as the line to expand; a search
    ''' that finds nothing expands nothing.
    ''' </summary>
    Private Sub ExpandUserNodes()
        SyntaxEdit1.Source.BeginUpdate()
        SyntaxEdit1.Outlining.FullCollapse()
        If (SyntaxEdit1.Find("Public Class MapMath", CType(96, TextSource.SearchOptions))) Then
            SyntaxEdit1.Outlining.Expand(SyntaxEdit1.Position.Y)
        End If

        If (SyntaxEdit1.Find("Public Shared Function MainFunction() As Single", CType(96, TextSource.SearchOptions))) Then
            SyntaxEdit1.Outlining.Expand(SyntaxEdit1.Position.Y)
        End If
        SyntaxEdit1.Source.EndUpdate()
        SyntaxEdit1.Select()
    End Sub

    ''' <summary>
    ''' Offers to save pending edits, then loads the chosen path; the combo index maps directly onto
    ''' RecScriptsFN because both were filled in the same order. A file deleted since the list was
    ''' read leaves the editor text as it was.
    ''' </summary>
    Private Sub tsbRecentScripts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbRecentScripts.SelectedIndexChanged
        If tsbRecentScripts.SelectedIndex < 0 Then Exit Sub
        If IsDirty Then
            If AskToSaveChanges() = Windows.Forms.DialogResult.Yes Then
                tsbSaveScript_Click(sender, e)
            End If
        End If
        Dim strFileName As String = RecScriptsFN(tsbRecentScripts.SelectedIndex)


        If New FileInfo(strFileName).Exists Then
            SyntaxEdit1.LoadFile(strFileName)
            CurrentScriptName = strFileName
            LoadedFileName = strFileName

            IsDirty = False
        End If
        ExpandUserNodes()
        IsDirty = False
    End Sub

    ''' <summary>
    ''' Returns Yes or No from a two-button prompt; callers save only on Yes and otherwise go on
    ''' without saving.
    ''' </summary>
    Private Function AskToSaveChanges() As Windows.Forms.DialogResult

        Return MessageBox.Show("Current Script has Unsaved Changes", "Save Now?", Windows.Forms.MessageBoxButtons.YesNo)
    End Function

    ''' <summary>
    ''' The template is rebuilt before CreateNewScript, so the new editor text starts from freshly
    ''' generated prefix and suffix code.
    ''' </summary>
    Private Sub tsbNewScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewScript.Click
        If IsDirty Then
            If AskToSaveChanges() = Windows.Forms.DialogResult.Yes Then
                tsbSaveScript_Click(sender, e)
            End If
        End If
        ScriptPrefix = Nothing
        ScriptSuffix = Nothing
        GeneratePrefixAndSuffixCode()
        CreateNewScript()
        ExpandUserNodes()
        IsDirty = False
    End Sub

    ''' <summary>
    ''' The chosen file replaces the whole editor text; the template is regenerated but not
    ''' inserted. A path not yet in the recent list is added, written to disk and read back, so the
    ''' combo shows it.
    ''' </summary>
    Private Sub tsbOpenScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpenScript.Click
        Dim testString As String
        If IsDirty Then
            If AskToSaveChanges() = Windows.Forms.DialogResult.Yes Then
                tsbSaveScript_Click(sender, e)
            End If
        End If
        Dim [of] As New System.Windows.Forms.OpenFileDialog()
        Dim scriptDirectory As String = CurrMapCtrl.SettingsFolder & "Scripts_ML\"
        Dim scriptDir As New DirectoryInfo(scriptDirectory)
        If Not scriptDir.Exists Then scriptDir.Create()
        [of].DefaultExt = ".txt"
        [of].InitialDirectory = scriptDirectory
        [of].Filter = "TXT files (*.txt)|*.txt|All files (*.*)|*.*"
        [of].FilterIndex = 1


        If [of].ShowDialog = Windows.Forms.DialogResult.OK And [of].FileName <> "" Then

            ScriptPrefix = Nothing
            ScriptSuffix = Nothing
            testString = [of].FileName
            SyntaxEdit1.LoadFile(testString)
            GeneratePrefixAndSuffixCode()
        CurrentScriptName = [of].FileName
        If Not RecScriptsFN.Contains([of].FileName) Then
            Me.RecScriptsFN.Add([of].FileName)
            SaveMostRecentScripts()
            GetMostRecentScripts()
        End If
        LoadedFileName = [of].FileName
        ExpandUserNodes()
        IsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Overwrites the current script only when it has a name and that file still exists; an unnamed
    ''' script is sent to the Save As handler instead.
    ''' </summary>
    Private Sub tsbSaveScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveScript.Click
        Dim ExpectedFile As FileInfo
        If Not CurrentScriptName = "" Then
            ExpectedFile = New FileInfo(CurrentScriptName)
            If ExpectedFile.Exists Then
                SyntaxEdit1.SaveFile(CurrentScriptName)
                IsDirty = False
                Exit Sub
            End If
        Else
            'We are trying to save an unnamed script
            ToolStripButton1_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Save As: starts in Scripts_ML, or in the current script's folder with its base name filled
    ''' in when one is loaded. On OK the editor text is written, the script becomes current, and a
    ''' new path is added to the recent list and saved.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Dim testString As String
        Dim sf As New System.Windows.Forms.SaveFileDialog()
        Dim scriptDirectory As String = CurrMapCtrl.SettingsFolder & "Scripts_ML\"
        Dim scriptDir As New DirectoryInfo(scriptDirectory)
        If Not scriptDir.Exists Then scriptDir.Create()
        sf.InitialDirectory = scriptDirectory
        sf.AddExtension = True
        sf.DefaultExt = ".txt"
        sf.Filter = "TXT files (*.txt)|*.txt|All files (*.*)|*.*"
        sf.FilterIndex = 1
        sf.OverwritePrompt = True
        If Not CurrentScriptName = "" Then
            sf.InitialDirectory = Path.GetDirectoryName(CurrentScriptName)
            sf.FileName = Path.GetFileNameWithoutExtension(CurrentScriptName)
        End If

        Dim tr As DialogResult = sf.ShowDialog
        If tr = DialogResult.OK And Not sf.FileName = "" Then
            testString = sf.FileName
            SyntaxEdit1.SaveFile(testString)
            CurrentScriptName = sf.FileName
            IsDirty = False
            If Not RecScriptsFN.Contains(sf.FileName) Then
                Me.RecScriptsFN.Add(sf.FileName)
                SaveMostRecentScripts()
                GetMostRecentScripts()
            End If
        End If
    End Sub

    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        RunMapMath()
    End Sub

    ''' <summary>
    ''' Refreshes the data and display raster lists and LayerDictionary before compiling, because
    ''' CompileScript registers exactly these lists with the script.
    ''' </summary>
    Private Sub btnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        CurrRasDataLayers = Me.CurrMapCtrl.GetDataRasterList
        CurrDisplayRasterLayers = Me.CurrMapCtrl.GetDisplayRasterList
        FillComboWithRasterList(cmbDataRasters)
        FillComboWithImageList(cmbImageLayer)
        GeneratePrefixAndSuffixCode()
        CompileScript(False)

    End Sub

    ''' <summary>
    ''' Runs the compiled script over a regular grid covering the map extents. It derives the grid
    ''' from the chosen resolution, calls LayerInit and reads the output lists, and removes
    ''' same-named output layers. Then, for every row and column, it feeds raster values to the
    ''' script, calls MainFunction and stores one value per output layer. Finally each layer's grid
    ''' becomes a raster layer that is added to the map and written to disk.
    ''' </summary>
    Private Sub RunMapMath()
        Dim IsOnGrid As Single
        Dim N, E As Double
        Dim R, C As Integer
        Dim retval As Object
        Dim Results As New List(Of Single)
        Dim MinList As New List(Of Single)
        Dim MaxList As New List(Of Single)
        Dim ValArray As List(Of Single(,))
        Dim TempRas As Single(,)


        ' The same cell size is used for both axes, so the cells are square.
        XRes = Convert.ToDouble(cmbResolution.Text)   'Global Variables
        YRes = Convert.ToDouble(cmbResolution.Text)   'Global Variables
        'Need to compute Globals Wide and High and recalculate LowerRightX and LowerRightY
        CustOutLayerNames = Nothing
        Try
            ' Wide and High are cell counts rounded up plus one, and the lower-right corner is
            ' moved out to match. Example: ULX 1000, LowerRightX 1010, XRes 2 gives Ceiling(5) + 1
            ' = 6, so LRX becomes 1012 and columns 0 to 6 sample eastings 1000 to 1012.
            Wide = Convert.ToInt32(Math.Ceiling((_Extents.LowerRightX - ULX) / XRes)) + 1          'Global Variable - touching Global Variable
            High = Convert.ToInt32(Math.Ceiling((ULY - _Extents.LowerRightY) / YRes)) + 1          'Global Variable - touching Global Variable
            LRX = ULX + Wide * XRes                 ' Global Variable - touching Global Variable
            LRY = ULY - High * XRes                   ' Global Variable - touching Global Variable
        Catch ex As Exception
            MessageBox.Show("Attempt to get Map Scale Failed, Is the Map Visible?")
            Exit Sub
        End Try
        'Ensure script is compiled first
        If mAssembly Is Nothing Then
            MessageBox.Show("Script Needs to Be Compiled before Running")
            Exit Sub
        End If
        ' The type is looked up again on each run, but the OutLayer properties below are still
        ' read through the instance created when compiling.
        scriptType = mAssembly.GetType("MapMath")
        Dim ProgressBar As New frmProgress
        ProgressBar.Label1.Text = "Running Map Math"
        ProgressBar.Show()
        ProgressBar.TopMost = True
        ' Lets the progress form paint before the long loop begins.
        Application.DoEvents()
        ValArray = New List(Of Single(,))
        'Get a list of Output layers and precision before the result loop
        Dim InitOK As Boolean = RunFunction("LayerInit", scriptType, Nothing)


        ' LayerInit has just rebuilt the script's shared lists and refilled OutVal with one
        ' NullVal per named layer. The output count comes from the names list, so MainFunction
        ' must return at least that many values.
        CustOutLayerNames = GetProperty(scriptType, "OutLayerNames")
        CurrUnits = GetProperty(scriptType, "OutLayerUnits")
        CurrPrecision = GetProperty(scriptType, "OutDecPrecs")
        CurrLayerCount = CustOutLayerNames.Count

        'we are going to overwrite any existing layers with same name
        For R = 0 To CurrLayerCount - 1
            ' Because SetInputValues skips any path that GetAccessToRaster no longer resolves,
            ' removing an earlier output of the same name here keeps it from being fed back in as
            ' an input.
            Dim ExistingRas As String = Path.Combine(DestDir, CustOutLayerNames.Item(R) + ".grd")
            Dim ExsitingGKRasterLayer As GK_RasterLayer = CurrMapCtrl.GetAccessToRaster(ExistingRas)
            If Not ExsitingGKRasterLayer Is Nothing Then
                CurrMapCtrl.RemoveLayer(ExistingRas)
            End If
        Next
        For R = 0 To CurrLayerCount - 1
            ' VB array bounds are upper indexes, so each grid is (Wide+1) by (High+1) and is
            ' indexed column first; min and max start at opposite extremes so the first valid
            ' value replaces both.
            TempRas = New Single(Wide, High) {}
            ValArray.Add(TempRas)
            Dim minresults As Single = Single.MaxValue
            Dim maxresults As Single = Single.MinValue
            MinList.Add(minresults)
            MaxList.Add(maxresults)
        Next


        ' Rows run top to bottom with northing falling by YRes each row; the progress value
        ' reaches 100 on row High, and DoEvents after each row keeps the progress form responsive.
        For R = 0 To High
            ProgressBar.ProgressBar1.Value = Convert.ToInt32(R / High * 100)
            For C = 0 To Wide
                E = ULX + C * XRes                                      ' Global Var - Touching Global var
                N = ULY - R * YRes                                      ' Global Var - Touching Global var
                Try
                    ' SetInputValues returns True once any data raster with CanGetValue has passed
                    ' a value to the script; the Boolean becomes a nonzero Single that is tested
                    ' below, and when none qualifies every output cell gets NullVal.
                    IsOnGrid = CSng(SetInputValues(N, E))
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbCrLf & "Error Setting Input Layers, Check the Layer Names Assigned in your script.")
                    ProgressBar.Close()
                    Exit Sub
                End Try
                If IsOnGrid Then
                    Try
                        retval = Nothing
                        ' The argument-free RunFunction returns Nothing on any invocation failure,
                        ' and that is reported as missing input layers or unset output lists.
                        retval = RunFunction("MainFunction", scriptType)
                        If retval Is Nothing Then
                            MessageBox.Show("Are all of the input layer names, assigned in your script, loaded?" & vbCrLf & "And Output LayerCount and Layers Assigned?", "Script Run Failed")
                            ProgressBar.Close()
                            Exit Sub
                        End If

                        ' The template's MainFunction returns the shared OutVal list, so its
                        ' values are copied into ValArray before the next cell reuses it. Only
                        ' finite, non-null results widen a layer's min and max. If fewer values
                        ' come back than there are names, Results(X) throws and the Catch stops
                        ' the run.
                        Results = retval

                        For X As Integer = 0 To CurrLayerCount - 1
                            If Not Single.IsInfinity(Results(X)) Then
                                If Results(X) <> SingleNullVal Then
                                    MinList(X) = Math.Min(MinList(X), Results(X))
                                    MaxList(X) = Math.Max(MaxList(X), Results(X))
                                Else
                                    Results(X) = SingleNullVal
                                End If
                            End If
                        Next

                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        ProgressBar.Close()
                        Exit Sub
                    End Try
                    'log current results into Valarray
                    For X As Integer = 0 To CurrLayerCount - 1
                        ValArray(X)(C, R) = Results(X)
                    Next
                Else
                    'not gridded set all layers to nullval
                    For X As Integer = 0 To CurrLayerCount - 1
                        ValArray(X)(C, R) = SingleNullVal
                    Next
                End If

            Next
            Application.DoEvents()
        Next
        Dim gRasterLayer As GK_RasterLayer
        Dim HistData As HistogramData = Nothing
        ' HistData ends up holding the histogram of the last layer written, and its total area is
        ' logged once after the loop.
        For I As Integer = 0 To CurrLayerCount - 1
            TempRas = ValArray(I)
            'Save the Files
            If CustOutLayerNames Is Nothing Then
                CustOutLayerNames(I) = "MultMapOut- & i "
            End If
            If CurrUnits Is Nothing Then
                CurrUnits = New List(Of String)
                For U As Integer = 0 To CurrLayerCount - 1
                    CurrUnits.Add("na")
                Next
            End If
            ' A precision of 0 is stored as 1.
            If CurrPrecision(I) = 0 Then
                CurrPrecision(I) = 1
            End If


            ' An empty name gets a numbered default; for example, layer 2 becomes Map Math
            ' Output-2.grd in DestDir.
            If CustOutLayerNames(I) = "" Then
                CustOutLayerNames(I) = "Map Math Output-" & I
            End If
            ' Both branches produce the same output path; an existing layer with that name is
            ' first marked clean and then removed from the map.
            Dim ExsitingGKRasterLayer As GK_RasterLayer = CurrMapCtrl.GetAccessToRaster(Path.Combine(DestDir, CustOutLayerNames(I) + ".grd"))
            If Not ExsitingGKRasterLayer Is Nothing Then
                ExsitingGKRasterLayer.IsDirty = False
                CurrMapCtrl.RemoveLayer(Path.Combine(DestDir, CustOutLayerNames(I) + ".grd"))
                ExsitingGKRasterLayer = Nothing
                OutRasName = Path.Combine(DestDir, CustOutLayerNames(I) + ".grd")
            Else
                OutRasName = Path.Combine(DestDir, CustOutLayerNames(I) + ".grd")
            End If


            Dim dirsname As DirectoryInfo = New DirectoryInfo(Path.GetDirectoryName(OutRasName))
            ' Creates the output folder if it is missing so the grid file can be written.
            If Not dirsname.Exists Then dirsname.Create()


            gRasterLayer = New GK_RasterLayer
            gRasterLayer.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            gRasterLayer.LayerName = OutRasName
            gRasterLayer.Units = CurrUnits(I)
            gRasterLayer.CanGetValue = True

            ' The display bitmap is scaled between this layer's min and max, and its pixel size
            ' sets RasterWidth and RasterHeight; the unscaled values go into RasterVals.
            gRasterLayer.emBitmap = CommonFunctions.Create8BitBitmapFromSingleArray(TempRas, MinList(I), MaxList(I), False)
            gRasterLayer.RasterVals = TempRas
            gRasterLayer.RasterHeight = gRasterLayer.emBitmap.Height
            gRasterLayer.RasterWidth = gRasterLayer.emBitmap.Width
            gRasterLayer.UpperLeftX = ULX
            gRasterLayer.UpperLeftY = ULY
            ' The stored extent spans Wide and High whole cells from the upper-left corner,
            ' matching the corners computed at the start of the run.
            gRasterLayer.LowerRightX = ULX + Wide * XRes
            gRasterLayer.LowerRightY = ULY - High * YRes
            gRasterLayer.XResolution = XRes
            gRasterLayer.YResolution = YRes
            gRasterLayer.DecimalPrecision = CurrPrecision(I)
            ' Index is the number of data layers captured before the run, which places the new
            ' layer after them.
            gRasterLayer.Index = CurrRasDataLayers.Count   ' last array position
            gRasterLayer.BandCount = 1
            gRasterLayer.BandOrder(0) = 1
            gRasterLayer.BandOrder(1) = 0
            gRasterLayer.BandOrder(2) = 0
            gRasterLayer.CalcImageValueArray(MinList(I), MaxList(I))
            gRasterLayer.Visible = True
            ' Marked as a dirty Surfer grid; after LoadRaster adds it to the map,
            ' SaveSurfaceAsSurferGrid writes it to the same path that serves as its layer name.
            gRasterLayer.RasterSource = Structures.LayerSource.Surfer6Grid
            gRasterLayer.IsDirty = True
            gRasterLayer.HistogramData.SrcMap = CurrMapCtrl
            gRasterLayer.HistogramData.SourceRasterLayer = gRasterLayer
            HistData = gRasterLayer.HistogramData
            ' Applies the colour table chosen by name in cmbColorTab.
            gRasterLayer.LoadColorPalFromFile(Me.cmbColorTab.Text)
            CurrMapCtrl.LoadRaster(gRasterLayer)
            CurrMapCtrl.SaveSurfaceAsSurferGrid(gRasterLayer.LayerName, gRasterLayer.LayerName)
            gRasterLayer.Dispose()
            gRasterLayer = Nothing

        Next
        ' Logged only if at least one layer was produced; the entry names the script by its file
        ' base name.
        If Not HistData Is Nothing Then CurrMapCtrl.SendProcessLoggingEvent("MapMath -" & Path.GetFileNameWithoutExtension(CurrentScriptName), HistData.TotalArea)
        ProgressBar.Close()

    End Sub

    ''' <summary>
    ''' Sends each data raster's value at the given easting and northing to the script through
    ''' SetRasterValue, keyed by the short name from LayerDictionary. Rasters the map no longer
    ''' resolves, or that cannot report values, are skipped; failures inside the script come back
    ''' from RunFunction as strings and are ignored here.
    ''' </summary>
    Private Function SetInputValues(ByVal Northing As Double, ByVal Easting As Double) As Boolean
        Dim args(1) As Object
        Dim CurrGKRaster As GK_RasterLayer
        Dim RasVal As Double
        Dim DDRasName As String = ""
        Dim DrawFileName As String = ""
        Dim PFormat As System.Drawing.Imaging.PixelFormat
        Dim I As Integer
        Dim BWArray(0) As Single
        SetInputValues = False

        'Lets cycle through the current Raster and Image Data Layers, and set their value for the point

        For I = 0 To CurrRasDataLayers.Count - 1 Step 1
            CurrGKRaster = CurrMapCtrl.GetAccessToRaster(CurrRasDataLayers(I))
            If Not CurrGKRaster Is Nothing Then
                If CurrGKRaster.CanGetValue Then
                    ' DDRasName is filled in by GetRasterValue. The key passed to SetRasterValue is
                    ' the layer's short name from LayerDictionary, the same name used in AddRaster.
                    RasVal = CurrGKRaster.GetRasterValue(Easting, Northing, DDRasName, DrawFileName, PFormat, BWArray)
                    args(0) = LayerDictionary(CurrRasDataLayers(I))
                    args(1) = Convert.ToSingle(RasVal)
                    RunFunction("SetRasterValue", scriptType, args)
                    SetInputValues = True
                End If
            End If
        Next


        Return SetInputValues
    End Function

    ''' <summary>
    ''' Builds the editor text from the prefix, an empty MainFunction meant to fill OutVal by layer
    ''' index and return it, and the suffix that closes the MapMath class; every caller generates
    ''' the prefix and suffix first.
    ''' </summary>
    Private Sub CreateNewScript()
        Dim sb As New StringBuilder
        sb.Append(ScriptPrefix)
        sb.Append("Public Shared Function MainFunction() As List(Of Single)" & vbCrLf)
        sb.Append("'************The Script Inside Main Function Should Return OutVal which is a List of Single Values***********" & vbCrLf)
        sb.Append("'************Store your computed values in OutVal, the 1st layer in Outval(0), the 2nd in Outval(1) etc. ****" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Return OutVal")
        sb.Append("" & vbCrLf)
        sb.Append("'**************************************End Of MainFunction***************************************************" & vbCrLf)
        sb.Append("End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(ScriptSuffix)         'Add any remaining Hidden code
        SyntaxEdit1.Text = sb.ToString()
        SyntaxEdit1.Select()
    End Sub

    ''' <summary>
    ''' The prefix declares MapMath, its shared output lists and LayerInit, whose template names one
    ''' example layer and fills OutVal with one NullVal per name so MainFunction can assign
    ''' OutVal(i) directly. The suffix holds what the host calls: the Rasters and Images
    ''' collections, NullVal, the OutLayer properties, InField, AddRaster, AddImage, SetRasterValue
    ''' and SetImageValue. The host looks these up by name through reflection, so renaming any of
    ''' them breaks the matching call.
    ''' </summary>
    Private Sub GeneratePrefixAndSuffixCode()
        'Prefix code cannot exist in editor's document
        ScriptPrefix = New StringBuilder
        ScriptSuffix = New StringBuilder
        Dim sb As StringBuilder = ScriptPrefix
        sb.Append("Option Explicit On" & vbCrLf)
        sb.Append("Option Strict Off" & vbCrLf)
        sb.Append("Imports System.Math" & vbCrLf)
        sb.Append("Imports System.Collections.Generic" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("Public Class MapMath" & vbCrLf)
        sb.Append("" & vbCrLf)

        sb.Append(vbTab & "Private Shared LayerNames As  List (Of String )" & vbCrLf)
        sb.Append(vbTab & "Private Shared LayerUnits As List(Of String)" & vbCrLf)
        sb.Append(vbTab & "Private Shared DecimalPrecisons As List(Of Integer)" & vbCrLf)
        sb.Append(vbTab & "Private Shared OutputLayerCount As Integer" & vbCrLf)
        sb.Append(vbTab & "Private Shared OutVal as List(Of Single)" & vbCrLf)

        sb.Append("" & vbCrLf)

        sb.Append("Public Shared Function LayerInit() as Boolean" & vbCrLf)
        sb.Append("" & vbCrLf)


        sb.Append(vbTab & "'*******************The Script Inside LayerInit Function sets up Output LayerNames, Units, and Precisions******************" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "LayerNames = New List(Of String)" & vbCrLf)
        sb.Append(vbTab & "LayerUnits = New List(Of String)" & vbCrLf)
        sb.Append(vbTab & "DecimalPrecisons = New List(Of Integer)" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "'Add LayerNames, Units, and Precisions for each Output layer" & vbCrLf)
        sb.Append(vbTab & "'Example:" & vbCrLf)
        sb.Append(vbTab & "LayerNames.Add(""NewLayerName"")" & vbCrLf)
        sb.Append(vbTab & "LayerUnits.Add(""Units"")" & vbCrLf)
        sb.Append(vbTab & "DecimalPrecisons.Add(1)" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "OutVal=New List(Of Single)" & vbCrLf)
        sb.Append(vbTab & "OutputLayerCount = LayerNames.Count")
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Dim X as Integer" & vbCrLf & vbTab & "For X=0 to OutputLayerCount-1" & vbCrLf & vbTab & vbTab & "OutVal.Add(NullVal)" & vbCrLf & vbTab & "Next X" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Return True" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("'*******************************************************************************************************************************" & vbCrLf)
        sb.Append("End Function" & vbCrLf)
        sb.Append("" & vbCrLf)


        '********************** NOTE ********************************************
        'start of suffix code.  Note:  code above is prefix code.
        '************************************************************************
        sb = ScriptSuffix
        sb.Append("#Region ""Really Shouldn't Play in Here""" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("Public Shared Rasters As New RasterCollection" & vbCrLf)
        sb.Append("Public Shared Images as New ImageCollection" & vbCrLf)
        ' NullVal must stay equal to the SingleNullVal value the host writes and compares in
        ' RunMapMath; if one changes without the other, null cells are counted in min and max and
        ' InField stops matching.
        sb.Append("Public Shared NullVal As Single = 1.70141E+38" & vbCrLf)
        sb.Append("" & vbCrLf)
        ' These properties are instance members, so GetProperty reads them through the instance
        ' created after compiling, even though they return shared fields.
        sb.Append(vbTab & "Public ReadOnly Property OutLayerNames() As List(Of String)" & vbCrLf)
        sb.Append(vbTab & vbTab & "Get" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Return LayerNames" & vbCrLf)
        sb.Append(vbTab & vbTab & "End Get" & vbCrLf)
        sb.Append(vbTab & "End Property" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public ReadOnly Property OutLayerUnits() As List (Of String)" & vbCrLf)
        sb.Append(vbTab & vbTab & "Get" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Return LayerUnits" & vbCrLf)
        sb.Append(vbTab & vbTab & "End Get" & vbCrLf)
        sb.Append(vbTab & "End Property" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public ReadOnly Property OutDecPrecs() As List(of Integer)" & vbCrLf)
        sb.Append(vbTab & vbTab & "Get" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Return DecimalPrecisons" & vbCrLf)
        sb.Append(vbTab & vbTab & "End Get" & vbCrLf)
        sb.Append(vbTab & "End Property" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public ReadOnly Property OutLayerCount() As Integer" & vbCrLf)
        sb.Append(vbTab & vbTab & "Get" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Return OutputLayerCount" & vbCrLf)
        sb.Append(vbTab & vbTab & "End Get" & vbCrLf)
        sb.Append(vbTab & "End Property" & vbCrLf)
        sb.Append("" & vbCrLf)


        ' InField is False as soon as any registered raster's current value equals NullVal, which
        ' lets a script return NullVal for cells outside the data.
        sb.Append(vbTab & "Public Shared Function InField() As Boolean" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & vbTab & "Dim InF As Boolean = True" & vbCrLf)
        sb.Append(vbTab & vbTab & "For Each R As Raster In Rasters" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "If R.Value = NullVal Then" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "InF = False" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Return InF" & vbCrLf)
        sb.Append(vbTab & vbTab & "End If" & vbCrLf)
        sb.Append(vbTab & vbTab & "Next R" & vbCrLf)
        sb.Append(vbTab & vbTab & "Return InF" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Shared Sub ClearRasters" & vbCrLf)
        sb.Append(vbTab & vbTab & "Rasters.Clear" & vbCrLf)
        sb.Append(vbTab & "End Sub" & vbCrLf)
        sb.Append("" & vbCrLf)
        ' AddRaster returns the collection count after adding, so the first raster yields 1.
        sb.Append(vbTab & "Public Shared Function AddRaster(ByVal LayerName As String, RasterShortName as String, ByVal Min as Single,ByVal Max as Single, ByVal Mean as Single, ByVal SD as Single) As Integer" & vbCrLf)
        sb.Append(vbTab & vbTab & "Dim Ras As New Raster" & vbCrLf)
        sb.Append(vbTab & vbTab & "Dim NewRas as Integer" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.Name = LayerName" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.ShortName = RasterShortName" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.Min = Min" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.Max = Max" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.Mean = Mean" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.StandardDev = SD" & vbCrLf)
        sb.Append(vbTab & vbTab & "Rasters.Add(Ras)" & vbCrLf)
        sb.Append(vbTab & vbTab & "NewRas=Rasters.Count" & vbCrLf)
        sb.Append(vbTab & vbTab & "Return NewRas" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Shared Function AddImage(ByVal LayerName As String, RasterShortName as String ) As Integer" & vbCrLf)
        sb.Append(vbTab & vbTab & "Dim Ras As New Image" & vbCrLf)
        sb.Append(vbTab & vbTab & "Dim NewRas as Integer" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.Name = LayerName" & vbCrLf)
        sb.Append(vbTab & vbTab & "Ras.ShortName = RasterShortName" & vbCrLf)
        sb.Append(vbTab & vbTab & "Images.Add(Ras)" & vbCrLf)
        sb.Append(vbTab & vbTab & "NewRas=Images.Count" & vbCrLf)
        sb.Append(vbTab & vbTab & "Return NewRas" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        ' SetRasterValue finds the raster by short name; an unknown name throws inside the script,
        ' and RunFunction turns that into a returned message.
        sb.Append(vbTab & "Public Shared Sub SetRasterValue(ByVal LayerName As String, ByVal RasterValue As Single) " & vbCrLf)
        sb.Append(vbTab & vbTab & "Rasters(LayerName).Value = RasterValue" & vbCrLf)
        sb.Append(vbTab & "End Sub" & vbCrLf)
        sb.Append("" & vbCrLf)
        ' SetImageValue needs at least three values, red, green and blue; shorter arrays leave the
        ' image unchanged.
        sb.Append(vbTab & "Public Shared Sub SetImageValue(ByVal LayerName As String, ByVal RasterValue() As Single)" & vbCrLf)
        sb.Append(vbTab & vbTab & "If RasterValue.GetLength(0) > 2 Then" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Images(LayerName).RedValue = RasterValue(0)" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Images(LayerName).GreenValue = RasterValue(1)" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Images(LayerName).BlueValue = RasterValue(2)" & vbCrLf)
        sb.Append(vbTab & vbTab & "End If" & vbCrLf)
        sb.Append(vbTab & "End Sub" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Class Raster" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public Name As String" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public ShortName As String" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public Value As Single" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public Min As Single" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public Max As Single" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public Mean As Single" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public StandardDev As Single" & vbCrLf)
        sb.Append(vbTab & "End Class" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Class Image" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public Name As String" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public ShortName As String" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public RedValue As Single" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public GreenValue As Single" & vbCrLf)
        sb.Append(vbTab & vbTab & "Public BlueValue As Single" & vbCrLf)
        sb.Append(vbTab & "End Class" & vbCrLf)
        sb.Append("" & vbCrLf)
        ' RasterCollection wraps a Visual Basic Collection keyed by ShortName, so scripts index
        ' rasters by short name or 1-based position through the default Item property. Keys ignore
        ' case, and adding a second raster with the same key throws.
        sb.Append("Public Class RasterCollection" & vbCrLf)
        sb.Append(vbTab & "Implements System.Collections.IEnumerable" & vbCrLf)
        sb.Append(vbTab & "Private mRasters As Microsoft.VisualBasic.Collection" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Function Add(NewRaster as Raster) as Raster" & vbCrLf)
        sb.Append(vbTab & vbTab & "mRasters.Add(NewRaster, NewRaster.ShortName)" & vbCrLf)
        sb.Append(vbTab & vbTab & "Return NewRaster" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As Raster" & vbCrLf)
        sb.Append(vbTab & vbTab & "Get" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Item = CType(mRasters.Item(vntIndexKey), Raster)" & vbCrLf)
        sb.Append(vbTab & vbTab & "End Get" & vbCrLf)
        sb.Append(vbTab & "End Property" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator" & vbCrLf)
        sb.Append(vbTab & vbTab & "GetEnumerator = mRasters.GetEnumerator" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("Public Function Count()as Integer" & vbCrLf)
        sb.Append(vbTab & "Return mRasters.Count" & vbCrLf)
        sb.Append("End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Sub New()" & vbCrLf)
        sb.Append(vbTab & vbTab & "MyBase.New()" & vbCrLf)
        sb.Append(vbTab & vbTab & "mRasters = New Microsoft.VisualBasic.Collection" & vbCrLf)
        sb.Append(vbTab & "End Sub" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("Protected Overrides Sub Finalize()" & vbCrLf)
        sb.Append(vbTab & "mRasters = Nothing" & vbCrLf)
        sb.Append(vbTab & "MyBase.Finalize()" & vbCrLf)
        sb.Append("End Sub" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Sub Clear" & vbCrLf)
        sb.Append(vbTab & vbTab & "mRasters.Clear" & vbCrLf)
        sb.Append(vbTab & "End Sub" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("End Class" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("Public Class ImageCollection" & vbCrLf)
        sb.Append(vbTab & "Implements System.Collections.IEnumerable" & vbCrLf)
        sb.Append(vbTab & "Private mImages As Microsoft.VisualBasic.Collection" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Function Add(NewImage as Image) as Image" & vbCrLf)
        sb.Append(vbTab & vbTab & "mImages.Add(NewImage, NewImage.ShortName)" & vbCrLf)
        sb.Append(vbTab & vbTab & "Return NewImage" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As Image" & vbCrLf)
        sb.Append(vbTab & vbTab & "Get" & vbCrLf)
        sb.Append(vbTab & vbTab & vbTab & "Item = CType(mImages.Item(vntIndexKey), Image)" & vbCrLf)
        sb.Append(vbTab & vbTab & "End Get" & vbCrLf)
        sb.Append(vbTab & "End Property" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator" & vbCrLf)
        sb.Append(vbTab & vbTab & "GetEnumerator = mImages.GetEnumerator" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Function Count()As Integer" & vbCrLf)
        sb.Append(vbTab & vbTab & "Return mImages.Count" & vbCrLf)
        sb.Append(vbTab & "End Function" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append(vbTab & "Public Sub New()" & vbCrLf)
        sb.Append(vbTab & vbTab & "MyBase.New()" & vbCrLf)
        sb.Append(vbTab & vbTab & "mImages = New Microsoft.VisualBasic.Collection" & vbCrLf)
        sb.Append(vbTab & "End Sub" & vbCrLf)
        sb.Append(vbTab & "" & vbCrLf)
        sb.Append(vbTab & "Protected Overrides Sub Finalize()" & vbCrLf)
        sb.Append(vbTab & vbTab & "mImages = Nothing" & vbCrLf)
        sb.Append(vbTab & vbTab & "MyBase.Finalize()" & vbCrLf)
        sb.Append(vbTab & "End Sub" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("End Class" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("" & vbCrLf)
        sb.Append("#End Region")
        sb.Append("" & vbCrLf)
        sb.Append("End Class" & vbCrLf)

    End Sub


    ''' <summary>
    ''' Compiles the current editor text with references to System and Microsoft.VisualBasic only,
    ''' so scripts can use nothing else. With CompileToFile the assembly is written to a file whose
    ''' Location ButtonSaveQuickMath copies; otherwise it stays in memory. Errors are listed in
    ''' lbErrors; with none, the new assembly replaces mAssembly, rasters and images are registered,
    ''' and LayerInit runs so the output lists can be read.
    ''' </summary>
    Private Sub CompileScript(ByVal CompileToFile As Boolean)
        'Compile the Script

        Dim sTemp As String = SyntaxEdit1.Text.ToString
        Dim cpar As CompilerParameters
        Dim results3 As CompilerResults
        cpar = New CompilerParameters
        cpar.GenerateInMemory = Not (CompileToFile)
        cpar.TreatWarningsAsErrors = False
        cpar.WarningLevel = 0

        Dim ReferencedFiles() As String = {"System.dll", "Microsoft.VisualBasic.dll"}
        cpar.ReferencedAssemblies.AddRange(ReferencedFiles)
        Try
            results3 = New Microsoft.VisualBasic.VBCodeProvider().CompileAssemblyFromSource(cpar, New String() {sTemp})

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        Dim CE As CompilerError
        lbErrors.Items.Clear()
        lbErrors.ForeColor = Color.Red
        For Each CE In results3.Errors
            lbErrors.Items.Add(String.Format("Line {0}, Col {1}: Error ' {2} '", CE.Line, CE.Column, CE.ErrorText))
        Next
        If results3.Errors.Count = 0 Then

            mAssembly = results3.CompiledAssembly               'lets save this assembly
            'Now add all valid Rasters and Color Stats for the Displayed Rasters to the script, so it is available from inside the script.
            If AddRastersToScript() = 0 And AddImagesToScript() = 0 Then
                lbErrors.ForeColor = Color.Green
                lbErrors.Items.Add("The Script Compiled without errors! :-)")
                scriptType = mAssembly.GetType("MapMath")
                instance = mAssembly.CreateInstance("MapMath")
                RunFunction("LayerInit", scriptType, Nothing)                                               ' We are going to set LayerNames, units, and precision here
                CurrLayerCount = GetProperty(scriptType, "OutLayerCount")                                   'Get Layercount from LayerInit function in the script
                CustOutLayerNames = GetProperty(scriptType, "OutLayerNames")                                'Get New Layers from LayerInit function in the script
                CurrUnits = GetProperty(scriptType, "OutLayerUnits")                                        'Get the Units for each output layer
                CurrPrecision = GetProperty(scriptType, "OutDecPrecs")                                      'Get the Precistion for each output layer
                Exit Sub
            Else
                lbErrors.Items.Add("Error Adding Layers to Script")
            End If
        End If

    End Sub

    Private Sub Yes()
        Dim StrmYes As IO.Stream = My.Resources.Yes
        Dim PlayYes As System.Media.SoundPlayer = New System.Media.SoundPlayer(StrmYes)
        PlayYes.Play()
    End Sub

    Private Sub Doh()
        Dim StrmYes As IO.Stream = My.Resources.Doh
        Dim PlayYes As System.Media.SoundPlayer = New System.Media.SoundPlayer(StrmYes)
        PlayYes.Play()
    End Sub

    ''' <summary>
    ''' Registers each data raster under its LayerDictionary short name, with its min, max, mean and
    ''' standard deviation. Any exception is reported as that layer not found and yields -1,
    ''' including a rethrown AddRaster failure, a path missing from the dictionary or a layer the
    ''' map no longer resolves. 0 means all were added, and a Nothing list also yields -1.
    ''' </summary>
    Private Function AddRastersToScript() As Integer
        'This function adds the current raster layers to the Visual Basic script assembly

        Dim PathName As String
        Dim RasName As String
        Dim RasMin As Single
        Dim RasMax As Single
        Dim RasMean As Single
        Dim RasStdDev As Single
        Dim iRas As Integer
        If Not CurrRasDataLayers Is Nothing Then
            Try
                For iRas = 0 To CurrRasDataLayers.Count - 1 Step 1
                    If Not CurrRasDataLayers(iRas) Is Nothing Then
                        PathName = CurrRasDataLayers(iRas)
                        RasName = LayerDictionary(PathName)
                        Dim rasterlayer As GK_RasterLayer = CurrMapCtrl.GetAccessToRaster(PathName)
                        RasMin = rasterlayer.MinValue
                        RasMax = rasterlayer.MaxValue
                        RasMean = rasterlayer.MeanValue
                        RasStdDev = rasterlayer.STDDev

                        AddRasterToScript(PathName, RasName, RasMin, RasMax, RasMean, RasStdDev, Visible)
                    End If
                Next
            Catch ex As Exception
                RasName = Path.GetFileNameWithoutExtension(CurrRasDataLayers(iRas))
                MessageBox.Show("Layer '" & RasName & "' Not Found")
                Return -1
            End Try
            Return 0
        Else
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Registers each display raster with the script's Images collection under its file base name.
    ''' AddImage results are not checked, so only exceptions raised in this loop lead to -1.
    ''' </summary>
    Private Function AddImagesToScript() As Integer
        'This function adds the current display raster layers to the Visual Basic script assembly

        Dim PathName As String
        Dim RasName As String

        Dim iRas As Integer
        If Not CurrDisplayRasterLayers Is Nothing Then
            Try
                For iRas = 0 To CurrDisplayRasterLayers.Count - 1 Step 1
                    If Not CurrDisplayRasterLayers(iRas) Is Nothing Then
                        PathName = CurrDisplayRasterLayers(iRas)
                        RasName = Path.GetFileNameWithoutExtension(CurrDisplayRasterLayers(iRas))
                        Dim rasterlayer As GK_RasterLayer = CurrMapCtrl.GetAccessToRaster(PathName)
                        AddImageToScript(PathName, RasName)

                    End If
                Next
            Catch ex As Exception
                RasName = Path.GetFileNameWithoutExtension(CurrDisplayRasterLayers(iRas))
                MessageBox.Show("Layer '" & RasName & "' Not Found")
                Return -1
            End Try
            Return 0
        Else
            Return -1
        End If

    End Function
    ''' <summary>
    ''' Calls the script's AddRaster with six arguments in its parameter order. A string result is
    ''' the failure message from RunFunction and is rethrown so AddRastersToScript stops; each call
    ''' also replaces the instance field with a new MapMath object.
    ''' </summary>
    Private Sub AddRasterToScript(ByVal LayerName As String, ByVal RasterShortName As String, ByVal RasMin As Single, ByVal RasMax As Single, ByVal RasMean As Single, ByVal RasStdDev As Single, ByVal Visible As Boolean)
        Dim MapMathType As Type
        Dim args(5) As Object
        If mAssembly Is Nothing Then
            MessageBox.Show("Compile first!")
            Exit Sub
        End If
        MapMathType = mAssembly.GetType("MapMath")
        instance = mAssembly.CreateInstance("MapMath")
        args(0) = LayerName
        args(1) = RasterShortName
        args(2) = RasMin
        args(3) = RasMax
        args(4) = RasMean
        args(5) = RasStdDev


        Dim RetVal = RunFunction("AddRaster", MapMathType, args)
        If TypeOf RetVal Is String Then Throw New Exception(CStr(RetVal))

    End Sub
    Private Sub AddImageToScript(ByVal LayerName As String, ByVal RasterShortName As String)
        Dim MapMathType As Type
        Dim args(1) As Object
        If mAssembly Is Nothing Then
            MessageBox.Show("Compile first!")
            Exit Sub
        End If
        MapMathType = mAssembly.GetType("MapMath")
        instance = mAssembly.CreateInstance("MapMath")
        args(0) = LayerName
        args(1) = RasterShortName


        Dim RetVal = RunFunction("AddImage", MapMathType, args)

    End Sub
    Private Sub RunInit(ByVal instance As Object, ByVal Script As Type)

        Dim Parameters() As Object = Nothing ' Array of objects to be passed to 
        Dim FunctionName As String = "LayerInit" ' Name of function to be called

        Script.InvokeMember(FunctionName, _
                    BindingFlags.GetProperty Or _
                    BindingFlags.Instance Or _
                    BindingFlags.Public, _
                    Nothing, _
                    instance, _
                    Parameters)

    End Sub
    ''' <summary>
    ''' Invokes a public shared method by name with no arguments and returns its result; any
    ''' failure, including an exception thrown inside the script, yields Nothing.
    ''' </summary>
    Private Function RunFunction(ByVal FunctionName As String, ByVal Script As Type) As Object
        Try
            RunFunction = Script.InvokeMember(FunctionName, _
                                BindingFlags.Static Or _
                                BindingFlags.InvokeMethod Or _
                                BindingFlags.Public, _
                                Nothing, _
                                Nothing, _
                                Nothing)
            Script = Nothing

        Catch ex As Exception
            Script = Nothing
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Same call with arguments, but a failure returns the exception message as a string, so
    ''' callers that care test the result's type rather than checking for Nothing.
    ''' </summary>
    Private Function RunFunction(ByVal FunctionName As String, ByVal Script As Type, ByVal Args() As Object) As Object
        Try
            RunFunction = Script.InvokeMember(FunctionName, _
                                BindingFlags.Static Or _
                                BindingFlags.InvokeMethod Or _
                                BindingFlags.Public, _
                                Nothing, _
                                Nothing, _
                                Args)
            Script = Nothing
        Catch ex As Exception
            Script = Nothing
            Return ex.Message
        End Try

    End Function

    Private Sub SetProperty(ByVal Script As Type, ByVal PropertyName As String, ByVal Value As Object)
        Dim Parameters() As Object = {Value}
        Try

            Script.InvokeMember(PropertyName, _
                                BindingFlags.SetProperty Or _
                                BindingFlags.Instance Or _
                                BindingFlags.Public, _
                                Nothing, _
                                instance, _
                                Parameters)
            Script = Nothing

        Catch ex As Exception
            MessageBox.Show(ex.InnerException.Message & vbCrLf & "Set Property " & PropertyName & " Failed")
            Script = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Reads a public instance property of the script through the instance field; on failure it
    ''' shows the inner exception and returns Nothing.
    ''' </summary>
    Private Function GetProperty(ByVal Script As Type, ByVal PropertyName As String) As Object
        Dim Parameters() As Object = Nothing
        Try
            GetProperty = Script.InvokeMember(PropertyName, _
                                BindingFlags.[GetProperty] Or _
                                    BindingFlags.Instance Or _
                                    BindingFlags.Public, _
                                    Nothing, _
                                    instance, _
                                    Parameters)
            Script = Nothing

        Catch ex As Exception
            MessageBox.Show(ex.InnerException.ToString & vbCrLf & "Get Property '" & PropertyName & "' Failed")
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Gives each data raster a unique short name from its file base name by appending -1, -2 and
    ''' so on. Example: three layers named soil become soil, soil-1 and soil-2; the third tries
    ''' soil, then soil-1, both taken, then soil-2. The uniqueness check is case-sensitive. Also
    ''' refreshes CurrRasDataLayers from the map.
    ''' </summary>
    Private Function GetLayerDictionary() As Dictionary(Of String, String)
        'Returns a dictionary of Full (Key) and Short (Value) names for the current Raster Data Layers list (cmbDataRasters)
        Dim I As Integer
        Dim UsedNames As New List(Of String)
        Dim RetVal As New Dictionary(Of String, String)
        CurrRasDataLayers = CurrMapCtrl.GetDataRasterList
        If Not CurrRasDataLayers Is Nothing Then

            For I = 0 To CurrRasDataLayers.Count - 1 Step 1
                If Not CurrRasDataLayers(I) Is Nothing Then
                    Dim NotUnique As Boolean = True
                    Dim StaticName As String = Path.GetFileNameWithoutExtension(CurrRasDataLayers(I))
                    Dim CurrentName As String = StaticName
                    Dim ii As Integer = 1
                    While NotUnique
                        NotUnique = UsedNames.Contains(CurrentName)
                        If Not NotUnique Then Exit While
                        CurrentName = StaticName & "-" & ii
                        ii += 1
                    End While
                    UsedNames.Add(CurrentName)
                    RetVal.Add(CurrRasDataLayers(I), CurrentName)
                End If

            Next
            Return RetVal

        Else
            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Rebuilds LayerDictionary and CurrRasDataLayers as a side effect, then lists the short names.
    ''' A previous selection is restored with FindString, which picks the first item starting with
    ''' that text; otherwise the first item is selected.
    ''' </summary>
    Public Sub FillComboWithRasterList(ByVal DestCombo As ComboBox)
        Dim CurrentRasInCombo As String = ""
        Dim id As KeyValuePair(Of String, String)
        LayerDictionary = GetLayerDictionary()
        If LayerDictionary.Count > 0 Then

            If DestCombo.SelectedIndex > -1 Then
                CurrentRasInCombo = DestCombo.Text
            End If
            DestCombo.Items.Clear()
            For Each id In LayerDictionary
                DestCombo.Items.Add(id.Value)
            Next
            If Not CurrentRasInCombo = "" Then
                DestCombo.SelectedIndex = DestCombo.FindString(CurrentRasInCombo)
            Else
                DestCombo.SelectedIndex = 0
            End If

        Else
            DestCombo.Items.Clear()

        End If
    End Sub

    ''' <summary>
    ''' Does nothing until a compile has filled CurrDisplayRasterLayers; otherwise lists the base
    ''' names of display rasters whose files exist and restores the earlier choice.
    ''' </summary>
    Public Sub FillComboWithImageList(ByVal DestCombo As ComboBox)
        Dim CurrentRasInCombo As String = ""
        Dim I As Integer
        If Not CurrDisplayRasterLayers Is Nothing Then

            If DestCombo.SelectedIndex > -1 Then
                CurrentRasInCombo = DestCombo.Text
            End If
            DestCombo.Items.Clear()
            For I = 0 To CurrDisplayRasterLayers.Count - 1 Step 1
                If Not CurrDisplayRasterLayers(I) Is Nothing Then
                    If (New FileInfo(CurrDisplayRasterLayers(I))).Exists Then
                        DestCombo.Items.Add(Path.GetFileNameWithoutExtension(CurrDisplayRasterLayers(I)))
                    End If
                End If

            Next
            CommonFunctions.SetComboFromValue(DestCombo, Path.GetFileNameWithoutExtension(CurrentRasInCombo))
        End If
    End Sub

    Public Sub FillComboWithDrawingList(ByVal DestCombo As ComboBox)

        If Not CurrDrawDataLayers Is Nothing Then
            If DestCombo.SelectedIndex > -1 Then
                Dim CurrentDrawingInCombo = CurrDrawDataLayers(DestCombo.SelectedIndex)
            End If
            DestCombo.Items.Clear()
            For Each sLay As String In CurrDrawDataLayers
                If Not sLay Is Nothing Then
                    DestCombo.Items.Add(Path.GetFileNameWithoutExtension(sLay))

                End If

            Next

        End If
    End Sub

    ''' <summary>
    ''' Each snippet button puts its text on the system clipboard and pastes it at the caret, so it
    ''' replaces the current selection and overwrites whatever the user had copied.
    ''' </summary>
    Private Sub btnOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOut.Click
        Clipboard.SetDataObject("Return ")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlus.Click
        Clipboard.SetDataObject("+")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinus.Click
        Clipboard.SetDataObject("-")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnDivide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDivide.Click
        Clipboard.SetDataObject("/")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnMult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMult.Click
        Clipboard.SetDataObject("*")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnGT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGT.Click
        Clipboard.SetDataObject(">")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLT.Click
        Clipboard.SetDataObject("<")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnGTET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGTET.Click
        Clipboard.SetDataObject(">=")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnLTET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLTET.Click
        Clipboard.SetDataObject("<=")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnIfThen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIfThen.Click
        Clipboard.SetDataObject("If    Then" & vbCrLf & vbCrLf & "End If")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnIfThenElse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIfThenElse.Click
        Clipboard.SetDataObject("If    Then" & vbCrLf & vbCrLf & "Else" & vbCrLf & vbCrLf & "End If")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnSelectCase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectCase.Click
        Clipboard.SetDataObject("Select Case" & vbCrLf & vbTab & "Case" & vbCrLf & vbCrLf & "End Select")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnDNE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDNE.Click
        Clipboard.SetDataObject("<>")
        SyntaxEdit1.Selection.Paste()

    End Sub
    Private Sub btnET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnET.Click
        Clipboard.SetDataObject("=")
        SyntaxEdit1.Selection.Paste()

    End Sub
    ''' <summary>
    ''' Inserts NullVal, the script's shared no-data value.
    ''' </summary>
    Private Sub btnNoData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoData.Click
        Clipboard.SetDataObject("NullVal")
        SyntaxEdit1.Selection.Paste()


    End Sub
    ''' <summary>
    ''' Builds a reference such as Rasters("soil-1").Mean from the short-name combo and the field
    ''' combo; the short name is the key under which compiling registered that raster.
    ''' </summary>
    Private Sub btnAddDataRasVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDataRasVar.Click
        If Not cmbDataRasters.Text = "" And Not cmbRasterDataVal.Text = "" Then
            Clipboard.SetDataObject("Rasters(""" & cmbDataRasters.Text & """)." & cmbRasterDataVal.Text)
            SyntaxEdit1.Selection.Paste()

        End If
    End Sub
    Private Sub btnAddRasAsObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRasAsObj.Click
        If Not cmbDataRasters.Text = "" Then
            Clipboard.SetDataObject("Rasters(""" & cmbDataRasters.Text & """)")
            SyntaxEdit1.Selection.Paste()

        End If
    End Sub

    ''' <summary>
    ''' Builds an image band reference such as Images("photo").RedValue from the image combo and its
    ''' band combo.
    ''' </summary>
    Private Sub btnAddImageLayer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddImageLayer.Click
        If Not cmbImageLayer.Text = "" Then
            Clipboard.SetDataObject("Images(""" & cmbImageLayer.Text & """)." & cmbImageLayerVal.Text)
            SyntaxEdit1.Selection.Paste()

        End If
    End Sub
    Private Sub btnAddImageAsObject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddImageAsObject.Click
        If Not cmbImageLayer.Text = "" Then
            Clipboard.SetDataObject("Images(""" & cmbImageLayer.Text & """)")
            SyntaxEdit1.Selection.Paste()

        End If
    End Sub
    ''' <summary>
    ''' Declares a Single and starts an assignment to it; for example, x becomes Dim x as Single
    ''' followed by x= on the next line.
    ''' </summary>
    Private Sub btnSetVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVar.Click
        If Not txtNewVar.Text = "" Then
            Clipboard.SetDataObject("Dim " & txtNewVar.Text & " as Single" & vbCrLf & txtNewVar.Text & "=")
            SyntaxEdit1.Selection.Paste()
        End If
    End Sub
    ''' <summary>
    ''' Inserts an InField guard whose else branch returns NullVal; the word Something is left for
    ''' the user to replace.
    ''' </summary>
    Private Sub btnInField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInField.Click
        Clipboard.SetDataObject("If InField Then" & vbCrLf & vbTab & "Return Something" & vbCrLf & "Else" & vbCrLf & vbTab & "Return NullVal" & vbCrLf & "End If")
        SyntaxEdit1.Selection.Paste()
    End Sub
    ''' <summary>
    ''' Choosing another raster resets the field combo to its first entry.
    ''' </summary>
    Private Sub cmbDataRasters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDataRasters.SelectedIndexChanged
        cmbRasterDataVal.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Offers to save edits, then writes the recent list so that paths added during this session
    ''' persist.
    ''' </summary>
    Private Sub frmMapMathNew_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsDirty Then
            If AskToSaveChanges() = Windows.Forms.DialogResult.Yes Then
                tsbSaveScript_Click(sender, e)
            End If
        End If
        SaveMostRecentScripts()
    End Sub

    Private Sub frmMapMath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Loads the recent list when the form is first shown; this also fixes the trailing
        ' backslash on the settings folder.
        GetMostRecentScripts()
        cmbResolution.SelectedIndex = 2
        IsDirty = False
    End Sub

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        SyntaxEdit1.Selection.Copy()
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click
        SyntaxEdit1.Selection.Cut()
    End Sub
    Private Sub mnuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        SyntaxEdit1.Selection.SelectAll()
    End Sub

    ''' <summary>
    ''' Enforces a minimum size by resetting both dimensions when either is too small; for example,
    ''' 800 by 300 becomes 600 by 400.
    ''' </summary>
    Private Sub frmMapMath_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Width < 600 Or Me.Height < 400 Then
            Me.Width = 600
            Me.Height = 400
        End If
    End Sub

    ''' <summary>
    ''' Clears the combo and the in-memory list and deletes only RecentlyUsed.lst; the script files
    ''' themselves are left in place.
    ''' </summary>
    Private Sub ToolStripButtonClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonClearList.Click
        Dim mrFile As FileInfo
        Dim ScriptDirectory As String

        If MessageBox.Show("Do you want to clear the List and the Files?", "Are you Sure?", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            tsbRecentScripts.Items.Clear()
            RecScriptsFN = New List(Of String)

            ScriptDirectory = CurrMapCtrl.SettingsFolder & "Scripts_ML\"
            mrFile = New FileInfo(ScriptDirectory & "RecentlyUsed.lst")
            If mrFile.Exists Then
                mrFile.Delete()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Layer changes refresh only the combo and LayerDictionary; the script's Rasters collection is
    ''' filled when compiling, so a new layer becomes usable in a script after the next compile.
    ''' </summary>
    Private Sub CurrMapCtrl_LayerAdded(ByVal LayerName As String) Handles CurrMapCtrl.LayerAdded
        FillComboWithRasterList(cmbDataRasters)
    End Sub

    Private Sub CurrMapCtrl_LayerRemoved(ByVal LayerName As String) Handles CurrMapCtrl.LayerRemoved
        FillComboWithRasterList(cmbDataRasters)

    End Sub

    ''' <summary>
    ''' CompileScript reports no status, so success is detected by mAssembly changing to a new
    ''' object; a failed compile keeps the previous one. The on-disk assembly is then copied to a
    ''' file the user picks in QuickMathscripts, with the name suggested from the loaded script's
    ''' base name.
    ''' </summary>
    Private Sub ButtonSaveQuickMath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveQuickMath.Click
        Dim PrevAssembly As Assembly = mAssembly
        CompileScript(True)
        If Not mAssembly Is Nothing AndAlso mAssembly IsNot PrevAssembly Then
            Dim assemblyPath As String = mAssembly.Location

            Dim Save As New SaveFileDialog

            Dim initialroot As String = Path.Combine(CurrMapCtrl.SettingsFolder, "QuickMathscripts")
            Dim dnew As DirectoryInfo = New DirectoryInfo(initialroot)
            If Not dnew.Exists Then dnew.Create()
            With Save
                .RestoreDirectory = True
                .OverwritePrompt = True
                .InitialDirectory = initialroot
                If LoadedFileName = "" Then
                    .FileName = "Give Me A Name.dll"
                Else
                    .FileName = Path.GetFileNameWithoutExtension(LoadedFileName) & ".dll"
                End If

                .Filter = "DLL File (*.dll)|*.dll"
                .FilterIndex = 0
                .AddExtension = True
                .AutoUpgradeEnabled = True
            End With

            If (Save.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                File.Copy(mAssembly.Location, Save.FileName, True)
            End If
        Else
            MessageBox.Show("Script Compile Failed")
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim d As New SearchDialog
        d.Execute(SyntaxEdit1, False, True)
    End Sub

    ''' <summary>
    ''' Any change, including text replaced by code, marks the script modified.
    ''' </summary>
    Private Sub SyntaxEdit1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyntaxEdit1.TextChanged
        IsDirty = True
    End Sub

    Private Sub ToolStripButtonSearchAndReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSearchAndReplace.Click
        Dim d As New SearchDialog
        d.Execute(SyntaxEdit1, False, True)
    End Sub

    Private Sub ToolStripButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrint.Click
        ' TopMost is lowered so the print options dialog is not hidden behind this form, then
        ' restored afterwards.
        TopMost = False
        If SyntaxEdit1.Printing.ExecutePrintOptionsDialog() = Windows.Forms.DialogResult.OK Then
            SyntaxEdit1.Printing.Print()
        End If
        TopMost = True
    End Sub


End Class
