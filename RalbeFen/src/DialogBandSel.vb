' Lets the user choose which raster band feeds each of the red, green and blue display channels, a
' data string per channel, and whether to equalize. InitBandSel must be called first: it fills the
' band combos, keeps references to the caller's arrays and may pre-check a source radio button.
' The source radio buttons record a code in RasSource, which the NDVI and true-color handlers read
' to pick a preset of combo indexes. Apply validates the band numbers and writes the choices into
' the caller's arrays before closing. Option Compare Text makes the string tests below, including
' Select Case on RasSource, case-insensitive.
Option Compare Text

Public Class DialogBandSel

    ''' <summary>
    ''' Public so the caller can read the result after the dialog closes; unlike the band arrays it
    ''' changes as soon as the checkbox changes, not only on Apply.
    ''' </summary>
    Public mEqualize As Boolean
    ''' <summary>
    ''' After InitBandSel this refers to the caller's array, so the element writes in btnApply_Click
    ''' reach the caller. Indexes 0, 1, 2 are red, green, blue.
    ''' </summary>
    Private mBandSelect(2) As Integer
    Private mBandData(2) As String
    ''' <summary>
    ''' Source code set by the source radio buttons; radNDVI does nothing while it is still
    ''' "NotSet".
    ''' </summary>
    Dim RasSource As String = "NotSet"
    Private mResamp As System.Drawing.Drawing2D.InterpolationMode

    ''' <summary>
    ''' Equalize is copied into a Boolean field, so the ByRef argument is never updated; the caller
    ''' reads mEqualize instead. Each call appends the band items again.
    ''' </summary>
    Public Sub InitBandSel(ByVal FileName As String, ByVal BandCount As Integer, ByRef BandSelect() As Integer, ByRef BandData() As String, ByRef Equalize As Boolean, ByRef Resamp As System.Drawing.Drawing2D.InterpolationMode)

        lblBandCount.Text = "Number of Bands=" & BandCount
        mBandSelect = BandSelect
        mBandData = BandData
        mEqualize = Equalize

        ' Item index equals band number: for BandCount 3 the items are 0, 1, 2, 3, so
        ' SelectedIndex 3 means band 3. The preset handlers rely on this layout.
        cmbRed.Items.Add("0")
        cmbGreen.Items.Add("0")
        cmbBlue.Items.Add("0")
        Dim x As Integer
        For x = 1 To BandCount
            cmbRed.Items.Add(x)
            cmbGreen.Items.Add(x)
            cmbBlue.Items.Add(x)
        Next
        ' Under Option Compare Text a Nothing element also equals "". Only when all three data
        ' strings are empty is a source guessed from the band count; checking a radio raises its
        ' CheckedChanged handler, which sets RasSource.
        If BandData(0) = "" And BandData(1) = "" And BandData(2) = "" Then
            Select Case BandCount
                Case 3
                    radAIC.Checked = True
                Case 7
                    radUMACAllBands.Checked = True
                Case Else
                    radOther.Checked = True
            End Select
        End If
        ' The source radio handlers checked above do not touch these combos, so the caller's
        ' stored choices are what is shown.
        CommonFunctions.SetComboFromValue(cmbRed, CStr(mBandSelect(0)))
        CommonFunctions.SetComboFromValue(cmbGreen, CStr(mBandSelect(1)))
        CommonFunctions.SetComboFromValue(cmbBlue, CStr(mBandSelect(2)))

        CommonFunctions.SetComboFromValue(cmbRedData, BandData(0))
        CommonFunctions.SetComboFromValue(cmbGreenData, BandData(1))
        CommonFunctions.SetComboFromValue(cmbBlueData, BandData(2))

        chkEqualize.Checked = mEqualize

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim n As Integer
        ' n is only a scratch target. Any failure leaves the caller's arrays unchanged and the
        ' dialog open.
        If Not (Integer.TryParse(cmbRed.Text, n) AndAlso Integer.TryParse(cmbGreen.Text, n) AndAlso Integer.TryParse(cmbBlue.Text, n)) Then
            MessageBox.Show("Band numbers must be whole numbers")
            Return
        End If
        mBandData(0) = cmbRedData.Text
        mBandData(1) = cmbGreenData.Text
        mBandData(2) = cmbBlueData.Text

        ' These combos are editable. Empty or non-numeric text is refused above, so only whole
        ' numbers reach Convert.ToInt32 here.
        mBandSelect(0) = Convert.ToInt32(cmbRed.Text)
        mBandSelect(1) = Convert.ToInt32(cmbGreen.Text)
        mBandSelect(2) = Convert.ToInt32(cmbBlue.Text)
        mEqualize = chkEqualize.Checked


        ' Closing here is the only path that commits the band choices; closing another way leaves
        ' the arrays as they were, though mEqualize may already differ.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does not test Checked, so it runs both when this button becomes checked and when it becomes
    ''' unchecked.
    ''' </summary>
    Private Sub radUMACAllBands_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radUMACAllBands.CheckedChanged
        RasSource = "UMAC_ALLBANDS"

    End Sub

    Private Sub radUMACAster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radUMACAster.CheckedChanged
        RasSource = "UMAC_ASTER"

    End Sub

    Private Sub radAIC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAIC.CheckedChanged
        RasSource = "AIC_423"
    End Sub

    Private Sub radOther_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radOther.CheckedChanged
        RasSource = "OTHER"

    End Sub

    ''' <summary>
    ''' Besides recording the source, applies a preset at once: bands 1, 2, 3 to red, green, blue
    ''' with data indexes 3, 0, 1. SelectedIndex 3 needs at least four band items, that is BandCount
    ''' of 3 or more.
    ''' </summary>
    Private Sub RadioButtonADMS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonADMSNRG.CheckedChanged
        RasSource = "ADMS_NRG"
        Me.cmbRed.SelectedIndex = 1
        Me.cmbRedData.SelectedIndex = 3
        Me.cmbGreen.SelectedIndex = 2
        Me.cmbGreenData.SelectedIndex = 0
        Me.cmbBlue.SelectedIndex = 3
        Me.cmbBlueData.SelectedIndex = 1
        chkEqualize.Checked = True
    End Sub

    ''' <summary>
    ''' Same as the NRG preset with green and blue swapped: bands 1, 3, 2 and data indexes 3, 1, 0.
    ''' </summary>
    Private Sub RadioButtonNGR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonNGR.CheckedChanged
        RasSource = "ADMS_NGR"
        Me.cmbRed.SelectedIndex = 1
        Me.cmbRedData.SelectedIndex = 3
        Me.cmbGreen.SelectedIndex = 3
        Me.cmbGreenData.SelectedIndex = 1
        Me.cmbBlue.SelectedIndex = 2
        Me.cmbBlueData.SelectedIndex = 0
        chkEqualize.Checked = True
    End Sub

    ''' <summary>
    ''' Picks a preset from the recorded source, each SelectedIndex being a band number. With
    ''' UMAC_ALLBANDS red shows band 4, green band 2 and blue band 3, which needs at least five band
    ''' items.
    ''' </summary>
    Private Sub radNDVI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNDVI.CheckedChanged
        Select Case RasSource
            Case "UMAC_ALLBANDS"
                Me.cmbRed.SelectedIndex = 4
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 2
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 3
                Me.cmbBlueData.SelectedIndex = 0
                chkEqualize.Checked = True
            Case "UMAC_ASTER"
                Me.cmbRed.SelectedIndex = 3
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 1
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 2
                Me.cmbBlueData.SelectedIndex = 0
                chkEqualize.Checked = True
            Case "AIC_423"
                Me.cmbRed.SelectedIndex = 1
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 2
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 3
                Me.cmbBlueData.SelectedIndex = 0
                chkEqualize.Checked = True
            Case "ADMS_NRG"
                Me.cmbRed.SelectedIndex = 1
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 2
                Me.cmbGreenData.SelectedIndex = 0
                Me.cmbBlue.SelectedIndex = 3
                Me.cmbBlueData.SelectedIndex = 1
                chkEqualize.Checked = True
            Case "ADMS_NGR"
                Me.cmbRed.SelectedIndex = 1
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 3
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 2
                Me.cmbBlueData.SelectedIndex = 0
                chkEqualize.Checked = True
            Case "NotSet"
            Case Else
                ' For "OTHER" or any unlisted code the 1, 2, 3 preset applies only if index 3
                ' exists: BandCount 2 gives items 0, 1, 2 (Count 3), so the preset is skipped
                ' rather than setting an index out of range.
                If Me.cmbBlue.Items.Count > 3 Then
                    Me.cmbRed.SelectedIndex = 1
                    Me.cmbRedData.SelectedIndex = 3
                    Me.cmbGreen.SelectedIndex = 2
                    Me.cmbGreenData.SelectedIndex = 1
                    Me.cmbBlue.SelectedIndex = 3
                    Me.cmbBlueData.SelectedIndex = 0
                    chkEqualize.Checked = True
                End If
        End Select
    End Sub

    Private Sub radEVI_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case RasSource
            Case "UMAC_ALLBANDS"
                Me.cmbRed.SelectedIndex = 3
                Me.cmbRedData.SelectedIndex = 0
                Me.cmbGreen.SelectedIndex = 4
                Me.cmbGreenData.SelectedIndex = 3
                Me.cmbBlue.SelectedIndex = 1
                Me.cmbBlueData.SelectedIndex = 2
                chkEqualize.Checked = True
            Case "UMAC_ASTER"
                Me.cmbRed.SelectedIndex = 3
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 1
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 2
                Me.cmbBlueData.SelectedIndex = 0
                chkEqualize.Checked = True
            Case "AIC_423"
                Me.cmbRed.SelectedIndex = 1
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 2
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 3
                Me.cmbBlueData.SelectedIndex = 0
                chkEqualize.Checked = True
                MessageBox.Show("EVI Cannot Be Calculated with this Data Source")

        End Select
    End Sub

    ''' <summary>
    ''' Only UMAC_ALLBANDS and AIC_423 have a case; every other source leaves the combos unchanged.
    ''' UMAC_ALLBANDS maps bands 3, 2, 1 to red, green, blue.
    ''' </summary>
    Private Sub radTrueColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radTrueColor.CheckedChanged
        Select Case RasSource
            Case "UMAC_ALLBANDS"
                Me.cmbRed.SelectedIndex = 3
                Me.cmbRedData.SelectedIndex = 0
                Me.cmbGreen.SelectedIndex = 2
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 1
                Me.cmbBlueData.SelectedIndex = 2
                chkEqualize.Checked = True
            ' The preset is still applied before the message, so the combos change even though
            ' true color is refused.
            Case "AIC_423"
                Me.cmbRed.SelectedIndex = 1
                Me.cmbRedData.SelectedIndex = 3
                Me.cmbGreen.SelectedIndex = 2
                Me.cmbGreenData.SelectedIndex = 1
                Me.cmbBlue.SelectedIndex = 3
                Me.cmbBlueData.SelectedIndex = 0
                chkEqualize.Checked = True
                MessageBox.Show("True Color Cannot Be Displayed with this Data Source")

        End Select
    End Sub

    ''' <summary>
    ''' Keeps mEqualize in step at once, including when a preset sets the box to True, so it changes
    ''' even if Apply is never pressed.
    ''' </summary>
    Private Sub chkEqualize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEqualize.CheckedChanged
        mEqualize = Me.chkEqualize.Checked
    End Sub
End Class
