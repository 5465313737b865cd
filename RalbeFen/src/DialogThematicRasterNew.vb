' Lets a user build a colour-by-value theme for one raster layer, preview it, and then apply it.
' SetSourceRaster must run before the form loads, because it supplies the statistics, the current
' ranges and the flat and sorted cell-value arrays that the zoning methods read. Each scaling
' choice ends in BuildListView. BuildListView fills ZoneDefs and the list rows together, then
' ApplyPalette recolours the raster's 8-bit palette and rebuilds NewTR, and the preview is
' redrawn. Zone edits, theme loads and the automated Set…Zones calls reuse these steps, and Apply
' hands the rows to the raster and redraws the map.
Option Compare Text

Imports System.Xml.Serialization
Imports System.IO


Public Class DialogThematicRasterNew
    ''' <summary>
    ''' The raster being themed and its map control, both set by SetSourceRaster. The handlers that
    ''' read them need it to have run first.
    ''' </summary>
    Private SrcRaster As GK_RasterLayer
    Private MDC As MapDisplayControl
    ''' <summary>
    ''' Zone count, copied from the range-count input at the start of BuildListView. The
    ''' natural-breaks path caps it at 20, and CalcNaturalBreaks reads it for its cluster count.
    ''' </summary>
    Private RangeCount As Integer
    ''' <summary>
    ''' Row last selected in the list, whose min and max text the colour handler reads. Clearing the
    ''' selection leaves this field and CurrentSelZoneIDX on the previous row.
    ''' </summary>
    Private SelLVItem As ListViewItem
    ''' <summary>
    ''' Every non-null cell value, filled column by column by SetSourceRaster. SortedDVals holds the
    ''' same values in ascending order; equal-area zoning indexes it as quantiles and
    ''' CalcNaturalBreaks samples it.
    ''' </summary>
    Private DVals() As Double
    Private SortedDVals() As Double
    ''' <summary>
    ''' Raster statistics cached by SetSourceRaster for the radio handlers that reset the min and
    ''' max inputs.
    ''' </summary>
    Private Min As Double
    Private Max As Double
    ''' <summary>
    ''' Values where the cumulative histogram passes 1% of the samples, counted from the low end and
    ''' from the high end. The 98% stretch uses them as its min and max.
    ''' </summary>
    Private Low98Val As Double
    Private High98Val As Double
    Private Mean As Double
    Private StdDev As Double
    ''' <summary>
    ''' Selects which branch of BuildListView computes the zones.
    ''' </summary>
    Private IntervalSel As ColTabScaleMethod
    ''' <summary>
    ''' Decimal places of the raster. Zone bounds are shown rounded to two more places than this.
    ''' </summary>
    Private DecPrec As Integer
    Private Pals() As IO.FileInfo
    ''' <summary>
    ''' 256 colours. Entries from the loaded colour table start at index 0, and index 255 is set to
    ''' white after each load. GetColTabEntry draws zone colours from positions 0 to 254.
    ''' </summary>
    Private ColSource(255) As Color
    ''' <summary>
    ''' Natural-break values in ascending order, from CalcNaturalBreaks. n breaks give n + 1 zones
    ''' in BuildListView.
    ''' </summary>
    Private KMeanZB() As Single
    ''' <summary>
    ''' When False, choosing natural breaks does not rebuild. The manual-colour option sets it
    ''' False, and the equal-interval, equal-area, 2σ and 98% handlers each set it True again.
    ''' </summary>
    Private AutoBuildColor As Boolean
    ''' <summary>
    ''' CurrPal is the palette captured in SetSourceRaster, which Reset puts back.
    ''' </summary>
    Private CurrPal, NewPal As System.Drawing.Imaging.ColorPalette
    Private IsDirty As Boolean
    ''' <summary>
    ''' Blocks re-entry into the natural-breaks branch of BuildListView, which stays guarded even
    ''' after that branch clears IsLoading.
    ''' </summary>
    Private CNB_Busy As Boolean
    ''' <summary>
    ''' While True, BuildListView returns at once. Control values set by code (radio checks, the
    ''' range count, the combo selection) therefore do not trigger a rebuild through their change
    ''' events.
    ''' </summary>
    Private IsLoading As Boolean
    Private CurrTR As ThematicRanges    ' the thematic ranges the Raster layer has before rebuilding this
    ''' <summary>
    ''' Ranges built by the latest ApplyPalette, or read from a file by btnLoad. The Area and CV
    ''' columns and the weighted CV label are read from it.
    ''' </summary>
    Private NewTR As ThematicRanges
    ''' <summary>
    ''' Working zone list with one entry per list row, in the same order. ApplyPalette only touches
    ''' the bitmap when the two counts match. Entries are structures, so an edit reads an entry,
    ''' changes the copy and writes it back.
    ''' </summary>
    Private ZoneDefs As List(Of ColorByValItemDotNet)

    ''' <summary>
    ''' True while the selection handler sets the colour picker and the max input, so the change
    ''' handlers skip zone edits for those programmatic changes.
    ''' </summary>
    Private LoadingZoneMod As Boolean
    ''' <summary>
    ''' Index of the selected row, used for both lstColorEntries.Items and ZoneDefs.
    ''' </summary>
    Private CurrentSelZoneIDX As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The columns, radio, combo and range count are set under IsLoading, so their change handlers
    ''' skip BuildListView. The colour table still loads through the combo handler.
    ''' </summary>
    Private Sub frmColorByValue_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DirInfo As DirectoryInfo
        Dim i As Integer

        IsLoading = True
        lstColorEntries.Activation = ItemActivation.OneClick
        AutoBuildColor = True
        lstColorEntries.Columns.Add("", 25, HorizontalAlignment.Center)
        lstColorEntries.Columns.Add("Min", 50, HorizontalAlignment.Center)
        lstColorEntries.Columns.Add("Max", 50, HorizontalAlignment.Center)
        lstColorEntries.Columns.Add("Area", 50, HorizontalAlignment.Center)
        lstColorEntries.Columns.Add("CV%", 70, HorizontalAlignment.Center)
        ' Checking this radio runs its handler, and that handler's BuildListView call returns at
        ' once while IsLoading is True.
        RadEqualInterval.Checked = True
        AutoBuildColor = True

        ' The palette folder is listed here, and it is created when absent.
        DirInfo = New IO.DirectoryInfo(mPalPath)
        If DirInfo.Exists Then
            Pals = DirInfo.GetFiles
            For i = 0 To Pals.Length - 1
                ' Option Compare Text makes this = comparison case-insensitive, so lower-case
                ' .col_tab files are listed as well.
                If Pals(i).Extension = ".COL_TAB" Then
                    cmbColSelect.Items.Add(IO.Path.GetFileNameWithoutExtension(Pals(i).Name))
                End If
            Next
        Else
            DirInfo.Create()
        End If

        ' Selecting the default table fires cmbColSelect_SelectedIndexChanged, which loads its
        ' colours into ColSource and draws the colour bar.
        cmbColSelect.SelectedIndex = cmbColSelect.FindString(IO.Path.GetFileNameWithoutExtension(mDefColorTable))

        ' Existing ranges are shown as they are; otherwise the count defaults to 20.
        ' LoadThemeRangeToListView leaves IsLoading False on return.
        If Not CurrTR Is Nothing Then
            LoadThemeRangeToListView(CurrTR)
        Else
            IntegerInputRangeCountSelect.Value = 20
        End If

        ' NewTR starts as the raster's current ranges, so the first rebuild can show their area
        ' and CV.
        NewTR = CurrTR
        IsLoading = False
    End Sub

    ''' <summary>
    ''' Must run before the form is shown. It caches the raster, its statistics and its ranges,
    ''' reads every non-null cell into DVals and SortedDVals, and draws the first preview.
    ''' </summary>
    Public Sub SetSourceRaster(ByVal SourceRaster As GK_RasterLayer, ByVal SourceMapCtrl As MapDisplayControl)
        SrcRaster = SourceRaster
        DecPrec = SrcRaster.DecimalPrecision
        MDC = SourceMapCtrl

        ' The ranges read here are the ones that Load shows.
        CurrTR = MDC.GetThematicRangesFromRaster(SrcRaster)
        NewPal = SrcRaster.emBitmap.Palette
        ' CurrPal is kept so that Reset can restore it.
        CurrPal = SrcRaster.emBitmap.Palette

        picHisto.Image = MDC.BuildHistogramBitmap(SrcRaster.LayerName, picHisto.Width, picHisto.Height)
        ' The min and max inputs are rounded to DecimalPrecision + 2 digits.
        DoubleInputSrcMin.Value = Math.Round(SrcRaster.MinValue, SrcRaster.DecimalPrecision + 2)
        DoubleInputSrcMax.Value = Math.Round(SrcRaster.MaxValue, SrcRaster.DecimalPrecision + 2)

        lblStdDev.Text = Math.Round(SrcRaster.STDDev, SrcRaster.DecimalPrecision + 1)
        lblMin.Text = Math.Round(SrcRaster.MinValue, SrcRaster.DecimalPrecision + 1)
        lblMax.Text = Math.Round(SrcRaster.MaxValue, SrcRaster.DecimalPrecision)
        lblMean.Text = Math.Round(SrcRaster.MeanValue, SrcRaster.DecimalPrecision)

        ' Both cut counts are 1% of the histogram samples; for example, 50,000 samples give 500.
        ' The Integer assignment rounds the product.
        Dim L98 As Integer = SrcRaster.HistogramData.Samples * 0.01
        Dim H98 As Integer = SrcRaster.HistogramData.Samples * 0.01

        Low98Val = 0
        High98Val = 0

        Dim I, J As Integer
        Dim BinVal As Single
        Dim N As Integer
        ' Walks the classes from 1 upward. Low98Val takes the value of the first class whose count
        ' below passes L98. High98Val takes the value of the class before the first one whose
        ' count above falls under H98. Each is set once, while still 0.
        For I = 1 To SrcRaster.HistogramData.Classes.Length - 1
            If SrcRaster.HistogramData.ClassSumBelow(I) > L98 And Low98Val = 0 Then
                Low98Val = SrcRaster.ImageValues(I)
            End If
            If SrcRaster.HistogramData.ClassSumAbove(I) < H98 And High98Val = 0 Then
                High98Val = SrcRaster.ImageValues(I - 1)
            End If
        Next

        Min = SrcRaster.MinValue
        Max = SrcRaster.MaxValue
        Mean = SrcRaster.MeanValue
        StdDev = SrcRaster.STDDev


        ' For example, StdDev 5 and Mean 20 give 25 %. A zero mean gives a non-finite Double here
        ' rather than an exception.
        lblCoeffVar.Text = Math.Round(100.0 * (StdDev / Mean), 1).ToString & " %"
        IsDirty = False
        ' Relies on NonNullValueCount matching the number of cells not equal to SingleNullVal.
        ' More such cells would run past the array; fewer would leave zeros at its end.
        ReDim DVals(SrcRaster.HistogramData.NonNullValueCount - 1)
        ' The outer loop runs over the second dimension and the inner loop over the first.
        For J = 0 To SrcRaster.RasterVals.GetUpperBound(1)
            For I = 0 To SrcRaster.RasterVals.GetUpperBound(0)
                BinVal = SrcRaster.RasterVals(I, J)
                If BinVal <> SingleNullVal Then
                    DVals(N) = BinVal
                    N += 1
                End If
            Next
        Next

        ' Clone keeps DVals in raster order, and only the copy is sorted.
        SortedDVals = DVals.Clone
        Array.Sort(SortedDVals)

        ScaleAndDrawBitmapToPictureBox()
    End Sub

    ''' <summary>
    ''' Builds natural-break zones with the named colour table, applies them to the raster, redraws
    ''' the map and closes the dialog, with no user step.
    ''' </summary>
    Public Sub SetKMeansZones(ZoneCount As Integer, ColorTableName As String)
        Dim PalPath As String
        Dim I As Integer
        ' Setting these controls can fire their change handlers. The explicit colour load and
        ' BuildListView below make the final zones use ColorTableName, with the count capped at
        ' 20.
        IntegerInputRangeCountSelect.Value = ZoneCount
        radNaturalBreaks.Checked = True
        ' A name without an extension works, because LoadColorBarFromFile adds .COL_TAB.
        PalPath = mPalPath & ColorTableName
        IntervalSel = ColTabScaleMethod.NaturalBreaks
        LoadColorBarFromFile(PalPath)
        BuildListView()
        ' This local array is separate from the ZoneDefs field. Bounds are parsed from the row
        ' text, so the raster receives the rounded values shown.
        Dim ZoneDefs(lstColorEntries.Items.Count - 1) As ColorByValItemWin
        For I = 0 To lstColorEntries.Items.Count - 1
            ZoneDefs(I).eColor = ColorToInteger(lstColorEntries.Items(I).BackColor)
            ZoneDefs(I).MinVal = CType(lstColorEntries.Items(I).SubItems(1).Text, Double)
            ZoneDefs(I).MaxVal = CType(lstColorEntries.Items(I).SubItems(2).Text, Double)
        Next

        SrcRaster.LoadColorByValueTheme(ZoneDefs)
        MDC.DrawMap()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same automated sequence as SetKMeansZones, with zones spread evenly between the bounds the
    ''' 2σ radio handler puts in the min and max inputs.
    ''' </summary>
    Public Sub SetTwoSTDDevZones(ZoneCount As Integer, ColorTableName As String)
        Dim PalPath As String
        Dim I As Integer
        IntegerInputRangeCountSelect.Value = ZoneCount
        RadTwoStdDevStrtch.Checked = True
        PalPath = mPalPath & ColorTableName
        IntervalSel = ColTabScaleMethod.TwoStdDev
        LoadColorBarFromFile(PalPath)
        BuildListView()
        Dim ZoneDefs(lstColorEntries.Items.Count - 1) As ColorByValItemWin
        For I = 0 To lstColorEntries.Items.Count - 1
            ZoneDefs(I).eColor = ColorToInteger(lstColorEntries.Items(I).BackColor)
            ZoneDefs(I).MinVal = CType(lstColorEntries.Items(I).SubItems(1).Text, Double)
            ZoneDefs(I).MaxVal = CType(lstColorEntries.Items(I).SubItems(2).Text, Double)
        Next

        SrcRaster.LoadColorByValueTheme(ZoneDefs)
        MDC.DrawMap()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Same automated sequence, with the min and max inputs set to the 1% and 99% cut values by the
    ''' rad98Stretch handler.
    ''' </summary>
    Public Sub Set98PercZones(ZoneCount As Integer, ColorTableName As String)
        Dim PalPath As String
        Dim I As Integer
        IntegerInputRangeCountSelect.Value = ZoneCount
        rad98Stretch.Checked = True
        PalPath = mPalPath & ColorTableName
        IntervalSel = ColTabScaleMethod.TwoStdDev
        LoadColorBarFromFile(PalPath)
        BuildListView()
        Dim ZoneDefs(lstColorEntries.Items.Count - 1) As ColorByValItemWin
        For I = 0 To lstColorEntries.Items.Count - 1
            ZoneDefs(I).eColor = ColorToInteger(lstColorEntries.Items(I).BackColor)
            ZoneDefs(I).MinVal = CType(lstColorEntries.Items(I).SubItems(1).Text, Double)
            ZoneDefs(I).MaxVal = CType(lstColorEntries.Items(I).SubItems(2).Text, Double)
        Next

        SrcRaster.LoadColorByValueTheme(ZoneDefs)
        MDC.DrawMap()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Rewrites the rows from a set of ranges. The first row starts at its own minimum, and each
    ''' later row starts at the previous range's maximum, so the rows are contiguous whatever
    ''' minimums are stored.
    ''' </summary>
    Private Sub LoadThemeRangeToListView(ByVal TRToApp As ThematicRanges)
        Dim I As Integer
        Dim TRRange As ThemeRange
        Dim LastMaxVal As Single
        lstColorEntries.Items.Clear()
        For I = 0 To TRToApp.Ranges.Count - 1
            If I > 0 Then
                TRRange = TRToApp.Ranges(I)
                ' A range with no statistics gets an empty Stats object, so the reads below have
                ' something to read.
                If TRRange.RangeStats Is Nothing Then
                    TRRange.RangeStats = New Stats
                    TRRange.RangeStats.IgnoreZeros = False
                End If
                AddItemToColorList(TRRange, LastMaxVal)
                LastMaxVal = TRRange.RangeStats.MaximumValue
            Else
                TRRange = TRToApp.Ranges(I)
                If TRRange.RangeStats Is Nothing Then
                    TRRange.RangeStats = New Stats
                    TRRange.RangeStats.IgnoreZeros = False
                End If
                LastMaxVal = TRRange.RangeStats.MinimumValue
                AddItemToColorList(TRRange, LastMaxVal)
                LastMaxVal = TRRange.RangeStats.MaximumValue
            End If
        Next

        ' Setting the count under IsLoading keeps its change handler from rebuilding over these
        ' rows. IsLoading is False on return whatever it was on entry.
        If TRToApp.Ranges.Count > 1 Then
            IsLoading = True
            IntegerInputRangeCountSelect.Value = Convert.ToDecimal(TRToApp.Ranges.Count)
            IsLoading = False
        End If
        ' The label shows the weighted coefficient of variation of all the ranges, rounded to one
        ' place.
        lblWeightCOV.Text = Math.Round(TRToApp.CoeffiecentOfVariation(), 1).ToString & " %"

    End Sub

    ''' <summary>
    ''' Adds one row. The item's own column shows only the zone colour; it is followed by start,
    ''' stop, area converted from square metres to mAreaMeasureUnit, and CV.
    ''' </summary>
    Private Sub AddItemToColorList(ByVal TR As ThemeRange, ByVal LastMaxVal As Double)
        Dim LVItem As ListViewItem = New ListViewItem()
        Dim LVSISTART As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem()
        Dim LVSISTOP As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem()
        Dim LVAreaIS As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem()
        Dim LVCV As ListViewItem.ListViewSubItem = New ListViewItem.ListViewSubItem()

        ' Without this, the white sub-item backgrounds set below would be ignored and the whole
        ' row would take the zone colour.
        LVItem.UseItemStyleForSubItems = False
        LVItem.BackColor = IntegerToColor(TR.ThemeColor)
        LVSISTART.Text = Math.Round(LastMaxVal, SrcRaster.DecimalPrecision + 2)
        LVSISTOP.Text = Math.Round(TR.RangeStats.MaximumValue, SrcRaster.DecimalPrecision + 2)
        LVAreaIS.Text = Math.Round(UOMConvert.ConvertArea(TR.RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit), 2).ToString
        LVCV.Text = Math.Round(TR.RangeStats.CoeffiecentOfVariation(), 1)
        LVSISTART.BackColor = Color.White
        LVSISTOP.BackColor = Color.White
        LVAreaIS.BackColor = Color.White
        LVCV.BackColor = Color.White
        LVItem.SubItems.Add(LVSISTART)
        LVItem.SubItems.Add(LVSISTOP)
        LVItem.SubItems.Add(LVAreaIS)
        LVItem.SubItems.Add(LVCV)
        lstColorEntries.Items.Add(LVItem)
    End Sub
    ''' <summary>
    ''' The wheel steps the selected zone's maximum by one Increment, which the selection handler
    ''' sets to 1/256 of the raster range. The value change then runs
    ''' DoubleInputSelZoneMax_ValueChanged, which recolours.
    ''' </summary>
    Private Sub lstColorEntries_MouseWheel(sender As Object, e As MouseEventArgs) Handles lstColorEntries.MouseWheel
        If CurrentSelZoneIDX <> -1 Then
            If e.Delta > 0 Then
                DoubleInputSelZoneMax.Value += DoubleInputSelZoneMax.Increment
            ElseIf e.Delta < 0 Then
                DoubleInputSelZoneMax.Value -= DoubleInputSelZoneMax.Increment
            Else
                ' no delta
            End If
        End If
    End Sub

    Private Sub lstColorEntries_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstColorEntries.SelectedIndexChanged
        LoadingZoneMod = True
        If lstColorEntries.SelectedItems.Count > 0 Then
            SelLVItem = lstColorEntries.SelectedItems(0)
            CurrentSelZoneIDX = SelLVItem.Index

            ' These programmatic sets run under LoadingZoneMod, so the picker and max handlers do
            ' not treat them as edits.
            ColorPickerButton1.SelectedColor = SelLVItem.BackColor
            DoubleInputSelZoneMax.MinValue = SrcRaster.MinValue
            DoubleInputSelZoneMax.MaxValue = SrcRaster.MaxValue
            ' For example, a raster from 100 to 356 gives steps of 1.0.
            DoubleInputSelZoneMax.Increment = (SrcRaster.MaxValue - SrcRaster.MinValue) / 256
            DoubleInputSelZoneMax.Value = CType(SelLVItem.SubItems(2).Text, Double)
        End If
        LoadingZoneMod = False
    End Sub

    ''' <summary>
    ''' Applies an edited zone maximum. It updates the zone and its row, moves the next zone's
    ''' minimum to the same value so the zones stay joined, recolours the palette, and then
    ''' refreshes the rows from the rebuilt ranges.
    ''' </summary>
    Private Sub DoubleInputSelZoneMax_ValueChanged(sender As Object, e As EventArgs) Handles DoubleInputSelZoneMax.ValueChanged
        Dim zd As ColorByValItemDotNet
        ' ZoneDefs is built from the rows when no rebuild has created it yet, for example after
        ' Load only displayed existing ranges.
        If ZoneDefs Is Nothing Then
            ZoneDefs = New List(Of ColorByValItemDotNet)
            For Each LVI As ListViewItem In lstColorEntries.Items
                zd = New ColorByValItemDotNet
                zd.eColor = LVI.BackColor
                zd.MinVal = CType(LVI.SubItems(1).Text, Double)
                zd.MaxVal = CType(LVI.SubItems(2).Text, Double)
                ZoneDefs.Add(zd)
            Next
        End If

        If CurrentSelZoneIDX <> -1 Then
            If Not LoadingZoneMod Then
                ' A List indexer returns a copy of the structure, so the changed copy has to be
                ' stored back.
                Dim selzonemaxchange As ColorByValItemDotNet = ZoneDefs(CurrentSelZoneIDX)
                selzonemaxchange.eColor = ColorPickerButton1.SelectedColor
                selzonemaxchange.MaxVal = DoubleInputSelZoneMax.Value
                ZoneDefs(CurrentSelZoneIDX) = selzonemaxchange

                Dim SelZoneItem As ListViewItem = lstColorEntries.Items(CurrentSelZoneIDX)
                If SelZoneItem IsNot Nothing Then
                    SelZoneItem.BackColor = ColorPickerButton1.SelectedColor
                    SelZoneItem.SubItems(2).Text = DoubleInputSelZoneMax.Value
                End If

                ' The last zone has no following zone to adjust.
                If CurrentSelZoneIDX < ZoneDefs.Count - 1 Then
                    Dim selzonemaxplus As ColorByValItemDotNet = ZoneDefs(CurrentSelZoneIDX + 1)
                    selzonemaxplus.MinVal = DoubleInputSelZoneMax.Value
                    ZoneDefs(CurrentSelZoneIDX + 1) = selzonemaxplus
                End If

                ApplyPalette()

                ' Rows are refreshed only when NewTR has one range per row. The bounds shown
                ' become those reported by NewTR's statistics, and area and CV are rounded to 3
                ' places here.
                If NewTR.Ranges.Count = lstColorEntries.Items.Count Then
                    Dim Area As Double
                    Dim idx As Integer
                    For Each ZoneDef As ThemeRange In NewTR.Ranges
                        Area = UOMConvert.ConvertArea(ZoneDef.RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)
                        lstColorEntries.Items(idx).SubItems(1).Text = Math.Round(ZoneDef.RangeStats.MinimumValue, SrcRaster.DecimalPrecision + 2)
                        lstColorEntries.Items(idx).SubItems(2).Text = Math.Round(ZoneDef.RangeStats.MaximumValue, SrcRaster.DecimalPrecision + 2)
                        lstColorEntries.Items(idx).SubItems(3).Text = Math.Round(Area, 3).ToString
                        lstColorEntries.Items(idx).SubItems(4).Text = Math.Round(ZoneDef.RangeStats.CoeffiecentOfVariation(), 3)
                        idx += 1
                    Next
                End If
                lblWeightCOV.Text = Math.Round(NewTR.CoeffiecentOfVariation(), 3).ToString & " %"
                ScaleAndDrawBitmapToPictureBox()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Recolours the selected zone. The zone's bounds are reparsed from its row text, then the
    ''' palette and preview are rebuilt. ZoneDefs must already exist, as it does after
    ''' BuildListView, a theme load or a max edit.
    ''' </summary>
    Private Sub ColorPickerButton1_SelectedColorChanged(sender As Object, e As EventArgs) Handles ColorPickerButton1.SelectedColorChanged
        If CurrentSelZoneIDX <> -1 Then
            If Not LoadingZoneMod Then
                Dim selzonechange As ColorByValItemDotNet = ZoneDefs(CurrentSelZoneIDX)
                selzonechange.eColor = ColorPickerButton1.SelectedColor
                ' The row text converts to Double implicitly here.
                selzonechange.MinVal = SelLVItem.SubItems(1).Text
                selzonechange.MaxVal = SelLVItem.SubItems(2).Text
                Me.ZoneDefs(CurrentSelZoneIDX) = selzonechange

                lstColorEntries.Items(CurrentSelZoneIDX).BackColor = selzonechange.eColor
                ApplyPalette()
                ScaleAndDrawBitmapToPictureBox()
            End If


        End If
    End Sub


    ''' <summary>
    ''' Copies zone SelIndex from ZoneDefs into its row and joins the zone to its neighbours. The
    ''' previous zone's maximum takes this zone's minimum, and the next zone's minimum takes this
    ''' zone's maximum. Area and CV are reset to 0.
    ''' </summary>
    Private Sub UpdateListNums(ByVal SelIndex As Integer)
        Dim LVI As ListViewItem
        Dim ZoneDef As ColorByValItemDotNet

        LVI = lstColorEntries.Items(SelIndex)
        If SelIndex > -1 Then
            If SelIndex > 0 Then
                lstColorEntries.Items(SelIndex - 1).SubItems(2) = LVI.SubItems(1)
                ZoneDef = Me.ZoneDefs(SelIndex - 1)
                ZoneDef.MaxVal = Me.ZoneDefs(SelIndex).MinVal
                Me.ZoneDefs(SelIndex - 1) = ZoneDef
            Else
                ZoneDef = Me.ZoneDefs(SelIndex)
            End If


            LVI.BackColor = ZoneDef.eColor
            LVI.SubItems(1).Text = Math.Round(ZoneDef.MinVal, DecPrec + 2).ToString
            LVI.SubItems(2).Text = Math.Round(ZoneDef.MaxVal, DecPrec + 2).ToString
            LVI.SubItems(3).Text = "0"
            LVI.SubItems(4).Text = "0"
        End If


        If SelIndex < lstColorEntries.Items.Count - 1 Then
            lstColorEntries.Items(SelIndex + 1).SubItems(0).Text = LVI.SubItems(1).Text

            ZoneDef = Me.ZoneDefs(SelIndex + 1)
            ZoneDef.MinVal = Me.ZoneDefs(SelIndex).MaxVal
            Me.ZoneDefs(SelIndex + 1) = ZoneDef

        End If
    End Sub

    ''' <summary>
    ''' Recomputes every zone for the chosen method from the range count and the min and max inputs,
    ''' refilling ZoneDefs and the rows together, then recolours and redraws. Rows are built on one
    ''' template item, and a clone of it is added on each pass.
    ''' </summary>
    Private Sub BuildListView()
        Dim I As Integer
        Dim MinVal, MaxVal, ColRange As Double
        Dim LVI As New ListViewItem
        Dim LVI2 As New ListViewItem
        Dim LVSISTART As New ListViewItem.ListViewSubItem
        Dim LVSISTOP As New ListViewItem.ListViewSubItem
        Dim LVAreaIS As New ListViewItem.ListViewSubItem
        Dim LVCV As New ListViewItem.ListViewSubItem
        Dim ZoneDef As ColorByValItemDotNet

        ' IsLoading makes the whole rebuild non-reentrant. Values this method sets on controls
        ' fire handlers that return at once.
        If Not IsLoading Then
            IsLoading = True
            lstColorEntries.BeginUpdate()
            RangeCount = IntegerInputRangeCountSelect.Value
            MinVal = DoubleInputSrcMin.Value
            MaxVal = DoubleInputSrcMax.Value
            Select Case IntervalSel
                Case ColTabScaleMethod.EqualInterval
                    lstColorEntries.Items.Clear()
                    If Not ZoneDefs Is Nothing Then
                        ZoneDefs.Clear()
                    Else
                        ZoneDefs = New List(Of ColorByValItemDotNet)
                    End If

                    ' Equal widths: for example, 0 to 100 in 4 zones gives 0–25, 25–50, 50–75 and
                    ' 75–100. A count of 0 runs the loop no times.
                    ColRange = (MaxVal - MinVal) / RangeCount
                    For I = 0 To RangeCount - 1
                        LVI.UseItemStyleForSubItems = False
                        ' GetColTabEntry spreads the zones across the colour table; 4 zones take
                        ' positions 0, 64, 128 and 191.
                        LVI.BackColor = GetColTabEntry(RangeCount, I)
                        ZoneDef.eColor = LVI.BackColor
                        ZoneDef.MinVal = MinVal + I * ColRange
                        ZoneDef.MaxVal = MinVal + (I + 1) * ColRange
                        ZoneDefs.Add(ZoneDef)
                        LVSISTART.Text = Math.Round(ZoneDef.MinVal, DecPrec + 2).ToString

                        LVSISTOP.Text = Math.Round(ZoneDef.MaxVal, DecPrec + 2).ToString
                        ' Area and CV come from NewTR, the ranges built by the last ApplyPalette.
                        ' They describe the previous zoning until ApplyPalette runs at the end of
                        ' this method. A shorter NewTR leaves them blank.
                        If Not NewTR Is Nothing Then
                            Try
                                LVAreaIS.Text = UOMConvert.ConvertArea(NewTR.Ranges(I).RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)
                                LVCV.Text = Math.Round(NewTR.Ranges(I).RangeStats.CoeffiecentOfVariation(), 3)
                            Catch ex As Exception
                                LVAreaIS.Text = ""
                                LVCV.Text = ""
                            End Try
                        End If

                        LVSISTART.BackColor = Color.White
                        LVSISTOP.BackColor = Color.White
                        LVAreaIS.BackColor = Color.White
                        LVCV.BackColor = Color.White
                        LVI.SubItems.Add(LVSISTART)
                        LVI.SubItems.Add(LVSISTOP)
                        LVI.SubItems.Add(LVAreaIS)
                        LVI.SubItems.Add(LVCV)
                        LVI2 = LVI.Clone

                        lstColorEntries.Items.Add(LVI2)
                    Next
                Case ColTabScaleMethod.EqualArea
                    lstColorEntries.Items.Clear()
                    Dim ClassVals As Single
                    If Not ZoneDefs Is Nothing Then
                        ZoneDefs.Clear()
                    Else
                        ZoneDefs = New List(Of ColorByValItemDotNet)
                    End If

                    ' Equal counts of cells: for example, 1,000 values in 4 zones gives 250 per
                    ' zone, breaks at sorted indices 250, 500 and 750, and a last zone ending at
                    ' the largest value. This branch ignores the min and max inputs.
                    ClassVals = SrcRaster.HistogramData.NonNullValueCount / RangeCount
                    Dim LastMaxVal As Single = SortedDVals(0)
                    For I = 0 To RangeCount - 1
                        LVI.UseItemStyleForSubItems = False
                        LVI.BackColor = GetColTabEntry(RangeCount, I)

                        If I < RangeCount - 1 Then
                            ZoneDef.eColor = LVI.BackColor
                            ZoneDef.MinVal = LastMaxVal
                            ' The Single index is converted to Integer by rounding.
                            ZoneDef.MaxVal = SortedDVals((I + 1) * ClassVals)
                            ZoneDefs.Add(ZoneDef)
                            LVSISTART.Text = Math.Round(ZoneDef.MinVal, DecPrec + 2).ToString
                            LVSISTOP.Text = Math.Round(ZoneDef.MaxVal, DecPrec + 2).ToString
                            If Not NewTR Is Nothing Then
                                Try
                                    LVAreaIS.Text = UOMConvert.ConvertArea(NewTR.Ranges(I).RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)
                                    LVCV.Text = Math.Round(NewTR.Ranges(I).RangeStats.CoeffiecentOfVariation(), 3)
                                Catch ex As Exception
                                    LVAreaIS.Text = ""
                                    LVCV.Text = ""
                                End Try
                            End If
                            LastMaxVal = SortedDVals((I + 1) * ClassVals)
                        Else
                            ZoneDef.eColor = LVI.BackColor
                            ZoneDef.MinVal = LastMaxVal
                            ZoneDef.MaxVal = SortedDVals(SortedDVals.Length - 1)
                            ZoneDefs.Add(ZoneDef)
                            LVSISTART.Text = Math.Round(ZoneDef.MinVal, DecPrec + 2).ToString
                            LVSISTOP.Text = Math.Round(ZoneDef.MaxVal, DecPrec + 2).ToString
                            ' NewTR is not tested here. If it is Nothing, the Try leaves the two
                            ' cells blank.
                            Try
                                LVAreaIS.Text = UOMConvert.ConvertArea(NewTR.Ranges(I).RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)
                                LVCV.Text = Math.Round(NewTR.Ranges(I).RangeStats.CoeffiecentOfVariation(), 3)
                            Catch ex As Exception
                                LVAreaIS.Text = ""
                                LVCV.Text = ""
                            End Try
                            LastMaxVal = SortedDVals(I * ClassVals)
                        End If

                        LVSISTART.BackColor = Color.White
                        LVSISTOP.BackColor = Color.White
                        LVAreaIS.BackColor = Color.White
                        LVCV.BackColor = Color.White
                        LVI.SubItems.Add(LVSISTART)
                        LVI.SubItems.Add(LVSISTOP)
                        LVI.SubItems.Add(LVAreaIS)
                        LVI.SubItems.Add(LVCV)
                        LVI2 = LVI.Clone
                        lstColorEntries.Items.Add(LVI2)
                    Next
                Case ColTabScaleMethod.TwoStdDev
                    lstColorEntries.Items.Clear()
                    If Not ZoneDefs Is Nothing Then
                        ZoneDefs.Clear()
                    Else
                        ZoneDefs = New List(Of ColorByValItemDotNet)
                    End If

                    ' Same equal division as EqualInterval, between the mean ± 2σ bounds that the
                    ' radio handler put in the inputs. Cells outside these bounds take the first
                    ' or last zone's colour in ApplyPalette.
                    ColRange = (MaxVal - MinVal) / RangeCount
                    For I = 0 To RangeCount - 1
                        LVI.UseItemStyleForSubItems = False
                        LVI.BackColor = GetColTabEntry(RangeCount, I)
                        ZoneDef.eColor = LVI.BackColor
                        ZoneDef.MinVal = MinVal + I * ColRange
                        ZoneDef.MaxVal = MinVal + (I + 1) * ColRange
                        ZoneDefs.Add(ZoneDef)
                        LVSISTART.Text = Math.Round(ZoneDef.MinVal, DecPrec + 2).ToString

                        LVSISTOP.Text = Math.Round(ZoneDef.MaxVal, DecPrec + 2).ToString
                        If Not NewTR Is Nothing Then
                            Try
                                LVAreaIS.Text = UOMConvert.ConvertArea(NewTR.Ranges(I).RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)
                                LVCV.Text = Math.Round(NewTR.Ranges(I).RangeStats.CoeffiecentOfVariation(), 3)
                            Catch ex As Exception
                                LVAreaIS.Text = ""
                                LVCV.Text = ""
                            End Try
                        End If

                        LVSISTART.BackColor = Color.White
                        LVSISTOP.BackColor = Color.White
                        LVAreaIS.BackColor = Color.White
                        LVCV.BackColor = Color.White
                        LVI.SubItems.Add(LVSISTART)
                        LVI.SubItems.Add(LVSISTOP)
                        LVI.SubItems.Add(LVAreaIS)
                        LVI.SubItems.Add(LVCV)
                        LVI2 = LVI.Clone

                        lstColorEntries.Items.Add(LVI2)
                    Next
                Case ColTabScaleMethod.Stretch98
                    lstColorEntries.Items.Clear()
                    If Not ZoneDefs Is Nothing Then
                        ZoneDefs.Clear()
                    Else
                        ZoneDefs = New List(Of ColorByValItemDotNet)
                    End If
                    ' Equal division between the 1% and 99% cut values set by the rad98Stretch
                    ' handler.
                    ColRange = (MaxVal - MinVal) / RangeCount
                    For I = 0 To RangeCount - 1
                        LVI.UseItemStyleForSubItems = False
                        LVI.BackColor = GetColTabEntry(RangeCount, I)

                        ZoneDef.eColor = LVI.BackColor
                        ZoneDef.MinVal = MinVal + I * ColRange
                        ZoneDef.MaxVal = MinVal + (I + 1) * ColRange
                        ZoneDefs.Add(ZoneDef)
                        LVSISTART.Text = Math.Round(ZoneDef.MinVal, DecPrec + 2).ToString

                        LVSISTOP.Text = Math.Round(ZoneDef.MaxVal, DecPrec + 2).ToString
                        If Not NewTR Is Nothing Then
                            Try
                                LVAreaIS.Text = UOMConvert.ConvertArea(NewTR.Ranges(I).RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)
                                LVCV.Text = Math.Round(NewTR.Ranges(I).RangeStats.CoeffiecentOfVariation(), 3)
                            Catch ex As Exception
                                LVAreaIS.Text = ""
                                LVCV.Text = ""
                            End Try
                        End If

                        LVSISTART.BackColor = Color.White
                        LVSISTOP.BackColor = Color.White
                        LVAreaIS.BackColor = Color.White
                        LVCV.BackColor = Color.White
                        LVI.SubItems.Add(LVSISTART)
                        LVI.SubItems.Add(LVSISTOP)
                        LVI.SubItems.Add(LVAreaIS)
                        LVI.SubItems.Add(LVCV)
                        LVI2 = LVI.Clone

                        lstColorEntries.Items.Add(LVI2)
                    Next
                Case ColTabScaleMethod.NaturalBreaks
                    If Not CNB_Busy Then
                        CNB_Busy = True
                        lstColorEntries.Items.Clear()
                        If Not ZoneDefs Is Nothing Then
                            ZoneDefs.Clear()
                        Else
                            ZoneDefs = New List(Of ColorByValItemDotNet)
                        End If
                        ' More than 20 zones is cut to 20, and the input is changed under
                        ' IsLoading so it does not rebuild. IsLoading is then False for the rest
                        ' of this call, and CNB_Busy is what still blocks re-entry here.
                        If RangeCount > 20 Then
                            IsLoading = True
                            IntegerInputRangeCountSelect.Value = 20
                            IsLoading = False
                            RangeCount = 20
                        End If
                        CalcNaturalBreaks(RangeCount - 1)

                        If Not KMeanZB Is Nothing Then
                            ' The inclusive bound means Count breaks give Count + 1 zones, so each
                            ' missing break means one fewer zone.
                            For I = 0 To KMeanZB.Count

                                If I = 0 Then
                                    ZoneDef.MinVal = SrcRaster.MinValue
                                    ZoneDef.MaxVal = KMeanZB(I)
                                ElseIf I = KMeanZB.Count Then
                                    ZoneDef.MinVal = KMeanZB(I - 1)
                                    ZoneDef.MaxVal = SrcRaster.MaxValue

                                Else
                                    ZoneDef.MinVal = KMeanZB(I - 1)
                                    ZoneDef.MaxVal = KMeanZB(I)
                                End If

                                LVI.UseItemStyleForSubItems = False
                                LVI.BackColor = GetColTabEntry(RangeCount, I)
                                ZoneDef.eColor = LVI.BackColor
                                LVSISTART.Text = Math.Round(ZoneDef.MinVal, DecPrec + 2).ToString
                                LVSISTOP.Text = Math.Round(ZoneDef.MaxVal, DecPrec + 2).ToString

                                Try
                                    LVAreaIS.Text = UOMConvert.ConvertArea(NewTR.Ranges(I).RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)
                                    LVCV.Text = Math.Round(NewTR.Ranges(I).RangeStats.CoeffiecentOfVariation(), 3)
                                Catch ex As Exception
                                    LVAreaIS.Text = ""
                                    LVCV.Text = ""
                                End Try

                                LVSISTART.BackColor = Color.White
                                LVSISTOP.BackColor = Color.White
                                LVAreaIS.BackColor = Color.White
                                LVCV.BackColor = Color.White
                                LVI.SubItems.Add(LVSISTART)
                                LVI.SubItems.Add(LVSISTOP)
                                LVI.SubItems.Add(LVAreaIS)
                                LVI.SubItems.Add(LVCV)
                                LVI2 = LVI.Clone
                                lstColorEntries.Items.Add(LVI2)
                                ZoneDefs.Add(ZoneDef)
                            Next
                        End If
                        CNB_Busy = False
                    End If
            End Select
            ' This runs for every method. ApplyPalette turns the new ZoneDefs into palette entries
            ' and a fresh NewTR.
            lstColorEntries.EndUpdate()
            ApplyPalette()
            ScaleAndDrawBitmapToPictureBox()
            IsLoading = False
        End If
    End Sub

    Private Sub nupdnRangeCountSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If Not IsLoading Then
            BuildListView()
        End If
    End Sub


    ''' <summary>
    ''' Maps zone InRangeNum of RangeCount to ColSource position InRangeNum / RangeCount × 255. CInt
    ''' rounds to the nearest integer with ties to even, so 63.75 gives 64 and 127.5 gives 128. A
    ''' position outside 0 to 254 reaches the end without Return and yields the default Color.
    ''' </summary>
    Private Function GetColTabEntry(ByVal RangeCount As Integer, ByVal InRangeNum As Integer) As Color
        Dim ColPos As Integer

        ColPos = CInt((InRangeNum / RangeCount) * 255)
        If ColPos >= 0 And ColPos < 255 Then
            Return ColSource(ColPos)
        End If
    End Function

    ''' <summary>
    ''' Reads a binary colour table into ColSource and paints it as a horizontal bar in picColbar.
    ''' </summary>
    Public Sub LoadColorBarFromFile(ByVal PaletteFile As String)

        ' EndsWith is not affected by Option Compare Text and compares case-sensitively.
        If Not PaletteFile.EndsWith(".COL_TAB") Then
            PaletteFile &= ".COL_TAB"
        End If

        ' FileMode.Open throws if the file does not exist.
        Dim fs As FileStream = New FileStream(PaletteFile, FileMode.Open)
        Dim br As BinaryReader = New BinaryReader(fs)
        Dim I, SourceIdx As Integer
        Dim iRed, iBlue, iGreen, iAlpha As Byte
        Dim NumColorsInTable As Integer
        Dim LinePen As New System.Drawing.Pen(Color.Black, 1)
        Dim LegendBitmap As Bitmap = New Bitmap(picColbar.Width, picColbar.Height, Imaging.PixelFormat.Format24bppRgb)
        Dim iGraphic As System.Drawing.Graphics
        Dim CBRect As Rectangle = New Rectangle(0, 0, picColbar.Width, picColbar.Height)
        Dim cc As Color

        ' The layout is an Int32 colour count, then four bytes per colour in red, green, blue,
        ' alpha order. Alpha is read and dropped, so the colours are opaque. A count over 256 runs
        ' past ColSource, and entries past the count keep their previous colours.
        NumColorsInTable = br.ReadInt32

        iGraphic = Graphics.FromImage(LegendBitmap)

        For I = 0 To NumColorsInTable - 1

            iRed = br.ReadByte
            iGreen = br.ReadByte
            iBlue = br.ReadByte
            iAlpha = br.ReadByte
            ColSource(I) = Color.FromArgb(iRed, iGreen, iBlue)

        Next
        ' Index 255 is white after every load, whatever the table held.
        ColSource(255) = Color.FromArgb(255, 255, 255)

        br.Close()
        fs.Close()
        ' Each pixel column x shows entry CInt(x / width × 254), so the bar covers entries 0 to
        ' 254; at width 200, column 100 shows entry 127.
        For I = 0 To CBRect.Width
            SourceIdx = CInt(I / CBRect.Width * 254)
            cc = ColSource(SourceIdx)
            LinePen.Color = cc
            iGraphic.DrawLine(LinePen, I + CBRect.X, CBRect.Y, I + CBRect.X, CBRect.Y + CBRect.Height)
        Next

        picColbar.Image = LegendBitmap
    End Sub
    ''' <summary>
    ''' Loads the chosen table and rebuilds the zones so they take its colours.
    ''' </summary>
    Private Sub cmbColSelect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbColSelect.SelectedIndexChanged
        Dim RasterPalette As String
        RasterPalette = mPalPath & CType(cmbColSelect.Items(cmbColSelect.SelectedIndex), String) & ".COL_TAB"
        LoadColorBarFromFile(RasterPalette)
        BuildListView()
    End Sub

    Private Sub RadEqualInterval_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadEqualInterval.CheckedChanged
        ' CheckedChanged fires both for the radio being cleared and for the one being set, so only
        ' the newly checked radio acts.
        If RadEqualInterval.Checked Then
            AutoBuildColor = True
            IntervalSel = ColTabScaleMethod.EqualInterval
            BuildListView()
        End If
    End Sub

    Private Sub RadEqualArea_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadEqualArea.CheckedChanged
        If RadEqualArea.Checked Then
            AutoBuildColor = True
            IntervalSel = ColTabScaleMethod.EqualArea
            ' Equal-area zoning works over the whole data range, so the inputs are reset to it.
            DoubleInputSrcMin.Value = Math.Round(Min, DecPrec)
            DoubleInputSrcMax.Value = Math.Round(Max, DecPrec)
            BuildListView()
        End If
    End Sub

    Private Sub RadTwoStdDevStrtch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadTwoStdDevStrtch.CheckedChanged
        Dim StdDevMin, StdDevMax As Single
        If RadTwoStdDevStrtch.Checked Then
            AutoBuildColor = True
            IntervalSel = ColTabScaleMethod.TwoStdDev
            ' For example, mean 50 and deviation 10 give 30 to 70; on a raster from 35 to 90 that
            ' clips to 35 to 70.
            StdDevMin = CSng(Math.Round(Mean - StdDev * 2, DecPrec))
            StdDevMax = CSng(Math.Round(Mean + StdDev * 2, DecPrec))
            If StdDevMin < SrcRaster.MinValue Then
                StdDevMin = SrcRaster.MinValue
            End If
            If StdDevMax > SrcRaster.MaxValue Then
                StdDevMax = SrcRaster.MaxValue
            End If
            DoubleInputSrcMin.Value = StdDevMin
            DoubleInputSrcMax.Value = StdDevMax
            BuildListView()
        End If
    End Sub

    Private Sub rad98Stretch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad98Stretch.CheckedChanged
        If rad98Stretch.Checked Then
            AutoBuildColor = True
            IntervalSel = ColTabScaleMethod.Stretch98
            DoubleInputSrcMin.Value = Math.Round(Low98Val, DecPrec)
            DoubleInputSrcMax.Value = Math.Round(High98Val, DecPrec)
            BuildListView()
        End If
    End Sub

    Private Sub radNaturalBreaks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNaturalBreaks.CheckedChanged
        ' Unlike the other methods, this one only rebuilds while AutoBuildColor is True.
        If AutoBuildColor And radNaturalBreaks.Checked Then
            AutoBuildColor = True
            IntervalSel = ColTabScaleMethod.NaturalBreaks
            BuildListView()
        End If

    End Sub

    ''' <summary>
    ''' Clusters a sample of the sorted cell values with k-means and stores the sorted cluster means
    ''' in KMeanZB as break values.
    ''' </summary>
    Private Sub CalcNaturalBreaks(ByVal Ranges As Integer)
        Dim kmeanVB As New Stats.KMeansVB
        Dim clusters As Stats.ClusterCollection
        Dim aCluster As Stats.Cluster
        Dim I As Integer

        Dim MaxTotalPoints As Integer = 4000
        Dim SampleSelect As Integer
        Dim TotalSamples As Integer
        Dim StoreArray As Double(,)


        ' At most 4,000 values are clustered. The stride is the integer quotient, and the first
        ' 4,000 strided values are taken; for example, 9,000 values give stride 2 and indices 0,
        ' 2, …, 7,998.
        If SortedDVals.Length > MaxTotalPoints Then


            SampleSelect = SortedDVals.Length \ MaxTotalPoints
            TotalSamples = MaxTotalPoints
        Else
            SampleSelect = 1
            TotalSamples = SortedDVals.Length
        End If

        ' A single column, so each sample is a one-value point.
        ReDim StoreArray(TotalSamples - 1, 0)
        For I = 0 To TotalSamples - 1
            StoreArray(I, 0) = SortedDVals(I * SampleSelect)
        Next
        I = 0
        Cursor.Current = Cursors.WaitCursor
        clusters = kmeanVB.ClusterDataSet(RangeCount - 1, StoreArray)
        Cursor.Current = Cursors.Default
        If clusters(0).Count > 0 Then
            ' The only caller passes RangeCount - 1, the same cluster count asked for above, so
            ' there is one slot per cluster. An empty cluster has no mean and gives no break, so
            ' repeated values can give fewer breaks. If the first cluster is empty, KMeanZB keeps
            ' its earlier contents.
            ReDim KMeanZB(Ranges - 1)

            For Each aCluster In clusters

                If aCluster.ClusterMean IsNot Nothing Then
                    KMeanZB(I) = aCluster.ClusterMean(0)
                    I += 1
                End If
            Next
            ' Trimmed to the filled slots and sorted ascending, since BuildListView pairs each
            ' break with the next one as a zone's bounds.
            ReDim Preserve KMeanZB(I - 1)
            Array.Sort(KMeanZB)
        End If
    End Sub
    ''' <summary>
    ''' Turns off automatic rebuilding for natural breaks only; no zones change here.
    ''' </summary>
    Private Sub radManual_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radManualColor.CheckedChanged
        AutoBuildColor = False

    End Sub

    ''' <summary>
    ''' Commits the rows as shown. The colours and the rounded bound text become the raster's
    ''' colour-by-value theme, then the map is redrawn and the dialog closes.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim ZoneDef(lstColorEntries.Items.Count - 1) As ColorByValItemWin
        For I As Integer = 0 To lstColorEntries.Items.Count - 1
            ZoneDef(I).eColor = ColorToInteger(lstColorEntries.Items(I).BackColor)
            ZoneDef(I).MinVal = CType(lstColorEntries.Items(I).SubItems(1).Text, Double)
            ZoneDef(I).MaxVal = CType(lstColorEntries.Items(I).SubItems(2).Text, Double)
        Next

        SrcRaster.LoadColorByValueTheme(ZoneDef)
        MDC.DrawMap()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Turns ZoneDefs into palette colours for the raster's 8-bit bitmap and totals area and
    ''' statistics per zone into a new NewTR. The bitmap is changed only when rows and ZoneDefs have
    ''' the same non-zero count, a raster is set, and the bitmap is 8bpp indexed; otherwise NewTR
    ''' becomes an empty set of ranges.
    ''' </summary>
    Private Sub ApplyPalette()
        Dim I, K As Integer
        Dim ZoneDef(lstColorEntries.Items.Count - 1) As ColorByValItemWin
        Dim newplt As System.Drawing.Imaging.ColorPalette, BmpData As Imaging.BitmapData
        Dim idx As Integer
        Dim BuiltTR As ThematicRanges = New ThematicRanges()
        BuiltTR.Ranges = New List(Of ThemeRange)

        If lstColorEntries.Items.Count = ZoneDefs.Count AndAlso lstColorEntries.Items.Count > 0 Then
            If Not SrcRaster Is Nothing Then
                Dim CellsPerValue As Double
                ' Area of one cell; for example, a resolution of 30 by 30 gives 900. It is passed
                ' to AddData along with each histogram class's count.
                CellsPerValue = SrcRaster.XResolution * SrcRaster.YResolution
                IsDirty = True
                For I = 0 To ZoneDefs.Count - 1
                    ZoneDef(I).eColor = ColorToInteger(ZoneDefs(I).eColor)
                    ZoneDef(I).MinVal = ZoneDefs(I).MinVal
                    ZoneDef(I).MaxVal = ZoneDefs(I).MaxVal
                Next

                If SrcRaster.emBitmap.PixelFormat = Imaging.PixelFormat.Format8bppIndexed Then
                    BmpData = SrcRaster.emBitmap.LockBits(New Rectangle(0, 0, SrcRaster.emBitmap.Width, SrcRaster.emBitmap.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format8bppIndexed)

                    ' Bitmap.Palette hands out a copy, so a fresh 256-entry palette is filled here
                    ' and assigned back as a whole.
                    newplt = GetColorPalette(256)

                    idx = 0

                    ' Palette index idx stands for class value ImageValues(idx). Indexes are
                    ' walked upward, and each goes to the first zone in order whose maximum is not
                    ' below its value; zone minimums are not checked. For example, maxima 10, 20,
                    ' 30 and values 5, 12, 25, 40 put the first three values in zones 0, 1 and 2,
                    ' and 40 falls to the tail below.
                    For K = 0 To ZoneDef.Length - 1

                        Do Until idx >= 255 OrElse ZoneDef(K).MaxVal < SrcRaster.ImageValues(idx)

                            BuiltTR.AddData(IntegerToColor(ZoneDef(K).eColor), SrcRaster.ImageValues(idx), CellsPerValue, SrcRaster.HistogramData.Classes(idx))

                            newplt.Entries(idx) = IntegerToColor(ZoneDef(K).eColor)


                            idx += 1
                        Loop

                    Next

                    ' Indexes left over after the last zone, whose values lie above every maximum,
                    ' take the last zone's colour.
                    If idx < 255 Then

                        For K = idx To 255
                            BuiltTR.AddData(IntegerToColor(ZoneDef(ZoneDef.Length - 1).eColor), SrcRaster.ImageValues(K), CellsPerValue, SrcRaster.HistogramData.Classes(K))

                            newplt.Entries(K) = IntegerToColor(ZoneDef(ZoneDef.Length - 1).eColor)

                        Next

                    End If

                    ' Index 255 always ends up as the background colour, overriding the tail loop.
                    newplt.Entries(255) = mDefBackColor

                    SrcRaster.emBitmap.Palette = newplt
                    SrcRaster.emBitmap.UnlockBits(BmpData)

                    ' The histogram image is rebuilt after the palette change.
                    picHisto.Image = MDC.BuildHistogramBitmap(SrcRaster.LayerName, picHisto.Width, picHisto.Height)
                End If

            End If
        End If

        ' This runs on every call, so a call that skips the bitmap still replaces NewTR with an
        ' empty set.
        Me.NewTR = BuiltTR

    End Sub

    ''' <summary>
    ''' ColorPalette has no public constructor, so a 1 × 1 bitmap of an indexed format is made just
    ''' to take its palette: 1bpp for up to 2 colours, 4bpp for up to 16, else 8bpp with 256
    ''' entries. The returned palette is a copy and stays usable after the bitmap is disposed.
    ''' </summary>
    Private Function GetColorPalette(ByVal nColors As Integer) As System.Drawing.Imaging.ColorPalette
        Dim pf As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format1bppIndexed

        If nColors > 2 Then pf = System.Drawing.Imaging.PixelFormat.Format4bppIndexed
        If nColors > 16 Then pf = System.Drawing.Imaging.PixelFormat.Format8bppIndexed

        Dim bmp As System.Drawing.Bitmap = New System.Drawing.Bitmap(1, 1, pf)

        Dim plt As System.Drawing.Imaging.ColorPalette = bmp.Palette

        bmp.Dispose()

        Return plt

    End Function

    ''' <summary>
    ''' Draws the raster bitmap into picBitmapDisp on white, inside a 3-pixel margin, keeping its
    ''' aspect ratio. When the box is relatively wider than the bitmap, the height fills and the
    ''' width is height × aspect, centred across; otherwise the width fills and the height is width
    ''' ÷ aspect. For example, a 300 × 200 box and a square bitmap give 194 × 194 drawn at x 56, y
    ''' 3.
    ''' </summary>
    Private Sub ScaleAndDrawBitmapToPictureBox()
        Dim StartX, StartY As Integer
        Dim ResolutionAspect, BMAP_Aspect As Double
        Dim X, Y, W, H As Integer
        Dim iGraphic As System.Drawing.Graphics
        Dim bg As New SolidBrush(Color.White)
        Dim DispBmp As Bitmap
        DispBmp = New Bitmap(picBitmapDisp.Width, picBitmapDisp.Height, Imaging.PixelFormat.Format24bppRgb)
        If SrcRaster IsNot Nothing Then
            iGraphic = Graphics.FromImage(DispBmp)
            iGraphic.FillRectangle(bg, New Rectangle(0, 0, DispBmp.Width, DispBmp.Height))
            StartX = 3
            StartY = 3
            W = picBitmapDisp.Width - 6
            H = picBitmapDisp.Height - 6

            ResolutionAspect = picBitmapDisp.Width / picBitmapDisp.Height
            BMAP_Aspect = SrcRaster.emBitmap.Width / SrcRaster.emBitmap.Height
            If ResolutionAspect >= BMAP_Aspect Then
                If ResolutionAspect >= BMAP_Aspect Then
                    W = H * BMAP_Aspect

                    X = CInt(DispBmp.Width / 2 - W / 2)
                    Y = CInt(DispBmp.Height / 2 - H / 2)

                    iGraphic.DrawImage(SrcRaster.emBitmap, StartX + X, StartY, W, H)
                End If


            Else
                H = W / BMAP_Aspect

                X = CInt(DispBmp.Width / 2 - W / 2)
                Y = CInt(DispBmp.Height / 2 - H / 2)

                iGraphic.DrawImage(SrcRaster.emBitmap, StartX + X, StartY + Y, W, H)
            End If

            picBitmapDisp.Image = DispBmp
        End If

    End Sub

    Private Sub btnReCalc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReCalc.Click
        BuildListView()
    End Sub

    ''' <summary>
    ''' Bound edits rebuild only when focus leaves the input, not on every value change.
    ''' </summary>
    Private Sub DoubleInputSrcMax_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoubleInputSrcMax.Leave
        BuildListView()
    End Sub

    Private Sub DoubleInputSrcMin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DoubleInputSrcMin.Leave
        BuildListView()
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Puts back the palette captured in SetSourceRaster and redraws the preview. The rows,
        ' ZoneDefs and NewTR are left as they are.
        SrcRaster.emBitmap.Palette = CurrPal
        ScaleAndDrawBitmapToPictureBox()
    End Sub

    Private Sub IntegerInputRangeCountSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IntegerInputRangeCountSelect.ValueChanged
        ' Every count change rebuilds, but BuildListView ignores the call while IsLoading is True.
        BuildListView()
    End Sub

    ''' <summary>
    ''' Loads a saved XML theme into the rows and ZoneDefs, then recolours and redraws.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        Dim LoadTRD As OpenFileDialog = New OpenFileDialog
        Dim LoadFileName As String
        LoadTRD.InitialDirectory = mPalPath
        LoadTRD.DefaultExt = "*.THM_TAB"
        LoadTRD.Filter = "Theme Based Color Tables(*.THM_TAB)|*.THM_TAB"
        LoadTRD.FilterIndex = 0
        ' NewTR is emptied before the dialog opens, so cancelling leaves it empty.
        NewTR = Nothing
        NewTR = New ThematicRanges
        If LoadTRD.ShowDialog() = DialogResult.OK Then
            Dim TRRange As ThemeRange
            Dim LVI As ListViewItem
            Dim LVSISTART As ListViewItem.ListViewSubItem
            Dim LVSISTOP As ListViewItem.ListViewSubItem
            Dim LVAreaIS As ListViewItem.ListViewSubItem
            Dim LVCV As ListViewItem.ListViewSubItem
            ' Under IsLoading, setting the count and bounds below does not rebuild over the loaded
            ' rows.
            IsLoading = True
            If Not ZoneDefs Is Nothing Then
                ZoneDefs.Clear()
            End If
            LoadFileName = LoadTRD.FileName
            NewTR = ReadThematicRangeFromFile(LoadFileName)
            lstColorEntries.BeginUpdate()
            lstColorEntries.Items.Clear()
            ' The file must hold at least one range. The bounds come from the first range's
            ' minimum and the last range's maximum.
            Dim LastMaxVal As Single = CType(NewTR.Ranges(0).RangeStats.MinimumValue, Single)
            IntegerInputRangeCountSelect.Value = NewTR.Ranges.Count
            DoubleInputSrcMin.Value = NewTR.Ranges(0).RangeStats.MinimumValue
            DoubleInputSrcMax.Value = NewTR.Ranges(NewTR.Ranges.Count - 1).RangeStats.MaximumValue
            For Each TRRange In NewTR.Ranges
                LVI = New ListViewItem
                LVSISTART = New ListViewItem.ListViewSubItem
                LVSISTOP = New ListViewItem.ListViewSubItem
                LVAreaIS = New ListViewItem.ListViewSubItem
                LVCV = New ListViewItem.ListViewSubItem

                LVI.UseItemStyleForSubItems = False
                LVI.BackColor = IntegerToColor(TRRange.ThemeColor)
                LVSISTART.Text = Math.Round(TRRange.RangeStats.MinimumValue, SrcRaster.DecimalPrecision + 2)
                LVSISTOP.Text = Math.Round(TRRange.RangeStats.MaximumValue, SrcRaster.DecimalPrecision + 2)
                ' Area and CV start at 0 in these rows.
                LVAreaIS.Text = 0
                LVCV.Text = 0

                LVI.SubItems.Add(LVSISTART)
                LVI.SubItems.Add(LVSISTOP)
                LVI.SubItems.Add(LVAreaIS)
                LVI.SubItems.Add(LVCV)
                lstColorEntries.Items.Add(LVI)
            Next
            ' ZoneDefs is rebuilt from the row text so that it matches the rows one to one, as
            ' ApplyPalette requires.
            ZoneDefs = New List(Of ColorByValItemDotNet)
            For Each LVI In lstColorEntries.Items
                Dim zd As ColorByValItemDotNet
                zd = New ColorByValItemDotNet
                zd.eColor = LVI.BackColor
                zd.MinVal = CType(LVI.SubItems(1).Text, Double)
                zd.MaxVal = CType(LVI.SubItems(2).Text, Double)
                ZoneDefs.Add(zd)
            Next
            IsLoading = False
            lstColorEntries.EndUpdate()
            lstColorEntries.EndUpdate()

            ' Rewrites the rows once more from the file's ranges, joining each row's start to the
            ' previous maximum. ApplyPalette then builds NewTR from ZoneDefs.
            LoadThemeRangeToListView(NewTR)
            ApplyPalette()
            ScaleAndDrawBitmapToPictureBox()


        End If
    End Sub

    ''' <summary>
    ''' Saves only each row's colour and its minimum and maximum text; area and CV are not written.
    ''' </summary>
    Private Sub btnSaveThematicTable_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveThematicTable.Click
        Dim SaveTRD As SaveFileDialog = New SaveFileDialog
        Dim SaveFileName As String
        SaveTRD.InitialDirectory = mPalPath
        SaveTRD.DefaultExt = "*.THM_TAB"
        SaveTRD.Filter = "Theme Based Color Tables(*.THM_TAB)|*.THM_TAB"
        SaveTRD.FilterIndex = 0

        If SaveTRD.ShowDialog() = DialogResult.OK Then
            SaveFileName = SaveTRD.FileName
            Dim SaveTR As ThematicRanges = New ThematicRanges
            Dim TRRange As ThemeRange
            SaveTR.Ranges = New List(Of ThemeRange)
            For Each LVI As ListViewItem In lstColorEntries.Items
                TRRange = New ThemeRange
                TRRange.ThemeColor = ColorToInteger(LVI.BackColor)
                TRRange.RangeStats = New Stats

                TRRange.RangeStats.MinimumValue = CType(LVI.SubItems(1).Text, Double)
                TRRange.RangeStats.MaximumValue = CType(LVI.SubItems(2).Text, Double)
                SaveTR.Ranges.Add(TRRange)
            Next
            SaveThematicRangeToFile(SaveFileName, SaveTR)

        End If
    End Sub

    ''' <summary>
    ''' Deserializes a ThematicRanges from XML. The Object result converts implicitly to
    ''' ThematicRanges.
    ''' </summary>
    Public Function ReadThematicRangeFromFile(ByVal FileName As String) As ThematicRanges
        Dim iTR As ThematicRanges = New ThematicRanges
        Dim iSR As StreamReader
        Dim iXS As XmlSerializer

        iSR = New StreamReader(FileName)
        iXS = New XmlSerializer(iTR.GetType())

        iTR = iXS.Deserialize(iSR)
        iSR.Close()
        Return iTR
    End Function
    ''' <summary>
    ''' Serializes the ranges as XML. This StreamWriter constructor replaces any existing file
    ''' rather than appending to it.
    ''' </summary>
    Public Sub SaveThematicRangeToFile(ByVal FileName As String, ByVal ThemeRangeCollection As ThematicRanges)
        Dim iSW As StreamWriter
        Dim iXS As XmlSerializer

        iSW = New StreamWriter(FileName)
        iXS = New XmlSerializer(ThemeRangeCollection.GetType)

        iXS.Serialize(iSW, ThemeRangeCollection)
        iSW.Close()
    End Sub
End Class
