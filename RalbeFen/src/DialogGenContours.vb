Option Compare Text

''' <summary>
''' Options for turning a themed raster into contour polygons (ucDataTree: Create Contour
''' Polygons). FilePath is the base name (no extension) of the decimated grid, DBFieldName the
''' attribute that gets the cell values, and MinMeanMax the value each colour range is given by
''' MapDisplayControl.RasterDecimate: 0 minimum, 1 mean, 2 maximum.
''' </summary>
Public Class DialogGenContours

    Public Sub New(ByVal FilePathBase As String, ByVal FieldName As String)

        ' This call is required by the designer.
        InitializeComponent()

        txtFilePath.Text = FilePathBase
        txtDBFieldName.Text = FieldName
    End Sub

    Public ReadOnly Property FilePath() As String
        Get
            Return txtFilePath.Text.Trim
        End Get
    End Property

    Public ReadOnly Property DBFieldName() As String
        Get
            Return txtDBFieldName.Text.Trim
        End Get
    End Property

    Public ReadOnly Property MinMeanMax() As Integer
        Get
            If radMin.Checked Then Return 0
            If radMax.Checked Then Return 2
            Return 1
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If FilePath = "" Or DBFieldName = "" Then
            MessageBox.Show("Enter an Output Name and a Field Name")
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
