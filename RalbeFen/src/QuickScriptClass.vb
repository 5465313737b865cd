' Runs a compiled map-math script over raster layers and loads the results onto the map as new
' grid layers. LoadQuickScript builds a table of short layer names, loads the assembly and finds
' its "MapMath" type. RunMapMath asks the script whether it has several outputs and picks the
' single or the multi path. Each path passes raster statistics to the script, then walks a grid at
' 3-unit spacing over the stored extents. At each cell it feeds the sampled values to the script,
' calls MainFunction, and stores the result before building and loading the output layer.
' BoundMapControl must be set before LoadQuickScript, and MapExtents before RunMapMath.
Option Compare Text
Imports QWhale.Syntax.Checkers
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO

Public Class QuickScriptClass

    ''' <summary>
    ''' File name of the loaded DLL without its extension; shown in the progress window title.
    ''' </summary>
    Private QuickScriptName As String
    Private scriptType As Type
    Private instance As Object
    ''' <summary>
    ''' Cleared at the end of a single-output run, so RunMapMath reports a DLL problem until
    ''' LoadQuickScript is called again.
    ''' </summary>
    Private MyDll As System.Reflection.Assembly

    Private LayerNames() As String      'The Layer Names of those to be operated on by this script to make a new layer
    Private DestDir As String
    Private OutRasName As String
    ''' <summary>
    ''' Records which path the last RunMapMath took; it is written but not read here.
    ''' </summary>
    Private ScriptIsMultiLayerOutput As Boolean

    '********These are from the Field Manager
    Private WithEvents CurrMapCtrl As MapDisplayControl
    ''' <summary>
    ''' Maps each full raster path to the unique short name the script uses; SetInputValues looks
    ''' names up here for every cell.
    ''' </summary>
    Private LayerDictionary As Dictionary(Of String, String)

    '********Also from the Field manager
    Private CurrRasDataLayers As List(Of String)
    ''' <summary>
    ''' Raster list captured in GetLayerDictionary and reused by the AddRasters methods, so both
    ''' build short names from the same order and get the same names.
    ''' </summary>
    Private CurrDrawDataLayers As List(Of String)

    ''' <summary>
    ''' Output layer name, units and decimal precision for the single-output path, read from the
    ''' script's instance properties.
    ''' </summary>
    Private CustOutLayerName As String 'OutputLayerName
    Private CurrUnits As String
    Private CurrPrecision As Integer

    ''' <summary>
    ''' Corner fields are copied from the extents in the MapExtents setter; the run methods then
    ''' widen LRX and LRY in place.
    ''' </summary>
    Private _Extents As Extents
    Private ULY As Double
    Private ULX As Double
    Private LRX As Double
    Private LRY As Double
    Private XRes As Double
    Private YRes As Double

    ''' <summary>
    ''' Grid size in cells, recomputed at the start of each run from the corners and resolution.
    ''' </summary>
    Private Wide As Integer
    Private High As Integer

    ''' <summary>
    ''' Requires BoundMapControl to be set, because it reads the field folder and raster list from
    ''' the map control; the output directory comes from FieldFolder.
    ''' </summary>
    Public Sub LoadQuickScript(ByVal DllName As String)

        LayerDictionary = GetLayerDictionary()

        DestDir = CurrMapCtrl.FieldFolder

        ' LoadFrom throws if the path cannot be loaded, and nothing here catches it.
        MyDll = System.Reflection.Assembly.LoadFrom(DllName)
        QuickScriptName = System.IO.Path.GetFileNameWithoutExtension(DllName)

        '************Get Type
        If MyDll IsNot Nothing Then scriptType = MyDll.GetType("MapMath")

    End Sub

    ''' <summary>
    ''' Builds the full-path to short-name table; returns Nothing when the map control reports no
    ''' raster list.
    ''' </summary>
    Private Function GetLayerDictionary() As Dictionary(Of String, String)

        Dim LayerShortNames As New List(Of String)
        Dim Dict As New Dictionary(Of String, String)

        '**********Get List of Raster Layer Names Short
        CurrRasDataLayers = CurrMapCtrl.GetDataRasterList()

        If CurrRasDataLayers IsNot Nothing Then
            For LayerIndex = 0 To CurrRasDataLayers.Count - 1
                If Not CurrRasDataLayers(LayerIndex) Is Nothing Then
                    Dim NameTaken As Boolean = True
                    Dim ShortName As String = System.IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(LayerIndex))
                    Dim UniqueName As String = ShortName
                    Dim Counter = 1
                    ' Appends "-1", "-2"… until the name is free; rasters "a.grd" and "a.tif"
                    ' become "a" and "a-1".
                    Do While NameTaken

                        NameTaken = LayerShortNames.Contains(UniqueName)
                        If Not NameTaken Then Exit Do

                        UniqueName = ShortName & "-" & Counter
                        Counter += 1

                    Loop

                    LayerShortNames.Add(UniqueName)
                    ' Dictionary.Add throws if the same full path appears twice in the list.
                    Dict.Add(CurrRasDataLayers(LayerIndex), UniqueName)
                End If

            Next
            Return Dict
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Entry point for a run; needs LoadQuickScript and MapExtents to have been called first.
    ''' </summary>
    Public Sub RunMapMath()

        '*******************Get the Outputlayername, its units, precision and extents format from the script
        '*****************Now Gather Data to Set Displays and Extents on output grid and set current source density
        '*******Check if the script is a single or multi output script

        If DestDir Is Nothing Then
            MessageBox.Show("Destination Directory not Set, Change the Field Selector to Set the Active Field")
            Exit Sub
        End If

        '******Start the QuickScriptClass Dll
        If MyDll Is Nothing Then
            MessageBox.Show("Problem With DLL")
            Exit Sub
        End If
        ' Looked up again so a run uses the type from the currently loaded assembly.
        scriptType = MyDll.GetType("MapMath")

        Dim LayerInitBool As Boolean
        Try
            ' RunFunction catches its own errors and returns Nothing, and CType(Nothing, Boolean)
            ' is False, so a script without LayerInit shows an error box and then takes the
            ' single-output path.
            LayerInitBool = CType(RunFunction("LayerInit", scriptType, Nothing), Boolean)
        Catch ex As Exception

        End Try

        If LayerInitBool Then
            ScriptIsMultiLayerOutput = True
            RunMapMathMultiple(scriptType)
        Else
            ScriptIsMultiLayerOutput = False
            RunMapMathSingle(scriptType)
        End If

    End Sub

    ''' <summary>
    ''' Single-output run: one Single per cell from MainFunction, written to one grid layer.
    ''' </summary>
    Private Sub RunMapMathSingle(ByVal Script As Type)

        Dim RetVal As Object
        Dim ThisVal As Single
        Dim TargY As Integer
        Dim TargX As Integer
        Dim HasData As Single
        Dim RasterDataVals(,), CurVal, CurMax, CurMin As Single
        Dim Realcol As Integer
        Dim Realrow As Integer

        Dim ProgressBarUpdate As Integer

        '******Add the rasters to the Script
        AddRastersToScript()

        ' Registers every raster with a fresh script instance; the property reads below use that
        ' instance.
        Dim ProgBar As New frmProgress

        '************Get the Layer Name for the output grid from the script
        Dim TempVal = scriptType.InvokeMember("OutLayerName", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, instance, Nothing)
        ' These are instance properties, unlike the script's functions, which RunFunction calls as
        ' shared methods.
        Dim UnitsVal = scriptType.InvokeMember("OutLayerUnits", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, instance, Nothing)
        Dim PrecisionVal = scriptType.InvokeMember("OutDecPrec", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, instance, Nothing)

        CustOutLayerName = TempVal.ToString
        CurrUnits = UnitsVal.ToString
        CurrPrecision = CInt(PrecisionVal)


        ProgBar.Label1.Text = "Running QuickScript " & QuickScriptName
        ProgBar.Show()
        ProgBar.TopMost = True
        Application.DoEvents()
        XRes = CDbl(3)
        YRes = CDbl(3)

        ' The output name is cleared here, so the name checks after the grid loop supply the layer
        ' name.
        CustOutLayerName = Nothing

        Try
            ' Example: ULX 100, LRX 130, XRes 3 gives ceiling(10)+1 = 11 columns, and LRX is then
            ' moved to 100 + 11*3 = 133. Running again without resetting MapExtents starts from
            ' the moved corner.
            Wide = CInt(Math.Ceiling((LRX - ULX) / XRes)) + 1
            High = CInt(Math.Ceiling((ULY - LRY) / YRes)) + 1
            '*******Readjust the extents to be exact for our new world file
            LRX = ULX + (Wide) * XRes
            ' The bottom edge is moved out the same way, so the grid covers whole cells.
            LRY = ULY - (High) * XRes
        Catch exc As Exception
            MessageBox.Show("Attempt to get Map Scale Failed, Is the Map Visible?")
            Exit Sub
        End Try

        ' VB array bounds are inclusive, so this holds Wide+1 columns and High+1 rows, indexed
        ' (column, row).
        ReDim RasterDataVals(Wide, High)

        ' Start min and max at the opposite extremes so the first valid value sets both.
        CurMin = Single.MaxValue
        CurMax = Single.MinValue


        '*********Loop thru entire map
        For RealRow = 0 To RasterDataVals.GetUpperBound(1)
            ' Row runs up to High, so the bar reaches exactly 100 on the last row.
            ProgBar.ProgressBar1.Value = CInt(RealRow / High * 100)
            For RealCol = 0 To RasterDataVals.GetUpperBound(0)
                Try
                    '**********Set up to find if the input rasters have data here. 
                    HasData = CSng(SetInputValues((ULY - RealRow * YRes), (ULX + RealCol * XRes)))
                Catch exc As Exception
                    MessageBox.Show(exc.Message & vbCrLf & "Error Setting Input Layers, Check the Layer Names Assigned in your script.")
                    ProgBar.Close()
                    Exit Sub
                End Try

                ' SetInputValues returns a Boolean; CSng turns True into -1, so any nonzero value
                ' means at least one raster gave a sample.
                If Not HasData = 0 Then

                    Try

                        RetVal = Nothing
                        RetVal = RunFunction("MainFunction", scriptType)
                        If RetVal Is Nothing Then
                            MessageBox.Show("Script Run Failed" & vbCrLf & "One of your layer names assigned in your script is not loaded.")
                            ProgBar.Close()
                            Exit Sub
                        End If
                        ThisVal = CType(RetVal, Single)
                        ' Infinite results are stored as they are but kept out of min and max.
                        ' Null-valued results are stored as the null value and also stay out of
                        ' the range.
                        If Not Single.IsInfinity(ThisVal) Then
                            If CType(RetVal, Single) <> SingleNullVal Then
                                CurMin = Math.Min(CurMin, ThisVal)
                                CurMax = Math.Max(CurMax, ThisVal)
                            Else
                                ThisVal = SingleNullVal   '17014117831898200000000000000000000000
                            End If
                        End If
                    Catch exc As Exception
                        MessageBox.Show(exc.Message)
                        ProgBar.Close()
                        Exit Sub
                    End Try


                Else
                    ''********Set a no data value here
                    ThisVal = SingleNullVal   '17014117831898200000000000000000000000
                End If

                ' Stored at (column, row) to match the ReDim order.
                RasterDataVals(RealCol, RealRow) = ThisVal

            Next

            ' Pumps the message loop about every tenth of the rows; for example, High 50 gives an
            ' update every 5th row.
            ProgressBarUpdate = CInt((RasterDataVals.GetUpperBound(1) / 10))
            If RealRow Mod ProgressBarUpdate = 0 Then Application.DoEvents()

        Next


        ' Defaults when the script supplied no name, units or precision; a precision of 0 is
        ' treated as unset.
        If CustOutLayerName Is Nothing Then CustOutLayerName = "QuickMath Output"
        If CurrUnits Is Nothing Then CurrUnits = "na"
        If CurrPrecision = 0 Then CurrPrecision = 1
        If CustOutLayerName = "" Then CustOutLayerName = "QuickMath Output"

        ' An existing layer with the target path is marked clean and removed from the map before
        ' the new grid is written.
        Dim tRas = CurrMapCtrl.GetAccessToRaster(DestDir & CustOutLayerName & ".grd")
        If tRas IsNot Nothing Then
            tRas.IsDirty = False
            CurrMapCtrl.RemoveLayer(tRas.LayerName)
            tRas = Nothing

            OutRasName = DestDir & CustOutLayerName & ".grd"
        Else
            OutRasName = DestDir & CustOutLayerName & ".grd"
        End If

        ' The path is passed through the duplicate-name helper, and its result is used as the
        ' output path.
        OutRasName = CommonFunctions.HandleDuplicateFileNameByNumberedAppendages(OutRasName)

        Dim Dirnfo As New IO.DirectoryInfo(IO.Path.GetDirectoryName(OutRasName))
        If Not Dirnfo.Exists Then Dirnfo.Create()

        Dim NewRaster As New GK_RasterLayer

        NewRaster.InterpolationMode = InterpolationMode.NearestNeighbor

        NewRaster.LayerName = OutRasName

        NewRaster.Units = CurrUnits
        NewRaster.CanGetValue = True

        ' The bitmap is scaled to the min and max gathered from valid cells only.
        NewRaster.emBitmap = CommonFunctions.Create8BitBitmapFromSingleArray(RasterDataVals, CurMin, CurMax, False)

        NewRaster.RasterVals = RasterDataVals
        NewRaster.RasterHeight = NewRaster.emBitmap.Height
        NewRaster.RasterWidth = NewRaster.emBitmap.Width
        NewRaster.UpperLeftX = ULX
        NewRaster.UpperLeftY = ULY
        ' Uses Wide and High cells from the upper-left corner, matching the LRX and LRY computed
        ' above.
        NewRaster.LowerRightX = ULX + (Wide * XRes)
        NewRaster.LowerRightY = ULY - (High * YRes)

        NewRaster.XResolution = XRes
        NewRaster.YResolution = YRes
        NewRaster.DecimalPrecision = CurrPrecision

        NewRaster.Index = CurrRasDataLayers.Count
        NewRaster.BandCount = 1

        With NewRaster
            ''************Set to a True Color Raster
            .BandOrder(0) = 1
            .BandOrder(1) = 0
            .BandOrder(2) = 0
            .CalcImageValueArray(CurMin, CurMax)

            .Visible = True
            .RasterSource = Structures.LayerSource.Surfer6Grid
            .IsDirty = True
        End With

        NewRaster.LoadColorPalFromFile(CommonFunctions.mDefColorTable)

        Dim HistDatum = NewRaster.HistogramData

        CurrMapCtrl.LoadRaster(NewRaster)
        NewRaster.Dispose()
        NewRaster = Nothing
        ' The loaded assembly is released, so another run needs LoadQuickScript again.
        MyDll = Nothing
        ProgBar.Close()

    End Sub

    ''' <summary>
    ''' Multi-output run: MainFunction returns a List(Of Single) with one value per output layer,
    ''' indexed like OutLayerNames.
    ''' </summary>
    Private Sub RunMapMathMultiple(ByVal Script As Type)

        AddRastersToMultiScript()

        Dim DisplayName = ""

        Dim RasterValsList As List(Of Single) = New List(Of Single)
        Dim RasDataValsList As New List(Of Single(,))
        Dim CurrMinList As New List(Of Single)
        Dim CurrMaxList As New List(Of Single)

        Dim ProgBar As New frmProgress
        ProgBar.Label1.Text = "Running Map Math"
        ProgBar.Show()
        ProgBar.TopMost = True
        Application.DoEvents()

        '************Get the Layer Name for the output grid from the script
        Dim OutLayerNames = CType(GetProperty(scriptType, "OutLayerNames"), List(Of String))

        ' The units and precision lists are read by the same index as OutLayerNames, so they need
        ' at least as many entries. GetProperty returns Nothing if the script lacks any of them.
        Dim LayerUnitsArray = CType(GetProperty(scriptType, "OutLayerUnits"), List(Of String))

        Dim OutPrecArray = CType(GetProperty(scriptType, "OutDecPrecs"), List(Of Integer))
        ' Throws if OutLayerNames came back as Nothing.
        Dim OutLayerCount As Integer = OutLayerNames.Count

        XRes = CDbl(3)
        YRes = CDbl(3)


        Try
            ' Same grid sizing as the single path; see the worked example there.
            Wide = CInt(Math.Ceiling((LRX - ULX) / XRes)) + 1
            High = CInt(Math.Ceiling((ULY - LRY) / YRes)) + 1
            '*******Readjust the extents to be exact for our new world file
            LRX = ULX + (Wide) * XRes
            LRY = ULY - (High) * XRes
        Catch exc As Exception
            MessageBox.Show("Attempt to get Map Scale Failed, Is the Map Visible?")
            Exit Sub
        End Try

        ' Clears any already loaded layer with an output's target path before the cell loop
        ' starts.
        For i = 0 To OutLayerCount - 1
            Dim FullOldPath = IO.Path.Combine(DestDir, OutLayerNames(i) & ".grd")
            Dim tRas = CurrMapCtrl.GetAccessToRaster(FullOldPath)
            If tRas IsNot Nothing Then
                CurrMapCtrl.RemoveLayer(FullOldPath)
            End If
        Next

        Dim RasterDataVals(,) As Single

        Dim HasData As Single
        Dim RetVal As Object


        For i = 0 To OutLayerCount - 1

            ' ReDim allocates a new array each pass, so each list entry is a separate grid of
            ' (Wide+1)×(High+1).
            ReDim RasterDataVals(Wide, High)
            RasDataValsList.Add(RasterDataVals)

            Dim CurMin = Single.MaxValue
            Dim CurMax = Single.MinValue
            CurrMinList.Add(CurMin)
            CurrMaxList.Add(CurMax)

        Next

        ' Inclusive bounds 0..High and 0..Wide match the arrays' upper bounds.
        For RealRow = 0 To High
            ProgBar.ProgressBar1.Value = CInt(RealRow / High * 100)
            For RealCol = 0 To Wide

                Try
                    HasData = CSng(SetInputValues((ULY - RealRow * YRes), (ULX + RealCol * XRes)))
                Catch exc As Exception
                    MessageBox.Show(exc.Message & vbCrLf & "Error Setting Input Layers, Check the Layer Names Assigned in your script.")
                    ProgBar.Close()
                    Exit Sub
                End Try

                If Not HasData = 0 Then

                    Try
                        RetVal = Nothing
                        RetVal = RunFunction("MainFunction", scriptType)
                        If RetVal Is Nothing Then
                            MessageBox.Show("Are all of the input layer names, assigned in your script, loaded?" & vbCrLf &
                                             "And Output LayerCount and Layers Assigned?", "Script Run Failed")
                            ProgBar.Close()
                            Exit Sub
                        End If
                        ' The returned list must hold at least OutLayerCount values, or indexing
                        ' below throws and the run stops.
                        RasterValsList = CType(RetVal, List(Of Single))

                        For LayerIndex = 0 To OutLayerCount - 1

                            ' Each output's min and max skip infinite and null values, as in the
                            ' single path.
                            If Not Single.IsInfinity(RasterValsList(LayerIndex)) Then
                                If RasterValsList(LayerIndex) <> SingleNullVal Then
                                    CurrMinList(LayerIndex) = Math.Min(CurrMinList(LayerIndex), RasterValsList(LayerIndex))
                                    CurrMaxList(LayerIndex) = Math.Max(CurrMaxList(LayerIndex), RasterValsList(LayerIndex))
                                Else
                                    RasterValsList(LayerIndex) = SingleNullVal   '17014117831898200000000000000000000000
                                End If
                            End If
                        Next

                    Catch exc As Exception
                        MessageBox.Show(exc.Message)
                        ProgBar.Close()
                        Exit Sub
                    End Try

                    ' Writes one value into each output grid at this cell; the lists share the
                    ' same index order.
                    For LayerIndex = 0 To OutLayerCount - 1
                        RasDataValsList(LayerIndex)(RealCol, RealRow) = RasterValsList(LayerIndex)
                    Next

                Else       ''********Set a no data value here

                    ' When no raster had data, every output gets the null value at this cell.
                    For LayerIndex = 0 To OutLayerCount - 1
                        RasDataValsList(LayerIndex)(RealCol, RealRow) = SingleNullVal   '17014117831898200000000000000000000000
                    Next

                End If

            Next

            Application.DoEvents()

        Next

        Dim HistDatum As HistogramData
        For i = 0 To OutLayerCount - 1

            '**********Get layer specific guys from returned arrays
            Dim CurVals(,) As Single = RasDataValsList(i)

            If OutLayerNames Is Nothing Then OutLayerNames(i) = "MultMapOut- & i "
            If LayerUnitsArray Is Nothing Then LayerUnitsArray(i) = "na"
            If OutPrecArray(i) = 0 Then OutPrecArray(i) = 1
            ' Empty names get a numbered default; with Option Compare Text this test is
            ' case-insensitive.
            If OutLayerNames(i) = "" Then OutLayerNames(i) = "Map Math Output-" & i

            Dim tRas = CurrMapCtrl.GetAccessToRaster(IO.Path.Combine(DestDir, OutLayerNames(i) & ".grd"))
            If tRas IsNot Nothing Then
                tRas.IsDirty = False
                CurrMapCtrl.RemoveLayer(tRas.LayerName)
                tRas = Nothing
                OutRasName = IO.Path.Combine(DestDir, OutLayerNames(i) & ".grd")
            Else
                OutRasName = IO.Path.Combine(DestDir, OutLayerNames(i) & ".grd")
            End If

            Dim Dirnfo As New IO.DirectoryInfo(IO.Path.GetDirectoryName(OutRasName))
            If Not Dirnfo.Exists Then Dirnfo.Create()


            Dim NewRaster As New GK_RasterLayer

            NewRaster.InterpolationMode = InterpolationMode.NearestNeighbor

            NewRaster.LayerName = OutRasName

            NewRaster.Units = LayerUnitsArray(i)
            NewRaster.CanGetValue = True

            ' The bitmap and image values for each output use that output's own min and max.
            NewRaster.emBitmap = CommonFunctions.Create8BitBitmapFromSingleArray(CurVals, CurrMinList(i), CurrMaxList(i), False)

            NewRaster.RasterVals = CurVals
            NewRaster.RasterHeight = NewRaster.emBitmap.Height
            NewRaster.RasterWidth = NewRaster.emBitmap.Width
            NewRaster.UpperLeftX = ULX
            NewRaster.UpperLeftY = ULY
            NewRaster.LowerRightX = ULX + (Wide * XRes)
            NewRaster.LowerRightY = ULY - (High * YRes)

            NewRaster.XResolution = XRes
            NewRaster.YResolution = YRes
            NewRaster.DecimalPrecision = OutPrecArray(i)

            NewRaster.Index = CurrRasDataLayers.Count
            NewRaster.BandCount = 1

            With NewRaster
                ''************Set to a True Color Raster
                .BandOrder(0) = 1
                .BandOrder(1) = 0
                .BandOrder(2) = 0
                .CalcImageValueArray(CurrMinList(i), CurrMaxList(i))
                .Visible = True
                .RasterSource = Structures.LayerSource.Surfer6Grid
                .IsDirty = True
            End With

            ' The histogram is linked to the map and layer before loading; the last output's
            ' histogram supplies the area for the log event.
            NewRaster.HistogramData.SrcMap = CurrMapCtrl
            NewRaster.HistogramData.SourceRasterLayer = NewRaster
            HistDatum = NewRaster.HistogramData

            NewRaster.LoadColorPalFromFile(CommonFunctions.mDefColorTable)

            CurrMapCtrl.LoadRaster(NewRaster)
            ' Each output is also saved as a Surfer grid under its layer name after it is loaded.
            CurrMapCtrl.SaveSurfaceAsSurferGrid(NewRaster.LayerName, NewRaster.LayerName)


            NewRaster.Dispose()
            NewRaster = Nothing

        Next

        ' Logs the run with the total area from the last output layer's histogram.
        CurrMapCtrl.SendProcessLoggingEvent("MapMath -" & System.IO.Path.GetFileNameWithoutExtension(DisplayName), CType(HistDatum.TotalArea, Single))

        ProgBar.Close()

    End Sub

    ''' <summary>
    ''' Samples every raster at one map point and passes each value to the script. Returns True if
    ''' any raster allowed sampling, even if its value is null.
    ''' </summary>
    Private Function SetInputValues(ByVal Northing As Double, ByVal Easting As Double) As Boolean

        Dim Args(1) As Object

        ''******Lets get Input Values from each valid layer
        '************Set up to find if the input rasters have data here.

        Dim TargLayerName As String = ""
        Dim DataValType As String = ""
        Dim PixFormat As System.Drawing.Imaging.PixelFormat
        Dim LayerIndex As Integer

        Dim HasLocalizedData As Boolean    '****This is if it checks having been in previous layers foudn to be in range, this ensures if we go past the layers with data in range

        Dim DataVals(0) As Single

        Dim CurrRas As GK_RasterLayer

        ' Rasters whose CanGetValue is False are skipped and do not count toward the return value.
        For LayerIndex = 0 To CurrRasDataLayers.Count - 1

            CurrRas = CurrMapCtrl.GetAccessToRaster(CurrRasDataLayers(LayerIndex))
            If CurrRas.CanGetValue Then

                Dim MapVal As Double
                ' GetRasterValue fills TargLayerName with the layer's full name, which is then
                ' turned into the short name the script knows.
                MapVal = CurrRas.GetRasterValue(Easting, Northing, TargLayerName, DataValType, PixFormat, DataVals)
                Args(0) = GetLayerShortName(TargLayerName)
                Args(1) = CType(MapVal, Single)

                RunFunction("SetRasterValue", scriptType, Args)

                ' Set as soon as one raster is sampled and never reset, so later layers cannot
                ' clear it.
                HasLocalizedData = True
            Else
                ''*****this raster may not be loaded into the mapcontrol

            End If
        Next LayerIndex

        ' False only when no raster allowed sampling, which makes the caller write the null value.
        Return HasLocalizedData

    End Function

    ''' <summary>
    ''' Throws KeyNotFoundException for a name missing from the load-time table; the run methods
    ''' catch it and report the layer names.
    ''' </summary>
    Private Function GetLayerShortName(ByVal LongName As String) As String

        Return LayerDictionary(LongName)

    End Function


    ''' <summary>
    ''' Must be set before LoadQuickScript, which reads the field folder and raster list from it.
    ''' </summary>
    Public Property BoundMapControl() As MapDisplayControl
        Get
            Return CurrMapCtrl
        End Get
        Set(ByVal value As MapDisplayControl)
            CurrMapCtrl = value
        End Set
    End Property

    Public Property MapExtents() As Extents
        Get
            Return _Extents
        End Get
        Set(ByVal value As Extents)
            ' Caches the four corners; the run methods change LRX and LRY later, so set this again
            ' before each run.
            _Extents = value
            ULY = _Extents.UpperLeftY
            ULX = _Extents.UpperLeftX
            LRX = _Extents.LowerRightX
            LRY = _Extents.LowerRightY
        End Set
    End Property


    ''' <summary>
    ''' Calls a public shared script function with no arguments; on any error it shows the message
    ''' and returns Nothing.
    ''' </summary>
    Private Function RunFunction(ByVal FunctionName As String, ByVal Script As Type) As Object
        Dim RetVal As Object
        Try


            ' BindingFlags.Static with a Nothing target means the script's functions must be
            ' Public Shared.
            RetVal = (Script.InvokeMember(FunctionName, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, Nothing))
            ' Script is ByVal, so clearing it affects only this local copy, not the caller's
            ' variable.
            Script = Nothing
            Return RetVal
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Script Errors")
            Script = Nothing
            RetVal = Nothing
            Return RetVal
        End Try


    End Function

    ''' <summary>
    ''' Same as the other overload but passes arguments; a Nothing Args array calls a method with no
    ''' parameters.
    ''' </summary>
    Private Function RunFunction(ByVal FunctionName As String, ByVal Script As Type, ByVal Args() As Object) As Object
        Dim RetVal As Object
        Try

            RetVal = Script.InvokeMember(FunctionName, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, Args)
            Script = Nothing
            Return RetVal

        Catch exc As Exception
            ' InvokeMember wraps an exception thrown inside the script method in a
            ' TargetInvocationException, so the inner exception carries the script's own message.
            MessageBox.Show(exc.InnerException.Message, "Script Errors")
            Script = Nothing
            RetVal = Nothing
            Return RetVal
        End Try


    End Function

    ''' <summary>
    ''' Sets a public property on the current script instance.
    ''' </summary>
    Private Sub SetProperty(ByVal Script As Type, ByVal PropertyName As String, ByVal Value As Object)
        Dim Args(0) As Object
        Args(0) = Value


        Try
            Script.InvokeMember(PropertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.SetProperty, Nothing, instance, Args)
            Script = Nothing

        Catch exc As Exception
            MessageBox.Show(exc.ToString)
            Script = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Reads a public property from the current script instance; returns Nothing on failure.
    ''' </summary>
    Private Function GetProperty(ByVal Script As Type, ByVal PropertyName As String) As Object
        Dim RetVal As Object
        Dim Args As Object() = Nothing

        Try
            RetVal = Script.InvokeMember(PropertyName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.GetProperty, Nothing, instance, Args)
            Script = Nothing
            Return RetVal
        Catch exc As Exception


            ' Shown when a property is missing, as with scripts built before the multi-output
            ' properties existed.
            MessageBox.Show("Copy the Contents of the 'MainFunction' of this Old Script to a the " & vbCrLf &
                            " 'MainFunction' of a new script to support the New functions.")

            RetVal = Nothing
            Return RetVal
        End Try

    End Function

    ''' <summary>
    ''' Creates the script instance and registers every raster with its min, max, mean and standard
    ''' deviation. Returns 0 on success and -1 on failure.
    ''' </summary>
    Private Function AddRastersToScript() As Integer

        If MyDll Is Nothing Then
            MessageBox.Show("Compile first!")
            Return -1
        End If

        Dim scriptType As Type = MyDll.GetType("MapMath")

        ' This instance is replaced again for each raster in AddRasterToScript; the last one made
        ' is the one the property reads use.
        instance = MyDll.CreateInstance("MapMath")

        ' Clears the script's raster set before adding, so repeated runs do not pile up entries.
        RunFunction("ClearRasters", scriptType)
        If Not CurrRasDataLayers Is Nothing Then
            Dim LayerIndex As Integer
            Dim LayerName As String
            Dim LayerShortName As String

            Try
                Dim RasMin, RasMax, RasMean, RasStdDev As Single

                '**********Check if a layer has the same name as another,
                'This is so the QuickScript can be ran, and not broken by a name being associated with another raster
                Dim LayerNames As New List(Of String)
                For LayerIndex = 0 To CurrRasDataLayers.Count - 1

                    If Not CurrRasDataLayers(LayerIndex) Is Nothing Then

                        LayerName = CurrRasDataLayers(LayerIndex)
                        LayerShortName = IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(LayerIndex))
                        Dim tRas = CurrMapCtrl.GetAccessToRaster(LayerName)
                        RasMin = CType(tRas.MinValue, Single)
                        RasMax = CType(tRas.MaxValue, Single)
                        RasMean = CType(tRas.MeanValue, Single)
                        RasStdDev = CType(tRas.STDDev, Single)


                        '*********Renaming layers when they confict with a Layer Already been named
                        Dim NameTaken As Boolean = True
                        Dim ShortName As String = System.IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(LayerIndex))
                        Dim UniqueName As String = ShortName
                        Dim Counter = 1
                        ' Same naming rule as GetLayerDictionary over the same list, so the short
                        ' names given to the script match the ones SetInputValues sends.
                        Do While NameTaken

                            NameTaken = LayerNames.Contains(UniqueName)
                            If Not NameTaken Then Exit Do

                            UniqueName = ShortName & "-" & Counter
                            Counter += 1

                        Loop

                        LayerNames.Add(UniqueName)
                        LayerShortName = UniqueName


                        ' Skipped for Nothing entries, just as GetLayerDictionary skips them,
                        ' which keeps the suffix counters in step.
                        AddRasterToScript(LayerName, LayerShortName, RasMin, RasMax, RasMean, RasStdDev)

                    End If
                Next

            Catch exc As Exception

                ' LayerIndex is the loop counter above, so this names the layer whose statistics
                ' could not be read.
                Dim ShortLayerName = System.IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(LayerIndex))

                MessageBox.Show("Layer '" & ShortLayerName & "' Not Found")
                Return -1
            End Try

            Return 0
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Multi-output twin of AddRastersToScript, with the same naming, statistics and return codes.
    ''' </summary>
    Private Function AddRastersToMultiScript() As Integer

        If MyDll Is Nothing Then
            MessageBox.Show("Compile first!")
            Return -1
        End If

        Dim scriptType As Type = MyDll.GetType("MapMath")

        ' A new instance is created before ClearRasters and each AddRaster call, as in the single
        ' path.
        instance = MyDll.CreateInstance("MapMath")

        RunFunction("ClearRasters", scriptType)
        If Not CurrRasDataLayers Is Nothing Then
            Dim LayerIndex As Integer
            Dim LayerName As String
            Dim LayerShortName As String

            Try
                Dim RasMin, RasMax, RasMean, RasStdDev As Single

                '**********Check if a layer has the same name as another,
                'This is so the QuickScript can be ran, and not broken by a name being associated with another raster
                Dim LayerNames As New List(Of String)
                For LayerIndex = 0 To CurrRasDataLayers.Count - 1

                    If Not CurrRasDataLayers(LayerIndex) Is Nothing Then

                        LayerName = CurrRasDataLayers(LayerIndex)
                        LayerShortName = IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(LayerIndex))

                        Dim tRas = CurrMapCtrl.GetAccessToRaster(LayerName)
                        RasMin = CType(tRas.MinValue, Single)
                        RasMax = CType(tRas.MaxValue, Single)
                        RasMean = CType(tRas.MeanValue, Single)
                        RasStdDev = CType(tRas.STDDev, Single)

                        '*********Renaming layers when they confict with a Layer Already been named
                        Dim NameTaken As Boolean = True
                        Dim ShortName As String = System.IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(LayerIndex))
                        Dim UniqueName As String = ShortName
                        Dim Counter = 1
                        Do While NameTaken

                            NameTaken = LayerNames.Contains(UniqueName)
                            If Not NameTaken Then Exit Do

                            UniqueName = ShortName & "-" & Counter
                            Counter += 1

                        Loop

                        LayerNames.Add(UniqueName)
                        LayerShortName = UniqueName


                        AddRasterToMultiScript(LayerName, LayerShortName, RasMin, RasMax, RasMean, RasStdDev)

                    End If
                Next

            Catch exc As Exception

                Dim ShortLayerName = System.IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(LayerIndex))

                MessageBox.Show("Layer '" & ShortLayerName & "' Not Found")
                Return -1
            End Try

            Return 0
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Sends one raster's full name, short name and statistics to the script's shared AddRaster
    ''' function.
    ''' </summary>
    Private Sub AddRasterToScript(ByVal LayerName As String, ByVal RasterShortName As String, ByVal RasMin As Single, ByVal RasMax As Single, ByVal RasMean As Single, ByVal RasStdDev As Single)

        If MyDll Is Nothing Then
            MessageBox.Show("Compile first!")
            Return
        End If

        Dim scriptType As Type = MyDll.GetType("MapMath")

        ' The instance field is reset here; AddRaster is called as a shared method and does not
        ' use it.
        instance = MyDll.CreateInstance("MapMath")

        Dim Args(5) As Object
        Args(0) = LayerName
        Args(1) = RasterShortName
        Args(2) = RasMin
        Args(3) = RasMax
        Args(4) = RasMean
        Args(5) = RasStdDev

        RunFunction("AddRaster", scriptType, Args)


    End Sub

    ''' <summary>
    ''' Multi-output twin of AddRasterToScript; the returned value is checked for type but either
    ''' way the method just returns.
    ''' </summary>
    Private Sub AddRasterToMultiScript(ByVal LayerName As String, ByVal RasterShortName As String, ByVal RasMin As Single, ByVal RasMax As Single, ByVal RasMean As Single, ByVal RasStdDev As Single)

        If MyDll Is Nothing Then
            MessageBox.Show("Compile first!")
            Return
        End If

        Dim scriptType As Type = MyDll.GetType("MapMath")

        instance = MyDll.CreateInstance("MapMath")

        Dim Args(5) As Object
        Args(0) = LayerName
        Args(1) = RasterShortName
        Args(2) = RasMin
        Args(3) = RasMax
        Args(4) = RasMean
        Args(5) = RasStdDev

        Dim RunVal = RunFunction("AddRaster", scriptType, Args)
        If Not TypeOf (RunVal) Is Integer Then
            Return
        End If
        Return

    End Sub



End Class
