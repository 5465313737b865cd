Option Compare Text

Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Syntax
Imports QWhale.Syntax.Lexer
Imports QWhale.Editor.TextSource
Imports QWhale.Editor.Dialogs

Imports System.Reflection
Imports System.CodeDom
Imports System.CodeDom.Compiler

Public Class frmMapMathSng

#Region "Module Level variables"


    Private IsDirty As Boolean
    Private LoadedFileName As String
    Private RecScriptsFN As List(Of String)
    Private scriptType As Type
    Private instance As Object
    Private ScriptPrefix As StringBuilder
    Private ScriptSuffix As StringBuilder
    Private OutRasName As String
    Private MasterLayer As String
    Private DestDir As String

    Private CurrentScriptName As String
    Private CustOutLayerName As String
    Private CurrUnits As String
    Private CurrPrecision As Integer

    Private LayerNames() As String 'an array containing the names of all layers in the current map layout

    Private WithEvents CurrMapCtrl As MapDisplayControl
    Private LayerDictionary As Dictionary(Of String, String)

    Private CurrRasDataLayers As List(Of String)
    Private CurrDrawDataLayers As List(Of String)

    Private _Extents As Extents
    Private ULY As Double
    Private ULX As Double
    Private LRX As Double
    Private LRY As Double
    Private XRes As Double
    Private YRes As Double
    Private Wide As Integer
    Private High As Integer

    Private mAssembly As Assembly

#End Region

#Region "Form Specific Code (Window Resize)"

    Private Sub frmMapMath_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.Width < 800 Or Me.Height < 600 Then
            Me.Width = 800
            Me.Height = 600
        End If
    End Sub

#End Region

#Region "Properties and propagating events"

    Public Property BoundMapControl() As MapDisplayControl
        Get
            Return CurrMapCtrl
        End Get
        Set(ByVal value As MapDisplayControl)
            CurrMapCtrl = value
        End Set
    End Property

    Public Property MapExtents() As Extents
        Get
            Return _Extents
        End Get
        Set(ByVal value As Extents)
            _Extents = value
            ULY = _Extents.UpperLeftY
            ULX = _Extents.UpperLeftX
            LRX = _Extents.LowerRightX
            LRY = _Extents.LowerRightY
        End Set
    End Property

    Public Sub InitForm(ByVal CurrentFieldFold As String)
        If CurrentFieldFold Is Nothing Or CurrentFieldFold = "" Then
            MessageBox.Show("Current Field Folder not Found, try changing fields and starting Map Math Again.")
            Exit Sub
        End If

        Me.RecScriptsFN = New List(Of String)
        LayerDictionary = GetLayerDictionary()
        FillComboWithRasterList(cmbDataRasters)
        FillMasterLayerCombo()
        cmbMasterLayer.SelectedIndex = 0
        GeneratePrefixAndSuffixCode()
        SyntaxEdit1.AcceptTabs = True
        SyntaxEdit1.AllowDrop = True
        CreateNewScript()
        CurrentScriptName = ""
        DestDir = CurrentFieldFold

        ExpandUserNodes()

        cmbColorTab.Items.Clear()

        Dim palDir As New IO.DirectoryInfo(mPalPath)
        If palDir.Exists Then
            Dim mCtIdx As Integer
            Dim mFiles() As IO.FileInfo = palDir.GetFiles
            For mCtIdx = 0 To mFiles.Length - 1
                If mFiles(mCtIdx).Extension = ".COL_TAB" Then cmbColorTab.Items.Add(IO.Path.GetFileNameWithoutExtension(mFiles(mCtIdx).Name))
            Next mCtIdx
        Else
            palDir.Create()
        End If
        cmbColorTab.SelectedIndex = cmbColorTab.FindString(IO.Path.GetFileNameWithoutExtension(mDefColorTable))
        If CurrMapCtrl.IsConsultantPackage Then
            ButtonSaveQuickMath.Visible = True
        Else
            ButtonSaveQuickMath.Visible = False
        End If

        Me.IsDirty = False
    End Sub


#End Region

