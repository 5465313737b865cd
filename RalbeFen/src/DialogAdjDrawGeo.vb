' Moves a named drawing layer on a bound map by an offset the user builds up. Arrow buttons add
' one unit at a time to the X and Y fields. Button1 converts those totals from the chosen unit to
' meters, applies them through the map, flags the drawing dirty and redraws. SetInputLayer must
' run first, since the click handler uses the map and layer name it stores.
Imports DevComponents.DotNetBar
Imports System.Data.SqlClient

Public Class DialogAdjDrawGeo
    Dim LayName As String
    Dim bDirty As Boolean = False
    Dim TempDrwAtts As DrawingAttributes
    Dim BoundMap As MapDisplayControl

    Dim DT As DataTable
    Dim DC As DataColumn

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SetInputLayer(ByVal LayerName As String, ByVal BM As MapDisplayControl)
        BoundMap = BM
        LayName = LayerName
        '--- Grab the unit from store
        Me.ComboBoxUnit.SelectedIndex = BM.LinearMeasure
        Me.Text = "Adjust Drawing Geo-Reference"
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        Dim theNUDX As Double = NUDX.Value
        Dim theNUDY As Double = NUDY.Value

        '--- units
        theNUDX = UOMConvert.ConvertLinear(theNUDX, Me.ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)
        theNUDY = UOMConvert.ConvertLinear(theNUDY, Me.ComboBoxUnit.SelectedIndex, UOM.LinearMeasureUnit.Meter)

        '--- Do the adjustment
        NUDX.Value = 0
        NUDY.Value = 0
        BoundMap.AdjustDrawingGeoReference(LayName, theNUDX, theNUDY)
        BoundMap.GetAccessToDrawing(LayName).IsDirty = True
        BoundMap.DrawMap()


    End Sub

    Private Sub btnMoveLeft_Click(sender As Object, e As EventArgs) Handles btnMoveLeft.Click
        AdjGeoRef(-1.0!, 0.0!)
    End Sub

    Private Sub btnMoveRight_Click(sender As Object, e As EventArgs) Handles btnMoveRight.Click
        AdjGeoRef(1.0!, 0.0!)
    End Sub

    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        AdjGeoRef(0.0!, 1.0!)
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        AdjGeoRef(0.0!, -1.0!)
    End Sub


    ''' <summary>
    ''' Adds to the current values instead of setting them, so presses accumulate: Right, Right, Up
    ''' gives X = 2, Y = 1. A total past a control's Minimum or Maximum makes NumericUpDown throw.
    ''' </summary>
    Private Sub AdjGeoRef(ByVal XAmount As Single, ByVal YAmount As Single)
        NUDX.Value += XAmount
        NUDY.Value += YAmount
    End Sub
End Class
