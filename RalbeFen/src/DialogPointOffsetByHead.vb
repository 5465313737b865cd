''' <summary>
''' Writes the chosen heading field and offset settings into the shared
''' CommonFunctions.TempPtOffsetData; callers fill the field list with InitForm, then read that
''' object after an OK result.
''' </summary>
Public Class DialogPointOffsetByHead

    Private Sub btnApplyOffset_Click(sender As Object, e As EventArgs) Handles btnApplyOffset.Click

        With CommonFunctions.TempPtOffsetData

            .HeadingField = cboDBFields.Text
            .CalculateHeading = chkCalcfromData.Checked
            .OffsetDistFeet = CType(Me.nudOffsetDist.Value, Single)
            .InverseHeading = Me.chkInverseHeading.Checked
        End With

        ' An OK result tells the caller that the shared offset data was just written.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    Public Sub InitForm(DBFields() As String)

        Me.cboDBFields.DataSource = DBFields

    End Sub
End Class
