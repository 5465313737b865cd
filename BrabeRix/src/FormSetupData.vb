''' <summary>
''' Setup screen opened from the main window's gear button. It edits the settings in use and saves
''' them to TCYMConfig.xml, and adds, edits and removes the fields, trucks, varieties and crops the
''' main window's lists are filled from. frmMain reloads everything when it closes.
''' </summary>
Public Class FormSetupData

    Private Sub FormSetupData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lists offer the ports the machine reports; a port can also be typed, such as a device
        ' path like /dev/pts/3.
        EnumPorts(cboGPSPort)
        EnumPorts(cboYieldMonSerPort)
        With YMSet
            cboGPSPort.Text = .GPSPort
            txtBaudRate.Text = .BaudRate
            txtDataBits.Text = .DataBits
            txtParityBits.Text = .ParityBits
            txtStopBits.Text = .StopBits
            cboYieldMonSerPort.Text = .YieldMonSerPort
            txtHarvesterID.Text = .HarvesterID
            txtRowCount.Text = .RowCount
            txtRowWidth.Text = .RowWidth
            txtUTMZone.Text = .UTMZone
            txtYMDelayTime.Text = .YMDelayTime
            txtYMFilterPeriod.Text = .YMFilterPeriod
            txtLowEndColorBarVal.Text = .LowEndColorBarVal
            txtHighEndColorBarVal.Text = .HighEndColorBarVal
            txtTarePercent.Text = .TarePercent
            chkWriteLoadWithZeroArea.Checked = .WriteLoadWithZeroArea
            txtMapPath.Text = .MapPath
        End With

        Me.FieldsTableAdapter.Fill(Me.YieldMonDataSet.Fields)
        Me.TrucksTableAdapter.Fill(Me.YieldMonDataSet.Trucks)
        Me.VarietiesTableAdapter.Fill(Me.YieldMonDataSet.Varieties)
        Me.CropTableAdapter.Fill(Me.YieldMonDataSet.Crop)
    End Sub

    Private Sub Numbers_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBaudRate.KeyPress, txtDataBits.KeyPress, txtParityBits.KeyPress, txtStopBits.KeyPress, txtRowCount.KeyPress, txtRowWidth.KeyPress, txtUTMZone.KeyPress, txtYMDelayTime.KeyPress, txtYMFilterPeriod.KeyPress, txtLowEndColorBarVal.KeyPress, txtHighEndColorBarVal.KeyPress, txtTarePercent.KeyPress
        NumbersOnlyInTextBoxFocusToNextControl(DirectCast(sender, TextBox), e, Me.GetNextControl(DirectCast(sender, Control), True))
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        With FolderBrowserDialog1
            .ShowNewFolderButton = True
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then txtMapPath.Text = .SelectedPath
        End With
    End Sub

    ''' <summary>
    ''' The settings are saved to the file at once, because frmMain reads them back from it. The four
    ''' tables are then written to the database.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The key filter still lets through text such as a lone "-" or "1.2.", which CInt and CSng
        ' cannot read, so nothing is saved until every number box holds a number.
        Dim Val As Double
        For Each Box As TextBox In {txtBaudRate, txtDataBits, txtParityBits, txtStopBits, txtRowCount, txtRowWidth, txtUTMZone, txtYMDelayTime, txtYMFilterPeriod, txtLowEndColorBarVal, txtHighEndColorBarVal, txtTarePercent}
            If Not Double.TryParse(Box.Text, Val) Then
                MessageBox.Show("Please enter a number")
                Box.Focus()
                Exit Sub
            End If
        Next
        With YMSet
            .GPSPort = Trim(cboGPSPort.Text)
            .BaudRate = CInt(txtBaudRate.Text)
            .DataBits = CInt(txtDataBits.Text)
            .ParityBits = CInt(txtParityBits.Text)
            .StopBits = CInt(txtStopBits.Text)
            .YieldMonSerPort = Trim(cboYieldMonSerPort.Text)
            .HarvesterID = Trim(txtHarvesterID.Text)
            .RowCount = CInt(txtRowCount.Text)
            .RowWidth = CSng(txtRowWidth.Text)
            .UTMZone = CInt(txtUTMZone.Text)
            .YMDelayTime = CInt(txtYMDelayTime.Text)
            .YMFilterPeriod = CInt(txtYMFilterPeriod.Text)
            .LowEndColorBarVal = CSng(txtLowEndColorBarVal.Text)
            .HighEndColorBarVal = CSng(txtHighEndColorBarVal.Text)
            .TarePercent = CSng(txtTarePercent.Text)
            .WriteLoadWithZeroArea = chkWriteLoadWithZeroArea.Checked
            .MapPath = Trim(txtMapPath.Text)
        End With
        YMSet.Save()

        Me.Validate()
        Me.FieldsBindingSource.EndEdit()
        Me.TrucksBindingSource.EndEdit()
        Me.VarietiesBindingSource.EndEdit()
        Me.CropBindingSource.EndEdit()
        DropBlankRows(Me.YieldMonDataSet.Fields, "FieldID")
        DropBlankRows(Me.YieldMonDataSet.Trucks, "TruckID")
        DropBlankRows(Me.YieldMonDataSet.Varieties, "VarietyID")
        DropBlankRows(Me.YieldMonDataSet.Crop, "CropName")
        Me.FieldsTableAdapter.Update(Me.YieldMonDataSet.Fields)
        Me.TrucksTableAdapter.Update(Me.YieldMonDataSet.Trucks)
        Me.VarietiesTableAdapter.Update(Me.YieldMonDataSet.Varieties)
        Me.CropTableAdapter.Update(Me.YieldMonDataSet.Crop)

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' A row left without a name, such as a grid's empty new row, is not saved.
    ''' </summary>
    Private Sub DropBlankRows(ByVal Table As DataTable, ByVal NameColumn As String)
        For Each Row As DataRow In Table.Select(NameColumn & " IS NULL OR " & NameColumn & " = ''")
            Row.Delete()
        Next
    End Sub

End Class
