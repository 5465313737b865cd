' A dialog for showing and editing where a raster layer sits on the map, together with its cell
' size, data range, units and decimal precision. ReadWorld must run first: it keeps the map
' control and layer name, reads the layer's world file into the fields, and copies them into the
' boxes. The move buttons shift the origin by one cell, write the world file and redraw. Button1
' writes the world file and refreshes the layer's extents. Apply also pushes the units, range and
' precision to the layer, writes source-specific files, and closes the dialog.
Option Strict Off
Option Explicit On

Public Class DialogRasterAtts

    'World File Variables
    Dim North, East As Double
    ''' <summary>
    ''' Cell width and height in map units. Y is measured upward, so rows run downward from North by
    ''' yRes each.
    ''' </summary>
    Dim xRes, yRes As Double
    Dim MinVal, MaxVal As Double
    Dim Units As String
    Dim DecPrec As Short
    ''' <summary>
    ''' Path of the world file. It is set only in ReadWorld and is the file that WriteWorld
    ''' overwrites.
    ''' </summary>
    Dim WorldFile As String
    Dim RasterFile As String
    ''' <summary>
    ''' The map control that owns the layer; every handler fetches the raster through it by
    ''' RasterFile.
    ''' </summary>
    Dim BoundMap As MapDisplayControl

    Dim bDirty As Boolean = False ' A flag for the Apply button, set it to True if anything is modified

    Private Sub frmRasterAtts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set up combo box for units

        cmbUnits.DataSource = CommonFunctions.MapUnitList

    End Sub
    Public Sub ReadWorld(ByVal LayerName As String, ByRef BoundMapControl As MapDisplayControl)
        ' Reads the world file of the layer and sets its values to the text boxes

        Dim WFClass As New WorldFileSubs

        BoundMap = BoundMapControl
        RasterFile = LayerName  '  this is it's name, but its a raster for sure

        ' read these from the world file to the text boxes

        Dim SelRaster As GK_RasterLayer
        ' If no layer comes back, the boxes keep their designer values and WorldFile stays unset.
        SelRaster = BoundMap.GetAccessToRaster(RasterFile)
        If SelRaster Is Nothing = False Then

            ' Only BMP and TIFF sources enable the data range boxes; other sources leave them as
            ' the designer set them.
            If SelRaster.RasterSource = Structures.LayerSource.BMPFile Or SelRaster.RasterSource = Structures.LayerSource.TIFFile Then
                'Then it is a grayscale and you need to set the data vals
                txtMinDataval.Enabled = True
                txtMaxDataVal.Enabled = True
            End If
            lblRows.Text = "Rows:" & SelRaster.RasterHeight
            lblCols.Text = "Columns:" & SelRaster.RasterWidth

            WorldFile = WFClass.GetWorldFileName(LayerName)

            ' The values shown below are the fields as they stand after this read.
            WFClass.ReadWorldFile(WorldFile, North, East, xRes, yRes, MinVal, MaxVal, Units, DecPrec)

            txtNorthing.Text = North.ToString
            txtEasting.Text = East.ToString
            txtXRes.Text = xRes.ToString
            txtYRes.Text = yRes.ToString
            txtMinDataval.Text = MinVal.ToString
            txtMaxDataVal.Text = MaxVal.ToString
            ' A world file without units leaves Units as Nothing, and calling ToString on Nothing
            ' would fail, so it is replaced with an empty string.
            If Units Is Nothing Then Units = ""
            cmbUnits.DataSource = CommonFunctions.MapUnitList
            ' FindString matches a leading prefix without regard to case and returns -1 when
            ' nothing matches. Setting SelectedIndex to -1 clears the selection.
            cmbUnits.SelectedIndex = cmbUnits.FindString(Units.ToString)
            ' Option Strict Off lets the Short precision be passed as text, so 2 is looked up as
            ' "2".
            cmbDecPrec.SelectedIndex = cmbDecPrec.FindString(DecPrec)
        End If

    End Sub
    Private Sub WriteWorld()
        ' This will save changes to the world file
        Dim WFClass As New WorldFileSubs
        'Now get whats on the form to write to the world file
        North = Convert.ToDouble(txtNorthing.Text)
        East = Convert.ToDouble(txtEasting.Text)
        xRes = Convert.ToDouble(txtXRes.Text)
        yRes = Convert.ToDouble(txtYRes.Text)
        MinVal = Convert.ToDouble(txtMinDataval.Text)
        MaxVal = Convert.ToDouble(txtMaxDataVal.Text)
        Units = cmbUnits.Text
        DecPrec = Convert.ToInt16(cmbDecPrec.Text)
        ' The whole world file is rewritten from these eight values.
        WFClass.CreateWorldFile(WorldFile, North, East, xRes, yRes, MinVal, MaxVal, Units, DecPrec)

    End Sub

    Private Sub btnMoveLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveLeft.Click
        ' This moves the raster one cell to the left. For example, with xRes 30 East drops by 30.
        AdjGeoRef(CSng(xRes * -1), 0)
    End Sub

    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        AdjGeoRef(CSng(xRes), 0)
    End Sub

    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Up adds yRes to North because Y grows upward; see how LowerRightY is computed below.
        AdjGeoRef(0, CSng(yRes))
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        AdjGeoRef(0, CSng(yRes * -1))
    End Sub

    Private Sub AdjGeoRef(ByVal XAmount As Single, ByVal YAmount As Single)

        ' The check runs before any field changes, so a bad box leaves the raster where it was.
        If Not BoxesHoldNumbers() Then Exit Sub
        Dim SelRaster As GK_RasterLayer
        SelRaster = BoundMap.GetAccessToRaster(RasterFile)

        East += XAmount
        North += YAmount

        ' Rewriting the position and resolution boxes from the fields drops any unapplied typing
        ' in them, so each move starts from the last read or written values.
        txtNorthing.Text = North.ToString
        txtEasting.Text = East.ToString
        txtXRes.Text = xRes.ToString
        txtYRes.Text = yRes.ToString

        ' WriteWorld re-reads every box, so edits to the data range, units or precision are
        ' written here too.
        Call WriteWorld()

        SelRaster.UpperLeftX = East
        SelRaster.UpperLeftY = North
        SelRaster.XResolution = xRes
        SelRaster.YResolution = yRes

        ' For example, 100 columns by 50 rows, 30-unit cells, East 500000 and North 4000000 give
        ' CenterX 501500, CenterY 3999250, LowerRightX 503000 and LowerRightY 3998500.
        Dim Widthinkx As Double = SelRaster.RasterWidth * xRes
        Dim Heightinky As Double = SelRaster.RasterHeight * yRes
        SelRaster.CenterX = SelRaster.UpperLeftX + Widthinkx * 0.5
        SelRaster.CenterY = SelRaster.UpperLeftY - Heightinky * 0.5
        SelRaster.LowerRightX = SelRaster.UpperLeftX + Widthinkx
        SelRaster.LowerRightY = SelRaster.UpperLeftY - Heightinky

        ' The move is shown at once; the Apply button is not needed.
        BoundMap.DrawMap()

    End Sub

    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        SaveChanges()
    End Sub

    Private Sub SaveChanges()
        Dim SelRaster As GK_RasterLayer
        Dim Widthinkx As Double
        Dim Heightinky As Double

        If Not BoxesHoldNumbers() Then Exit Sub
        SelRaster = BoundMap.GetAccessToRaster(RasterFile)

        ' The layer takes the position and resolution typed in the text boxes.
        North = Convert.ToDouble(txtNorthing.Text)
        East = Convert.ToDouble(txtEasting.Text)
        xRes = Convert.ToDouble(txtXRes.Text)
        yRes = Convert.ToDouble(txtYRes.Text)
        SelRaster.UpperLeftX = East
        SelRaster.UpperLeftY = North
        SelRaster.XResolution = xRes
        SelRaster.YResolution = yRes

        Widthinkx = SelRaster.RasterWidth * xRes
        Heightinky = SelRaster.RasterHeight * yRes
        SelRaster.CenterX = SelRaster.UpperLeftX + Widthinkx * 0.5
        SelRaster.CenterY = SelRaster.UpperLeftY - Heightinky * 0.5
        SelRaster.LowerRightX = SelRaster.UpperLeftX + Widthinkx
        SelRaster.LowerRightY = SelRaster.UpperLeftY - Heightinky

        ' CInt and CSng rely on the combo and the range boxes holding numeric text. The range
        ' boxes are already checked above.
        SelRaster.DecimalPrecision = CInt(cmbDecPrec.Text)
        SelRaster.Units = cmbUnits.Text

        SelRaster.MinValue = CSng(txtMinDataval.Text)
        SelRaster.MaxValue = CSng(txtMaxDataVal.Text)

        ' Sources not listed here get no world file write, although the layer in memory is still
        ' updated.
        Select Case SelRaster.RasterSource
            Case Structures.LayerSource.BMPFile, Structures.LayerSource.JPGFile, Structures.LayerSource.MB_BMPFile

                Call WriteWorld()

            Case Structures.LayerSource.Surfer7Grid, Structures.LayerSource.Surfer6Grid

                Call WriteWorld()

                Dim SurferLib As New SurferOperations.SurferLib

                ' update the surfer file with it's new world file
                SurferLib.UpdateGeoReference(RasterFile, Convert.ToInt16(SelRaster.RasterWidth), Convert.ToInt16(SelRaster.RasterHeight), SelRaster.UpperLeftX, SelRaster.UpperLeftY, SelRaster.LowerRightX, SelRaster.LowerRightY)

            Case Structures.LayerSource.TIFFile, Structures.LayerSource.MB_TIFFile
                Call WriteWorld()

        End Select

        ' The value array is rebuilt from the new range only for plain TIFF and BMP; the MB_ and
        ' JPG sources keep theirs.
        If SelRaster.RasterSource = Structures.LayerSource.TIFFile Or SelRaster.RasterSource = Structures.LayerSource.BMPFile Then
            SelRaster.CalcImageValueArray(SelRaster.MinValue, SelRaster.MaxValue)
        End If

        ' Closing raises the Closing handler below.
        Me.Close()

    End Sub

    ''' <summary>
    ''' The key filter below still lets through text such as a lone "-" or "1.2.", which the
    ''' conversions cannot read, so the boxes are checked before any of them is read.
    ''' </summary>
    Private Function BoxesHoldNumbers() As Boolean
        Dim Val As Double
        ' The boxes are checked in tab order. The first one that fails gets the message and the
        ' focus, and the parsed value is thrown away.
        For Each Box As TextBox In {txtNorthing, txtEasting, txtXRes, txtYRes, txtMinDataval, txtMaxDataVal}
            If Not Double.TryParse(Box.Text, Val) Then
                MessageBox.Show("Please enter a number")
                Box.Focus()
                Return False
            End If
        Next
        Return True
    End Function

