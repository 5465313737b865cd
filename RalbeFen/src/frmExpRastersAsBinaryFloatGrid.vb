' Shows every data raster loaded in the bound map in a grid where the user ticks layers to export,
' names a database field for each, and marks one master layer. BuildArrays turns the ticked rows
' into parallel path and field-name arrays, with the master at index 0. Button1_Click then reads
' the cell size and the merge method set by the radio buttons, and passes everything to the map's
' save routine. BoundMapControl must be set before the form loads. MasterFound is reset after each
' attempt so the next click checks the grid again.
Option Compare Text

Public Class frmExpRastersAsBinaryFloatGrid
    Dim MasterFound As Boolean
    Dim RasterNames As List(Of String)
    Private MasterRaster As String
    Private ExportRasters() As String
    Private FieldNames() As String
    Dim DT As New DataTable
    Dim CellMerge As MapDisplayControl.CellMergeMethod
    Private BoundMap As MapDisplayControl

    Private Sub frmExpRastersAsBinaryFloatGrid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting Checked here raises radAverage_CheckedChanged, so CellMerge starts as Average.
        cmbResolution.SelectedIndex = 4
        radAverage.Checked = True

        Label1.Text = "Below is a List of Surfaces that are currently Loaded in the Map." & vbCrLf & "Select the Surface that will be the Master and define the database field name for each Surface that you have selected for output." & vbCrLf & "The Master Layer is the layer that defines the extents of the output SHP file. If there is no data in the master a polygon will not be created."

        ' Returns the full paths of the rasters; the Source column keeps them so they can be
        ' matched against MasterRaster later.
        RasterNames = BoundMap.GetDataRasterList()
        '//Create Columns for display of info

        Dim dc As DataColumn = New DataColumn("Source", GetType(String))
        dc.MaxLength = 1024
        DT.Columns.Add(dc)
        dc = New DataColumn("DBFieldName", GetType(String))
        dc.MaxLength = 11
        DT.Columns.Add(dc)
        dc = New DataColumn("Export", GetType(Boolean))
        DT.Columns.Add(dc)
        dc = New DataColumn("Master", GetType(Boolean))
        DT.Columns.Add(dc)

        If RasterNames IsNot Nothing Then
            Dim Temp As String
            ' Four slots, one per column, in the order the columns were added.
            Dim myStringArray(3) As Object
            For i As Integer = 0 To RasterNames.Count - 1
                myStringArray(0) = RasterNames.Item(i)
                Temp = System.IO.Path.GetFileNameWithoutExtension(RasterNames(i))
                ' Names longer than 11 characters are cut to their first 10, e.g. "elevation_2020"
                ' (14) becomes "elevation_"; spaces then become underscores.
                If Temp.Length > 11 Then
                    Temp = Temp.Substring(0, 10)
                End If
                Temp = Temp.Replace(" ", "_")

                myStringArray(1) = Temp
                myStringArray(2) = False
                myStringArray(3) = False
                DT.Rows.Add(myStringArray)
            Next
        End If

        DataGrid1.DataSource = DT
        DataGrid1.Refresh()
    End Sub

    Private Sub BuildArrays()
        ' Counts rows ticked for export; the master row only adds to it if its own Export box is
        ' ticked.
        Dim TestCount As Integer
        For Each tempRow As DataRow In DT.Rows
            If tempRow.Item("Export") = True Then
                TestCount += 1
            End If
            If tempRow.Item("Master") = True Then
                ' MasterFound must be False on entry; a second master row resets it and aborts,
                ' leaving the caller to skip saving.
                If MasterFound = False Then
                    MasterFound = True
                    MasterRaster = tempRow.Item("Source")
                Else
                    MessageBox.Show("Only One Layer can be selected as a Master Layer")
                    MasterFound = False
                    Exit Sub
                End If
            End If
        Next

        ' Example: master B with A and C ticked for export gives ExportRasters {B, A, C}, and
        ' FieldNames in the same order.
        If TestCount > 0 Then
            ReDim ExportRasters(0)
            ReDim FieldNames(0)
            If MasterFound = True Then
                For Each tempRow As DataRow In DT.Rows
                    ' Uses Option Compare Text, so paths match without regard to case; the master
                    ' goes to index 0 even if its Export box is unticked.
                    If tempRow.Item("Source") = MasterRaster Then
                        ExportRasters(0) = MasterRaster
                        FieldNames(0) = tempRow.Item("DBFieldName")
                    ElseIf tempRow.Item("Export") = True Then
                        ' Grows each array by one element; a length of 1 becomes an upper bound of
                        ' 1, i.e. length 2.
                        ReDim Preserve ExportRasters(ExportRasters.Length)
                        ReDim Preserve FieldNames(FieldNames.Length)
                        ExportRasters(ExportRasters.GetUpperBound(0)) = tempRow.Item("Source")
                        FieldNames(FieldNames.GetUpperBound(0)) = tempRow.Item("DBFieldName")
                    End If
                Next
            Else
                MessageBox.Show("No Master Layer Selected!")
                Exit Sub
            End If
        Else
            MessageBox.Show("No Layers Selected for Export!")
            MasterFound = False
            Exit Sub
        End If
    End Sub

    Property BoundMapControl() As MapDisplayControl
        Get
            Return BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            BoundMap = value

        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SaveDLG As SaveFileDialog = New SaveFileDialog
        ' BuildArrays reports its own errors and leaves MasterFound False when the grid selection
        ' is not valid.
        BuildArrays()
        If MasterFound Then
            Dim CellX As Double
            If Not Double.TryParse(cmbResolution.Text, CellX) Then
                MessageBox.Show("Invalid Resolution!")
                MasterFound = False
                SaveDLG.Dispose()
                Exit Sub
            End If
            ' Cells are square, so one resolution value serves both axes.
            Dim CellY As Double = CellX

            SaveDLG.Filter = "FLT files (*.FLT)|*.FLT"
            SaveDLG.AddExtension = True
            ' The dialog opens beside the master raster and defaults to its base name.
            SaveDLG.InitialDirectory = IO.Path.GetDirectoryName(MasterRaster)
            SaveDLG.FileName = IO.Path.GetFileNameWithoutExtension(MasterRaster)
            SaveDLG.OverwritePrompt = True
            If SaveDLG.ShowDialog = Windows.Forms.DialogResult.OK And SaveDLG.FileName <> "" Then
                BoundMap.SaveRastersAsBIPFloatGrid(ExportRasters, FieldNames, SaveDLG.FileName, CellX, CellY, CellMerge)
                Me.Close()
            End If
            ' Cleared so a cancelled dialog doesn't let the next click skip validation.
            MasterFound = False
        End If
        SaveDLG.Dispose()
    End Sub

    Private Sub radAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAverage.CheckedChanged
        ' Fires whenever the check state changes; with the other two handlers, this keeps
        ' CellMerge matching the last button whose state changed.
        CellMerge = MapDisplayControl.CellMergeMethod.Average
    End Sub

    Private Sub radMinimum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMinimum.CheckedChanged
        CellMerge = MapDisplayControl.CellMergeMethod.Minimum
    End Sub

    Private Sub radMaximum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMaximum.CheckedChanged
        CellMerge = MapDisplayControl.CellMergeMethod.Maximum
    End Sub
End Class
