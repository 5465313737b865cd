' Lets a user split one numeric column of a map layer into colored value ranges and saves them in
' that layer's drawing attributes. SetInputLayer must run first: it binds the layer and map, lists
' the columns, reads each object's value into DVals and a sorted copy in SortedDVals, and computes
' the minimum, maximum, mean, standard deviation and near-percentile bounds. The scaling radio
' buttons set the bounds in the min and max text boxes, and BuildListView then rebuilds the list
' rows and the parallel ZoneDefs list from those bounds and the palette in ColSource. Apply and
' the preview button copy ZoneDefs into the attributes file and pass it to the map. Many other
' controls write their one setting straight back to the same per-layer attributes file.
Option Compare Text

Imports RalbeFen.Structures

Public Class DialogThematicDrawing
  ''' <summary>
  ''' Decimal places used when rounding bounds for the text boxes and list rows; set to 2 on load.
  ''' </summary>
  Dim DecPrec As Int32
  Dim RangeCount As Int32
  ''' <summary>
  ''' One value per drawing object, in the layer's own order; objects of other types leave their
  ''' slot at 0.
  ''' </summary>
  Dim DVals() As Double
  ''' <summary>
  ''' Ascending copy of DVals; EqualArea, the percentile bounds and natural breaks all index into
  ''' it, and BuildListView does nothing while it is Nothing.
  ''' </summary>
  Dim SortedDVals() As Double
  Dim CurrTR As ThematicRanges
  Dim NewTR As ThematicRanges
  Dim LayName As String
  Dim bDirty As Boolean = False
  Dim BoundMap As MapDisplayControl
  Dim DT As DataTable
  Dim DC As DataColumn
  Dim MinDVal As Double
  Dim MaxDval As Double
  ''' <summary>
  ''' Values about 1% in from each end of SortedDVals, used as the bounds for the 98% stretch.
  ''' </summary>
  Dim Low98Val As Double
  Dim High98Val As Double
  Dim Mean As Double
  Dim StdDev As Double
  Dim IsDirty As Boolean
  ''' <summary>
  ''' Set while natural breaks are being built, so that the nested BuildListView raised by capping
  ''' the range count does nothing.
  ''' </summary>
  Dim CNB_Busy As Boolean
  ''' <summary>
  ''' While True, BuildListView returns at once, so controls can be set without rebuilding the
  ''' ranges.
  ''' </summary>
  Dim IsLoading As Boolean
  Dim IntervalSel As ColTabScaleMethod
  ''' <summary>
  ''' Sorted cluster means from CalcNaturalBreaks, used as the inner break values between ranges.
  ''' </summary>
  Dim KMeanZB() As Single
  Dim SrcDrw As GK_DrawingLayer
  ''' <summary>
  ''' 256 palette colors: LoadColorBarFromFile fills them from the file and sets the last entry to
  ''' white, and GetColTabEntry reads entries 0 to 254.
  ''' </summary>
  Dim ColSource(255) As Color
  ''' <summary>
  ''' Natural breaks are built only while this is True; it is set by the auto and manual color
  ''' radios and by a chip edit.
  ''' </summary>
  Dim AutoBuildColor As Boolean
  Dim DRow As DataRow
  Dim DA As DrawingAttributes
  Dim SelLVItem As ListViewItem
  Dim Pals() As IO.FileInfo
  ''' <summary>
  ''' One range per list row, in the same order; Apply and the preview button read the ranges from
  ''' here and not from the rounded list text.
  ''' </summary>
  Dim ZoneDefs As List(Of ColorByValItemDotNet)

  Private Sub frmSelectThemeColumn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Dim itmProtoType As New ListViewItem            'Prototype for list items 
    Dim itm As New ListViewItem                     'Actual list object from prototype
    Dim sitmA As New ListViewItem.ListViewSubItem   'Sub item class class is used to create strings
    Dim sitmB As New ListViewItem.ListViewSubItem
    Dim sitmC As New ListViewItem.ListViewSubItem
    Dim sitmD As New ListViewItem.ListViewSubItem
    Dim itr As Int32
    Dim Dir As IO.DirectoryInfo

    DecPrec = 2
    DA = New DrawingAttributes
    DA.GetFromFile(LayName)
    ' Checking the radios and choosing the palette below raise handlers that call BuildListView,
    ' and this flag makes those calls return at once.
    IsLoading = True

    lstColorEntries.Activation = ItemActivation.OneClick
    AutoBuildColor = True
    'Create 5 columns
    lstColorEntries.Columns.Add("Color", 25, HorizontalAlignment.Center)
    lstColorEntries.Columns.Add("Min", 60, HorizontalAlignment.Center)
    lstColorEntries.Columns.Add("Max", 60, HorizontalAlignment.Center)
    lstColorEntries.Columns.Add("Area", 60, HorizontalAlignment.Center)
    lstColorEntries.Columns.Add("Var", 60, HorizontalAlignment.Center)
    RadEqualInterval.Checked = True
    radAutoColor.Checked = True

    ' The palette folder is scanned for .COL_TAB files, matched without regard to case because of
    ' Option Compare Text, and is created if it is missing.
    Dir = New IO.DirectoryInfo(CommonFunctions.mPalPath)
    If Dir.Exists Then
      Pals = Dir.GetFiles
      For itr = 0 To Pals.Length - 1
        If Pals(itr).Extension = ".COL_TAB" Then
          cmbColSelect.Items.Add(IO.Path.GetFileNameWithoutExtension(Pals(itr).Name))
        End If
      Next
    Else
      Dir.Create()
    End If
    CurrTR = New ThematicRanges
    CurrTR.Ranges = New List(Of ThemeRange)
    ' Choosing the default palette raises cmbColSelect_SelectedIndexChanged, which loads its
    ' colors into ColSource before any ranges are built.
    cmbColSelect.SelectedIndex = cmbColSelect.FindString(IO.Path.GetFileNameWithoutExtension(mDefColorTable))
    IsLoading = False
  End Sub

  Public Sub SetInputLayer(ByVal SourceDrawing As GK_DrawingLayer, ByVal BM As MapDisplayControl)
    Dim DrawProps As New DrawingAttributes
    Dim Ord As Int32
    Dim Ind As Int32 = 0
    Dim itmProtoType As New ListViewItem            'Prototype for list items 
    Dim itm As New ListViewItem                     'Actual list object from prototype
    Dim WkString As String
    Dim sitmA As New ListViewItem.ListViewSubItem   'Sub item class class is used to create strings
    Dim sitmB As New ListViewItem.ListViewSubItem
    Dim sitmC As New ListViewItem.ListViewSubItem
    Dim sitmD As New ListViewItem.ListViewSubItem
    Dim obj As GK_DrawingObject
    Dim LowIndex As Int32

    ' Stores the layer and map that every later handler uses, and rebuilds the form from the
    ' layer's saved attributes.
    SrcDrw = SourceDrawing
    BoundMap = BM
    NewTR = Nothing
    NewTR = New ThematicRanges
    NewTR.Ranges = New List(Of ThemeRange)
    LayName = SrcDrw.LayerName

    cmbDBFields.Items.Clear()
    DrawProps.GetFromFile(LayName)
    DrawProps.DrawWithWorldSize = True
    chkFillPolys.Checked = DrawProps.FillPolygon
    Select Case DrawProps.PointStyle
      Case CInt(PointStyleEnum.Circle)
        radCircle.Checked = True
      Case CInt(PointStyleEnum.Square)
        radSquare.Checked = True
      Case CInt(PointStyleEnum.Triangle)
        radTriangle.Checked = True
    End Select

    ' The column combo is filled from the data table that the map holds for this layer.
    DT = BoundMap.GetAccessToLayerDataTable(LayName)
    For Each DC In DT.Columns
      cmbDBFields.Items.Add(DC.ColumnName)
    Next
    ' If this selects the saved column, cmbDBFields_SelectedIndexChanged runs, which writes the
    ' column back and recalculates the statistics.
    SetComboFromValue(cmbDBFields, DrawProps.ThematicColumn)

    'Set the Size for the Points
    If DrawProps.PointWorldSize = 0.0 Then DrawProps.PointWorldSize = 10.0
    ' A saved size of 0 is shown as 10; setting NUD1 raises its handler, which writes the size
    ' back to the file.
    NUD1.Value = DrawProps.PointWorldSize

    If DrawProps.ThematicColumn IsNot Nothing Then
      ' Each object reads its value from the data row at its own Index, so the rows and objects
      ' must stay in step.
      ReDim DVals(SrcDrw.Count - 1)
      DT = SrcDrw.LayerDataTable
      DC = DT.Columns.Item(DrawProps.ThematicColumn)
      If DC IsNot Nothing Then
        Ord = DC.Ordinal
        Ind = 0
        For Each obj In SrcDrw
          DRow = DT.Rows(obj.Index)
          WkString = DT.Columns(Ord).ColumnName
          obj.Value = CDbl(DRow.Item(WkString))
          Select Case obj.ObjType
            Case DrawObjectType.Point, DrawObjectType.PointZ
              obj.FillPolys = DrawProps.FillPolygon
              ' Points are weighted 1 each, while polygons and multipolygons are weighted by their
              ' area, so the layer mean is area-weighted for polygon layers.
              NewTR.LayerStats.AddValue(obj.Value, 1.0)
              DVals(Ind) = obj.Value
            Case DrawObjectType.Polygon
              obj.FillPolys = DrawProps.FillPolygon
              Dim Poly As GK_Polygon
              Poly = CType(obj, GK_Polygon)
              NewTR.LayerStats.AddValue(Poly.Value, Poly.Area)
              DVals(Ind) = obj.Value
            Case DrawObjectType.PolyPolygon
              obj.FillPolys = DrawProps.FillPolygon
              Dim PolyPoly As GK_PolyPolygon
              PolyPoly = CType(obj, GK_PolyPolygon)
              NewTR.LayerStats.AddValue(PolyPoly.Value, PolyPoly.Area)
              DVals(Ind) = obj.Value
          End Select
          Ind += 1
        Next

        ReDim SortedDVals(DVals.Length - 1)
        DVals.CopyTo(SortedDVals, 0)
        Array.Sort(SortedDVals)
        ' CInt rounds half to even, so 250 objects give LowIndex 2, Low98Val SortedDVals(2) and
        ' High98Val SortedDVals(247); with 50 or fewer objects LowIndex is 0 and the bounds are
        ' the extreme values.
        LowIndex = CInt(CDbl(Ind) * 0.01)
        Low98Val = SortedDVals(LowIndex)
        High98Val = SortedDVals(SortedDVals.Length - LowIndex - 1)

        'Get Layer Statistics
        MinDVal = NewTR.LayerStats.MinimumValue
        MaxDval = NewTR.LayerStats.MaximumValue
        Mean = NewTR.LayerStats.Mean
        StdDev = NewTR.LayerStats.StdDev
        'Set the Source Value Box
        txtSrcMin.Text = Math.Round(MinDVal, 3)
        txtSrcMax.Text = Math.Round(MaxDval, 3)

        'Set the Stat Display
        lblMin.Text = Math.Round(MinDVal, 3)
        lblStdDev.Text = Math.Round(StdDev, 3)
        lblMax.Text = Math.Round(MaxDval, 3)
        lblMean.Text = Math.Round(Mean, 3)
        lblCoeffVar.Text = Math.Round(NewTR.LayerStats.CoeffiecentOfVariation, 1)
        IsDirty = False
      Else
        ' With no usable column the range count is set to 20; the BuildListView this raises
        ' returns early while SortedDVals is still Nothing.
        nupdnRangeCountSelect.Value = 20
      End If
    End If

    lstColorEntries.Items.Clear()
    lstColorEntries.BeginUpdate()
    With DrawProps
      If .ThemeRanges IsNot Nothing AndAlso .ThemeRanges.Length <> 0 Then
        ' Saved ranges are shown with 0 in the Area and Var columns, and ZoneDefs holds them for
        ' Apply and Preview. IsLoading keeps the spinner from building other ranges into the list.
        IsLoading = True
        nupdnRangeCountSelect.Value = .ThemeRanges.Length
        IsLoading = False
        ZoneDefs = New List(Of ColorByValItemDotNet)
        For Ind = 0 To .ThemeRanges.Length - 1
          ' Saved colors are stored as integers and are turned back into Color values for ZoneDefs
          ' and the row chip.
          ZoneDefs.Add(New ColorByValItemDotNet With {.eColor = IntegerToColor(DrawProps.ThemeRanges(Ind).eColor), .MinVal = DrawProps.ThemeRanges(Ind).MinVal, .MaxVal = DrawProps.ThemeRanges(Ind).MaxVal})
          itmProtoType.UseItemStyleForSubItems = False
          itmProtoType.BackColor = IntegerToColor(.ThemeRanges(Ind).eColor)
          sitmA.Text = CStr(.ThemeRanges(Ind).MinVal)
          sitmB.Text = CStr(.ThemeRanges(Ind).MaxVal)
          sitmC.Text = CStr(0)
          sitmD.Text = CStr(0)
          sitmA.BackColor = Color.White
          sitmB.BackColor = Color.White
          sitmC.BackColor = Color.White
          sitmD.BackColor = Color.White
          itmProtoType.SubItems.Add(sitmA)
          itmProtoType.SubItems.Add(sitmB)
          itmProtoType.SubItems.Add(sitmC)
          itmProtoType.SubItems.Add(sitmD)
          'Clone the List
          itm = CType(itmProtoType.Clone, ListViewItem)
          lstColorEntries.Items.Add(itm)
        Next
      End If
    End With
    lstColorEntries.EndUpdate()
  End Sub

  ''' <summary>
  ''' Recomputes the layer statistics for the column named in the saved attributes file, so the
  ''' column must be written there before this is called.
  ''' </summary>
  Private Sub CalcLayerStats()
    Dim Ord As Int32
    Dim LowIndex As Int32

    Dim Ind As Int32 = 0
    Dim obj As GK_DrawingObject
    NewTR = Nothing
    NewTR = New ThematicRanges
    NewTR.Ranges = New List(Of ThemeRange)
    NewTR.LayerStats = New Stats
    ' Unlike SetInputLayer, a fresh Stats object is made here and told to ignore zeros.
    NewTR.LayerStats.IgnoreZeros = True
    ' Sentinel start values; they stay in place only when the saved column is not found in the
    ' table.
    MinDVal = Double.MaxValue
    MaxDval = Double.MinValue
    StdDev = 0.0
    Mean = 0.0
    DA = New DrawingAttributes
    DA.GetFromFile(SrcDrw.LayerName)
    ReDim DVals(SrcDrw.Count - 1)
    DT = SrcDrw.LayerDataTable
    DC = DT.Columns.Item(DA.ThematicColumn)
    If DC IsNot Nothing Then
      Ord = DC.Ordinal
      ' A FormatException from a non-numeric cell ends the loop early; objects after it keep their
      ' old Value and their DVals slots stay 0, and the statistics use what was gathered.
      Try
        For Each obj In SrcDrw
          DRow = DT.Rows(obj.Index)
          'Assign the value from the selected column.
          obj.Value = CDbl(DRow.Item(Ord))
          Select Case obj.ObjType
            Case DrawObjectType.Point, DrawObjectType.PointZ
              NewTR.LayerStats.AddValue(obj.Value, 1.0)
              DVals(Ind) = obj.Value
            Case DrawObjectType.Polygon
              Dim Poly As GK_Polygon
              Poly = CType(obj, GK_Polygon)
              NewTR.LayerStats.AddValue(Poly.Value, Poly.Area)
              DVals(Ind) = obj.Value
            Case DrawObjectType.PolyPolygon
              Dim PolyPoly As GK_PolyPolygon
              PolyPoly = CType(obj, GK_PolyPolygon)
              NewTR.LayerStats.AddValue(PolyPoly.Value, PolyPoly.Area)
              DVals(Ind) = obj.Value

          End Select
          Ind += 1
        Next
      Catch ex As FormatException
      End Try
      'Get Layer Statistics
      ReDim SortedDVals(DVals.Length - 1)
      DVals.CopyTo(SortedDVals, 0)
      Array.Sort(SortedDVals)
      LowIndex = CInt(CDbl(Ind) * 0.01)
      Low98Val = SortedDVals(LowIndex)
      ' This matches the index used in SetInputLayer whenever the loop reached every object.
      High98Val = SortedDVals(DVals.Length - LowIndex - 1)

      MinDVal = NewTR.LayerStats.MinimumValue
      MaxDval = NewTR.LayerStats.MaximumValue
      Mean = NewTR.LayerStats.Mean
      StdDev = NewTR.LayerStats.StdDev
      'Set the Source Value Box
      txtSrcMin.Text = Math.Round(MinDVal, 3)
      txtSrcMax.Text = Math.Round(MaxDval, 3)

      'Set the Stat Display
      lblMin.Text = Math.Round(MinDVal, 3)
      lblStdDev.Text = Math.Round(StdDev, 3)
      lblMax.Text = Math.Round(MaxDval, 3)
      lblMean.Text = Math.Round(Mean, 3)
    End If
  End Sub

  Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
    Dim DA As New DrawingAttributes
    Dim Ind As Int32
    ' One entry for each list row; it is filled from ZoneDefs by index.
    Dim ClrBVI(lstColorEntries.Items.Count - 1) As ColorByValItemWin
    'Now lets save the thing

    'Load the ranges into the theme range array
    For Ind = 0 To lstColorEntries.Items.Count - 1
      ' Ranges come from ZoneDefs, not from the list text, matched by index. List rows and
      ' ZoneDefs must stay one to one: BuildListView adds to both for every range, and a chip
      ' edit refills ZoneDefs from the list.
      ClrBVI(Ind).eColor = ColorToInteger(ZoneDefs(Ind).eColor)
      ClrBVI(Ind).MinVal = ZoneDefs(Ind).MinVal
      ClrBVI(Ind).MaxVal = ZoneDefs(Ind).MaxVal
    Next
    With DA
      'Load the layer with its base drawing attributes
      .GetFromFile(SrcDrw.LayerName)
      .PointWorldSize = NUD1.Value
      .ThemeRanges = ClrBVI
      .DrawWithWorldSize = True
      .DrawThematic = True
      .WriteToFile(SrcDrw.LayerName)
      BoundMap.ChangeDrawingAppearance(SrcDrw.LayerName, DA, True)
      Me.Close()
    End With
  End Sub

  Private Sub cmbDBFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDBFields.SelectedIndexChanged
    Dim DA As New DrawingAttributes

    DA.GetFromFile(SrcDrw.LayerName)

    ' The chosen column is written to the file before CalcLayerStats, because that method reads
    ' the column name from the file.
    DA.ThematicColumn = cmbDBFields.Text
    Dim DR1 As DataRow
    DR1 = DT.Rows(0)
    ' The first row's value is shown as an example of the column's contents.
    lblExample.Text = CStr(DR1.Item(DA.ThematicColumn))
    DA.WriteToFile(SrcDrw.LayerName)
    CalcLayerStats()
  End Sub

#Region "Point Dropdown Selectors"

  Private Sub radCircle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radCircle.CheckedChanged
    ' Each point style handler reads the attributes file, changes only the point style and writes
    ' it back, so other saved settings are kept.
    Dim DA As New DrawingAttributes
    DA.GetFromFile(SrcDrw.LayerName)
    DA.PointStyle = CInt(PointStyleEnum.Circle)
    DA.WriteToFile(SrcDrw.LayerName)
  End Sub

  Private Sub radSquare_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSquare.CheckedChanged
    Dim DA As New DrawingAttributes
    DA.GetFromFile(SrcDrw.LayerName)
    DA.PointStyle = CInt(PointStyleEnum.Square)
    DA.WriteToFile(SrcDrw.LayerName)
  End Sub

  Private Sub radTriangle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radTriangle.CheckedChanged
    Dim DA As New DrawingAttributes
    DA.GetFromFile(SrcDrw.LayerName)
    DA.PointStyle = CInt(PointStyleEnum.Triangle)
    DA.WriteToFile(SrcDrw.LayerName)
  End Sub

  Private Sub radCrossHair_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radCrossHair.CheckedChanged
    Dim DA As New DrawingAttributes
    DA.GetFromFile(SrcDrw.LayerName)
    DA.PointStyle = CInt(PointStyleEnum.CrossHair)
    DA.WriteToFile(SrcDrw.LayerName)
  End Sub
#End Region
#Region "List Control Event Handlers"

  Private Sub nupdnRangeCountSelect_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nupdnRangeCountSelect.ValueChanged
    ' Any change of range count rebuilds the ranges, unless IsLoading is set.
    BuildListView()
  End Sub

  ''' <summary>
  ''' Rebuilds the list rows and ZoneDefs together for the scaling method in IntervalSel, taking
  ''' colors from GetColTabEntry spread across the palette.
  ''' </summary>
  Private Sub BuildListView()
    Dim itmProtoType As New ListViewItem            'Prototype for list items 
    Dim itm As New ListViewItem                     'Actual list object from prototype
    Dim Interval As Double
    Dim Ind As Int32
    Dim MinVal As Double
    Dim MaxVal As Double
    Dim sitmA As New ListViewItem.ListViewSubItem   'Sub item class class is used to create strings
    Dim sitmB As New ListViewItem.ListViewSubItem
    Dim sitmC As New ListViewItem.ListViewSubItem
    Dim sitmD As New ListViewItem.ListViewSubItem

    If IsLoading = True Then Exit Sub
    If SortedDVals Is Nothing Then Exit Sub
    lstColorEntries.BeginUpdate()
    RangeCount = nupdnRangeCountSelect.Value
    ' Bounds come from the text boxes, which the scaling radios fill before they call this;
    ' EqualArea and natural breaks do not use them.
    MinVal = CDbl(txtSrcMin.Text)
    MaxVal = CDbl(txtSrcMax.Text)
    Select Case IntervalSel
      Case ColTabScaleMethod.EqualInterval
        lstColorEntries.Items.Clear()
        If ZoneDefs IsNot Nothing Then
          ZoneDefs.Clear()
        Else
          ZoneDefs = New List(Of ColorByValItemDotNet)
        End If

        ' Equal-width ranges: min 0, max 100 and 4 ranges give an interval of 25 and ranges 0–25,
        ' 25–50, 50–75 and 75–100.
        Interval = (MaxVal - MinVal) / RangeCount
        For Ind = 0 To RangeCount - 1
          itmProtoType.UseItemStyleForSubItems = False
          itmProtoType.BackColor = GetColTabEntry(RangeCount, Ind)
          Dim ClrBVI As ColorByValItemDotNet
          ClrBVI.eColor = itmProtoType.BackColor
          ClrBVI.MinVal = MinVal + (Ind * Interval)
          ClrBVI.MaxVal = MinVal + ((Ind + 1) * Interval)
          ZoneDefs.Add(ClrBVI)
          sitmA.Text = Math.Round(ClrBVI.MinVal, DecPrec).ToString()
          sitmB.Text = Math.Round(ClrBVI.MaxVal, DecPrec).ToString()
          sitmC.Text = CStr(0)
          sitmD.Text = CStr(0)
          sitmA.BackColor = Color.White
          sitmB.BackColor = Color.White
          sitmC.BackColor = Color.White
          sitmD.BackColor = Color.White
          itmProtoType.SubItems.Add(sitmA)
          itmProtoType.SubItems.Add(sitmB)
          itmProtoType.SubItems.Add(sitmC)
          itmProtoType.SubItems.Add(sitmD)
          'Clone the List
          itm = CType(itmProtoType.Clone, ListViewItem)
          lstColorEntries.Items.Add(itm)
        Next
      Case ColTabScaleMethod.EqualArea
        lstColorEntries.Items.Clear()
        If ZoneDefs IsNot Nothing Then
          ZoneDefs.Clear()
        Else
          ZoneDefs = New List(Of ColorByValItemDotNet)
        End If

        ' Each range holds about the same number of objects: 100 values and 4 ranges give an
        ' increment of 25, breaks at SortedDVals(25), (50) and (75), and a last range that ends at
        ' SortedDVals(99).
        Dim IncrementValue As Single = SrcDrw.Count / RangeCount
        Dim LastZoneMinVal As Single = SortedDVals(0)
        For Ind = 0 To RangeCount - 1
          itmProtoType.UseItemStyleForSubItems = False
          itmProtoType.BackColor = GetColTabEntry(RangeCount, Ind)
          Dim ClrBVI As ColorByValItemDotNet
          If Ind < RangeCount - 1 Then
            ClrBVI.eColor = itmProtoType.BackColor
            ' Each range starts where the one before it ended, so the ranges adjoin from the
            ' smallest to the largest value.
            ClrBVI.MinVal = LastZoneMinVal
            ClrBVI.MaxVal = SortedDVals(CInt((Ind + 1) * IncrementValue))
            ZoneDefs.Add(ClrBVI)
            sitmA.Text = Math.Round(ClrBVI.MinVal, DecPrec).ToString()
            sitmB.Text = Math.Round(ClrBVI.MaxVal, DecPrec).ToString()
            LastZoneMinVal = SortedDVals(CInt((Ind + 1) * IncrementValue))
          Else
            ClrBVI.eColor = itmProtoType.BackColor
            ClrBVI.MinVal = LastZoneMinVal
            ClrBVI.MaxVal = SortedDVals(SortedDVals.Length - 1)
            ZoneDefs.Add(ClrBVI)
            sitmA.Text = Math.Round(ClrBVI.MinVal, DecPrec).ToString()
            sitmB.Text = Math.Round(ClrBVI.MaxVal, DecPrec).ToString()
            LastZoneMinVal = SortedDVals(CInt((Ind) * IncrementValue))
          End If
          sitmC.Text = CStr(0)
          sitmD.Text = CStr(0)
          sitmA.BackColor = Color.White
          sitmB.BackColor = Color.White
          sitmC.BackColor = Color.White
          sitmD.BackColor = Color.White
          itmProtoType.SubItems.Add(sitmA)
          itmProtoType.SubItems.Add(sitmB)
          itmProtoType.SubItems.Add(sitmC)
          itmProtoType.SubItems.Add(sitmD)
          'Clone the List
          itm = CType(itmProtoType.Clone, ListViewItem)
          lstColorEntries.Items.Add(itm)
        Next
      Case ColTabScaleMethod.TwoStdDev

        lstColorEntries.Items.Clear()
        If ZoneDefs IsNot Nothing Then
          ZoneDefs.Clear()
        Else
          ZoneDefs = New List(Of ColorByValItemDotNet)
        End If

        ' Same equal-width split as EqualInterval; the narrower mean ± 2 standard deviation bounds
        ' come from the text boxes set by RadTwoStdDevStrtch.
        Interval = (MaxVal - MinVal) / RangeCount
        For Ind = 0 To RangeCount - 1
          itmProtoType.UseItemStyleForSubItems = False
          itmProtoType.BackColor = GetColTabEntry(RangeCount, Ind)
          Dim ClrBVI As ColorByValItemDotNet
          ClrBVI.eColor = itmProtoType.BackColor
          ClrBVI.MinVal = MinVal + (Ind * Interval)
          ClrBVI.MaxVal = MinVal + ((Ind + 1) * Interval)
          ZoneDefs.Add(ClrBVI)
          sitmA.Text = Math.Round(ClrBVI.MinVal, DecPrec).ToString()
          sitmB.Text = Math.Round(ClrBVI.MaxVal, DecPrec).ToString()
          sitmA.Text = Math.Round(MinVal + (Ind * Interval), DecPrec).ToString()
          sitmB.Text = Math.Round(MinVal + ((Ind + 1) * Interval), DecPrec).ToString()
          sitmC.Text = CStr(0)
          sitmD.Text = CStr(0)
          sitmA.BackColor = Color.White
          sitmB.BackColor = Color.White
          sitmC.BackColor = Color.White
          sitmD.BackColor = Color.White
          itmProtoType.SubItems.Add(sitmA)
          itmProtoType.SubItems.Add(sitmB)
          itmProtoType.SubItems.Add(sitmC)
          itmProtoType.SubItems.Add(sitmD)
          'Clone the List
          itm = CType(itmProtoType.Clone, ListViewItem)
          lstColorEntries.Items.Add(itm)
        Next
      Case ColTabScaleMethod.Stretch98
        lstColorEntries.Items.Clear()
        If ZoneDefs IsNot Nothing Then
          ZoneDefs.Clear()
        Else
          ZoneDefs = New List(Of ColorByValItemDotNet)
        End If
        ' Equal-width split across the percentile bounds that rad98Stretch_CheckedChanged put in
        ' the text boxes.
        Interval = (MaxVal - MinVal) / RangeCount
        For Ind = 0 To RangeCount - 1
          itmProtoType.UseItemStyleForSubItems = False
          itmProtoType.BackColor = GetColTabEntry(RangeCount, Ind)
          Dim ClrBVI As ColorByValItemDotNet
          ClrBVI.eColor = itmProtoType.BackColor
          ClrBVI.MinVal = MinVal + (Ind * Interval)
          ClrBVI.MaxVal = MinVal + ((Ind + 1) * Interval)
          ZoneDefs.Add(ClrBVI)
          sitmA.Text = Math.Round(ClrBVI.MinVal, DecPrec).ToString()
          sitmB.Text = Math.Round(ClrBVI.MaxVal, DecPrec).ToString()
          sitmC.Text = CStr(0)
          sitmD.Text = CStr(0)
          sitmA.BackColor = Color.White
          sitmB.BackColor = Color.White
          sitmC.BackColor = Color.White
          sitmD.BackColor = Color.White
          itmProtoType.SubItems.Add(sitmA)
          itmProtoType.SubItems.Add(sitmB)
          itmProtoType.SubItems.Add(sitmC)
          itmProtoType.SubItems.Add(sitmD)
          'Clone the List
          itm = CType(itmProtoType.Clone, ListViewItem)
          lstColorEntries.Items.Add(itm)
        Next
      Case ColTabScaleMethod.NaturalBreaks
        If CNB_Busy = False Then
          CNB_Busy = True
          lstColorEntries.Items.Clear()
          If ZoneDefs IsNot Nothing Then
            ZoneDefs.Clear()
          Else
            ZoneDefs = New List(Of ColorByValItemDotNet)
          End If

          ' The count is capped at 20; setting the spinner raises ValueChanged and a nested
          ' BuildListView, which CNB_Busy turns into a no-op.
          If RangeCount > 20 Then
            RangeCount = 20
            nupdnRangeCountSelect.Value = 20
          End If
          ' Asks for one fewer cluster than ranges, because the cluster means become the inner
          ' breaks between ranges.
          CalcNaturalBreaks(RangeCount - 1)

          If KMeanZB IsNot Nothing Then
            ' KMeanZB holds up to RangeCount - 1 sorted cluster means used as breaks, so this loop
            ' runs up to RangeCount times. With 5 ranges, means m0 to m3 give Min–m0, m0–m1, m1–m2,
            ' m2–m3 and m3–Max, where Min and Max are MinDVal and MaxDval.
            For Ind = 0 To KMeanZB.Count
              Dim ClrBVI As ColorByValItemDotNet
              If Ind = 0 Then
                ClrBVI.MinVal = MinDVal
                ClrBVI.MaxVal = KMeanZB(Ind)
              ElseIf Ind = KMeanZB.Count Then
                ClrBVI.MinVal = KMeanZB(Ind - 1)
                ClrBVI.MaxVal = MaxDval
              Else
                ClrBVI.MinVal = KMeanZB(Ind - 1)
                ClrBVI.MaxVal = KMeanZB(Ind)
              End If
              itmProtoType.UseItemStyleForSubItems = False
              itmProtoType.BackColor = GetColTabEntry(RangeCount, Ind)
              ClrBVI.eColor = itmProtoType.BackColor
              sitmA.Text = Math.Round(ClrBVI.MinVal, DecPrec).ToString()
              sitmB.Text = Math.Round(ClrBVI.MaxVal, DecPrec).ToString()
              sitmC.Text = CStr(0)
              sitmD.Text = CStr(0)
              sitmA.BackColor = Color.White
              sitmB.BackColor = Color.White
              sitmC.BackColor = Color.White
              sitmD.BackColor = Color.White
              itmProtoType.SubItems.Add(sitmA)
              itmProtoType.SubItems.Add(sitmB)
              itmProtoType.SubItems.Add(sitmC)
              itmProtoType.SubItems.Add(sitmD)
              'Clone the List
              itm = CType(itmProtoType.Clone, ListViewItem)
              lstColorEntries.Items.Add(itm)
              ' ZoneDefs is added to right after its row, so both keep the same index.
              ZoneDefs.Add(ClrBVI)
            Next
          End If
          CNB_Busy = False
        End If
    End Select
    lstColorEntries.EndUpdate()

  End Sub

  ''' <summary>
  ''' Shows a ThematicRanges set with area and variation per range; this fills only the list and not
  ''' ZoneDefs.
  ''' </summary>
  Private Sub LoadThemeRangeToListView(ByVal TRToApp As ThematicRanges)
    If TRToApp.Ranges.Count > 1 Then
      IsLoading = True
      ' IsLoading stops the spinner change from rebuilding the ranges over the rows added below.
      nupdnRangeCountSelect.Value = TRToApp.Ranges.Count
      IsLoading = False
    End If

    lstColorEntries.Items.Clear()

    Dim ThmRng As ThemeRange
    Dim LastMaxVal As Single
    Dim Ind As Int32
    For Ind = 0 To TRToApp.Ranges.Count - 1
      If Ind > 0 Then
        ThmRng = TRToApp.Ranges.Item(Ind)
        AddItemToColorList(ThmRng, LastMaxVal)
        LastMaxVal = ThmRng.RangeStats.MaximumValue
      Else
        ThmRng = TRToApp.Ranges.Item(Ind)
        ' The first row starts at its own minimum and each later row starts at the previous
        ' range's maximum, so the rows read as adjoining ranges.
        LastMaxVal = ThmRng.RangeStats.MinimumValue
        AddItemToColorList(ThmRng, LastMaxVal)
        LastMaxVal = ThmRng.RangeStats.MaximumValue
      End If
    Next
    ' Shows the weighted coefficient of variation of the whole set as a percentage.
    lblWeightCOV.Text = Math.Round(TRToApp.CoeffiecentOfVariation, 1) & " %"
  End Sub

  Private Sub AddItemToColorList(ByVal TR As ThemeRange, ByVal LastMaxVal As Double)
    Dim itmProtoType As New ListViewItem            'Prototype for list items 
    Dim sitm1 As New ListViewItem.ListViewSubItem   'Sub item class class is used to create strings
    Dim sitm2 As New ListViewItem.ListViewSubItem
    Dim sitm3 As New ListViewItem.ListViewSubItem
    Dim sitm4 As New ListViewItem.ListViewSubItem
    itmProtoType.UseItemStyleForSubItems = False
    itmProtoType.BackColor = IntegerToColor(TR.ThemeColor)
    sitm1.Text = Math.Round(LastMaxVal, 2)
    sitm2.Text = Math.Round(TR.RangeStats.MaximumValue, 2)
    ' Area is stored in square meters and is shown in the unit held in mAreaMeasureUnit, rounded
    ' to a whole number.
    sitm3.Text = Math.Round(UOMConvert.ConvertArea(TR.RangeStats.Area, UOM.AreaMeasureUnit.SquareMeters, mAreaMeasureUnit)).ToString
    ' The variation column shows the standard deviation within the range.
    sitm4.Text = Math.Round(TR.RangeStats.StdDev, 2)
    sitm1.BackColor = Color.White
    sitm2.BackColor = Color.White
    sitm3.BackColor = Color.White
    sitm4.BackColor = Color.White
    itmProtoType.SubItems.Add(sitm1)
    itmProtoType.SubItems.Add(sitm2)
    itmProtoType.SubItems.Add(sitm3)
    itmProtoType.SubItems.Add(sitm4)
    lstColorEntries.Items.Add(itmProtoType)
  End Sub
#End Region
#Region "Color Ramp Controls"

  Private Function GetColTabEntry(ByVal RangeCount As Int32, ByVal InRangeNum As Int32) As Color
    Dim Index As Int32
    ' Spreads the ranges over the palette: 4 ranges give indexes 0, 64, 128 and 191, since CInt
    ' rounds 63.75 up and 127.5 to the even 128; an index outside 0 to 254 leaves the default
    ' Color as the result.
    Index = CInt((System.Convert.ToDouble(InRangeNum) / System.Convert.ToDouble(RangeCount)) * 255.0)
    If Index >= 0 And Index < 255 Then
      GetColTabEntry = ColSource(Index)
    End If
  End Function

  Public Sub LoadColorBarFromFile(ByVal PaletteFile As String)
    Dim fsin As New IO.FileStream(PaletteFile, IO.FileMode.Open)
    Dim BinIn As New IO.BinaryReader(fsin)
    Dim Bands, i As Int32
    Dim r, g, b, a As Byte
    Dim Value As Int32
    Dim ColorVal As System.Drawing.Color
    Dim NewPen As New Pen(Color.Black, 1)
    Dim LegBMap As New System.Drawing.Bitmap(picColbar.Width, picColbar.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
    Dim LegGr As System.Drawing.Graphics
    Dim LegRect As New Rectangle(0, 0, picColbar.Width, picColbar.Height)

    ' The file holds an Int32 band count and then four bytes per band (red, green, blue, alpha);
    ' alpha is read to keep the position but is not used.
    Bands = BinIn.ReadInt32
    LegGr = Graphics.FromImage(LegBMap)

    For i = 0 To Bands - 1
      r = BinIn.ReadByte()
      g = BinIn.ReadByte()
      b = BinIn.ReadByte()
      a = BinIn.ReadByte()
      ColSource(i) = System.Drawing.Color.FromArgb(CInt(r), CInt(g), CInt(b))
    Next
    ' The last entry is set to white whatever the file holds.
    ColSource(255) = System.Drawing.Color.FromArgb(255, 255, 255)
    BinIn.Close()
    fsin.Close()

    For i = 0 To LegRect.Width
      ' Each pixel column of the bar is mapped onto entries 0 to 254: with a width of 200, column
      ' 100 uses entry 127.
      Value = CInt((i / LegRect.Width) * 254)
      ColorVal = ColSource(Value)
      NewPen.Color = ColorVal
      LegGr.DrawLine(NewPen, i + LegRect.X, LegRect.Y, i + LegRect.X, LegRect.Y + LegRect.Height)
    Next
    picColbar.Image = LegBMap
  End Sub

  Private Sub cmbColSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbColSelect.SelectedIndexChanged
    Dim PalFName As String
    ' The palette file is the palette folder plus the shown name plus .COL_TAB; the ranges are
    ' rebuilt to pick up the new colors.
    PalFName = CommonFunctions.mPalPath & CStr(cmbColSelect.Items(cmbColSelect.SelectedIndex)) & ".COL_TAB"
    LoadColorBarFromFile(PalFName)
    BuildListView()
  End Sub
#End Region

  Private Sub RadEqualInterval_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadEqualInterval.CheckedChanged
    ' Each scaling radio acts only on the button being checked, so unchecking the previous one
    ' does nothing.
    If RadEqualInterval.Checked = True Then
      IntervalSel = ColTabScaleMethod.EqualInterval
      ' Equal interval and equal area both reset the bounds to the full data range.
      txtSrcMin.Text = Math.Round(MinDVal, DecPrec)
      txtSrcMax.Text = Math.Round(MaxDval, DecPrec)
      BuildListView()
    End If
  End Sub

  Private Sub RadEqualArea_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadEqualArea.CheckedChanged
    If RadEqualArea.Checked = True Then
      IntervalSel = ColTabScaleMethod.EqualArea
      txtSrcMin.Text = Math.Round(MinDVal, DecPrec)
      txtSrcMax.Text = Math.Round(MaxDval, DecPrec)
      BuildListView()
    End If
  End Sub

  Private Sub RadTwoStdDevStrtch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadTwoStdDevStrtch.CheckedChanged
    Dim MnVal As Single
    Dim MxVal As Single
    If RadTwoStdDevStrtch.Checked = True Then
      IntervalSel = ColTabScaleMethod.TwoStdDev
      ' Clamps mean ± 2 standard deviations to the data range: mean 50, deviation 20, min 0 and
      ' max 120 give 10 to 90, while a deviation of 30 gives -10, raised to 0, and 110.
      MnVal = Math.Round((Mean - (StdDev * 2)), DecPrec)
      MxVal = Math.Round((Mean + (StdDev * 2)), DecPrec)
      If MnVal < MinDVal Then MnVal = MinDVal
      If MxVal > MaxDval Then MxVal = MaxDval
      txtSrcMin.Text = MnVal
      txtSrcMax.Text = MxVal
      BuildListView()
    End If

  End Sub

  Private Sub rad98Stretch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rad98Stretch.CheckedChanged
    If rad98Stretch.Checked = True Then
      IntervalSel = ColTabScaleMethod.Stretch98
      ' Uses the near-percentile values found when the statistics were taken.
      txtSrcMin.Text = Math.Round(Low98Val, DecPrec)
      txtSrcMax.Text = Math.Round(High98Val, DecPrec)
      BuildListView()
    End If
  End Sub

  Private Sub radNaturalBreaks_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radNaturalBreaks.CheckedChanged
    ' Natural breaks are built only while automatic color is chosen; they use the data minimum and
    ' maximum and leave the text boxes as they are.
    If AutoBuildColor = True And radNaturalBreaks.Checked = True Then
      IntervalSel = ColTabScaleMethod.NaturalBreaks
      BuildListView()
    End If
  End Sub

#Region "KMeansAddin"
  Private Sub CalcNaturalBreaks(ByVal Ranges As Int32)
    Dim clsKmean As New Stats.KMeansVB
    Dim colcls As Stats.ClusterCollection
    Dim clus As Stats.Cluster
    Dim Ind As Int32
    ' At most 4000 values are clustered: 12,000 values give Skip 3 and take indexes 0, 3, …, 11997
    ' from the sorted data.
    Dim SampleMax As Int32 = 4000
    Dim Skip As Int32
    Dim Cnt As Int32
    If SortedDVals.Length > SampleMax Then
      Skip = SortedDVals.Length \ SampleMax
      Cnt = SampleMax
    Else
      Skip = 1
      Cnt = SortedDVals.Length
    End If

    ' K-means gets one column per sample, so it clusters on the value alone.
    Dim Data(Cnt - 1, 0) As Double
    For Ind = 0 To Cnt - 1
      Data(Ind, 0) = SortedDVals(Ind * Skip)
    Next
    Ind = 0
    Cursor.Current = Cursors.WaitCursor
    ' The cluster count comes from the RangeCount field, which equals Ranges when called from
    ' BuildListView.
    colcls = Stats.KMeansVB.ClusterDataSet(RangeCount - 1, Data)
    Cursor.Current = Cursors.Default
    ' If the first cluster is empty, KMeanZB is left as it was: Nothing on the first run, or the
    ' breaks from an earlier run. Another empty cluster has no mean and gives no break, so
    ' repeated values can give fewer breaks.
    If colcls.Item(0).Count > 0 Then
      ReDim KMeanZB(Ranges - 1)
      For Each clus In colcls
        If clus.ClusterMean IsNot Nothing Then
          KMeanZB(Ind) = CSng(clus.ClusterMean(0))
          Ind += 1
        End If
      Next
      ' The array is trimmed to the clusters that had a mean and sorted, since cluster order does
      ' not follow value order.
      ReDim Preserve KMeanZB(Ind - 1)
      Array.Sort(KMeanZB)
    End If
  End Sub
#End Region

  Private Sub radAutoColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAutoColor.CheckedChanged
    AutoBuildColor = True
  End Sub

  Private Sub radManualColor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radManualColor.CheckedChanged
    AutoBuildColor = False
  End Sub

  ''' <summary>
  ''' The bounds take effect both when a text box gains focus and when it loses it, so an edited
  ''' bound is applied on leaving the box.
  ''' </summary>
  Private Sub txtSrcMax_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSrcMax.Enter
    BuildListView()
  End Sub

  Private Sub txtSrcMin_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSrcMin.Enter
    BuildListView()
  End Sub

  Private Sub txtSrcMax_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSrcMax.Leave
    BuildListView()
  End Sub

  Private Sub txtSrcMin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSrcMin.Leave
    BuildListView()
  End Sub

  ''' <summary>
  ''' Adds a row with the chip color and min and max text.
  ''' </summary>
  Private Sub AddItemToColorList(ByVal ChipColor As Color, ByVal MinVal As Single, ByVal MaxVal As Single, ByVal Area As Single)
    Dim itmProtoType As New ListViewItem 'Prototype for list items
    Dim itm As New ListViewItem 'Actual list object from prototype
    Dim sitmA As New ListViewItem.ListViewSubItem 'Sub item class class is used to create strings
    Dim sitmB As New ListViewItem.ListViewSubItem
    Dim sitmC As New ListViewItem.ListViewSubItem

    itmProtoType.UseItemStyleForSubItems = False
    itmProtoType.BackColor = ChipColor
    sitmA.Text = MinVal.ToString
    sitmB.Text = MaxVal.ToString
    sitmC.Text = Area.ToString
    sitmA.BackColor = Color.White
    sitmB.BackColor = Color.White
    sitmC.BackColor = Color.White
    itmProtoType.SubItems.Add(sitmA)
    itmProtoType.SubItems.Add(sitmB)
    'Clone the List
    itm = CType(itmProtoType.Clone, ListViewItem)
    lstColorEntries.Items.Add(itm)
  End Sub