#Region "Decimal just and Focus to next Control Subs call from KeyPress Events"


    ''' <summary>
    ''' Each allowed character is accepted wherever it is typed, so the key filter alone does not
    ''' make a number.
    ''' </summary>
    Private Sub NumbersOnlyInTextBoxFocusToNextControl(ByVal txtBoxCtrl As TextBox, ByVal e As KeyPressEventArgs, ByVal NextCtrl As Control)
        'check for Control chars and numbers only
        If InStr("-.1234567890" & vbCr & vbBack, e.KeyChar, CompareMethod.Text) = 0 Then
            e.Handled = True
        End If
        ' Enter is swallowed after moving focus, so no newline or beep reaches the box.
        If e.KeyChar = ControlChars.Cr Then
            NextCtrl.Focus()
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter moves through Northing, Easting, XRes, YRes, MinDataVal, MaxDataVal and then the units
    ''' combo.
    ''' </summary>
    Private Sub txtNorthing_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNorthing.KeyPress
        NumbersOnlyInTextBoxFocusToNextControl(txtNorthing, e, txtEasting)
    End Sub

    Private Sub txtEasting_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEasting.KeyPress
        NumbersOnlyInTextBoxFocusToNextControl(txtEasting, e, txtXRes)
    End Sub

    Private Sub txtXRes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXRes.KeyPress
        NumbersOnlyInTextBoxFocusToNextControl(txtXRes, e, txtYRes)
    End Sub

    Private Sub txtYRes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYRes.KeyPress
        NumbersOnlyInTextBoxFocusToNextControl(txtYRes, e, txtMinDataval)
    End Sub
    Private Sub txtMinDataVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMinDataval.KeyPress
        NumbersOnlyInTextBoxFocusToNextControl(txtMinDataval, e, txtMaxDataVal)

    End Sub

    Private Sub txtMaxDataVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxDataVal.KeyPress
        NumbersOnlyInTextBoxFocusToNextControl(txtMaxDataVal, e, cmbUnits)

    End Sub

