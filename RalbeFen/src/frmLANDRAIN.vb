Option Compare Text

''' <summary>
''' Options for exporting a surveyed point layer as a base-point file for the LANDRAIN drainage
''' software (MapDisplayControl.ExportPointDrawingToBasePointFile): the false northing, easting
''' and elevation given to the base point, the field holding the elevations, the output file and
''' whether the file is LANDRAIN's header-less text form or a CSV with a header.
''' </summary>
Public Class frmLANDRAIN

    Private _FalseNorthing As Double
    Private _FalseEasting As Double
    Private _FalseElevation As Double
    Private _FileName As String = ""
    Private _Z_DBFieldName As String
    Private _LANDDRAINCompat As Boolean

    Public ReadOnly Property FalseNorthing() As Double
        Get
            Return _FalseNorthing
        End Get
    End Property

    Public ReadOnly Property FalseEasting() As Double
        Get
            Return _FalseEasting
        End Get
    End Property

    Public ReadOnly Property FalseElevation() As Double
        Get
            Return _FalseElevation
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            Return _FileName
        End Get
    End Property

    Public ReadOnly Property Z_DBFieldName() As String
        Get
            Return _Z_DBFieldName
        End Get
    End Property

    Public ReadOnly Property LANDDRAINCompat() As Boolean
        Get
            Return _LANDDRAINCompat
        End Get
    End Property

    ''' <summary>
    ''' Lists the point layer's attribute columns as elevation fields and offers an output file
    ''' beside the layer.
    ''' </summary>
    Public Sub SetInputOptions(ByVal PointDrawingLayer As String, ByVal Map As MapDisplayControl)
        cboZField.Items.Clear()
        Dim Draw As GK_DrawingLayer = Map.GetAccessToDrawing(PointDrawingLayer)
        If Draw IsNot Nothing AndAlso Draw.LayerDataTable IsNot Nothing Then
            For Each dc As DataColumn In Draw.LayerDataTable.Columns
                cboZField.Items.Add(dc.ColumnName)
            Next
            ' A column named like an elevation is preselected.
            For i As Integer = 0 To cboZField.Items.Count - 1
                Dim n As String = cboZField.Items(i).ToString
                If n Like "*Elev*" Or n = "Z" Or n Like "*Alt*" Then
                    cboZField.SelectedIndex = i
                    Exit For
                End If
            Next
            If cboZField.SelectedIndex < 0 And cboZField.Items.Count > 0 Then cboZField.SelectedIndex = 0
        End If
        txtFileName.Text = System.IO.Path.ChangeExtension(PointDrawingLayer, ".txt")
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim SaveDLG As New SaveFileDialog
        SaveDLG.Filter = "Text files (*.txt)|*.txt|CSV files (*.csv)|*.csv"
        SaveDLG.OverwritePrompt = True
        If txtFileName.Text <> "" Then
            SaveDLG.InitialDirectory = System.IO.Path.GetDirectoryName(txtFileName.Text)
            SaveDLG.FileName = System.IO.Path.GetFileName(txtFileName.Text)
        End If
        If SaveDLG.ShowDialog = Windows.Forms.DialogResult.OK Then txtFileName.Text = SaveDLG.FileName
    End Sub

    Private Sub chkLANDDRAIN_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLANDDRAIN.CheckedChanged
        If txtFileName.Text <> "" Then
            txtFileName.Text = System.IO.Path.ChangeExtension(txtFileName.Text, IIf(chkLANDDRAIN.Checked, ".txt", ".csv"))
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        If Not (Double.TryParse(txtFalseNorthing.Text, Globalization.NumberStyles.Float, inv, _FalseNorthing) And _
                Double.TryParse(txtFalseEasting.Text, Globalization.NumberStyles.Float, inv, _FalseEasting) And _
                Double.TryParse(txtFalseElevation.Text, Globalization.NumberStyles.Float, inv, _FalseElevation)) Then
            MessageBox.Show("Enter Numbers for the False Northing, Easting and Elevation")
            Exit Sub
        End If
        If cboZField.SelectedItem Is Nothing Then
            MessageBox.Show("Select the Elevation Field")
            Exit Sub
        End If
        _Z_DBFieldName = cboZField.SelectedItem.ToString
        _FileName = txtFileName.Text.Trim
        _LANDDRAINCompat = chkLANDDRAIN.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hidden, not closed: the caller reads the values and then closes the form.
        Me.Hide()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