#Region "List Control Events"
  Private Sub lstColorEntries_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstColorEntries.SelectedIndexChanged
    If lstColorEntries.SelectedItems.Count > 0 Then
      ' Keeps the first selected row for later use.
      SelLVItem = lstColorEntries.SelectedItems(0)
    End If
  End Sub

  Private Sub lstColorEntries_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstColorEntries.DoubleClick
    If lstColorEntries.SelectedItems.Count > 0 Then
      ' Switching to manual color stops a natural breaks rebuild from replacing the edited chips.
      Me.radManualColor.Checked = True
      Dim ChipEditor As New DialogSelColorEntry

      SelLVItem = lstColorEntries.SelectedItems(0)
      ' The chip editor gets the selected row itself; after it closes, the neighbors are made to
      ' match the row's new bounds.
      ChipEditor.InitDialog(SelLVItem)
      ChipEditor.ShowDialog()
      UpdateListNums(SelLVItem.Index)
      ' Apply and Preview save ZoneDefs, so it takes the ranges as the edited list shows them.
      ZoneDefs = New List(Of ColorByValItemDotNet)
      For Each Itm As ListViewItem In lstColorEntries.Items
        ZoneDefs.Add(New ColorByValItemDotNet With {.eColor = Itm.BackColor, .MinVal = CDbl(Itm.SubItems(1).Text), .MaxVal = CDbl(Itm.SubItems(2).Text)})
      Next
    End If
  End Sub

  Private Sub UpdateListNums(ByVal SelIndex As Int32)
    Dim CurItem As ListViewItem
    ' Keeps the list adjoining: if row 2 becomes 30–45, row 1's max becomes 30 and row 3's min
    ' becomes 45.
    CurItem = lstColorEntries.Items(SelIndex)
    If SelIndex > 0 Then
      lstColorEntries.Items(SelIndex - 1).SubItems(2) = CurItem.SubItems(1)
    End If
    If SelIndex < lstColorEntries.Items.Count - 1 Then
      lstColorEntries.Items(SelIndex + 1).SubItems(1) = CurItem.SubItems(2)
    End If
  End Sub
