' Lets the user merge one or two point drawing layers of a map control into a new PointZ SHP file.
' FillCombos loads the layer paths into DFiles and shows their bare names in both layer combos.
' Picking a layer fills that layer's X, Y and Z column combos from its attribute table and records
' its folder. The merge button checks these choices and hands them, with the Z offsets and the
' segment split from the radio buttons, to MergePointSHPFilesToPointZSHP. Option Compare Text
' makes this file's string comparisons case-insensitive.
Option Compare Text

Imports RalbeFen.Structures


#Region "Imports"
Imports System.IO
#End Region

Public Class DialogMergeSHP
    Public SrcMap As MapDisplayControl
    ''' <summary>
    ''' Full layer paths, in the same order as the items of both layer combos, so a combo's
    ''' SelectedIndex indexes straight into this list.
    ''' </summary>
    Private DFiles As List(Of String)
    ''' <summary>
    ''' Folder of the most recently picked layer from either combo, used as the starting folder of
    ''' the save dialog.
    ''' </summary>
    Private oPath As String
    ''' <summary>
    ''' Segment split passed to the merge, set to 1 to 4 by the matching radio button.
    ''' </summary>
    Private SwathPolySegSplit As Integer


    Public Sub New(ByVal BM As MapDisplayControl)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SrcMap = BM
        FillCombos()

    End Sub

   
    ''' <summary>
    ''' Clears both layer combos before adding, so running it from both the constructor and Load
    ''' does not duplicate entries. DFiles is replaced on each run.
    ''' </summary>
    Public Sub FillCombos()
        Dim fname As String
        cmbTopoIn1.Items.Clear()
        cmbTopoIn2.Items.Clear()


        DFiles = Me.SrcMap.GetDrawingLayerList()
        For Each File As String In DFiles
            fname = System.IO.Path.GetFileNameWithoutExtension(File)
            cmbTopoIn1.Items.Add(fname)
            cmbTopoIn2.Items.Add(fname)
        Next
    End Sub

  

    Private Sub frmMergeSHP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillCombos()
        ' Selects the first split option by default, which lets its CheckedChanged handler set
        ' SwathPolySegSplit to 1.
        Me.RadioButtonUseSeg1.Checked = True

    End Sub

    ''' <summary>
    ''' Looks up the picked layer's path through DFiles, then refills the three column combos for
    ''' layer 1 with that layer's attribute column names. If the layer has no table, the combos stay
    ''' empty.
    ''' </summary>
    Private Sub cmbTopoIn1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTopoIn1.SelectedIndexChanged
        Dim File As String = Me.DFiles.Item(Me.cmbTopoIn1.SelectedIndex)

        Me.cmbShp1X.Items.Clear()
        Me.cmbShp1Y.Items.Clear()
        Me.cmbShp1Z.Items.Clear()

        Dim T As DataTable = SrcMap.GetAccessToLayerDataTable(File)

        If T IsNot Nothing Then
            For Each col As DataColumn In T.Columns
                Me.cmbShp1X.Items.Add(col.ColumnName)
                Me.cmbShp1Y.Items.Add(col.ColumnName)
                Me.cmbShp1Z.Items.Add(col.ColumnName)

            Next
        End If
        ' Only a PointZ layer has its own Z, so for any other type the box is disabled and also
        ' unchecked, so a stale tick cannot reach the merge.
        If SrcMap.GetSHPType(File) = DrawObjectType.PointZ Then
            Me.ChkUseZ1.Enabled = True

        Else
            Me.ChkUseZ1.Enabled = False
            Me.ChkUseZ1.Checked = False

        End If
        ' Each call returns an index, and -1 when nothing like the given name is found. The Z
        ' result i3 is not used further.
        Dim i As Integer = CommonFunctions.SetComboFromValueLike(Me.cmbShp1X, "Lon")
        Dim i2 As Integer = CommonFunctions.SetComboFromValueLike(Me.cmbShp1Y, "Lat")
        Dim i3 As Integer = CommonFunctions.SetComboFromValueLike(Me.cmbShp1Z, "Alt")
        ' When neither a Lon-like nor a Lat-like column exists, the layer's geometry is taken as
        ' the XY source instead.
        If i = -1 And i2 = -1 Then Me.ChkUseXY1.Checked = True
        oPath = System.IO.Path.GetDirectoryName(File)
    End Sub

    ''' <summary>
    ''' Does for layer 2 what the layer 1 handler does, using the second set of combos and check
    ''' boxes.
    ''' </summary>
    Private Sub cmbTopoIn2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTopoIn2.SelectedIndexChanged
        Dim File As String = Me.DFiles.Item(Me.cmbTopoIn2.SelectedIndex)

        Me.cmbShp2X.Items.Clear()
        Me.cmbShp2Y.Items.Clear()
        Me.cmbShp2Z.Items.Clear()
        Dim T As DataTable = SrcMap.GetAccessToLayerDataTable(File)
        If T IsNot Nothing Then
            For Each col As DataColumn In T.Columns
                Me.cmbShp2X.Items.Add(col.ColumnName)
                Me.cmbShp2Y.Items.Add(col.ColumnName)
                Me.cmbShp2Z.Items.Add(col.ColumnName)

            Next
        End If
        If SrcMap.GetSHPType(File) = DrawObjectType.PointZ Then
            Me.ChkUseZ2.Enabled = True

        Else
            Me.ChkUseZ2.Enabled = False
            Me.ChkUseZ2.Checked = False

        End If

        Dim i As Integer = CommonFunctions.SetComboFromValueLike(Me.cmbShp2X, "Lon")
        Dim i2 As Integer = CommonFunctions.SetComboFromValueLike(Me.cmbShp2Y, "Lat")
        Dim i3 As Integer = CommonFunctions.SetComboFromValueLike(Me.cmbShp2Z, "Alt")
        If i = -1 And i2 = -1 Then Me.ChkUseXY2.Checked = True
        oPath = System.IO.Path.GetDirectoryName(File)

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        With Me.SaveFileDialog1
            .DefaultExt = "shp"
            .Filter = "shp files (*.shp)|*.shp"
            .FilterIndex = 0
            .AddExtension = True
            .Title = "Provide a Name For the New Merged SHP File"
            .InitialDirectory = oPath
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.txtOutFileName.Text = .FileName.ToString()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Checks the inputs in order and stops at the first failure: output name, layer 1, layer 1 XY
    ''' source, then, only when a second layer is picked, its XY source and both Z sources.
    ''' </summary>
    Private Sub btnMergeSHPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMergeSHPS.Click
        If Me.txtOutFileName.Text = "" Then
            MessageBox.Show("OutPut File Not Selected")
            Exit Sub
        End If
        If Me.cmbTopoIn1.SelectedIndex = -1 Then
            MessageBox.Show("Drawing Layer #1 Not Selected")
            Exit Sub
        End If
        Dim InputFile1, InputFile2, OutPutFile As String
        InputFile1 = DFiles.Item(Me.cmbTopoIn1.SelectedIndex)
        ' No second layer is passed on as an empty path.
        If (Me.cmbTopoIn2.SelectedIndex <> -1) Then
            InputFile2 = DFiles.Item(Me.cmbTopoIn2.SelectedIndex)
        Else
            InputFile2 = ""
        End If

        Dim File1Z, File2Z, File1XY, File2XY As Boolean
        Dim ZAdjust1, ZAdjust2 As Double
        File1Z = Me.ChkUseZ1.Checked
        File2Z = Me.ChkUseZ2.Checked
        File1XY = Me.ChkUseXY1.Checked
        File2XY = Me.ChkUseXY2.Checked
        Dim S1X, S1Y, S1Z, S2X, S2Y, S2Z As String
        S1X = Me.cmbShp1X.Text
        S1Y = Me.cmbShp1Y.Text
        S1Z = Me.cmbShp1Z.Text
        S2X = Me.cmbShp2X.Text
        S2Y = Me.cmbShp2Y.Text
        S2Z = Me.cmbShp2Z.Text
        ZAdjust1 = Me.NumericUpDown1.Value
        ZAdjust2 = Me.NumericUpDown2.Value


        OutPutFile = Me.txtOutFileName.Text

        ' An XY source counts as present when both X and Y columns are named, or when geometry XY
        ' is ticked. For example, X set to Lon but Y left blank fails unless ChkUseXY1 is checked.
        If (S1X = "" Or S1Y = "") And (File1XY = False) Then
            Windows.Forms.MessageBox.Show("Need To Have a Source For XY Selected For Drawing Layer #1")

            Exit Sub
        End If
        If (InputFile2 <> "") Then
            If (S2X = "" Or S2Y = "") And (File2XY = False) Then
                Windows.Forms.MessageBox.Show("Need To Have a Source For XY Selected For Drawing Layer #2")

                Exit Sub
            End If
            If (S1Z = "" And File1Z = False) Then
                Windows.Forms.MessageBox.Show("Need To Have a Source For Z Selected For Drawing Layer #1")

                Exit Sub
            End If
            If (S2Z = "" And File2Z = False) Then
                Windows.Forms.MessageBox.Show("Need To Have a Source For Z Selected For Drawing Layer #2")

                Exit Sub
            End If
        End If

        ' An existing output file is never overwritten. The dialog closes only after the merge
        ' call returns.
        Dim FI As New FileInfo(OutPutFile)
        If FI.Exists = False Then
            Me.SrcMap.MergePointSHPFilesToPointZSHP(OutPutFile, InputFile1, S1X, S1Y, S1Z, ZAdjust1, File1XY, File1Z, chkConvMeters1.Checked, InputFile2, S2X, S2Y, S2Z, ZAdjust2, File2XY, File2Z, chkConvMeters2.Checked, SwathPolySegSplit)

            Me.Close()
        Else
            Windows.Forms.MessageBox.Show("OutPut File Already Exists")
            Exit Sub
        End If

    End Sub

    Private Sub RadioButtonUseSeg1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonUseSeg1.CheckedChanged
        SwathPolySegSplit = 1
    End Sub

    Private Sub RadioButtonUseSeg2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonUseSeg2.CheckedChanged
        SwathPolySegSplit = 2

    End Sub

    Private Sub RadioButtonUseSeg3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonUseSeg3.CheckedChanged
        SwathPolySegSplit = 3
    End Sub

    Private Sub RadioButtonUseSeg4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonUseSeg4.CheckedChanged
        SwathPolySegSplit = 4
    End Sub
End Class