#Region "Form Specific code (most recently used files list)"
    Private Sub GetMostRecentScripts()
        Me.tsbRecentScripts.Items.Clear()
        Me.RecScriptsFN = New List(Of String)

        Dim FpathString As String = CurrMapCtrl.SettingsFolder & "Scripts\"
        Dim ScpDir As New IO.DirectoryInfo(FpathString)
        If Not ScpDir.Exists Then ScpDir.Create()

        Dim RecFileName As New IO.FileInfo(FpathString & "RecentlyUsed.lst")
        If RecFileName.Exists Then
            Dim OpenStr As New IO.FileStream(RecFileName.FullName, IO.FileMode.Open)
            Dim SR As New IO.StreamReader(OpenStr)
            While Not SR.EndOfStream
                Dim fn As String = SR.ReadLine
                If fn = "" Then Continue While
                If Not Me.RecScriptsFN.Contains(fn) Then
                    If New IO.FileInfo(fn).Exists Then Me.RecScriptsFN.Add(fn)
                End If
            End While
            SR.Close()
            For Each RecFile As String In RecScriptsFN
                tsbRecentScripts.Items.Add(IO.Path.GetFileNameWithoutExtension(RecFile))
            Next RecFile
        End If
    End Sub

    Private Sub ToolStripButtonClearList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonClearList.Click
        If MessageBox.Show("Clear Recently Used Files?", "Are you Sure?", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            Me.tsbRecentScripts.Items.Clear()
            Me.RecScriptsFN = New List(Of String)

            Dim FpathString As String = CurrMapCtrl.SettingsFolder & "Scripts\"
            Dim RecFileName As New IO.FileInfo(FpathString & "RecentlyUsed.lst")
            If RecFileName.Exists Then RecFileName.Delete()
        End If
    End Sub

    Private Sub SaveMostRecentScripts()

        Dim FpathString As String = CurrMapCtrl.SettingsFolder & "Scripts\"
        Dim ScpDir As New IO.DirectoryInfo(FpathString)
        If Not ScpDir.Exists Then ScpDir.Create()

        Dim RecFileName As New IO.FileInfo(FpathString & "RecentlyUsed.lst")
        If RecFileName.Exists Then RecFileName.Delete()

        Dim NewFileStream As New IO.FileStream(RecFileName.FullName, IO.FileMode.CreateNew)
        Dim SW As New IO.StreamWriter(NewFileStream)
        For Each s As String In Me.RecScriptsFN
            SW.WriteLine(s)
        Next s
        SW.Flush()
        SW.Close()

    End Sub

    Private Function AskToSaveChanges() As DialogResult
        Dim Msg As String = "Current Script has Unsaved Changes"
        Return MessageBox.Show(Msg, "Save Now?", MessageBoxButtons.YesNo)
    End Function

    Private Sub ExpandUserNodes()
        SyntaxEdit1.Source.BeginUpdate()
        SyntaxEdit1.Outlining.FullCollapse()
        Try
            If SyntaxEdit1.Find("Public Class MapMath", CType(96, SearchOptions)) Then SyntaxEdit1.Outlining.Expand(SyntaxEdit1.Position.Y)
            If SyntaxEdit1.Find("Public Shared Function MainFunction() As Single", CType(96, SearchOptions)) Then SyntaxEdit1.Outlining.Expand(SyntaxEdit1.Position.Y)
        Finally
        End Try
        SyntaxEdit1.Source.EndUpdate()
        SyntaxEdit1.Select()
    End Sub

    Private Sub tsbRecentScripts_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRecentScripts.SelectedIndexChanged
        If Me.IsDirty Then
            If AskToSaveChanges() = DialogResult.Yes Then tsbSaveScript_Click(sender, e)
        End If
        Dim FN As String = Me.RecScriptsFN(Me.tsbRecentScripts.SelectedIndex)
        If FN <> "" Then
            If (New IO.FileInfo(FN)).Exists Then
                Me.SyntaxEdit1.LoadFile(FN)
                Me.CurrentScriptName = FN
                Me.LoadedFileName = FN
                Me.IsDirty = False
            End If
            ExpandUserNodes()
        End If
        Me.IsDirty = False
    End Sub


#End Region

#Region "Script file management code"


    Private Sub btnRefreshLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LayerDictionary = GetLayerDictionary()
        FillComboWithRasterList(cmbDataRasters)
        FillMasterLayerCombo()
        GeneratePrefixAndSuffixCode()
        DestDir = CurrMapCtrl.FieldFolder
    End Sub

    Private Sub tsbNewScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewScript.Click
        If Me.IsDirty Then
            If AskToSaveChanges() = DialogResult.Yes Then tsbSaveScript_Click(sender, e)
        End If
        ScriptPrefix = Nothing
        ScriptSuffix = Nothing
        GeneratePrefixAndSuffixCode()
        CreateNewScript()
        ExpandUserNodes()
        Me.IsDirty = False
    End Sub


    Private Sub tsbOpenScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbOpenScript.Click
        If Me.IsDirty Then
            If AskToSaveChanges() = DialogResult.Yes Then tsbSaveScript_Click(sender, e)
        End If
        Dim OpenFd As New OpenFileDialog()
        Dim FpathString As String = CurrMapCtrl.SettingsFolder & "Scripts\"
        Dim ScpDir As New IO.DirectoryInfo(FpathString)
        If Not ScpDir.Exists Then ScpDir.Create()

        OpenFd.DefaultExt = ".txt"
        OpenFd.InitialDirectory = FpathString
        OpenFd.Filter = "TXT files (*.txt)|*.txt|All files (*.*)|*.*"
        OpenFd.FilterIndex = 1
        Dim Dr As DialogResult = OpenFd.ShowDialog()
        If (Dr = Windows.Forms.DialogResult.OK) And (Not OpenFd.FileName = "") Then
            'not right to do this here, causes a deferred call to the original text for the new script forcing it into the doodoo
            ScriptPrefix = Nothing
            ScriptSuffix = Nothing
            Dim FN As String = OpenFd.FileName
            Me.SyntaxEdit1.LoadFile(FN)
            GeneratePrefixAndSuffixCode()
        End If
        CurrentScriptName = OpenFd.FileName
        If Not Me.RecScriptsFN.Contains(OpenFd.FileName) Then
            Me.RecScriptsFN.Add(OpenFd.FileName)
            SaveMostRecentScripts()
            GetMostRecentScripts()
        End If
        Me.LoadedFileName = OpenFd.FileName
        IsDirty = False
        ExpandUserNodes()
    End Sub

    Private Sub tsbSaveScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveScript.Click
        Dim FN As String
        Dim SaveFd As New SaveFileDialog()
        Dim FpathString As String = CurrMapCtrl.SettingsFolder & "Scripts\"
        Dim ScpDir As New IO.DirectoryInfo(FpathString)
        If Not ScpDir.Exists Then ScpDir.Create()
        SaveFd.InitialDirectory = FpathString
        SaveFd.AddExtension = True
        SaveFd.DefaultExt = ".txt"
        SaveFd.Filter = "TXT files (*.txt)|*.txt|All files (*.*)|*.*"
        SaveFd.FilterIndex = 1
        SaveFd.OverwritePrompt = True
        If Not CurrentScriptName = "" Then
            SaveFd.InitialDirectory = IO.Path.GetDirectoryName(CurrentScriptName)
            SaveFd.FileName = IO.Path.GetFileNameWithoutExtension(CurrentScriptName)
        End If
        Dim dr As DialogResult = SaveFd.ShowDialog
        If Not Me.RecScriptsFN.Contains(SaveFd.FileName) Then
            Me.RecScriptsFN.Add(SaveFd.FileName)
            SaveMostRecentScripts()
            GetMostRecentScripts()
        End If

        If (dr = Windows.Forms.DialogResult.OK) And (Not SaveFd.FileName = "") Then
            FN = SaveFd.FileName
            Me.SyntaxEdit1.SaveFile(FN)
            LoadedFileName = FN
            IsDirty = False
        End If
    End Sub


#End Region

#Region "RollUp of Control Procedures"


    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        LayerDictionary = GetLayerDictionary()
        RunMapMath()
    End Sub

    Private Sub btnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        LayerDictionary = GetLayerDictionary()
        FillComboWithRasterList(cmbDataRasters)
        FillMasterLayerCombo()
        GeneratePrefixAndSuffixCode()
        CheckScriptForVersion7Capability()
        CompileScript(False)
    End Sub

    Private Sub cmbDataRasters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDataRasters.SelectedIndexChanged
        Me.cmbRasterDataVal.SelectedIndex = 0
    End Sub

    Private Sub frmMapMathNew_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.IsDirty Then
            If AskToSaveChanges() = DialogResult.Yes Then tsbSaveScript_Click(sender, e)
        End If
        SaveMostRecentScripts()
    End Sub

    Private Sub frmMapMath_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        GetMostRecentScripts()
        Me.cmbResolution.SelectedIndex = 2
    End Sub

#End Region

#Region "Script Text Menuing Functions"

    Private Sub mnuCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopy.Click
        SyntaxEdit1.Selection.Copy()
    End Sub

    Private Sub mnuPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPaste.Click
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub mnuCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCut.Click
        SyntaxEdit1.Selection.Cut()
    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSelectAll.Click
        SyntaxEdit1.Selection.SelectAll()
    End Sub

#End Region

#Region "Other Sub routines and functions"

    Private Sub cmbMasterLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMasterLayer.SelectedIndexChanged
        If Not (Me.cmbMasterLayer.Text = "Window Extents") Then
            Me.MasterLayer = "Rasters(" & """" & Me.cmbMasterLayer.Text & """" & ").Value"
        End If
    End Sub

    Private Function GetLayerShortName(ByVal LongName As String) As String
        Return Me.LayerDictionary.Item(LongName)
    End Function

    Private Sub RunMapMath()

        XRes = Convert.ToDouble(Me.cmbResolution.Text)
        YRes = Convert.ToDouble(Me.cmbResolution.Text)
        CustOutLayerName = Nothing

        If Me.cmbMasterLayer.Items(Me.cmbMasterLayer.SelectedIndex).ToString = "Window Extents" Then
            Try
                Wide = (CInt(Math.Ceiling((LRX - ULX) / XRes))) + 1
                High = (CInt(Math.Ceiling((ULY - LRY) / YRes))) + 1
                LRX = ULX + (Wide * XRes)
                LRY = ULY - (High * XRes)
            Catch ex As Exception
                MessageBox.Show("Attempt to get Map Scale Failed, Is the Map Visible?")
                Exit Sub
            End Try
        Else
            Dim LyerName As String = CurrRasDataLayers(Me.cmbMasterLayer.SelectedIndex - 1)
            Dim MasRaster As GK_RasterLayer = CurrMapCtrl.GetAccessToRaster(LyerName)
            Try
                ULY = MasRaster.UpperLeftY
                ULX = MasRaster.UpperLeftX
                LRX = MasRaster.LowerRightX
                LRY = MasRaster.LowerRightY
                Wide = (CInt(Math.Ceiling((LRX - ULX) / XRes))) + 1
                High = (CInt(Math.Ceiling((ULY - LRY) / YRes))) + 1
            Catch ex As Exception
                MessageBox.Show("Attempt to get Map Scale Failed, Is the Map Visible?")
                Exit Sub
            End Try
        End If

        Dim ArrayVals(Wide, High) As Single
        Dim layerValue1, tempValue, MaxVal, MinVal As Single

        MinVal = Single.MaxValue
        MaxVal = Single.MinValue
        Dim ms As Object
        If mAssembly Is Nothing Then
            MessageBox.Show("Script Needs to Be Checked before Running")
            Return
        End If

        scriptType = mAssembly.GetType("MapMath")
        Dim MP As New frmProgress
        MP.Label1.Text = "Running Map Math"
        MP.Show()
        MP.TopMost = True
        Application.DoEvents()
        For CurWide As Integer = 0 To ArrayVals.GetUpperBound(1)
            MP.ProgressBar1.Value = CInt(CurWide / High * 100)
            For CurHigh As Integer = 0 To ArrayVals.GetUpperBound(0)
                Try
                    layerValue1 = CSng(SetInputValues(ULY - (CurWide * YRes), ULX + (CurHigh * XRes)))
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbCrLf & "Error Setting Input Layers, Check the Layer Names Assigned in your script.")
                    MP.Close()
                    Exit Sub
                End Try
                If layerValue1 <> 0 Then
                    Try
                        ms = Nothing
                        ms = RunFunction("MainFunction", scriptType)
                        If TypeOf (ms) Is Single Then
                            tempValue = CSng(ms)
                            If Not Single.IsInfinity(tempValue) Then
                                If CSng(ms) <> SingleNullVal Then
                                    MinVal = Math.Min(MinVal, tempValue)
                                    MaxVal = Math.Max(MaxVal, tempValue)
                                Else
                                    tempValue = SingleNullVal
                                End If
                            End If
                        ElseIf TypeOf (ms) Is String Then
                            MessageBox.Show("Script Run Failed" & vbCrLf & "Is one of your layer names assigned in your script not loaded?" & vbCrLf & ms.ToString())
                            MP.Close()
                            Exit Sub
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        MP.Close()
                        Exit Sub
                    End Try

                Else
                    tempValue = SingleNullVal
                End If
                ArrayVals(CurHigh, CurWide) = tempValue
            Next CurHigh
            Application.DoEvents()
        Next CurWide

        If CustOutLayerName Is Nothing Then CustOutLayerName = "Map Math Output"
        If CurrUnits Is Nothing Then CurrUnits = "na"
        If CurrPrecision = 0 Then CurrPrecision = 1
        If CustOutLayerName = "" Then CustOutLayerName = "Map Math Output"

        Dim outRas As GK_RasterLayer = CurrMapCtrl.GetAccessToRaster(DestDir & CustOutLayerName & ".grd")
        If Not outRas Is Nothing Then
            outRas.IsDirty = False
            CurrMapCtrl.RemoveLayer(outRas.LayerName)
            outRas = Nothing
            OutRasName = DestDir & CustOutLayerName & ".grd"
        Else
            OutRasName = DestDir & CustOutLayerName & ".grd"
        End If
        Dim NewFolder As New IO.DirectoryInfo(IO.Path.GetDirectoryName(OutRasName))
        If Not NewFolder.Exists Then
            NewFolder.Create()
        End If

        outRas = New GK_RasterLayer
        outRas.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        outRas.LayerName = OutRasName
        outRas.Units = CurrUnits
        outRas.CanGetValue = True
        outRas.emBitmap = Create8BitBitmapFromSingleArray(ArrayVals, MinVal, MaxVal, False)
        outRas.RasterVals = ArrayVals

        outRas.RasterHeight = outRas.emBitmap.Height
        outRas.RasterWidth = outRas.emBitmap.Width
        outRas.UpperLeftX = ULX
        outRas.UpperLeftY = ULY
        outRas.LowerRightX = ULX + (Wide * XRes)
        outRas.LowerRightY = ULY - (High * YRes)
        outRas.XResolution = XRes
        outRas.YResolution = YRes
        outRas.DecimalPrecision = CurrPrecision
        outRas.Index = CurrRasDataLayers.Count
        outRas.BandCount = 1
        With outRas 'make sure it is a gray scale image not a colored image
            .BandOrder(0) = 1
            .BandOrder(1) = 0
            .BandOrder(2) = 0
            .CalcImageValueArray(MinVal, MaxVal)
        End With
        outRas.Visible = True
        outRas.RasterSource = Structures.LayerSource.Surfer6Grid
        outRas.IsDirty = True

        outRas.LoadColorPalFromFile(cmbColorTab.Text)

        Dim histo As HistogramData = outRas.HistogramData

        CurrMapCtrl.LoadRaster(outRas)
        CurrMapCtrl.SendProcessLoggingEvent("MapMath -" & IO.Path.GetFileNameWithoutExtension(Me.CurrentScriptName), CSng(histo.TotalArea))
        outRas.Dispose()
        outRas = Nothing
        MP.Close()
    End Sub

    Private Function SetInputValues(ByVal Northing As Double, ByVal Easting As Double) As Boolean
        Dim args(1) As Object
        Dim CurrLayer As GK_RasterLayer
        Dim LongLayName As String = ""
        Dim ShortLayName As String = ""
        Dim myPF As System.Drawing.Imaging.PixelFormat
        Dim LayerValue As Double
        Dim selectHit As Boolean
        Dim DataVals(0) As Single
        For ctr As Integer = 0 To CurrRasDataLayers.Count - 1
            CurrLayer = CurrMapCtrl.GetAccessToRaster(CurrRasDataLayers(ctr))
            If CurrLayer.CanGetValue Then
                LayerValue = CurrLayer.GetRasterValue(Easting, Northing, LongLayName, ShortLayName, myPF, DataVals)
                args(0) = GetLayerShortName(LongLayName)
                args(1) = CSng(LayerValue)
                RunFunction("SetRasterValue", scriptType, args)
                selectHit = True
            End If
        Next
        Return selectHit
    End Function

    Private Sub CreateNewScript()
        Dim SB As New StringBuilder
        SB.Append(ScriptPrefix)
        SB.Append(vbCrLf)
        SB.Append("'********************************DO NOT EDIT CODE ABOVE THIS LINE************************************" & vbCrLf)
        SB.Append("'*******Change Items In Quotes to Set the Name and Units for your output*****************************" & vbCrLf)
        SB.Append("'Change the Number for DecimalPrecision=  to Change the Number of Decimal Points for your Output*****" & vbCrLf)
        SB.Append(vbTab & "Public Shared LayerName As String=" & """" & "Map Math Output" & """" & vbCrLf)
        SB.Append(vbTab & "Public Shared LayerUnits As String=" & """" & "lbs/acre" & """" & vbCrLf)
        SB.Append(vbTab & "Public Shared DecimalPrecison As Integer=2" & vbCrLf)
        SB.Append(vbCrLf)
        SB.Append("Public Shared Function MainFunction() As Single" & vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(vbCrLf)
        SB.Append("End Function" & vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(vbCrLf)
        SB.Append(ScriptSuffix)
        Me.SyntaxEdit1.Text = SB.ToString
        SyntaxEdit1.Select()
    End Sub

    Private Sub GeneratePrefixAndSuffixCode()
        ScriptPrefix = New StringBuilder
        ScriptSuffix = New StringBuilder

        'Prefix Code for script file (right now only 1 module/class)
        With ScriptPrefix
            .Append("Option Explicit On" & vbCrLf)
            .Append("Option Strict Off" & vbCrLf)
            .Append(vbCrLf)
            .Append("Imports System.Math" & vbCrLf)
            .Append("Imports System.Collections.Generic" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Class MapMath" & vbCrLf)
            .Append(vbCrLf)
        End With

        'Suffix code
        With ScriptSuffix
            .Append("#Region ""Really Shouldn't Play in Here""" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public ReadOnly Property OutLayerName() As String" & vbCrLf)
            .Append(vbTab & "Get" & vbCrLf)
            .Append(vbTab & vbTab & "Return LayerName" & vbCrLf)
            .Append(vbTab & "End Get" & vbCrLf)
            .Append("End Property" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public ReadOnly Property OutLayerUnits() As String" & vbCrLf)
            .Append(vbTab & "Get" & vbCrLf)
            .Append(vbTab & vbTab & "Return LayerUnits" & vbCrLf)
            .Append(vbTab & "End Get" & vbCrLf)
            .Append("End Property" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public ReadOnly Property OutDecPrec() As Integer" & vbCrLf)
            .Append(vbTab & "Get" & vbCrLf)
            .Append(vbTab & vbTab & "Return DecimalPrecison" & vbCrLf)
            .Append(vbTab & "End Get" & vbCrLf)
            .Append("End Property" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Shared Rasters As New RasterCollection" & vbCrLf)
            .Append("Public Shared NullVal As Single = 1.70141E+38" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Shared Function InField() As Boolean" & vbCrLf)
            .Append(vbTab & "Dim InF As Boolean = True" & vbCrLf)
            .Append(vbTab & "For Each R As Raster In Rasters" & vbCrLf)
            .Append(vbTab & vbTab & "If R.Value = NullVal Then" & vbCrLf)
            .Append(vbTab & vbTab & vbTab & "InF = False" & vbCrLf)
            .Append(vbTab & vbTab & vbTab & "Return InF" & vbCrLf)
            .Append(vbTab & vbTab & "End If" & vbCrLf)
            .Append(vbTab & "Next R" & vbCrLf)
            .Append(vbTab & "Return InF" & vbCrLf)
            .Append("End Function" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Shared Sub ClearRasters" & vbCrLf)
            .Append(vbTab & "Rasters.Clear" & vbCrLf)
            .Append("End Sub" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Shared Function AddRaster(ByVal LayerName As String, RasterShortName as String, ByVal Min as Single,ByVal Max as Single, ByVal Mean as Single, ByVal SD as Single) As Integer" & vbCrLf)
            .Append(vbTab & "Dim Ras As New Raster" & vbCrLf)
            .Append(vbTab & "Dim NewRas as Integer" & vbCrLf)
            .Append(vbTab & "Ras.Name = LayerName" & vbCrLf)
            .Append(vbTab & "Ras.ShortName = RasterShortName" & vbCrLf)
            .Append(vbTab & "Ras.Min = Min" & vbCrLf)
            .Append(vbTab & "Ras.Max = Max" & vbCrLf)
            .Append(vbTab & "Ras.Mean = Mean" & vbCrLf)
            .Append(vbTab & "Ras.StandardDev = SD" & vbCrLf)
            .Append(vbTab & "Rasters.Add(Ras)" & vbCrLf)
            .Append(vbTab & "NewRas=Rasters.Count" & vbCrLf)
            .Append(vbTab & "Return NewRas" & vbCrLf)
            .Append("End Function" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Shared Sub SetRasterValue(ByVal LayerName As String, ByVal RasterValue As Single)" & vbCrLf)
            .Append(vbTab & "Rasters(LayerName).Value = RasterValue" & vbCrLf)
            .Append("End Sub" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Class Raster" & vbCrLf)
            .Append(vbTab & "Public Name As String" & vbCrLf)
            .Append(vbTab & "Public ShortName As String" & vbCrLf)
            .Append(vbTab & "Public Value As Single" & vbCrLf)
            .Append(vbTab & "Public Min As Single" & vbCrLf)
            .Append(vbTab & "Public Max As Single" & vbCrLf)
            .Append(vbTab & "Public Mean As Single" & vbCrLf)
            .Append(vbTab & "Public StandardDev As Single" & vbCrLf)
            .Append("End Class" & vbCrLf)
            .Append(vbCrLf)
            .Append("Public Class RasterCollection" & vbCrLf)
            .Append(vbTab & "Implements System.Collections.IEnumerable" & vbCrLf)
            .Append(vbTab & "Private mRasters As Microsoft.VisualBasic.Collection" & vbCrLf)
            .Append(vbCrLf)
            .Append(vbTab & "Public Function Add(NewRaster as Raster) as Raster" & vbCrLf)
            .Append(vbTab & vbTab & "mRasters.Add(NewRaster, NewRaster.ShortName)" & vbCrLf)
            .Append(vbTab & vbTab & "Return NewRaster" & vbCrLf)
            .Append(vbTab & "End Function" & vbCrLf)
            .Append(vbCrLf)
            .Append(vbTab & "Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As Raster" & vbCrLf)
            .Append(vbTab & vbTab & "Get" & vbCrLf)
            .Append(vbTab & vbTab & vbTab & "Item = CType(mRasters.Item(vntIndexKey), Raster)" & vbCrLf)
            .Append(vbTab & vbTab & "End Get" & vbCrLf)
            .Append(vbTab & "End Property" & vbCrLf)
            .Append(vbCrLf)
            .Append(vbTab & "Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator" & vbCrLf)
            .Append(vbTab & vbTab & "GetEnumerator = mRasters.GetEnumerator" & vbCrLf)
            .Append(vbTab & "End Function" & vbCrLf)
            .Append(vbCrLf)
            .Append(vbTab & "Public Function Count()as Integer" & vbCrLf)
            .Append(vbTab & "Return mRasters.Count" & vbCrLf)
            .Append(vbTab & "End Function" & vbCrLf)
            .Append(vbCrLf)
            .Append(vbTab & "Public Sub Clear" & vbCrLf)
            .Append(vbTab & vbTab & "mRasters.Clear" & vbCrLf)
            .Append(vbTab & "End Sub" & vbCrLf)
            .Append(vbCrLf)
            .Append(vbTab & "Public Sub New()" & vbCrLf)
            .Append(vbTab & vbTab & "MyBase.New()" & vbCrLf)
            .Append(vbTab & vbTab & "mRasters = New Microsoft.VisualBasic.Collection" & vbCrLf)
            .Append(vbTab & "End Sub" & vbCrLf)
            .Append(vbCrLf)
            .Append(vbTab & "Protected Overrides Sub Finalize()" & vbCrLf)
            .Append(vbTab & vbTab & "mRasters = Nothing" & vbCrLf)
            .Append(vbTab & vbTab & "MyBase.Finalize()" & vbCrLf)
            .Append(vbTab & "End Sub" & vbCrLf)
            .Append("End Class" & vbCrLf)
            .Append("#End Region" & vbCrLf)
            .Append("End Class" & vbCrLf)
        End With

    End Sub

    Private Sub CheckScriptForVersion7Capability()
        If SyntaxEdit1.Find("Public Function Add(NewRaster as Raster) as Raster", CType(32, SearchOptions)) Then
            SyntaxEdit1.MoveTo(SyntaxEdit1.Position)
        End If
    End Sub

    Private Sub CompileScript(ByVal CompileToFile As Boolean)

        Dim strScript As String = SyntaxEdit1.Text.ToString

        Dim cpa As CodeDom.Compiler.CompilerParameters = New CodeDom.Compiler.CompilerParameters
        cpa.MainClass = "SingleLayerMapMath"
        cpa.GenerateInMemory = Not CompileToFile 'Causes us to not even write the dll
        cpa.TreatWarningsAsErrors = False 'cause warnings to be errors (interesting option.  Careful!)
        cpa.WarningLevel = 1 '0 = no warnings

        Dim myRefAssembly() As String = New String() {"System.dll", "Microsoft.VisualBasic.dll"}
        cpa.ReferencedAssemblies.AddRange(myRefAssembly)

        'Compile the source code
        Dim res As CodeDom.Compiler.CompilerResults

        'A failed compile leaves no script to run or save
        mAssembly = Nothing
        Try
            res = (New Microsoft.VisualBasic.VBCodeProvider).CompileAssemblyFromSource(cpa, New String() {(strScript)})
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        Me.lbErrors.Items.Clear()
        Dim ce As CodeDom.Compiler.CompilerError
        Me.lbErrors.ForeColor = Color.Red

        For Each ce In res.Errors
            Me.lbErrors.Items.Add(String.Format("Line {0}, Col {1}: Error ' {2} '", ce.Line, ce.Column, ce.ErrorText))
        Next ce

        If res.Errors.Count = 0 Then
            mAssembly = res.CompiledAssembly

            If (AddRastersToScript) = 0 Then
                Me.lbErrors.ForeColor = Color.Green
                Me.lbErrors.Items.Add("The Script Compiled without errors! :-)")
            Else
                Me.lbErrors.Items.Add("Error Adding Layers to Script")
            End If
        End If
    End Sub

    Private Sub Yes()
        Dim stream As System.IO.Stream = My.Resources.Yes
        Dim SP As New System.Media.SoundPlayer(stream)
        SP.Play()
    End Sub

    Private Sub Doh()
        Dim stream As System.IO.Stream = My.Resources.doh
        Dim SP As New System.Media.SoundPlayer(stream)
        SP.Play()
    End Sub

    Private Function AddRastersToScript() As Integer
        Dim ctr As Integer
        If Not CurrRasDataLayers Is Nothing Then
            Dim LayerName As String
            Dim RasterShortName As String
            Try
                Dim Min As Single
                Dim Max As Single
                Dim Mean As Single
                Dim StdDev As Single
                Dim usedNamesList As New List(Of String)
                For ctr = 0 To CurrRasDataLayers.Count - 1
                    If Not CurrRasDataLayers(ctr) Is Nothing Then
                        LayerName = CurrRasDataLayers(ctr)
                        RasterShortName = IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(ctr))
                        Dim mRas As GK_RasterLayer = Me.CurrMapCtrl.GetAccessToRaster(LayerName)
                        Min = CSng(mRas.MinValue)
                        Max = CSng(mRas.MaxValue)
                        Mean = CSng(mRas.MeanValue)
                        StdDev = CSng(mRas.STDDev)
                        Dim Keeplooking As Boolean = True
                        Dim SearchName As String = IO.Path.GetFileNameWithoutExtension((CurrRasDataLayers(ctr)))
                        Dim NewName As String = SearchName
                        Dim i As Integer = 1
                        While Keeplooking
                            Keeplooking = usedNamesList.Contains(NewName)
                            If Not Keeplooking Then Exit While
                            NewName = SearchName & "-" & i
                            i += 1
                        End While
                        usedNamesList.Add(NewName)
                        RasterShortName = NewName
                        AddRasterToScript(LayerName, RasterShortName, Min, Max, Mean, StdDev, Visible)
                    End If
                Next
            Catch ex As Exception
                RasterShortName = IO.Path.GetFileNameWithoutExtension(CurrRasDataLayers(ctr))
                MessageBox.Show("Layer '" & RasterShortName & "' Not Found")
                Return -1
            End Try
            Return 0
        Else
            Return -1
        End If
    End Function

    Private Sub AddRasterToScript(ByVal LayerName As String, ByVal RasterShortName As String, ByVal RasMin As Single, ByVal RasMax As Single, ByVal RasMean As Single, ByVal RasStdDev As Single, ByVal Visible As Boolean)
        Dim mapMathType As Type
        Dim args(5) As Object
        If mAssembly Is Nothing Then
            MessageBox.Show("Compile first!")
            Return
        End If

        mapMathType = mAssembly.GetType("MapMath")
        instance = mAssembly.CreateInstance("MapMath")

        args(0) = LayerName
        args(1) = RasterShortName
        args(2) = RasMin
        args(3) = RasMax
        args(4) = RasMean
        args(5) = RasStdDev

        Dim result As Object = RunFunction("AddRaster", mapMathType, args)
    End Sub

    Private Function RunFunction(ByVal FunctionName As String, ByVal Script As Type) As Object
        Dim args As Object()
        args = Nothing
        Try
            Dim result As Object = Script.InvokeMember(FunctionName, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.InvokeMethod, Nothing, Nothing, Nothing)
            If result <> SingleNullVal And CustOutLayerName Is Nothing Then
                Dim outLayerName As Object = scriptType.InvokeMember("OutLayerName", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, instance, args)
                Dim outLayerUnits As Object = scriptType.InvokeMember("OutLayerUnits", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, instance, args)
                Dim outDecPrec As Object = scriptType.InvokeMember("OutDecPrec", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, instance, args)

                CustOutLayerName = outLayerName.ToString()
                CurrUnits = outLayerUnits.ToString()
                CurrPrecision = CInt(outDecPrec)
            End If
            Script = Nothing
            Return result
        Catch ex As Exception
            MessageBox.Show(ex.InnerException.Message, "Script Errors")
            Script = Nothing
            Return Nothing
        End Try
    End Function
    Private Function RunFunction(ByVal FunctionName As String, ByVal Script As Type, ByVal Args() As Object) As Object
        Try
            Dim result As Object = Script.InvokeMember(FunctionName, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.InvokeMethod, Nothing, Nothing, Args)
            Script = Nothing
            Return result
        Catch ex As Exception
            Script = Nothing
            Return ex.Message
        End Try
    End Function
    Private Sub SetProperty(ByVal Script As Type, ByVal PropertyName As String, ByVal Value As Object)
        Dim args(0) As Object

        args(0) = Value

        Try
            Script.InvokeMember(PropertyName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetProperty, Nothing, instance, args)
            Script = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.InnerException.Message & vbCrLf & "Set Property " & PropertyName & " Failed")
            Script = Nothing
            Exit Sub
        End Try
    End Sub
    Private Function GetProperty(ByVal Script As Type, ByVal PropertyName As String) As Object
        Dim args() As Object = Nothing
        Try
            Dim result As Object = Script.InvokeMember(PropertyName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, instance, args)
            Script = Nothing
            Return result
        Catch ex As Exception
            MessageBox.Show(ex.InnerException.ToString() & vbCrLf & "Get Property '" & PropertyName & "' Failed")
            Return Nothing
        End Try

    End Function

    Private Function GetLayerDictionary() As Dictionary(Of String, String)
        Dim UsedNames As New List(Of String)
        Dim LayRef As New Dictionary(Of String, String)
        CurrRasDataLayers = CurrMapCtrl.GetDataRasterList()
        If Not CurrRasDataLayers Is Nothing Then
            For ctr As Integer = 0 To CurrRasDataLayers.Count - 1
                If Not CurrRasDataLayers(ctr) Is Nothing Then
                    Dim keepLooking As Boolean = True
                    Dim SearchName As String = IO.Path.GetFileNameWithoutExtension((CurrRasDataLayers(ctr)))
                    Dim NewName As String = SearchName
                    Dim i As Integer = 1
                    While keepLooking
                        keepLooking = UsedNames.Contains(NewName)
                        If Not keepLooking Then Exit While
                        NewName = SearchName & "-" & i
                        i += 1
                    End While
                    UsedNames.Add(NewName)
                    LayRef.Add(CurrRasDataLayers(ctr), NewName)
                End If
            Next
            Return LayRef
        Else
            Return Nothing
        End If
    End Function

    Private Sub FillMasterLayerCombo()
        Me.cmbMasterLayer.Items.Clear()
        Me.cmbMasterLayer.Items.Add("Window Extents")
        Dim s As Object
        For Each s In Me.cmbDataRasters.Items
            Me.cmbMasterLayer.Items.Add(s)
        Next
        Me.cmbMasterLayer.SelectedIndex = 0
    End Sub

    Public Sub FillComboWithRasterList(ByVal DestCombo As ComboBox)
        Dim SelLayerName As String = ""
        LayerDictionary = GetLayerDictionary()

        If LayerDictionary.Count > 0 Then
            If DestCombo.SelectedIndex > -1 Then SelLayerName = DestCombo.Text
            DestCombo.Items.Clear()
            For Each ras As KeyValuePair(Of String, String) In LayerDictionary
                DestCombo.Items.Add(ras.Value)
            Next
            If SelLayerName <> "" Then
                DestCombo.SelectedIndex = DestCombo.FindString(SelLayerName)
            Else
                DestCombo.SelectedIndex = 0
            End If
        Else
            DestCombo.Items.Clear()
        End If
    End Sub

    Public Sub FillComboWithDrawingList(ByVal DestCombo As ComboBox)
        Dim SelLayerName As String = ""
        If Not CurrDrawDataLayers Is Nothing Then
            If DestCombo.SelectedIndex > -1 Then SelLayerName = CurrDrawDataLayers(DestCombo.SelectedIndex)
            DestCombo.Items.Clear()
            For Each ras As String In CurrDrawDataLayers
                If Not ras Is Nothing Then DestCombo.Items.Add(IO.Path.GetFileNameWithoutExtension(ras))
            Next
        End If
    End Sub

#End Region

#Region "Button Click Functions"

    Private Sub btnOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOut.Click
        Clipboard.SetDataObject("Return ")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlus.Click
        Clipboard.SetDataObject("+")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMinus.Click
        Clipboard.SetDataObject("-")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnDivide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDivide.Click
        Clipboard.SetDataObject("/")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnMult_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMult.Click
        Clipboard.SetDataObject("*")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnGT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGT.Click
        Clipboard.SetDataObject(">")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnLT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLT.Click
        Clipboard.SetDataObject("<")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnGTET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGTET.Click
        Clipboard.SetDataObject(">=")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnLTET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLTET.Click
        Clipboard.SetDataObject("<=")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnIfThen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIfThen.Click
        Clipboard.SetDataObject("If    Then" & vbCrLf & vbCrLf & "End If")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnIfThenElse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIfThenElse.Click
        Clipboard.SetDataObject("If    Then" & vbCrLf & vbCrLf & "Else" & vbCrLf & vbCrLf & "End If")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnSelectCase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectCase.Click
        Clipboard.SetDataObject("Select Case" & vbCrLf & vbTab & "Case" & vbCrLf & vbCrLf & "End Select")
        SyntaxEdit1.Selection.Paste()
    End Sub

    Private Sub btnDNE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDNE.Click
        Clipboard.SetDataObject("<>")
        SyntaxEdit1.Selection.Paste()
    End Sub

#Region "Button Clicks"
    'User clicks the "=" button to insert an equal sign
    Private Sub btnET_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnET.Click
        Clipboard.SetDataObject("=")
        SyntaxEdit1.Selection.Paste()
    End Sub

    'User clicks the "NULL VALUE" Button
    Private Sub btnNoData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNoData.Click
        Clipboard.SetDataObject("NullVal")
        SyntaxEdit1.Selection.Paste()
    End Sub

    'User clicks the "ADD VARIABLE" Button
    Private Sub btnAddDataRasVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDataRasVar.Click
        If Me.cmbDataRasters.Text <> "" And Me.cmbRasterDataVal.Text <> "" Then
            Clipboard.SetDataObject("Rasters(""" & Me.cmbDataRasters.Text & """)." & Me.cmbRasterDataVal.Text)
            SyntaxEdit1.Selection.Paste()
        End If
    End Sub

    Private Sub btnAddRasAsObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRasAsObj.Click
        If Me.cmbDataRasters.Text <> "" Then
            Clipboard.SetDataObject("Rasters(""" & Me.cmbDataRasters.Text & """" & ")")
            SyntaxEdit1.Selection.Paste()
        End If
    End Sub
#End Region

    Private Sub btnSetVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVar.Click
        If Me.txtNewVar.Text <> "" Then
            Clipboard.SetDataObject("Dim " & Me.txtNewVar.Text & " as Single" & vbCrLf & Me.txtNewVar.Text & "=")
            SyntaxEdit1.Selection.Paste()
        End If
    End Sub

    Private Sub btnInField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInField.Click
        Clipboard.SetDataObject("If InField Then" & vbCrLf & _
                                vbTab & "Return Something" & vbCrLf & _
                                "Else" & vbCrLf & _
                                vbTab & "Return NullVal" & vbCrLf & _
                                "End If")
        SyntaxEdit1.Selection.Paste()
    End Sub


#End Region

#Region "Current Layers Change Events Handler"

    Private Sub CurrMapCtrl_LayerAdded(ByVal LayerName As String) Handles CurrMapCtrl.LayerAdded
        FillComboWithRasterList(Me.cmbDataRasters)
    End Sub

    Private Sub CurrMapCtrl_LayerRemoved(ByVal LayerName As String) Handles CurrMapCtrl.LayerRemoved
        FillComboWithRasterList(Me.cmbDataRasters)
    End Sub

#End Region

    Private Sub ButtonSaveQuickMath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSaveQuickMath.Click
        CompileScript(True)
        If mAssembly IsNot Nothing Then
            Dim scriptLocation As String = mAssembly.Location

            Dim scriptDialog As New SaveFileDialog
            Dim scriptPth As String = IO.Path.Combine(CurrMapCtrl.SettingsFolder, "QuickMathscripts")
            Dim qmDir As New IO.DirectoryInfo(scriptPth)
            If Not qmDir.Exists Then qmDir.Create()

            With scriptDialog
                .RestoreDirectory = True
                .OverwritePrompt = True
                .InitialDirectory = scriptPth
                If Me.LoadedFileName = "" Then
                    .FileName = "Give Me A Name.dll"
                Else
                    .FileName = IO.Path.GetFileNameWithoutExtension(Me.LoadedFileName) & ".dll"
                End If
                .Filter = "DLL File (*.dll)|*.dll"
                .FilterIndex = 0
                .AddExtension = True
                .AutoUpgradeEnabled = True
            End With

            Dim DR As DialogResult = scriptDialog.ShowDialog
            If DR = Windows.Forms.DialogResult.OK Then

                IO.File.Copy(scriptLocation, scriptDialog.FileName)
            End If
        Else
            MessageBox.Show("Script Compile Failed")
        End If
    End Sub

    Private Sub ToolStripButtonSaveExisting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSaveExisting.Click
        If Not String.IsNullOrEmpty(Me.LoadedFileName) AndAlso (New IO.FileInfo(Me.LoadedFileName)).Exists Then
            Me.SyntaxEdit1.SaveFile(Me.LoadedFileName)
            Me.IsDirty = False
        End If
    End Sub

    Private Sub SyntaxEdit1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyntaxEdit1.TextChanged
        Me.IsDirty = True
    End Sub


    Private Sub ToolStripButtonPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonPrint.Click
        Me.TopMost = False
        If Me.SyntaxEdit1.Printing.ExecutePrintOptionsDialog() = Windows.Forms.DialogResult.OK Then
            Me.SyntaxEdit1.Printing.Print()
        End If
        Me.TopMost = True
    End Sub

    Private Sub ToolStripButtonSearchAndReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonSearchAndReplace.Click
        Dim sd As New SearchDialog
        sd.Execute(SyntaxEdit1, False, True)
    End Sub

End Class
