' Draws the raster colour-bar and drawing-layer legend bitmaps for the map control, and applies
' raster changes that are stored in world-file sidecars. Both colour-bar builders look up a raster
' layer by name, or take the control's masked raster. They paint its palette as a gradient, add
' tick labels taken from layer statistics or the layer's ImageValue lookup, and add a title.
' ChangeBandOrder and UpdateWorldFile rewrite a layer's world file. Band-order changes take effect
' only after the layer is removed, reloaded and redrawn. The rest works on RasterCollection and
' DrawingCollection entries and calls DrawMap after a change. Option Compare Text makes every
' string "=" in the file case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Google.KML
Imports System.Math
Imports Qios.DevSuite.Components
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.AdvTree


Partial Public Class MapDisplayControl

    Inherits System.Windows.Forms.UserControl

#Region "Drawing"
    ''' <summary>
    ''' Returns Nothing when a dimension is not positive, when the palette read fails, or when the
    ''' palette is empty. If the layer is missing or cannot give values, control reaches End
    ''' Function with no Return, so VB yields Nothing there too. The caller gets a bitmap only when
    ''' the whole bar, its ticks and its title were drawn.
    ''' </summary>
    Public Function BuildColorBar(ByVal SourceRaster As String, _
                                  ByVal Width As Integer, _
                                  ByVal Height As Integer, ByVal Show5Ticks As Boolean) As Bitmap
        ' Bitmap's constructor throws for a zero or negative size, so this guard must stay ahead
        ' of it.
        If Width <= 0 Or Height <= 0 Then Return Nothing

        Dim rBitmap As New Bitmap(Width, Height)
        Dim rg As Graphics = Graphics.FromImage(rBitmap)

        Dim clrDraw As Color
        Dim clrPal As Drawing.Imaging.ColorPalette
        Dim vMinVal As String = ""
        Dim v25Val As String = ""
        Dim vMidVal As String = ""
        Dim v75val As String = ""
        Dim vMaxVal As String = ""
        Dim vUnits As String = ""

        Dim mCol As New SolidBrush(Color.Black)
        Dim drwRect As Rectangle
        Dim lineOffset As Integer
        Dim drTop As Integer
        Dim drWid As Integer
        Dim drht As Integer
        Dim rIndx As Integer

        Dim rl As GK_RasterLayer
        ' Because of Option Compare Text, "MaskedRaster" in any letter case selects the control's
        ' masked raster instead of a lookup by name.
        If SourceRaster = "MaskedRaster" Then
            rl = _MaskedRaster
        Else
            rl = GetAccessToRaster(SourceRaster)
        End If

        ' The white fill comes first, so the margins around the bar, ticks and labels stay white.
        rg.FillRectangle(System.Drawing.Brushes.White, 0, 0, Width, Height)

        If rl IsNot Nothing Then
            Dim rCol As Integer
            Dim lX1 As Integer, lY1 As Integer, lY2 As Integer

            Dim sf As New System.Drawing.StringFormat

            sf.Alignment = StringAlignment.Center
            ' For Width 200 and Height 100: lineOffset 25, drTop 10, drWid 150 and drht
            ' CInt(33.33) = 33, giving a bar at (25,10) of 150 by 33. The 1/8 margins leave room
            ' for the centred end labels.
            lineOffset = Width \ 8
            drTop = Height \ 10
            drWid = Width - (Width \ 4)
            drht = CInt(Height - Height / 1.5)
            drwRect = New Rectangle(lineOffset, drTop, drWid, drht)
            Dim tPen As New Pen(Color.Black, 1)


            If rl.CanGetValue Then
                'set the values for the scale bar
                If Path.GetExtension(rl.LayerName).ToUpper = ".ARX" Then
                    vMinVal = rl.MinValue.ToString
                    vMidVal = rl.MeanValue.ToString
                    vMaxVal = rl.MaxValue.ToString
                Else
                    ' Other layers read ImageValue at palette indices 0, 64, 127, 191 and 254, the
                    ' quarter points of 0..254, and round each to the layer's DecimalPrecision.
                    vMinVal = Math.Round(rl.ImageValue(0), rl.DecimalPrecision).ToString
                    v25Val = Math.Round(rl.ImageValue(64), rl.DecimalPrecision).ToString
                    vMidVal = Math.Round(rl.ImageValue(127), rl.DecimalPrecision).ToString
                    v75val = Math.Round(rl.ImageValue(191), rl.DecimalPrecision).ToString
                    vMaxVal = Math.Round(rl.ImageValue(254), rl.DecimalPrecision).ToString
                End If

                vUnits = rl.Units
                ' Any exception from the Palette getter is treated as no palette, which leads to
                ' the cleanup branch that returns Nothing.
                Try
                    clrPal = rl.Palette
                Catch ex As Exception
                    clrPal = Nothing
                End Try

                If clrPal IsNot Nothing Then
                    ' The check only rejects an empty palette. The gradient loop below reads up to
                    ' index 254, so the palette must have at least 255 entries.
                    If Not clrPal.Entries.Length > 0 Then Return Nothing

                    Dim rFont As Font = Nothing

                    Dim sz As Single
                    Dim szMax As Single
                    Dim szFact As Single

                    ' The starting font size comes from the shorter side of the bar: a third of
                    ' its height, or width / 3.5 when the bar is taller than wide.
                    If drht < drWid Then
                        sz = drht / 3
                        rFont = New System.Drawing.Font("Arial", sz, FontStyle.Regular, GraphicsUnit.Pixel)
                    Else
                        sz = drWid / 3.5
                        rFont = New System.Drawing.Font("Arial", sz, FontStyle.Regular, GraphicsUnit.Pixel)
                    End If

                    ' The size is rescaled by szFact = line height / (bar height / 4.5). If
                    ' GetHeight gave 12 for an 11-pixel font on a 33-pixel bar, szFact = 12 / 7.33
                    ' ≈ 1.64 and the final size is about 18 pixels.
                    szMax = rFont.GetHeight

                    szFact = szMax / (drwRect.Height / 4.5)
                    sz = (sz * szFact)
                    rFont = New System.Drawing.Font("Arial", sz, FontStyle.Regular, GraphicsUnit.Pixel)

                    ' The loop includes both ends, so it draws Width + 1 vertical lines and the
                    ' last one lies on the right border. rIndx maps column 0 to entry 0 and the
                    ' last column to 254. With a width of 150, column 75 gives CInt(127) = 127,
                    ' and entry 255 is never used.
                    For rCol = 0 To drwRect.Width
                        rIndx = CInt(rCol / drwRect.Width * 254)
                        ' Only the RGB parts are copied, so every bar line is drawn opaque
                        ' whatever alpha the palette entry holds.
                        clrDraw = Color.FromArgb(clrPal.Entries(rIndx).R, clrPal.Entries(rIndx).G, clrPal.Entries(rIndx).B)
                        tPen.Color = clrDraw
                        rg.DrawLine(tPen, rCol + drwRect.X, drwRect.Y, rCol + drwRect.X, drwRect.Y + drwRect.Height)
                    Next

                    Dim stSz As Single = CSng(Height - (drwRect.Y + drwRect.Height + 5))

                    tPen.Color = Color.Black
                    rg.DrawRectangle(tPen, drwRect)

                    ' The line height is measured again against the bitmap's Graphics, and the
                    ' title placement below uses this value.
                    szMax = rFont.GetHeight(rg)

                    lX1 = drwRect.X
                    lY1 = drwRect.Y + drwRect.Height
                    ' Ticks are drht / 6 long and labels start 2 pixels below them, centred on the
                    ' tick x by sf. For drht 33, CInt(5.5) rounds to even, giving 6.
                    lY2 = drwRect.Y + drwRect.Height + CInt(drht / 6)

                    rg.DrawLine(tPen, lX1, lY1, lX1, lY2)
                    rg.DrawString(vMinVal, rFont, mCol, CSng(lX1), CSng(lY2 + 2), sf)

                    If Show5Ticks Then
                        ' The integer division puts the 25% tick at X + 37 for a width of 150.
                        lX1 = drwRect.X + drwRect.Width \ 4
                        lY1 = drwRect.Y + drwRect.Height
                        lY2 = drwRect.Y + drwRect.Height + CInt(drht / 6)

                        rg.DrawLine(tPen, lX1, lY1, lX1, lY2)
                        rg.DrawString(v25Val, rFont, mCol, CSng(lX1), CSng(lY2 + 2), sf)
                    End If


                    lX1 = drwRect.X + drwRect.Width \ 2
                    lY1 = drwRect.Y + drwRect.Height
                    lY2 = drwRect.Y + drwRect.Height + CInt(drht / 6)

                    rg.DrawLine(tPen, lX1, lY1, lX1, lY2)
                    rg.DrawString(vMidVal, rFont, mCol, CSng(lX1), CSng(lY2 + 2), sf)

                    If Show5Ticks Then
                        ' The 75% tick is Width - Width \ 4, which is 150 - 37 = 113. It mirrors
                        ' the 25% tick rather than using the exact 112.5.
                        lX1 = drwRect.X + drwRect.Width - (drwRect.Width \ 4)
                        lY1 = drwRect.Y + drwRect.Height
                        lY2 = drwRect.Y + drwRect.Height + CInt(drht / 6)

                        rg.DrawLine(tPen, lX1, lY1, lX1, lY2)
                        rg.DrawString(v75val, rFont, mCol, CSng(lX1), CSng(lY2 + 2), sf)
                    End If


                    lX1 = drwRect.X + drwRect.Width
                    lY1 = drwRect.Y + drwRect.Height
                    lY2 = drwRect.Y + drwRect.Height + CInt(drht / 6)

                    rg.DrawLine(tPen, lX1, lY1, lX1, lY2)
                    rg.DrawString(vMaxVal, rFont, mCol, CSng(lX1), CSng(lY2 + 2), sf)

                    Dim vDisp As String
                    ' The title is the layer's MapType, or otherwise the file name of SourceRaster
                    ' without its extension, with "-(units)" appended when units are set. For the
                    ' masked raster without a MapType, the title is the text "MaskedRaster".
                    If rl.MapType IsNot Nothing Then
                        vDisp = rl.MapType
                        If Not vUnits = "" Then vDisp = vDisp & "-(" & vUnits & ")"
                    Else
                        vDisp = Path.GetFileNameWithoutExtension(SourceRaster)
                        If Not vUnits = "" Then vDisp = vDisp & "-(" & vUnits & ")"
                    End If

                    ' lY2 still holds the tick bottom shared by every tick. The title therefore
                    ' sits one label line plus 4 pixels below the tick labels, centred under the
                    ' bar.
                    rg.DrawString(vDisp, rFont, mCol, CSng(drwRect.X + drwRect.Width \ 2), CSng(lY2 + szMax + 4), sf)
                    Return rBitmap
                Else
                    mCol.Dispose()
                    tPen.Dispose()
                    rg.Dispose()
                    Return Nothing
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' A vertical version of BuildColorBar. The bar fills the left half and the top nine tenths of
    ''' the bitmap, runs from palette entry 0 at the top to entry 254 at the bottom, and has its
    ''' ticks and labels to the right. Unlike the horizontal builder, the palette is read without a
    ''' Try or any emptiness check, so it must exist and hold at least 255 entries. It returns
    ''' Nothing for bad sizes, a missing layer, or a layer that cannot give values.
    ''' </summary>
    Public Function BuildColorBarVert(ByVal SourceRaster As String, _
                                      ByVal Width As Integer, _
                                      ByVal Height As Integer, _
                                      ByVal Show5Ticks As Boolean) As Bitmap

        If Width <= 0 Or Height <= 0 Then Return Nothing

        Dim rBitmap As New Bitmap(Width, Height)
        Dim rg As Graphics = Graphics.FromImage(rBitmap)

        Dim clrDraw As Color
        Dim clrPal As Drawing.Imaging.ColorPalette
        Dim vMinVal As String = ""
        Dim v25Val As String = ""
        Dim vMidVal As String = ""
        Dim v75val As String = ""
        Dim vMaxVal As String = ""
        Dim vUnits As String = ""

        Dim mCol As New SolidBrush(Color.Black)
        Dim drwRect As Rectangle
        Dim rIndx As Integer

        Dim rl As GK_RasterLayer
        If SourceRaster = "MaskedRaster" Then
            rl = _MaskedRaster
        Else
            rl = GetAccessToRaster(SourceRaster)
        End If

        rg.FillRectangle(System.Drawing.Brushes.White, 0, 0, Width, Height)

        If rl IsNot Nothing Then
            Dim rCol As Integer
            Dim lY1 As Integer, lX1 As Integer, lY2 As Integer, lX2 As Integer

            Dim sf As New System.Drawing.StringFormat

            sf.Alignment = StringAlignment.Center


            Dim sfx As New StringFormat
            ' The title is drawn with this vertical format so that it runs down the right edge.
            sfx.FormatFlags = StringFormatFlags.DirectionVertical

            ' For Width 80 and Height 300, the bar is the rectangle (0,0) of 40 by 270. The bottom
            ' tenth is left for the lowest label.
            drwRect = New Rectangle(0, 0, CInt(Width / 2), CInt(Height - (Height / 10)))
            Dim tPen As New Pen(Color.Black, 1)


            If rl.CanGetValue Then
                'set the values for the scale bar
                If Path.GetExtension(rl.LayerName).ToUpper = ".ARX" Then
                    vMinVal = rl.MinValue.ToString
                    vMidVal = rl.MeanValue.ToString
                    vMaxVal = rl.MaxValue.ToString
                Else
                    vMinVal = Math.Round(rl.ImageValue(0), rl.DecimalPrecision).ToString
                    v25Val = Math.Round(rl.ImageValue(64), rl.DecimalPrecision).ToString
                    vMidVal = Math.Round(rl.ImageValue(127), rl.DecimalPrecision).ToString
                    v75val = Math.Round(rl.ImageValue(191), rl.DecimalPrecision).ToString
                    vMaxVal = Math.Round(rl.ImageValue(254), rl.DecimalPrecision).ToString
                End If

                vUnits = rl.Units
                clrPal = rl.Palette

                Dim cpLen As Integer = clrPal.Entries.Length

                Dim rFont As Font = Nothing

                ' The label font is a sixth of the bar width in pixels. A 40-pixel bar gives about
                ' 6.7 pixels.
                rFont = New System.Drawing.Font("Arial", CSng(drwRect.Width / 6), FontStyle.Regular, GraphicsUnit.Pixel)

                ' Rows 0..Height, inclusive, map linearly to palette entries. For a height of 270,
                ' row 135 gives CInt(127) = 127 and row 270 gives 254.
                For rCol = 0 To drwRect.Height
                    rIndx = CInt(rCol / drwRect.Height * 254)
                    clrDraw = Color.FromArgb(clrPal.Entries(rIndx).R, clrPal.Entries(rIndx).G, clrPal.Entries(rIndx).B)
                    tPen.Color = clrDraw
                    rg.DrawLine(tPen, drwRect.X, rCol + drwRect.Y, drwRect.X + drwRect.Width, rCol + drwRect.Y)
                Next


                Dim stSz As Single = CSng(Width - (drwRect.X + drwRect.Width + 5))
                Dim szMax As Single

                tPen.Color = Color.Black
                rg.DrawRectangle(tPen, drwRect)

                ' The line height is measured on the bitmap's Graphics. It sets the label offsets
                ' and the title's x position.
                szMax = rFont.GetHeight(rg)

                ' lY2 lifts the label half a line so it is centred on the tick.
                lY1 = drwRect.Y
                lX1 = drwRect.X + drwRect.Width
                lX2 = drwRect.X + drwRect.Width + CInt(drwRect.Width / 4)
                lY2 = CInt(lY1 - szMax / 2)

                rg.DrawLine(tPen, lX1, lY1, lX2, lY1)
                ' The top label is drawn one line below the top tick instead of at lY2, which
                ' keeps it inside the bitmap.
                rg.DrawString(vMinVal, rFont, mCol, CSng(lX2 + 2), drwRect.Y + szMax)

                If Show5Ticks Then
                    ' The quarter ticks sit at Height \ 4 from the top and from the bottom. For
                    ' 270, both are 67 rows from their end.
                    lY1 = drwRect.Y + drwRect.Height \ 4
                    lX1 = drwRect.X + drwRect.Width
                    lX2 = drwRect.X + drwRect.Width + CInt(drwRect.Width / 4)
                    lY2 = CInt(lY1 - szMax / 2)

                    rg.DrawLine(tPen, lX1, lY1, lX2, lY1)
                    rg.DrawString(v25Val, rFont, mCol, CSng(lX2 + 2), CSng(lY2))
                End If

                lY1 = drwRect.Y + drwRect.Height \ 2
                lX1 = drwRect.X + drwRect.Width
                lX2 = drwRect.X + drwRect.Width + CInt(drwRect.Width / 4)
                lY2 = CInt(lY1 - szMax / 2)

                rg.DrawLine(tPen, lX1, lY1, lX2, lY1)
                rg.DrawString(vMidVal, rFont, mCol, CSng(lX2 + 2), CSng(lY2))

                If Show5Ticks Then
                    lY1 = drwRect.Y + drwRect.Height - (drwRect.Height \ 4)
                    lX1 = drwRect.X + drwRect.Width
                    lX2 = drwRect.X + drwRect.Width + CInt(drwRect.Width / 4)
                    lY2 = CInt(lY1 - szMax / 2)

                    rg.DrawLine(tPen, lX1, lY1, lX2, lY1)
                    rg.DrawString(v75val, rFont, mCol, CSng(lX2 + 2), CSng(lY2))
                End If

                lY1 = drwRect.Y + drwRect.Height
                lX1 = drwRect.X + drwRect.Width
                lX2 = drwRect.X + drwRect.Width + CInt(drwRect.Width / 4)
                lY2 = CInt(lY1 - szMax / 2)

                rg.DrawLine(tPen, lX1, lY1, lX2, lY1)
                ' The bottom label is lifted one line above the bar's bottom edge so that it does
                ' not run past the bar's bottom edge.
                rg.DrawString(vMaxVal, rFont, mCol, CSng(lX2 + 2), drwRect.Height - szMax)

                Dim vDisp As String
                ' The title uses the same rule as the horizontal bar: MapType, or else the file
                ' name without its extension, with "-(units)" when units are set.
                If rl.MapType IsNot Nothing Then
                    vDisp = rl.MapType
                    If Not vUnits = "" Then vDisp = vDisp & "-(" & vUnits & ")"
                Else
                    vDisp = Path.GetFileNameWithoutExtension(SourceRaster)
                    If Not vUnits = "" Then vDisp = vDisp & "-(" & vUnits & ")"
                End If

                ' The vertical title starts at the top, one line height in from the right edge.
                ' sfx has no alignment set, so the text begins at y = 0.
                rg.DrawString(vDisp, rFont, mCol, CSng(Width - szMax), 0, sfx)
                Return rBitmap
            Else
                mCol.Dispose()
                tPen.Dispose()
                rg.Dispose()
                Return Nothing
            End If

        End If

        ' This line is reached only when the layer lookup gave nothing.
        Return Nothing

    End Function
    ''' <summary>
    ''' Builds a legend image with one swatch and one name for each visible drawing layer in the
    ''' current viewport. The swatch style, colours and pen come from the layer's first object only.
    ''' Layers whose first object is Nothing get no entry.
    ''' </summary>
    Public Function BuildDrwLayerBitmap(ByVal Width As Integer, _
                                        ByVal Height As Integer, ByVal FontHeight As Integer) As Bitmap

        Dim rBitmap As New Bitmap(Width, Height)

        Dim dLayer As GK_DrawingLayer
        Dim dObject As GK_DrawingObject
        Dim rg As Graphics = Graphics.FromImage(rBitmap)
        Dim drwString As String
        Dim iCount As Integer = 0
        Dim rFont As Font = Nothing

        ' FontHeight is taken in pixels, so the legend text size does not depend on the screen
        ' DPI.
        rFont = New Font("Arial", FontHeight, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim imgcntrX As Single = 0.0F
        Dim imgcntrY As Single = 0.0F
        Dim txthight As Single = rFont.GetHeight(rg)
        ' RowsPerColumn is the number of 1.5-line rows that fit in the height. For Height 300 and
        ' a 15-pixel line: 300 / 22.5 = 13.3, which rounds to 13. The row pitch itself is Height /
        ' RowsPerColumn, about 23.1 here.
        Dim RowsPerColumn As Integer = CInt(Height / (txthight * 1.5))

        ' Each swatch is a square with a side 5 pixels larger than the text line height.
        Dim imgWid As Single = (txthight + 10) - 5
        Dim imgHt As Single = (txthight + 10) - 5

        rg.FillRectangle(System.Drawing.Brushes.White, New Rectangle(0, 0, Width, Height))

        For Each dLayer In DrawingCollection
            If dLayer.Count > 0 Then
                dObject = dLayer(0)
                If dObject IsNot Nothing AndAlso (dLayer.Visible And dLayer.IsInViewPort(DrawParam)) Then
                    drwString = Path.GetFileNameWithoutExtension(dLayer.LayerName)

                    Dim tclr As Drawing.Color = dObject.LineColor
                    Dim pwid As Single = dObject.PenWidth

                    Dim tPen As New Drawing.Pen(tclr, pwid)
                    Dim FillBrush As Brush = New SolidBrush(dObject.FillColor)

                    ' The legend has three columns, at x = 10, Width/3 and 2*Width/3, with
                    ' RowsPerColumn rows each. With RowsPerColumn = 10, items 0-9 go in column
                    ' one, 10-19 in column two, and 20 and up in column three. Items past 29 keep
                    ' stepping down and fall below the image.
                    Select Case iCount
                        Case 0 To RowsPerColumn - 1
                            imgcntrX = 10
                            imgcntrY = CSng((Height / RowsPerColumn) * iCount)
                        Case RowsPerColumn To (RowsPerColumn * 2) - 1
                            imgcntrX = CSng(Width / 3)
                            imgcntrY = CSng((Height / RowsPerColumn) * (iCount - RowsPerColumn))
                        Case Else
                            imgcntrX = CSng(2 * Width / 3)
                            imgcntrY = CSng((Height / RowsPerColumn) * (iCount - (RowsPerColumn * 2)))
                    End Select


                    ' Point and PointZ objects are drawn the same way. The crosshair uses a fixed
                    ' 5-pixel pen instead of the object's pen width.
                    Select Case dObject.ObjType
                        Case DrawObjectType.Point
                            Select Case DirectCast(dObject, GK_Point).PointStyle
                                Case PointStyleEnum.Circle
                                    rg.FillEllipse(FillBrush, imgcntrX, imgcntrY, imgWid, imgHt)
                                    rg.DrawEllipse(tPen, imgcntrX, imgcntrY, imgWid, imgHt)
                                Case PointStyleEnum.CrossHair
                                    Dim tPen2 As New Pen(tclr, 5)
                                    rg.DrawLine(tPen2, imgcntrX, imgcntrY + imgHt / 2, imgcntrX + imgWid, imgcntrY + imgHt / 2)
                                    rg.DrawLine(tPen2, imgcntrX + imgWid / 2, imgcntrY, imgcntrX + imgWid / 2, imgHt + imgcntrY)
                                Case PointStyleEnum.Square
                                    rg.FillRectangle(FillBrush, imgcntrX, imgcntrY, imgWid, imgHt)
                                    rg.DrawRectangle(tPen, imgcntrX, imgcntrY, imgWid, imgHt)
                                Case PointStyleEnum.Triangle
                                    ' The triangle points up, with its apex at the top middle of
                                    ' the swatch and its base along the swatch bottom.
                                    Dim pa(2) As Point
                                    pa(0).X = CInt(imgcntrX + imgWid / 2)
                                    pa(0).Y = CInt(imgcntrY)
                                    pa(1).X = CInt(imgcntrX)
                                    pa(1).Y = CInt(imgcntrY + imgHt)
                                    pa(2).X = CInt(imgcntrX + imgWid)
                                    pa(2).Y = CInt(imgcntrY + imgHt)
                                    Dim pp As Point() = pa
                                    rg.FillPolygon(FillBrush, pp)
                                    rg.DrawPolygon(tPen, pp)
                            End Select
                        Case DrawObjectType.PointZ
                            Select Case DirectCast(dObject, GK_PointZ).PointStyle
                                Case PointStyleEnum.Circle
                                    rg.FillEllipse(FillBrush, imgcntrX, imgcntrY, imgWid, imgHt)
                                    rg.DrawEllipse(tPen, imgcntrX, imgcntrY, imgWid, imgHt)
                                Case PointStyleEnum.CrossHair
                                    Dim tPen2 As New Pen(tclr, 5)
                                    rg.DrawLine(tPen2, imgcntrX, imgcntrY + imgHt / 2, imgcntrX + imgWid, imgcntrY + imgHt / 2)
                                    rg.DrawLine(tPen2, imgcntrX + imgWid / 2, imgcntrY, imgcntrX + imgWid / 2, imgHt + imgcntrY)
                                Case PointStyleEnum.Square
                                    rg.FillRectangle(FillBrush, imgcntrX, imgcntrY, imgWid, imgHt)
                                    rg.DrawRectangle(tPen, imgcntrX, imgcntrY, imgWid, imgHt)
                                Case PointStyleEnum.Triangle
                                    Dim pa(2) As Point
                                    pa(0).X = CInt(imgcntrX + imgWid / 2)
                                    pa(0).Y = CInt(imgcntrY)
                                    pa(1).X = CInt(imgcntrX)
                                    pa(1).Y = CInt(imgcntrY + imgHt)
                                    pa(2).X = CInt(imgcntrX + imgWid)
                                    pa(2).Y = CInt(imgcntrY + imgHt)
                                    Dim pp As Point() = pa
                                    rg.FillPolygon(FillBrush, pp)
                                    rg.DrawPolygon(tPen, pp)
                            End Select
                        Case DrawObjectType.Line, DrawObjectType.PolyLine, DrawObjectType.PolyLineZ
                            ' Line-type swatches use 24 times the object's pen width. A PenWidth
                            ' of 0.5 gives a 12-pixel stroke across the swatch middle.
                            tPen.Width = dObject.PenWidth * 24
                            rg.DrawLine(tPen, imgcntrX, imgcntrY + imgHt / 2, imgcntrX + imgWid, imgcntrY + imgHt / 2)
                        Case DrawObjectType.Polygon, DrawObjectType.PolyPolygon
                            ' Polygon outlines scale with the swatch, at a fifth of its height: a
                            ' 20-pixel swatch gets a 4-pixel border. The fill is added only when
                            ' FillPolys is set.
                            tPen.Width = imgHt / 5
                            If dObject.FillPolys Then
                                rg.FillRectangle(FillBrush, imgcntrX, imgcntrY, imgWid, imgHt)
                            End If
                            rg.DrawRectangle(tPen, imgcntrX, imgcntrY, imgWid, imgHt)
                    End Select

                    ' The name starts Width / 8 to the right of the column's left edge. For Width
                    ' 600, the text starts 75 pixels into a 200-pixel column.
                    rg.DrawString(drwString, rFont, Brushes.Black, CSng(imgcntrX + Width / 8), CSng(imgcntrY))

                    tPen.Dispose()
                    FillBrush.Dispose()
                End If

                ' The counter sits outside the visibility test. A hidden or out-of-view layer with
                ' objects therefore still takes a slot and leaves a blank row, while empty layers
                ' take none.
                iCount += 1
            End If
        Next

        ' An empty DrawingCollection gives a plain white bitmap.
        Return rBitmap
    End Function
#End Region


    ''' <summary>
    ''' Changes the band order of a multiband TIFF, JPEG2000 or MrSID layer. It shows the band
    ''' dialog, writes the chosen settings into the layer's world file, then removes and reloads the
    ''' layer from the same path so the new settings are applied. Any other raster source only gets
    ''' a message box.
    ''' </summary>
    Public Sub ChangeBandOrder(ByVal LayerName As String)
        Dim bandsel As New DialogBandSel
        Dim WorldFilename As String
        Dim wFileSub As New WorldFileSubs
        WorldFilename = wFileSub.GetWorldFileName(LayerName)
        ' RasterCollection returns Nothing for an unknown name, and the whole Select is then
        ' skipped.
        Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(LayerName)
        If rl IsNot Nothing Then
            Select Case rl.RasterSource
                Case RalbeFen.LayerSource.MB_TIFFile
                    Dim equalize As Boolean
                    Dim Interpolation As Drawing2D.InterpolationMode
                    Dim brightness As Single
                    ' Only brightness is kept from the existing world file, so the rewrite below
                    ' does not reset it. The other values are read into throwaway arguments.
                    wFileSub.ReadWorldFile24(WorldFilename, 0, 0, 0, 0, Nothing, Nothing, False, 0, brightness)
                    ' equalize and Interpolation still hold their type defaults, False and
                    ' InterpolationMode.Default, when handed to the dialog. Only equalize is read
                    ' back from it.
                    bandsel.InitBandSel(LayerName, rl.BandCount, rl.BandOrder, rl.BandData, equalize, Interpolation)
                    bandsel.ShowDialog()
                    equalize = bandsel.mEqualize
                    ' brightness keeps the value read from the world file above. The file is
                    ' written before the layer is removed and reloaded from the same path.
                    wFileSub.CreateWorldFile24(WorldFilename, rl.UpperLeftY, rl.UpperLeftX, rl.XResolution, rl.YResolution, rl.BandOrder, rl.BandData, equalize, Interpolation, brightness)
                    ' The georeferencing comes from the loaded layer. The band order and band data
                    ' are the same arrays that were handed to the dialog.
                    Me.RemoveLayer(LayerName)
                    'delete Image Statistics file
                    Dim imgstatfile As New System.IO.FileInfo(Path.ChangeExtension(rl.LayerName, ".IMG_STA"))
                    If imgstatfile.Exists Then imgstatfile.Delete()
                    Me.LoadGeoTIFWithGDAL(LayerName)
                    ' The map is rescaled to the extents only when it has no scale yet. Otherwise
                    ' the current view is kept.
                    If Not IsMapScaled Then Me.ScaleToExtents()
                    Me.DrawMap()
                Case RalbeFen.LayerSource.JPEG2000
                    Dim equalize As Boolean
                    Dim Interpolation As Drawing2D.InterpolationMode
                    Dim brightness As Single
                    wFileSub.ReadWorldFile24(WorldFilename, 0, 0, 0, 0, Nothing, Nothing, False, 0, brightness)
                    bandsel.InitBandSel(LayerName, rl.BandCount, rl.BandOrder, rl.BandData, equalize, Interpolation)
                    bandsel.ShowDialog()
                    equalize = bandsel.mEqualize
                    wFileSub.CreateWorldFile24(WorldFilename, rl.UpperLeftY, rl.UpperLeftX, rl.XResolution, rl.YResolution, rl.BandOrder, rl.BandData, equalize, Interpolation, brightness)
                    Me.RemoveLayer(LayerName)
                    Me.LoadJP2File(LayerName)
                    If Not IsMapScaled Then Me.ScaleToExtents()
                    Me.DrawMap()
                Case RalbeFen.LayerSource.SIDFile
                    'change band order for an MrSid file
                    Dim equalize As Boolean
                    Dim Interpolation As Drawing2D.InterpolationMode
                    Dim brightness As Single
                    wFileSub.ReadWorldFile24(WorldFilename, 0, 0, 0, 0, Nothing, Nothing, False, 0, brightness)
                    bandsel.InitBandSel(LayerName, rl.BandCount, rl.BandOrder, rl.BandData, equalize, Interpolation)
                    bandsel.ShowDialog()
                    equalize = bandsel.mEqualize
                    wFileSub.CreateWorldFile24(WorldFilename, rl.UpperLeftY, rl.UpperLeftX, rl.XResolution, rl.YResolution, rl.BandOrder, rl.BandData, equalize, Interpolation, brightness)
                    Me.RemoveLayer(LayerName)
                    Me.LoadSIDFile(LayerName)
                    If Not IsMapScaled Then Me.ScaleToExtents()
                    Me.DrawMap()
                Case Else
                    MessageBox.Show("Change Band Order not Supported with this Image Format")

            End Select
        End If
        ' The dialog is closed on every path, including an unknown layer and an unsupported
        ' format.
        bandsel.Close()
    End Sub

    ''' <summary>
    ''' Rewrites a raster's world file after an equalize or brightness change. Brightness adds to
    ''' the stored value: stored 10 plus a request of 5 writes 15. The value 1000 resets it to 0. An
    ''' Equalize of Nothing keeps the file's setting, and any other value is converted with CBool.
    ''' ECW and MrSID layers are left untouched.
    ''' </summary>
    Public Sub UpdateWorldFile(ByVal LayerName As String, ByVal Brightness As Single, Optional ByVal Equalize As Object = False)
        Dim wFileSub As New WorldFileSubs
        Dim WorldFilename As String
        WorldFilename = wFileSub.GetWorldFileName(LayerName)
        Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(LayerName)
        If rl Is Nothing Then Exit Sub

        If rl.RasterSource = LayerSource.ECWFile Then Exit Sub
        If rl.RasterSource = LayerSource.SIDFile Then Exit Sub

        ' Non-indexed images use the 24-bit world file format, which carries band, equalize,
        ' interpolation and brightness fields. 8-bit indexed images use the plain format with
        ' value range, units and precision.
        If Not rl.emBitmap.PixelFormat = Drawing.Imaging.PixelFormat.Format8bppIndexed Then
            Dim Easting As Double
            Dim XRes As Double
            Dim Northing As Double
            Dim YRes As Double
            Dim blBandOrder() As Integer = Nothing
            Dim blBandData() As String = Nothing
            Dim blEqual As Boolean
            Dim blIntMode As Integer
            Dim BrightFl As Single
            wFileSub.ReadWorldFile24(WorldFilename, Northing, Easting, XRes, YRes, blBandOrder, blBandData, blEqual, blIntMode, BrightFl)
            If Not Equalize Is Nothing Then blEqual = CBool(Equalize)
            If Brightness = 1000 Then
                Brightness = 0
            Else
                Brightness = Brightness + BrightFl
            End If

            ' The georeferencing, band order and interpolation written here come from the loaded
            ' layer, not from the values just read. Of the values read, only blEqual and BrightFl
            ' are used.
            wFileSub.CreateWorldFile24(WorldFilename, rl.UpperLeftY, rl.UpperLeftX, rl.XResolution, rl.YResolution, rl.BandOrder, rl.BandData, blEqual, rl.InterpolationMode, Brightness)
        Else
            Dim Easting As Double
            Dim XRes As Double
            Dim Northing As Double
            Dim YRes As Double
            Dim MinVal As Single
            Dim MaxVal As Single
            Dim Units As String = ""
            Dim DecimalPrecision As Integer
            ' The indexed branch reads the plain world file and writes the same values straight
            ' back.
            wFileSub.ReadWorldFile(WorldFilename, Northing, Easting, XRes, YRes, MinVal, MaxVal, Units, DecimalPrecision)
            wFileSub.CreateWorldFile(WorldFilename, Northing, Easting, XRes, YRes, MinVal, MaxVal, Units, DecimalPrecision)
        End If


    End Sub

    ''' <summary>
    ''' Replaces a raster layer's image. The new bitmap must match the current one exactly in pixel
    ''' format, width and height, or False is returned and nothing changes. A clone is stored, so
    ''' the caller keeps ownership of BitmapIn. The layer is marked dirty after the redraw.
    ''' </summary>
    Public Function InsertNewBitMapInExistingRaster(ByVal LayerName As String, ByVal BitmapIn As Bitmap) As Boolean
        Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(LayerName)
        If rl Is Nothing Then Return False
        If Not BitmapIn.PixelFormat = rl.emBitmap.PixelFormat Then Return False
        If Not BitmapIn.Width = rl.emBitmap.Width Then Return False
        If Not BitmapIn.Height = rl.emBitmap.Height Then Return False
        rl.emBitmap = CType(BitmapIn.Clone, Bitmap)
        Me.DrawMap()
        rl.IsDirty = True
        Return True
    End Function
    ''' <summary>
    ''' As the control's default property, this lets callers write control(LayerName) to get or set
    ''' a raster's colour matrix. Unknown layers read as Nothing, and a set on them is ignored.
    ''' </summary>
    Default Property RasterColorMatrix(ByVal LayerName As String) As Drawing.Imaging.ColorMatrix
        Get
            Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(LayerName)
            If Not rl Is Nothing Then
                Return rl.RasterColorMatrix
            End If
            Return Nothing
        End Get
        Set(ByVal value As Drawing.Imaging.ColorMatrix)
            Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(LayerName)
            If Not rl Is Nothing Then
                rl.RasterColorMatrix = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' MinMeanMax must be 0, 1 or 2. With any other value, ClassValues stays empty while clrList
    ''' fills, and the lookup for the first matched cell fails.
    ''' </summary>
    Public Function RasterDecimate(ByVal Layer As String, ByVal MinMeanMax As Integer) As String
        'Used to decimate an Arcview grid.  Creates a new surfer grid from the supplied Arc grid by 
        'returning a new value for the average of each color in Thematic Ranges.  Each cell value that
        'is in a certain color is given a new value that is based on the average or min or max of that
        'color from the definition of the Thematic Ranges.  The new grid is added to the map.
        Dim ClassValues As New List(Of Single)
        Dim clrList As New List(Of Integer)


        Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(Layer)
        If rl Is Nothing Then Return ""
        ' Range order sets the class index: range k gives value k in ClassValues and colour k in
        ' clrList.
        Dim ri As RalbeFen.ThematicRanges = GetThematicRangesFromRaster(rl)
        Dim i As Integer = 1
        For Each tr As ThemeRange In ri.Ranges
            Select Case MinMeanMax
                'use minimum
                Case 0 : ClassValues.Add(CSng(tr.RangeStats.MinimumValue))
                    'use mean
                Case 1 : ClassValues.Add(CSng(tr.RangeStats.Mean))
                    'use max
                Case 2 : ClassValues.Add(CSng(tr.RangeStats.MaximumValue))
            End Select
            i += 1
            clrList.Add(tr.ThemeColor)
        Next

        ' Rast is indexed as (column, row). The upper bounds of dimensions 0 and 1 give the last
        ' column and row.
        Dim Rast(,) As Single = rl.RasterVals

        'set up some variables
        Dim mnVal As Double = Int32.MaxValue
        Dim mxVal As Double = Int32.MinValue
        Dim lCol As Integer
        Dim flMap(255) As Single



        'get the colors for the classes and reset the values to correspond with the color
        Dim RastNew(,) As Single
        ReDim RastNew(Rast.GetUpperBound(0), Rast.GetUpperBound(1))

        'get the Color Palette and set it for each color in the Thematic Ranges
        Dim newPal As Drawing.Imaging.ColorPalette = rl.Palette
        For lCol = 0 To clrList.Count - 1
            newPal.Entries(lCol) = WinAPI.IntegerToColor(clrList(lCol))
            flMap(lCol) = lCol
        Next


        ' Each cell is matched by the exact integer value of its displayed pixel colour against
        ' the range colours. If two ranges share a colour, IndexOf picks the first.
        For lRow = 0 To Rast.GetUpperBound(1)
            For lCol = 0 To Rast.GetUpperBound(0)
                Dim flVal As Single = Rast(lCol, lRow)
                Dim pxClr As Drawing.Color = rl.emBitmap.GetPixel(lCol, lRow)
                If Not flVal = SingleNullVal Then
                    Dim rgInt As Integer = WinAPI.ColorToInteger(rl.emBitmap.GetPixel(lCol, lRow))
                    If clrList.Contains(rgInt) Then
                        Dim im As Integer = clrList.IndexOf(rgInt)
                        ' Each matched cell gets its range's minimum, mean or maximum, as chosen
                        ' by MinMeanMax. A cell whose pixel colour matches no range colour keeps
                        ' the default 0.
                        RastNew(lCol, lRow) = ClassValues(im)
                    End If
                Else
                    ' Null cells stay null in the new grid, so the no-data areas carry over
                    ' unchanged.
                    RastNew(lCol, lRow) = SingleNullVal
                End If
            Next
        Next

        'now change the LUT and make a new surfer file
        Dim gk As New GK_RasterLayer
        ' The output goes beside the source as "<name>-Dec.grd", so elev.flt becomes elev-Dec.grd.
        ' When that name is taken, the helper makes it unique by adding a number.
        Dim strFl As String = Path.GetDirectoryName(rl.LayerName) & "\" & IO.Path.GetFileNameWithoutExtension(rl.LayerName) & ("-Dec.grd")
        strFl = CommonFunctions.HandleDuplicateFileNameByNumberedAppendages(strFl)
        ' The new layer copies the source's size, resolution, extents, precision and units, so it
        ' lines up cell for cell with the original.
        With gk
            .RasterVals = RastNew
            .XResolution = rl.XResolution
            .YResolution = rl.YResolution
            .RasterHeight = rl.RasterHeight
            .RasterWidth = rl.RasterWidth
            .UpperLeftX = rl.UpperLeftX
            .UpperLeftY = rl.UpperLeftY
            .LowerRightX = rl.LowerRightX
            .LowerRightY = rl.LowerRightY
            .LayerName = strFl
            .CanGetValue = True
            ' mnVal and mxVal start at Int32.MaxValue and Int32.MinValue. They go to the bitmap
            ' builder and then become the layer's MinValue and MaxValue and the range for
            ' CalcImageValueArray.
            .emBitmap = CommonFunctions.Create8BitBitmapFromSingleArray(.RasterVals, mnVal, mxVal, True)
            .MinValue = mnVal
            .MaxValue = mxVal
            .DecimalPrecision = rl.DecimalPrecision
            .Units = rl.Units
            .BandCount = 1
            ' This is a single-band layer: band 1 goes to the first slot and the other slots are
            ' 0.
            .BandOrder(0) = 1
            .BandOrder(1) = 0
            .BandOrder(2) = 0
            .CalcImageValueArray(mnVal, mxVal)
            .Visible = True
            .RasterSource = LayerSource.Surfer6Grid
            ' The layer starts clean because it is written to disk as a Surfer grid right after it
            ' is added.
            .IsDirty = False
            .Palette = rl.Palette
        End With

        If Not gk Is Nothing Then
            ' The order is add to the collection, raise LayerAdded, then save. The save looks the
            ' layer up by name, so it must already be in RasterCollection.
            RasterCollection.Add(gk)
            RaiseEvent LayerAdded(gk.LayerName)
            SaveSurfaceAsSurferGrid(gk.LayerName, gk.LayerName)
        End If
        Me.DrawMap()
        ' The return value is the full path of the new grid file, or "" when the source layer was
        ' not found.
        Return strFl
    End Function

#Region "Raster Layer Properties"
    ''' <summary>
    ''' Gets and sets the interpolation mode for a raster layer
    ''' </summary>
    ''' <param name="LayerName">Full path of the layer name of the raster layer</param>
    ''' <value>
    ''' Standard InterpolationMode values defined in System.Drawing.Drawing2D etc:
    ''' idDefault
    ''' idHighQualityBicubic
    ''' idHighQualityBilinear
    ''' idBicubic
    ''' idBilinear
    ''' idNearestNeighbor
    ''' </value>
    Property RasterInterpolationMode(ByVal LayerName As String) As Drawing2D.InterpolationMode
        Get
            ' For an unknown layer, Nothing converts to the enum's zero value,
            ' InterpolationMode.Default, so callers cannot tell it from a real setting.
            Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(LayerName)
            If Not rl Is Nothing Then Return rl.InterpolationMode
            Return Nothing
        End Get
        Set(ByVal value As Drawing2D.InterpolationMode)
            Dim rl As RalbeFen.GK_RasterLayer = RasterCollection(LayerName)
            ' Setting the mode on an unknown layer is silently ignored.
            If Not rl Is Nothing Then rl.InterpolationMode = value
        End Set
    End Property
#End Region
End Class