#End Region

#Region "ProgressBar Color Command"
  ''' <summary>
  ''' Applies the current ranges like Apply, but redraws the map and leaves the dialog open so
  ''' further changes can be previewed.
  ''' </summary>
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    Dim DA As New DrawingAttributes
    Dim Ind As Int32
    Dim ClrBVI(lstColorEntries.Items.Count - 1) As ColorByValItemWin
    ' Nothing is done until some ranges have been built.
    If ZoneDefs Is Nothing Then
      Exit Sub
    End If
    'Load the ranges into the theme range array
    For Ind = 0 To lstColorEntries.Items.Count - 1
      ClrBVI(Ind).eColor = ColorToInteger(ZoneDefs(Ind).eColor)
      ClrBVI(Ind).MinVal = ZoneDefs(Ind).MinVal
      ClrBVI(Ind).MaxVal = ZoneDefs(Ind).MaxVal
    Next
    With DA
      'Load the layer with its base drawing attributes
      .GetFromFile(SrcDrw.LayerName)
      .PointWorldSize = NUD1.Value
      .ThemeRanges = ClrBVI
      .DrawWithWorldSize = True
      .DrawThematic = True
      .WriteToFile(SrcDrw.LayerName)
      BoundMap.ChangeDrawingAppearance(SrcDrw.LayerName, DA, True)
      Call BoundMap.DrawMap()
    End With
  End Sub

  Public Sub LoadColorByValueTheme()
  End Sub


  Private Sub NUD1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NUD1.ValueChanged
    ' The point size is written to the layer's attributes file as soon as it changes.
    Dim DA As New DrawingAttributes
    DA.GetFromFile(SrcDrw.LayerName)
    DA.DrawWithWorldSize = True
    DA.PointWorldSize = NUD1.Value
    DA.WriteToFile(SrcDrw.LayerName)
  End Sub

  Private Sub chkFillPolys_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFillPolys.CheckedChanged
    ' The fill setting is written to the layer's attributes file as soon as it is toggled.
    Dim DA As New DrawingAttributes
    DA.GetFromFile(SrcDrw.LayerName)
    DA.FillPolygon = chkFillPolys.Checked
    DA.WriteToFile(SrcDrw.LayerName)
  End Sub
