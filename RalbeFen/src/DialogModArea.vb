''' <summary>
''' The operator and value for the raster cells under the selected polygons
''' (MapDisplayControl.UpdateSurfacePixelsUnderSelectedPolys). It is DialogIntraLayerMath under
''' another caption: OK sets CommonFunctions.CurrentMathOp and CurrentMathOpValue.
''' </summary>
Public Class DialogModArea
    Inherits DialogIntraLayerMath

    Public Sub New()
        MyBase.New()
        Me.Text = "Modify Cells Under Selected Polygons"
    End Sub

End Class
