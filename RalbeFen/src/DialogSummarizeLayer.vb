' Lets the user pick a field of a point layer, or a raster, and writes statistics of its values
' under each polygon into new columns of the polygon layer's table. SrcGeoLayer must be set before
' DrawingList, because that setter reads it. Choosing a list entry fills the prefix box, and
' choosing a drawing also fills the numeric field list. OK checks the prefix and output names;
' either path then gets polygons from GetSourcePolygons, builds one Stats per polygon, passes it
' to WriteStats and ends in FinishSummary. Option Compare Text makes every string = and <> here
' case-insensitive.
Option Compare Text
Public Class DialogSummarizeLayer

    ''' <summary>
    ''' Map that turns file paths into drawing and raster layers through GetAccessToDrawing and
    ''' GetAccessToRaster.
    ''' </summary>
    Private _SrcMap As MapDisplayControl
    Public Property SrcMap() As MapDisplayControl
        Get
            Return _SrcMap
        End Get
        Set(value As MapDisplayControl)
            _SrcMap = value
        End Set
    End Property

    Private _SrcGeoLayer As GK_DrawingLayer
    Public Property SrcGeoLayer() As GK_DrawingLayer
        Get
            Return _SrcGeoLayer
        End Get
        Set(value As GK_DrawingLayer)
            _SrcGeoLayer = value
            ' A Nothing value throws here on value.LayerName.
            TextBoxSrcLayer.Text = IO.Path.GetFileNameWithoutExtension(value.LayerName)
        End Set
    End Property

    Private _DrawingList As List(Of String)
    ''' <summary>
    ''' Full path of the drawing picked in ComboBoxDrawings, empty until a pick;
    ''' SummarizeDrawingLayer reads this rather than the combo text.
    ''' </summary>
    Private _DrawingPath As String = ""
    Public Property DrawingList() As List(Of String)
        Get
            Return _DrawingList
        End Get
        Set(value As List(Of String))
            _DrawingList = value
            For Each layer As String In _DrawingList
                ' The polygon layer itself is left out, so combo positions stop matching list
                ' positions; ComboBoxDrawings_SelectedIndexChanged undoes that shift.
                If layer <> _SrcGeoLayer.LayerName Then
                    ComboBoxDrawings.Items.Add(IO.Path.GetFileName(layer))
                End If
            Next
        End Set
    End Property

    Private _RasterList As List(Of String)
    Public Property RasterList() As List(Of String)
        Get
            Return _RasterList
        End Get
        Set(value As List(Of String))
            _RasterList = value
            For Each layer As String In _RasterList
                ' Every raster is listed, so a ComboBoxRasters position indexes _RasterList
                ' directly.
                ComboBoxRasters.Items.Add(IO.Path.GetFileName(layer))
            Next
        End Set
    End Property

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Caps the prefix at 8 characters, so output names have at most 11; an empty prefix is
        ' allowed and gives plain CNT, MIN, AVG and MAX.
        If TextBoxPrefix.Text.Length > 8 Then
            MessageBox.Show("The Prefix Selected is Greater than 8 Characters.")
            Exit Sub
        End If

        Dim Verify As Boolean = CheckOutputColumnsDontExist()
        If Verify Then

            ' Only RadioButtonDrawing.Checked picks the path; any other state runs the raster
            ' summary.
            If RadioButtonDrawing.Checked Then
                SummarizeDrawingLayer()
            Else
                SummarizeRasterLayer()
            End If

        Else
            MessageBox.Show("One of the columns to create already exists in this table.")
        End If

    End Sub

    Private Function CheckOutputColumnsDontExist() As Boolean
        Dim outVal As Boolean = True

        Dim DoingMin As Boolean = CheckBoxMin.Checked
        Dim DoingMean As Boolean = CheckBoxMean.Checked
        Dim DoingMax As Boolean = CheckBoxMax.Checked
        Dim DoingCount As Boolean = CheckBoxCount.Checked

        ' Returns False if any of the four possible names exists, whichever boxes are ticked: with
        ' prefix "ELEV", an existing "ELEVMAX" blocks a run that only counts. Columns.Contains
        ' ignores case.
        If SrcGeoLayer.LayerDataTable.Columns.Contains(TextBoxPrefix.Text & "CNT") Then
            outVal = False
        End If

        If SrcGeoLayer.LayerDataTable.Columns.Contains(TextBoxPrefix.Text & "MIN") Then
            outVal = False
        End If

        If SrcGeoLayer.LayerDataTable.Columns.Contains(TextBoxPrefix.Text & "AVG") Then
            outVal = False
        End If

        If SrcGeoLayer.LayerDataTable.Columns.Contains(TextBoxPrefix.Text & "MAX") Then
            outVal = False
        End If

        Return outVal
    End Function

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' ShowDialog then returns Cancel and nothing has been written.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ComboBoxRasters_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxRasters.SelectedIndexChanged
        If ComboBoxRasters.SelectedIndex >= 0 Then

            Dim RasterFilePath As String = _RasterList(ComboBoxRasters.SelectedIndex)
            Dim rasterLayer As GK_RasterLayer = _SrcMap.GetAccessToRaster(RasterFilePath)

            Dim prefix As String
            ' The prefix is the raster file name cut to 8 characters, so "ELEVATION.tif" gives
            ' "ELEVATIO"; it overwrites any typed prefix.
            If IO.Path.GetFileNameWithoutExtension(rasterLayer.LayerName).Length >= 8 Then
                prefix = IO.Path.GetFileNameWithoutExtension(rasterLayer.LayerName).Substring(0, 8)
            Else
                prefix = IO.Path.GetFileNameWithoutExtension(rasterLayer.LayerName)
            End If

            TextBoxPrefix.Text = prefix
        End If
    End Sub

    Private Sub ComboBoxDrawings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxDrawings.SelectedIndexChanged

        Dim FilePathIndex, i As Integer
        FilePathIndex = -1
        ' Combo positions can be shifted by the skipped source layer, so the path is found by
        ' counting only the entries that were added to the combo box.
        For j As Integer = 0 To _DrawingList.Count - 1
            ' Example: list [A, SRC, B] shows A and B; choosing position 1 skips SRC without
            ' counting it and stops at j = 2, giving B. i starts at 0 from its Dim.
            If _DrawingList(j) <> _SrcGeoLayer.LayerName Then
                If i = ComboBoxDrawings.SelectedIndex Then
                    FilePathIndex = j
                    Exit For
                End If
                i += 1
            End If
        Next
        ' Still -1 when nothing matched, as when the selection is cleared.
        If FilePathIndex < 0 Then Exit Sub
        _DrawingPath = _DrawingList.Item(FilePathIndex)

        'Fill in data column names 
        Dim DrawingLayer As GK_DrawingLayer = SrcMap.GetAccessToDrawing(_DrawingPath)

        Dim ColumnList As New List(Of String)

        For Each col As DataColumn In DrawingLayer.LayerDataTable.Columns
            ' Only Single, Double and Int32 columns are offered, so SummarizePointSHP can convert
            ' the chosen field with CDbl.
            If (col.DataType = Type.GetType("System.Single")) Or
                (col.DataType = Type.GetType("System.Double")) Or
                (col.DataType = Type.GetType("System.Int32")) Then

                ColumnList.Add(col.ColumnName)

            End If
        Next

        ' A new list replaces the previous choices; the selection change it causes runs
        ' ComboBoxDBFields_SelectedIndexChanged, which resets the prefix.
        ComboBoxDBFields.DataSource = ColumnList

    End Sub

    Private Function SummarizePointSHP(CurrPoly As GK_Polygon, SourceLayer As GK_DrawingLayer, SourceDBField As String) As Stats

        Dim SummaryStats As New Stats
        SummaryStats.IgnoreZeros = True

        For Each CurrDrawing As GK_DrawingObject In SourceLayer

            ' Only each object's first vertex is tested, and a point inside several polygons
            ' counts in each of them.
            If CurrPoly.IsPointInPolygon(CurrDrawing.Vertices(0).X, CurrDrawing.Vertices(0).Y) Then
                ' The row is found by the object's Index; a DBNull field value makes CDbl throw.
                Dim Val As Double = CDbl(SourceLayer.LayerDataTable.Rows.Item(CurrDrawing.Index).Item(SourceDBField))
                SummaryStats.AddValue(Val, 1.0)
            End If
        Next

        Return SummaryStats
    End Function

    Private Sub RadioButtonDrawing_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonDrawing.CheckedChanged
        PanelDrawing.Visible = True
        PanelRaster.Visible = False
    End Sub

    Private Sub RadioButtonRaster_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonRaster.CheckedChanged
        PanelDrawing.Visible = False
        PanelRaster.Visible = True
    End Sub

    Private Sub ComboBoxDBFields_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxDBFields.SelectedIndexChanged
        Dim SelectedField = ComboBoxDBFields.Text


        Dim prefix As String
        ' Same 8-character cut as a raster pick, so whichever pick comes last sets the prefix.
        If SelectedField.Length >= 8 Then
            prefix = SelectedField.Substring(0, 8)
        Else
            prefix = SelectedField
        End If


        TextBoxPrefix.Text = prefix
    End Sub

    ''' <summary>
    ''' Summarises the picked field of the picked point layer under each polygon of SrcGeoLayer,
    ''' through SummarizePointSHP, into the prefix's CNT, MIN, AVG and MAX columns.
    ''' </summary>
    Private Sub SummarizeDrawingLayer()
        If ComboBoxDrawings.Text = "" Or ComboBoxDBFields.Text = "" Then
            MessageBox.Show("Select a Layer and a Field to Summarize.")
            Exit Sub
        End If
        Dim SourcePath As String = _DrawingPath
        Dim SourceLayer As GK_DrawingLayer = SrcMap.GetAccessToDrawing(SourcePath)
        If SourceLayer Is Nothing Then Exit Sub
        Dim SourceDBField As String = ComboBoxDBFields.Text

        Dim Polys As List(Of GK_Polygon) = GetSourcePolygons()
        For i As Integer = 0 To Polys.Count - 1
            ' Progress is shown before each polygon, so the bar stops short of 100 until
            ' FinishSummary sets it.
            ShowProgress("Summarizing " & IO.Path.GetFileName(SourcePath), i, Polys.Count)
            WriteStats(Polys(i), SummarizePointSHP(Polys(i), SourceLayer, SourceDBField))
        Next
        FinishSummary()
    End Sub

    ''' <summary>
    ''' Summarises the cells of the picked raster whose centres fall inside each polygon of
    ''' SrcGeoLayer. No-data cells (1.70141E+38) and, as for points, zero cells are left out.
    ''' </summary>
    Private Sub SummarizeRasterLayer()
        If ComboBoxRasters.SelectedIndex < 0 Then
            MessageBox.Show("Select a Raster to Summarize.")
            Exit Sub
        End If
        Dim RasterFilePath As String = _RasterList(ComboBoxRasters.SelectedIndex)
        Dim Ras As GK_RasterLayer = _SrcMap.GetAccessToRaster(RasterFilePath)
        ' A missing raster, or one without loaded values, ends the run quietly and leaves the
        ' dialog open.
        If Ras Is Nothing OrElse Ras.RasterVals Is Nothing Then Exit Sub
        Dim Vals(,) As Single = Ras.RasterVals

        Dim Polys As List(Of GK_Polygon) = GetSourcePolygons()
        For i As Integer = 0 To Polys.Count - 1
            ShowProgress("Summarizing " & IO.Path.GetFileName(RasterFilePath), i, Polys.Count)
            Dim Poly As GK_Polygon = Polys(i)
            Dim SummaryStats As New Stats
            SummaryStats.IgnoreZeros = True
            ' Only the columns and lines under the polygon's bounds are visited.
            Dim FirstCol As Integer = Math.Max(0, CInt(Math.Floor((Poly.UpperLeftX - Ras.UpperLeftX) / Ras.XResolution)))
            Dim LastCol As Integer = Math.Min(Vals.GetUpperBound(0), CInt(Math.Floor((Poly.LowerRightX - Ras.UpperLeftX) / Ras.XResolution)))
            ' With raster top 500, YResolution 10 and polygon Y from 480 down to 455, lines run
            ' from floor(2) = 2 to floor(4.5) = 4.
            Dim FirstLine As Integer = Math.Max(0, CInt(Math.Floor((Ras.UpperLeftY - Poly.UpperLeftY) / Ras.YResolution)))
            Dim LastLine As Integer = Math.Min(Vals.GetUpperBound(1), CInt(Math.Floor((Ras.UpperLeftY - Poly.LowerRightY) / Ras.YResolution)))
            ' Vals is indexed (column, line), and line numbers grow downward, so Y falls as Line
            ' rises.
            For Col As Integer = FirstCol To LastCol
                ' Cells are tested at their centres: column 2 above gives X = 100 + 2.5 * 10 =
                ' 125.
                Dim X As Double = Ras.UpperLeftX + (Col + 0.5) * Ras.XResolution
                For Line As Integer = FirstLine To LastLine
                    Dim Y As Double = Ras.UpperLeftY - (Line + 0.5) * Ras.YResolution
                    ' Cells equal to SingleNullVal are skipped before the polygon test.
                    If Vals(Col, Line) <> SingleNullVal AndAlso Poly.IsPointInPolygon(X, Y) Then
                        SummaryStats.AddValue(Vals(Col, Line), 1.0)
                    End If
                Next
            Next
            WriteStats(Poly, SummaryStats)
        Next
        FinishSummary()
    End Sub

    Private Function GetSourcePolygons() As List(Of GK_Polygon)
        Dim Polys As New List(Of GK_Polygon)
        ' Objects that are not GK_Polygon are skipped, and their rows get no values.
        For Each CurrDrawing As GK_DrawingObject In _SrcGeoLayer
            Dim Poly As GK_Polygon = TryCast(CurrDrawing, GK_Polygon)
            If Poly IsNot Nothing Then
                ' Extents are computed here because the raster path reads each polygon's UpperLeft
                ' and LowerRight bounds.
                Poly.CalcDrawingObjectExtents()
                Polys.Add(Poly)
            End If
        Next
        Return Polys
    End Function

    ''' <summary>
    ''' Writes the ticked statistics to the polygon's row (its Index, as SummarizePointSHP reads
    ''' rows), adding each output column on first use. Every value is added with a weight of 1, so
    ''' Area is the count; a polygon with no values gets 0 in each column.
    ''' </summary>
    Private Sub WriteStats(ByVal Poly As GK_Polygon, ByVal SummaryStats As Stats)
        Dim DT As DataTable = _SrcGeoLayer.LayerDataTable
        Dim Prefix As String = TextBoxPrefix.Text
        Dim Row As DataRow = DT.Rows(Poly.Index)
        ' Area counts the values that were added, so it is zero for a polygon that got none.
        Dim HasVals As Boolean = SummaryStats.Area > 0
        If CheckBoxCount.Checked Then SetValue(DT, Row, Prefix & "CNT", SummaryStats.Area)
        If CheckBoxMin.Checked Then SetValue(DT, Row, Prefix & "MIN", If(HasVals, SummaryStats.MinimumValue, 0))
        If CheckBoxMean.Checked Then SetValue(DT, Row, Prefix & "AVG", If(HasVals, SummaryStats.Mean, 0))
        If CheckBoxMax.Checked Then SetValue(DT, Row, Prefix & "MAX", If(HasVals, SummaryStats.MaximumValue, 0))
    End Sub

    Private Sub SetValue(ByVal DT As DataTable, ByVal Row As DataRow, ByVal ColumnName As String, ByVal Value As Double)
        ' A new column holds DBNull in every row until that row is written.
        If Not DT.Columns.Contains(ColumnName) Then DT.Columns.Add(ColumnName, GetType(Double))
        ' Values are rounded to 4 places, so 2.345678 is stored as 2.3457.
        Row.Item(ColumnName) = Math.Round(Value, 4)
    End Sub

    Private Sub ShowProgress(ByVal Task As String, ByVal Done As Integer, ByVal Total As Integer)
        LabelProgress.Text = Task
        ' Done 3 of Total 10 sets 30; Math.Max keeps a zero Total from dividing by zero.
        ProgressBar1.Value = CInt(100 * Done / Math.Max(1, Total))
        ' DoEvents lets the label and bar repaint inside the long loop and also handles any other
        ' pending window messages.
        Application.DoEvents()
    End Sub

    Private Sub FinishSummary()
        ProgressBar1.Value = 100
        ' Flags the polygon layer's table as changed after the columns were added and filled.
        _SrcGeoLayer.IsDirty = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
