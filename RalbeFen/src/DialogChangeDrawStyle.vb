' Lets the user edit how one map layer is drawn: line and fill colour, line width, polygon fill,
' point symbol, and point size in pixels or world units. LoadSettings must be called first. It
' creates a working DrawingAttributes, reads the layer's stored values into it and sets the
' controls from them. Each control's change handler then copies its choice into that working
' object. The Apply button reads the remaining combo values, saves the object for the layer and
' passes it to the bound map to redraw, then closes the dialog.
Option Compare Text
Public Class DialogChangeDrawStyle
    ''' <summary>
    ''' Working copy of the layer's attributes. Every handler writes into it, so it must exist
    ''' before any control event fires, which is why LoadSettings creates it before touching the
    ''' controls.
    ''' </summary>
    Private TempDrwAtts As RalbeFen.DrawingAttributes
    Private Layer As String
    Private BoundMap As RalbeFen.MapDisplayControl

    ''' <summary>
    ''' Relies on Color.ToString giving "Color [Name]". For Red that is "Color [Red]", 11
    ''' characters, and Substring(7, 3) keeps "Red" by dropping the 7-character prefix and the
    ''' closing bracket.
    ''' </summary>
    Private Function GetColorName(ByVal ColorIn As Color) As String
        ColorIn.ToKnownColor()
        Return ColorIn.ToString.Substring(7, ColorIn.ToString.Length - 8)
    End Function
    Public Sub LoadSettings(ByVal LayerName As String, ByVal BM As RalbeFen.MapDisplayControl)
        'Load the settings for a layer and configure the dialog box 
        TempDrwAtts = New RalbeFen.DrawingAttributes
        BoundMap = BM
        Layer = LayerName
        TempDrwAtts.GetFromFile(LayerName)
        ' Colours are stored as RGB quads and converted to Color for the combo boxes; the combo
        ' handlers convert them back.
        ColorComboLine.SetComboFromColor(WinAPI.RGBQuadToColor(TempDrwAtts.DrawingLineColor))
        ColorComboFill.SetComboFromColor(WinAPI.RGBQuadToColor(TempDrwAtts.DrawingFillColor))
        ' Stored codes 0 to 4 select a radio button, and any other value leaves the buttons
        ' unchanged. Checking a button runs its CheckedChanged handler, which writes the style
        ' back into TempDrwAtts.
        Select Case TempDrwAtts.PointStyle
            Case 0 : radPointCircle.Checked = True
            Case 1 : radPointSquare.Checked = True
            Case 2 : radPointTriangle.Checked = True
            Case 3 : radPointCrossHair.Checked = True
            Case 4 : radPointFlag.Checked = True
        End Select
        ' A stored width of 0 is kept and shown as 1.
        If TempDrwAtts.DrawingLineWidth = 0 Then TempDrwAtts.DrawingLineWidth = 1
        ' A size of zero or less counts as unset and falls back to the shared default.
        If TempDrwAtts.PointFixedSize > 0 Then
            CommonFunctions.SetComboFromValue(cmbFixedPointSize, TempDrwAtts.PointFixedSize.ToString)
        Else
            CommonFunctions.SetComboFromValue(cmbFixedPointSize, CommonFunctions.DefPixelPointSize.ToString)
        End If
        If TempDrwAtts.PointWorldSize > 0 Then
            CommonFunctions.SetComboFromValue(cmbScaledPointSize, TempDrwAtts.PointWorldSize.ToString)
        Else
            CommonFunctions.SetComboFromValue(cmbScaledPointSize, CommonFunctions.DefWorldPointSize.ToString)
        End If
        ' Checking radScaledPointSize also runs its handler, which sets a world size of 10 if the
        ' stored one is 0.
        If TempDrwAtts.DrawWithWorldSize = True Then
            radScaledPointSize.Checked = True
        Else
            radFixedPointSize.Checked = True
        End If
        CommonFunctions.SetComboFromValue(cmbLineWidth, TempDrwAtts.DrawingLineWidth.ToString)
        chkFillPolys.Checked = TempDrwAtts.FillPolygon
        ' If setting the combo left its text empty, a fixed list entry is chosen so Apply has a
        ' number to convert.
        If cmbFixedPointSize.Text = "" Then cmbFixedPointSize.SelectedIndex = 3
        If cmbScaledPointSize.Text = "" Then cmbScaledPointSize.SelectedIndex = 10
    End Sub

    Private Sub btnApplySettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySettings.Click
        'Apply the settings shown in the Drawing attribute dialog. Note that some are
        'assigned instantaneously and some on the OK click.
        If cmbFixedPointSize.Text = "" Then cmbFixedPointSize.SelectedIndex = 3
        If cmbScaledPointSize.Text = "" Then cmbScaledPointSize.SelectedIndex = 10
        ' Values read from the combo text here replace those set by the handlers. Each text must
        ' parse as an Int32, or Convert.ToInt32 throws.
        With Me.TempDrwAtts
            .FillPolygon = chkFillPolys.Checked
            .DrawingLineWidth = Convert.ToInt32(cmbLineWidth.Text)
            ' Applying always turns off thematic drawing for the layer.
            .DrawThematic = False
            .PointFixedSize = Convert.ToInt32(Me.cmbFixedPointSize.Text)
            .PointWorldSize = Convert.ToInt32(Me.cmbScaledPointSize.Text)
            .DrawWithWorldSize = radScaledPointSize.Checked
            ' Clamps the width to at least 1, matching LoadSettings.
            If .DrawingLineWidth < 1 Then .DrawingLineWidth = 1
        End With
        ' Saves to the layer's file before the map redraws with the same object, so the stored and
        ' displayed settings agree.
        TempDrwAtts.WriteToFile(Layer)
        BoundMap.ChangeDrawingAppearance(Layer, TempDrwAtts, True)
        Me.Close()
    End Sub
    Private Sub radPointSquare_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPointSquare.CheckedChanged
        TempDrwAtts.PointStyle = CInt(Structures.PointStyleEnum.Square)
    End Sub
    Private Sub radPointCircle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPointCircle.CheckedChanged
        TempDrwAtts.PointStyle = CInt(Structures.PointStyleEnum.Circle)
    End Sub
    Private Sub radPointTriangle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPointTriangle.CheckedChanged
        TempDrwAtts.PointStyle = CInt(Structures.PointStyleEnum.Triangle)
    End Sub
    Private Sub radPointCrossHair_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPointCrossHair.CheckedChanged
        TempDrwAtts.PointStyle = CInt(Structures.PointStyleEnum.CrossHair)
    End Sub
    Private Sub ColorComboLine_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorComboLine.SelectedIndexChanged
        Dim CurrentColor As Drawing.Color
        ' Combo items are SolidBrush objects, and only the brush colour is kept.
        CurrentColor = CType(ColorComboLine.SelectedItem, SolidBrush).Color
        TempDrwAtts.DrawingLineColor = WinAPI.ColorToRGBQuad(CurrentColor)
    End Sub
    Private Sub ColorComboFill_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorComboFill.SelectedIndexChanged
        Dim CurrentColor As Drawing.Color
        CurrentColor = CType(ColorComboFill.SelectedItem, SolidBrush).Color
        TempDrwAtts.DrawingFillColor = WinAPI.ColorToRGBQuad(CurrentColor)
    End Sub

    Private Sub cmbFixedPointSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFixedPointSize.SelectedIndexChanged
        ' Uses SelectedValue, while Apply later reads Text and overwrites this value.
        TempDrwAtts.PointFixedSize = Convert.ToInt32(cmbFixedPointSize.SelectedValue)
    End Sub

    Private Sub cmbScaledPointSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScaledPointSize.SelectedIndexChanged
        TempDrwAtts.PointWorldSize = Convert.ToInt32(cmbScaledPointSize.SelectedValue)
    End Sub

    Private Sub cmbLineWidth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLineWidth.SelectedIndexChanged
        TempDrwAtts.DrawingLineWidth = Convert.ToInt32(cmbLineWidth.SelectedValue)
    End Sub

    Private Sub radScaledPointSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radScaledPointSize.CheckedChanged
        TempDrwAtts.DrawWithWorldSize = True
        ' Switching to scaled size ensures a nonzero world size, 10 if none was set.
        If TempDrwAtts.PointWorldSize = 0 Then TempDrwAtts.PointWorldSize = 10
    End Sub
End Class
