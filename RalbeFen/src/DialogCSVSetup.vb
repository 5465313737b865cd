Option Compare Text

''' <summary>
''' Picks the X, Y and Z columns of a CSV point file and the units of Z (ucDataTree and
''' UcNewDataTree, on checking a CSV file that has no .GKT_VAF sidecar). SetupInput gets the
''' header names and the column types and precisions found in the file; after OK the callers
''' read XColumn, YColumn, ZColumn and cboUnits.Text and run MapDisplayControl.LoadCSVFileAsPoints.
''' </summary>
Public Class DialogCSVSetup

    Private _ColumnNames() As String
    Private _ColumnTypes() As Type

    Public ReadOnly Property XColumn() As String
        Get
            Return cboXColumn.Text
        End Get
    End Property

    Public ReadOnly Property YColumn() As String
        Get
            Return cboYColumn.Text
        End Get
    End Property

    Public ReadOnly Property ZColumn() As String
        Get
            Return cboZColumn.Text
        End Get
    End Property

    ''' <summary>
    ''' Fills the three column lists with the header names. X and Y offer only the columns read as
    ''' numbers (all columns when no types are known); Z offers every column. The first numeric
    ''' columns are preselected as X, Y and Z in file order.
    ''' </summary>
    Public Sub SetupInput(ByVal ColumnNames() As String, ByVal ColumnTypes() As Type, ByVal DecimalPoints() As Integer)
        _ColumnNames = ColumnNames
        _ColumnTypes = ColumnTypes
        cboXColumn.Items.Clear()
        cboYColumn.Items.Clear()
        cboZColumn.Items.Clear()
        If ColumnNames Is Nothing Then Exit Sub
        For i As Integer = 0 To ColumnNames.GetUpperBound(0)
            If IsNumericColumn(i) Then
                cboXColumn.Items.Add(ColumnNames(i))
                cboYColumn.Items.Add(ColumnNames(i))
            End If
            cboZColumn.Items.Add(ColumnNames(i))
        Next
        If cboXColumn.Items.Count > 0 Then cboXColumn.SelectedIndex = 0
        If cboYColumn.Items.Count > 1 Then cboYColumn.SelectedIndex = 1
        ' Z defaults to the next numeric column after X and Y.
        Dim NumFound As Integer = 0
        For i As Integer = 0 To ColumnNames.GetUpperBound(0)
            If IsNumericColumn(i) Then
                NumFound += 1
                If NumFound = 3 Then
                    cboZColumn.SelectedIndex = i
                    Exit For
                End If
            End If
        Next
        If cboZColumn.SelectedIndex < 0 And cboZColumn.Items.Count > 0 Then cboZColumn.SelectedIndex = 0
    End Sub

    Private Function IsNumericColumn(ByVal Index As Integer) As Boolean
        If _ColumnTypes Is Nothing OrElse Index > _ColumnTypes.GetUpperBound(0) Then Return True
        Dim t As Type = _ColumnTypes(Index)
        Return t Is GetType(Double) Or t Is GetType(Single) Or t Is GetType(Integer) Or t Is GetType(Short) Or t Is GetType(Long)
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If XColumn = "" Or YColumn = "" Or ZColumn = "" Then
            MessageBox.Show("Select the X, Y and Z Columns")
            Exit Sub
        End If
        If XColumn = YColumn Then
            MessageBox.Show("X and Y must be Different Columns")
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
