' Windows Forms control that shows and edits the kriging model of a TheoreticalModel: model type,
' major range, nugget (C0) and partial sill (C1), plus azimuth and minor range when anisotropy is
' on. FillModelForm copies the model into the boxes and keeps it in modTemp. CheckChangesModel
' copies typed numbers back into modTemp. Apply (Update1) hands modTemp to the model, and
' Recalculate fits values and refills the form. Both Apply and the anisotropy checkbox raise
' ChangedAnisotropyParameter so a host can react.
Option Compare Text
Namespace GeoStatisticalTool.Forms
Public Class TheoreticalModelControl

    ''' <summary>
    ''' Model being edited; while it is Nothing the KrigingModel setter does nothing and
    ''' FillModelForm leaves the form as it is.
    ''' </summary>
    Dim theo As TheoreticalModel

    Public Property TheoreticalModel() As TheoreticalModel
        Get
            Return theo
        End Get
        Set(ByVal value As TheoreticalModel)
            theo = value
            ' Setting a model refreshes every box at once, which also resets modTemp to that
            ' model's kriging model.
            FillModelForm()
        End Set
    End Property

    ''' <summary>
    ''' Raised after Apply and after the anisotropy checkbox changes.
    ''' </summary>
    Public Event ChangedAnisotropyParameter As EventHandler

    Protected Overridable Sub OnChangedAnisotropyParameter(ByVal e As EventArgs)
        RaiseEvent ChangedAnisotropyParameter(Me, e)
    End Sub

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Working kriging model that edits go into; it is set only by FillModelForm or a model-type
    ''' selection, so it must be set before Update1 or Recalculate runs.
    ''' </summary>
    Dim modTemp As IKrigingModel

    ''' <summary>
    ''' Commits the typed numbers, then makes modTemp the model's kriging model; a new type picked
    ''' in the list takes effect only here.
    ''' </summary>
    Sub Update1()
        CheckChangesModel()
        theo.KrigingModel = modTemp
    End Sub

    Sub Recalculate()
        CheckChangesModel()
        ' The three checkboxes say which of sill, major range and nugget FitValues may compute.
        theo.FitValues(uxCalSill.Checked, uxCalMajorRange.Checked, uxCalNugget.Checked)
        ' Passes the type and values held in modTemp after the fit, in the order type, C1, range,
        ' C0.
        theo.GetFunction(modTemp.ModelType, modTemp.C1, modTemp.Range, modTemp.C0)
        ' Shows the result and points modTemp back at the model's current kriging model.
        FillModelForm()
    End Sub

    Public Property KrigingModel() As IKrigingModel
        Get
            If theo Is Nothing Then Return Nothing
            Return theo.KrigingModel
        End Get
        Set(ByVal value As IKrigingModel)
            If Not theo Is Nothing Then
                theo.KrigingModel = value
                FillModelForm()
            End If
        End Set
    End Property

    Public Property MajorRange() As String
        Get
            Return uxRangeMajor.Text
        End Get
        Set(ByVal value As String)
            uxRangeMajor.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Relies on the list items being in the same order as the Model values from GetValues; if no
    ''' value matches, the selection stays as it was.
    ''' </summary>
    Public Sub SetModel(ByVal value As Model)
        Dim i As Integer = 0
        For Each mod1 As Model In [Enum].GetValues(GetType(Model))
            If value = mod1 Then uxModels.SelectedIndex = i
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Maps the selected index back by position, so index 2 gives the third Model value that
    ''' GetValues returns.
    ''' </summary>
    Public Function GetModel() As Model
        Dim i As Integer = 0
        For Each mod1 As Model In [Enum].GetValues(GetType(Model))
            If uxModels.SelectedIndex = i Then Return mod1
            i += 1
        Next
        ' Reached when nothing is selected (index -1) or the index is past the last value.
        Return Model.Circular
    End Function

    Public Property MinorRange() As String
        Get
            Return uxRangeMinor.Text
        End Get
        Set(ByVal value As String)
            uxRangeMinor.Text = value
        End Set
    End Property

    Public Property Nugget() As String
        Get
            Return uxNugget.Text
        End Get
        Set(ByVal value As String)
            uxNugget.Text = value
        End Set
    End Property

    Public Property Sill() As String
        Get
            Return uxPartialSill.Text
        End Get
        Set(ByVal value As String)
            uxPartialSill.Text = value
        End Set
    End Property

    Public Property Azimuth() As String
        Get
            Return uxAzimuth.Text
        End Get
        Set(ByVal value As String)
            uxAzimuth.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reads the checkbox, while the setter only shows or hides the six azimuth and
    ''' minor-range controls.
    ''' </summary>
    Public Property Anysotropy() As Boolean
        Get
            Return uxAnositopy.Checked
        End Get
        Set(ByVal value As Boolean)
            If value Then
                uxAzimuth.Visible = True
                uxRangeMinor.Visible = True
                label17.Visible = True
                label18.Visible = True
                uxCalAzimuth.Visible = True
                uxCalMinorRange.Visible = True
            Else
                uxAzimuth.Visible = False
                uxRangeMinor.Visible = False
                label17.Visible = False
                label18.Visible = False
                uxCalAzimuth.Visible = False
                uxCalMinorRange.Visible = False
            End If
        End Set
    End Property

    Private Sub FillModelForm()
        If Not theo Is Nothing Then
            SetModel(theo.KrigingModel.ModelType)
            MajorRange = theo.KrigingModel.Range.ToString
            Nugget = theo.KrigingModel.C0.ToString
            Sill = theo.KrigingModel.C1.ToString
            modTemp = theo.KrigingModel
        End If
    End Sub

    Private Sub CheckChangesModel()
        ' All or nothing: if any of the three boxes fails the check, modTemp keeps all its earlier
        ' values.
        If Validator.IsDouble(uxRangeMajor) AndAlso Validator.IsDouble(uxPartialSill) AndAlso Validator.IsDouble(uxNugget) Then
            modTemp.Range = Convert.ToDouble(uxRangeMajor.Text)
            modTemp.C1 = Convert.ToDouble(uxPartialSill.Text)
            modTemp.C0 = Convert.ToDouble(uxNugget.Text)
        End If
    End Sub

    Private Sub uxModels_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer = 0
        For Each mod1 As Model In [Enum].GetValues(GetType(Model))
            If uxModels.SelectedIndex = i Then
                ' This is a new model of the chosen type. When any box does not hold a number it
                ' keeps the values SelectModel gave it.
                modTemp = Global.RalbeFen.GeoStatisticalTool.TheoreticalModel.SelectModel(mod1)
                If Validator.IsDouble(uxRangeMajor) AndAlso Validator.IsDouble(uxPartialSill) AndAlso Validator.IsDouble(uxNugget) Then
                    modTemp.Range = Convert.ToDouble(uxRangeMajor.Text)
                    modTemp.C1 = Convert.ToDouble(uxPartialSill.Text)
                    modTemp.C0 = Convert.ToDouble(uxNugget.Text)
                End If
            End If
            i += 1
        Next
    End Sub

    Private Sub uxRecalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Recalculate()
    End Sub

    Private Sub TheoreticalModelControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub uxAnositopy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Anysotropy = uxAnositopy.Checked
    End Sub

    Private Sub uxCalSill_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        uxPartialSill.Enabled = Not (uxCalSill.Checked)
    End Sub

    Private Sub uxCalNugget_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        uxNugget.Enabled = Not (uxCalNugget.Checked)
    End Sub

    Private Sub uxCalMajorRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        uxRangeMinor.Enabled = Not (uxCalMajorRange.Checked)
    End Sub

    Private Sub uxCalMinorRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        uxRangeMinor.Enabled = Not (uxCalMinorRange.Checked)
    End Sub

    Private Sub uxCalAzimuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        uxAzimuth.Enabled = Not (uxCalAzimuth.Checked)
    End Sub

#End Region

    ''' <summary>
    ''' Unlike the handler above, this one also raises ChangedAnisotropyParameter.
    ''' </summary>
    Private Sub uxAnositopy_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Anysotropy = uxAnositopy.Checked
        OnChangedAnisotropyParameter(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The event is raised after the model is updated, so listeners see the applied values.
    ''' </summary>
    Private Sub uxApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Update1()
        OnChangedAnisotropyParameter(EventArgs.Empty)
    End Sub

    Private Sub uxCalMajorRange_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        uxRangeMajor.Enabled = Not (uxCalMajorRange.Checked)
    End Sub
End Class
End Namespace