#End Region

    Private Sub frmRasterAtts_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Check for changes, if there has been any ask to save them
        If bDirty Then
            Dim Result As DialogResult = MessageBox.Show("Changes Have Not Been Saved, Do you want to save changes?", "Changes Not Saved!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
            If Result = DialogResult.Yes Then
                SaveChanges()
            Else
                ' Answering No lets the form close without writing anything.
                Exit Sub
            End If
        End If


    End Sub

    ''' <summary>
    ''' Unlike Apply, this handler leaves the layer's units, range and precision alone, does not
    ''' touch Surfer files, and keeps the dialog open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        'Read data in textboxs and update the geo-ref infor for the data file and update the world file.

        If Not BoxesHoldNumbers() Then Exit Sub
        ' The world file is written before the layer is updated; both read the same box text, so
        ' they agree.
        Call WriteWorld()

        Dim SelRaster As GK_RasterLayer
        Dim Widthinkx, Heightinky As Double
        SelRaster = BoundMap.GetAccessToRaster(RasterFile)

        'Now get whats on the form for the Geo-reference part
        North = Convert.ToDouble(txtNorthing.Text)
        East = Convert.ToDouble(txtEasting.Text)
        xRes = Convert.ToDouble(txtXRes.Text)
        yRes = Convert.ToDouble(txtYRes.Text)

        SelRaster.UpperLeftX = East
        SelRaster.UpperLeftY = North
        SelRaster.XResolution = xRes
        SelRaster.YResolution = yRes
        Widthinkx = SelRaster.RasterWidth * xRes
        Heightinky = SelRaster.RasterHeight * yRes
        SelRaster.CenterX = SelRaster.UpperLeftX + Widthinkx * 0.5
        SelRaster.CenterY = SelRaster.UpperLeftY - Heightinky * 0.5
        SelRaster.LowerRightX = SelRaster.UpperLeftX + Widthinkx
        SelRaster.LowerRightY = SelRaster.UpperLeftY - Heightinky

        BoundMap.DrawMap()

    End Sub
End Class
