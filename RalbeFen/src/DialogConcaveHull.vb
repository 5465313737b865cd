Option Compare Text

''' <summary>
''' Builds a boundary polygon around a point layer (ucDataTree: Concave Hull and Generate
''' Boundary). The user sets the smoothness (neighbour count), the point step and the output
''' shapefile; OK runs MapDisplayControl.MakeConcaveHull on BoundMap. Shown modeless.
''' </summary>
Public Class DialogConcaveHull

    Private _BoundMap As MapDisplayControl
    Private _PtLayer As GK_DrawingLayer

    Public Property BoundMap() As MapDisplayControl
        Get
            Return _BoundMap
        End Get
        Set(ByVal value As MapDisplayControl)
            _BoundMap = value
        End Set
    End Property

    Public Property PtLayer() As GK_DrawingLayer
        Get
            Return _PtLayer
        End Get
        Set(ByVal value As GK_DrawingLayer)
            _PtLayer = value
        End Set
    End Property

    ''' <summary>
    ''' Offers a hull file beside the point layer, numbered when that name is taken. A point step
    ''' of 1 takes every point.
    ''' </summary>
    Public Sub SetDefaults()
        nudSmoothness.Value = 3
        nudPointSubset.Value = 1
        If _PtLayer IsNot Nothing Then
            Dim Base As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(_PtLayer.LayerName), System.IO.Path.GetFileNameWithoutExtension(_PtLayer.LayerName) & "-Hull.shp")
            txtOutFile.Text = HandleDuplicateFileNameByNumberedAppendages(Base)
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If _BoundMap Is Nothing Or _PtLayer Is Nothing Then
            MessageBox.Show("No Point Layer Selected")
            Exit Sub
        End If
        If txtOutFile.Text.Trim = "" Then
            MessageBox.Show("Enter a File Name")
            Exit Sub
        End If
        Dim OutFile As String = System.IO.Path.ChangeExtension(txtOutFile.Text.Trim, ".shp")
        Cursor = Cursors.WaitCursor
        _BoundMap.MakeConcaveHull(_PtLayer.LayerName, OutFile, CInt(nudSmoothness.Value), CInt(nudPointSubset.Value))
        _BoundMap.DrawMap()
        Cursor = Cursors.Default
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