#End Region

  ''' <summary>
  ''' Builds and saves equal-interval ranges without user input, for a given column, zone count,
  ''' bounds and palette, and then closes the dialog.
  ''' </summary>
  Public Sub SetEqualInterval(ByVal ThematicColorColumnName As String, ByVal NumberOfZones As Int32, ByVal MinimumVal As Single, ByVal MaximumVal As Single, ByVal ColorTableName As String)
    Dim ColorBarFName As String
    nupdnRangeCountSelect.Value = NumberOfZones
    ' The table name is joined to the palette folder as given, with no extension added.
    ColorBarFName = CommonFunctions.mPalPath & ColorTableName
    LoadColorBarFromFile(ColorBarFName)
    IntervalSel = ColTabScaleMethod.EqualInterval
    SrcDrw.ThematicColumn = ThematicColorColumnName
    RadEqualInterval.Checked = True
    ' CalcLayerStats overwrites both text boxes with the data range, so the given bounds are put
    ' in after it.
    CalcLayerStats()
    txtSrcMin.Text = MinimumVal
    txtSrcMax.Text = MaximumVal

    BuildListView()

    Dim ClrBVI() As ColorByValItemWin
    ReDim ClrBVI(lstColorEntries.Items.Count - 1)
    For i As Integer = 0 To lstColorEntries.Items.Count - 1
      ' Ranges are read back from the list text, so they carry the DecPrec rounding, and the text
      ' is converted to numbers on assignment.
      ClrBVI(i).eColor = ColorToInteger(lstColorEntries.Items(i).BackColor)
      ClrBVI(i).MinVal = lstColorEntries.Items(i).SubItems(1).Text
      ClrBVI(i).MaxVal = lstColorEntries.Items(i).SubItems(2).Text
    Next
    ' DA is the field that CalcLayerStats loaded from the file, so the other saved settings go
    ' back with the new ranges.
    DA.ThemeRanges = ClrBVI
    BoundMap.ChangeDrawingAppearance(SrcDrw.LayerName, DA, True)
    BoundMap.DrawMap()
    DA.WriteToFile(SrcDrw.LayerName)
    Me.Close()
  End Sub

  ''' <summary>
  ''' Builds and saves ranges across the near-percentile bounds without user input, for a given
  ''' column, zone count and palette, and then closes the dialog.
  ''' </summary>
  Public Sub Set98PercZones(ByVal ThematicColorColumnName As String, ByVal ZoneCount As Integer, ByVal ColorTableName As String)
    Dim ColorBarFName As String
    nupdnRangeCountSelect.Value = ZoneCount
    rad98Stretch.Checked = True
    ColorBarFName = CommonFunctions.mPalPath & ColorTableName
    IntervalSel = ColTabScaleMethod.Stretch98
    LoadColorBarFromFile(ColorBarFName)
    SrcDrw.ThematicColumn = ThematicColorColumnName
    CalcLayerStats()
    ' CalcLayerStats overwrites both text boxes with the data minimum and maximum, so the
    ' stretch bounds are set after it.
    txtSrcMin.Text = Low98Val
    txtSrcMax.Text = High98Val

    BuildListView()
    Dim ClrBVI() As ColorByValItemWin
    ReDim ClrBVI(lstColorEntries.Items.Count - 1)
    ' As in SetEqualInterval, the saved ranges are read back from the rounded list text.
    For i As Integer = 0 To lstColorEntries.Items.Count - 1
      ClrBVI(i).eColor = ColorToInteger(lstColorEntries.Items(i).BackColor)
      ClrBVI(i).MinVal = lstColorEntries.Items(i).SubItems(1).Text
      ClrBVI(i).MaxVal = lstColorEntries.Items(i).SubItems(2).Text
    Next
    DA.ThemeRanges = ClrBVI
    BoundMap.ChangeDrawingAppearance(SrcDrw.LayerName, DA, True)
    BoundMap.DrawMap()
    DA.WriteToFile(SrcDrw.LayerName)
    Me.Close()

  End Sub

End Class
