' Runs an ordinary kriging workflow on one numeric attribute of a map point layer and writes the
' result as a grid. Loading the form lists the layer's fields, and picking one builds the
' configuration, loads the data and calls StartKriging. StartKriging builds lag statistics,
' anisotropy, the semivariogram plot, a default model, the search neighbourhood and
' cross-validation, in that order. Later changes to lag, anisotropy, model or search settings
' redraw the plot and rerun cross-validation. The Create Grid button runs a BackgroundWorker that
' writes a .grd file beside the source layer and loads it into the map, using the extent that
' cross-validation stored in ext.
Option Compare Text

Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports RalbeFen.GK_RasterLayer
Imports RalbeFen.GK_DrawingLayer


Namespace GeoStatisticalTool
    Public Class frmKriging

        ''' <summary>
        ''' Source points; set by the map-aware constructor or the PointLayer property, and Nothing
        ''' when the parameterless constructor is used alone.
        ''' </summary>
        Private _PointLayer As GK_DrawingLayer

        ''' <summary>
        ''' Configuration shared by every step; it is created on the first field selection and
        ''' reused afterwards.
        ''' </summary>
        Private m_env As ConfigurationMethod
        Private m_OutputParameters As Boolean

        ''' <summary>
        ''' Stays Nothing with the parameterless constructor, so the configuration and grid loading
        ''' then receive no map.
        ''' </summary>
        Dim map As MapDisplayControl = Nothing


        Dim graphicSemivariogram As GraphicSemivariogram
        Dim spatial As SpatialContinuity
        Dim anisotropy As AnisotropyValues

        ''' <summary>
        ''' Default theoretical model; it stays Nothing until StartKriging runs, which
        ''' GetTheoreticalModelParameters uses to detect that no model exists yet.
        ''' </summary>
        Dim theoretical As TheoreticalModel

        ''' <summary>
        ''' Kriging engine that receives every model change, cross-validation request and surface
        ''' request.
        ''' </summary>
        Dim _trend As IInterpolator
        Dim dataK As IKriging
        Dim theoreticalAniso As TheoreticalModelAnisotropy

        ''' <summary>
        ''' Captured in CreateCrossValidation and reused for sizing the progress bar and for the
        ''' surface extent.
        ''' </summary>
        Dim ext As Extents

        ''' <summary>
        ''' Assigned on the worker thread by PerformBWwork and read on completion to add the grid to
        ''' the map.
        ''' </summary>
        Dim newGrid As GK_RasterLayer = Nothing
        ''' <summary>
        ''' Folder of the point layer; the grid file is written there.
        ''' </summary>
        Dim OutPutPath As String

        ''' <summary>
        ''' Output grid name; for a layer "wells.shp" and field "Depth" it is "wells_Depth_Kriging".
        ''' </summary>
        Dim CurrLayer As String

        Property env() As ConfigurationMethod
            Get
                Return m_env
            End Get
            Set(ByVal value As ConfigurationMethod)
                m_env = value

            End Set
        End Property
        Property PointLayer() As GK_DrawingLayer
            Get
                Return _PointLayer
            End Get
            Set(ByVal value As GK_DrawingLayer)
                _PointLayer = value
            End Set
        End Property
        Property OutputParameters() As Boolean
            Get
                Return m_OutputParameters
            End Get

            Set(ByVal value As Boolean)
                m_OutputParameters = value
            End Set
        End Property
        Sub New()
            ' This call is required by the designer.
            InitializeComponent()

        End Sub
        ''' <summary>
        ''' The layer is fetched before InitializeComponent, so _PointLayer is ready when the Load
        ''' handler runs.
        ''' </summary>
        Sub New(ByVal mapDisplay As MapDisplayControl, ByVal activelayer As String)

            map = mapDisplay
            _PointLayer = map.GetAccessToDrawing(activelayer)

            ' This call is required by the designer.
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Returns seven values: model code, major range, sill, nugget, two zeros, then the data
        ''' mean; for a Spherical model with range 500, sill 2 and nugget 0.1 that is {3, 500, 2,
        ''' 0.1, 0, 0, mean}. Model codes are Circular 0, Exponential 1, Gaussian 2 and Spherical 3,
        ''' and any other name keeps 1. Name tests ignore case because of Option Compare Text.
        ''' Range, sill and nugget are parsed from the control's text, so non-numeric text throws.
        ''' </summary>
        Public Function GetTheoreticalModelParameters() As Double()
            If theoretical Is Nothing Then
                Return Nothing
            End If
            Dim valModel As Double = 1
            If TheoreticalModelControl1.KrigingModel.Name = "Circular" Then
                valModel = 0
            End If
            If TheoreticalModelControl1.KrigingModel.Name = "Exponential" Then
                valModel = 1
            End If
            If TheoreticalModelControl1.KrigingModel.Name = "Gaussian" Then
                valModel = 2
            End If
            If TheoreticalModelControl1.KrigingModel.Name = "Spherical" Then
                valModel = 3
            End If
            Dim parameters As Double() = New Double() {valModel, Convert.ToDouble(TheoreticalModelControl1.MajorRange), Convert.ToDouble(TheoreticalModelControl1.Sill), Convert.ToDouble(TheoreticalModelControl1.Nugget), 0, 0, env.MeanValue}

            Return parameters
        End Function


        Private Sub Interpolators_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
            ProgressTextbox.Clear()


            ' Without a point layer the field list is left as the designer built it.
            If _PointLayer IsNot Nothing Then
                OutPutPath = IO.Path.GetDirectoryName(_PointLayer.LayerName)
                ListView1.Items.Clear()
                Dim dt As DataTable = PointLayer.LayerDataTable
                AddProgress("Getting fields of this layer")
                For y As Integer = 0 To dt.Columns.Count - 1
                    Dim fieldName As String = dt.Columns(y).ColumnName
                    ListView1.Items.Add(fieldName)
                Next
                ListView1.Enabled = True
            End If

        End Sub
        Private Sub FieldsCombobox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
            ' SelectedIndexChanged also fires when the selection is cleared, so an empty selection
            ' stops here.
            If ListView1.SelectedItems.Count = 0 Then Return
            ProgressTextbox.Clear()

            ' These four settings are fixed: ordinary kriging of a prediction map with no
            ' transformation and no trend.
            Dim method As String = "Ordinary Kriging"
            Dim action As String = "Prediction Map"
            Dim trans As String = "None"
            Dim trend As String = "None"

            ' The field chosen in the list is the one kriged.
            Dim fil As String = ListView1.SelectedItems(0).Text

            If env Is Nothing Then
                env = New ConfigurationMethod(map, method, action, _PointLayer.LayerName, fil, trans, trend)
            Else
                ' An existing configuration is updated in place rather than replaced.
                env.SetParameters(map, method, action, _PointLayer.LayerName, fil, trans, trend)
            End If

            SelectorMethodProcedure()
        End Sub
        Private Sub SelectorMethodProcedure()

            ' In VB a Nothing string compares equal to "", so the first test already rejects both.
            If env.Field <> "" AndAlso env.Field IsNot Nothing Then

                ' Kriging starts only if the data loads; UpdateWorkField gets 0 for untransformed
                ' data and 1 for transformed data, and a non-"None" trend matches neither branch.
                If env.Load() Then

                    If env.Transformation = "None" AndAlso env.Trend = "None" Then
                        env.UpdateWorkField(0)
                        Me.StartKriging()
                    End If

                    If env.Transformation <> "None" AndAlso env.Trend = "None" Then
                        env.UpdateWorkField(1)
                        Me.StartKriging()
                    End If

                End If

            End If
            uxOutputInterpolation.DataSource = env.Data.LayerDataTable

        End Sub
        Private Sub StartKriging()

            ' dataK is created only for the ordinary method, which the field handler always sets.
            If env.Method = "Ordinary Kriging" Then
                dataK = New Kriging(env.Data, KrigingType.OrdinaryKriging)
            End If

            AddProgress("Calculating Distances/Lag")
            ' Spatial continuity is computed from the engine's data source, and anisotropy and
            ' both plots are derived from it, so this object must exist first.
            spatial = New SpatialContinuity(dataK.GetDataSource)

            anisotropy = New AnisotropyValues(spatial)
            AnisotropyControl1.SetAnisotropy(anisotropy)
            AddHandler spatial.ChangedLagParameter, AddressOf Spatial_ChangedLagParameter
            AddHandler anisotropy.ChangedAnisotropyParameter, AddressOf Spatial_ChangedAnisotropyParameter

            Me.uxLag.Spatial = spatial
            Me.uxLag.NumberOfLags = spatial.NumberOfLags.ToString
            Me.uxLag.LagSize = spatial.LagSize.ToString
            Me.uxLag.Tolerance = spatial.LagValue.tolerance.ToString
            Me.uxLag.EnableUpdateLag()

            graphicSemivariogram = New GraphicSemivariogram(spatial)

            theoretical = New TheoreticalModel(spatial)
            Dim bm As Bitmap = graphicSemivariogram.CreateGraphicPar(theoretical.GetFunctionDefault)

            Me.pictureBox1.Image = bm

            ' The model must be in the control before CreateSearchNeighborhodAnalysis, which reads
            ' its ranges back from it.
            TheoreticalModelControl1.TheoreticalModel = theoretical


            AddHandler theoretical.ChangedKriginParameter, AddressOf theoretical_ChangedKriginParameter
            AddHandler TheoreticalModelControl1.ChangedAnisotropyParameter, AddressOf theoreticalModelControl1_ChangedAnisotropyParameter
            CreateSearchNeighborhodAnalysis()

            AddProgress("Cross Validating")
            CreateCrossValidation()
            AddProgress("Recalculating Model: " + TheoreticalModelControl1.KrigingModel.ModelType.ToString)
            ' Cross-validation runs once with the default model before the control refits it.
            TheoreticalModelControl1.Recalculate()
            AddProgress("Ready to Create Grid")

        End Sub
        Private Sub theoreticalModelControl1_ChangedAnisotropyParameter(sender As Object, e As EventArgs)
            If Me.TheoreticalModelControl1.Anysotropy = True Then
                ' Works on clones of the current model and anisotropy, then writes the fitted
                ' major range, minor range and azimuth back to the control as text.
                theoreticalAniso = New TheoreticalModelAnisotropy(CType(theoretical.Clone, TheoreticalModel), CType(anisotropy.Clone, AnisotropyValues))
                TheoreticalModelControl1.MajorRange = theoreticalAniso.GetMajorRange().ToString
                TheoreticalModelControl1.MinorRange = theoreticalAniso.GetMinorRange.ToString
                TheoreticalModelControl1.Azimuth = theoreticalAniso.GetAzimuth.ToString
                CreateCrossValidation()
            End If
        End Sub
        Private Sub Spatial_ChangedAnisotropyParameter(sender As Object, e As EventArgs)
            ' The plot switches to the directional semivariogram and redraws with the model the
            ' control shows now.
            graphicSemivariogram.Spatial = anisotropy
            Dim bm As Bitmap = graphicSemivariogram.CreateGraphicPar(TheoreticalModelControl1.TheoreticalModel.KrigingModel)
            pictureBox1.Image = bm
            CreateCrossValidation()
        End Sub
        Private Sub theoretical_ChangedKriginParameter(sender As Object, e As EventArgs)
            Dim bm As Bitmap = graphicSemivariogram.CreateGraphicPar(TheoreticalModelControl1.TheoreticalModel.KrigingModel)
            pictureBox1.Image = bm
            CreateCrossValidation()
        End Sub
        Private Sub Spatial_ChangedLagParameter(sender As Object, e As EventArgs)

            ' After a lag change, the plot and the model both use the recomputed lag statistics,
            ' and the plot is redrawn from the model's default function.
            graphicSemivariogram.Spatial = spatial
            theoretical.Spatial = spatial

            Dim bm As Bitmap = graphicSemivariogram.CreateGraphicPar(theoretical.GetFunctionDefault)
            Me.pictureBox1.Image = bm

            ' The model is reassigned so the control picks up the new lags.
            TheoreticalModelControl1.TheoreticalModel = theoretical

            CreateCrossValidation()
        End Sub

        Private Sub CreateSearchNeighborhodAnalysis()

            ' An empty minor range reuses the major range, and an empty azimuth becomes 0, so a
            ' missing anisotropy fit gives a circular search; for example, major "1200" and minor
            ' "" give 1200 and 1200 at azimuth 0.
            uxSearchNeighborhoodControl1.MajorR = Convert.ToDouble(TheoreticalModelControl1.MajorRange)
            If TheoreticalModelControl1.MinorRange <> "" Then
                uxSearchNeighborhoodControl1.MinorR = Convert.ToDouble(TheoreticalModelControl1.MinorRange)
            Else
                uxSearchNeighborhoodControl1.MinorR = Convert.ToDouble(TheoreticalModelControl1.MajorRange)
            End If
            uxSearchNeighborhoodControl1.Type = RalbeFen.GeoStatisticalTool.Forms.SearchNeighborhoodEnum.Standard
            If TheoreticalModelControl1.Azimuth <> "" Then
                uxSearchNeighborhoodControl1.Az = Convert.ToDouble(TheoreticalModelControl1.Azimuth)
            Else
                uxSearchNeighborhoodControl1.Az = 0
            End If

            ' The engine's search object is oriented first, then handed to the control to display
            ' and edit.
            dataK.GetSearch.SetAniso(uxSearchNeighborhoodControl1.Az, uxSearchNeighborhoodControl1.MinorR, uxSearchNeighborhoodControl1.MajorR)
            uxSearchNeighborhoodControl1.SetSearch(dataK.GetSearch)

            AddHandler uxSearchNeighborhoodControl1.ChangedParameters, AddressOf uxSearchNeighborhoodControl1_ChangedParameters

            ' Apply starts disabled until the user changes a search parameter.
            uxSearchNeighborhoodControl1.EnableApply(False)

            InterpolatePrevious()

        End Sub
        Private Sub uxSearchNeighborhoodControl1_ChangedParameters(sender As Object, e As EventArgs)
            RecalculatePoint()
            CreateCrossValidation()
        End Sub


        Private Sub RecalculatePoint()

        End Sub
        Private Sub uxKrigingInterpo_ChangedCoordinate(sender As Object, e As EventArgs)

        End Sub
        Private Sub uxPredictedValue1_ChangedCoordinate(sender As Object, e As EventArgs)
            RecalculatePoint()
        End Sub

        Private Sub InterpolatePrevious()
            InsertKriginSurfaceInMap()
        End Sub



        Private Sub InsertKriginSurfaceInMap()

            ' The engine is kept on the same model that cross-validation uses.
            dataK.SetKrigingModel(theoretical.KrigingModel)
            Dim res As Double = env.Data.LayerExtents.Width / 30

        End Sub
        Private Sub CreateCrossValidation()

            ' The labels do not follow index order: errors(1) is shown as the mean and errors(0)
            ' as the RMS. The array must hold at least five values.
            ' The model the controls show now (it is replaced on each fit) is the one validated.
            dataK.SetKrigingModel(theoretical.KrigingModel)
            Dim errors As Double() = dataK.CrossValidation
            ' The extent is refreshed on every validation, so grid creation uses the current data
            ' extent.
            ext = env.Data.LayerExtents
            ' The integer 1 is converted to the text "1", and FindString picks the first item
            ' starting with it; when no item matches it returns -1, which clears the selection.
            ComboBoxPixRes.SelectedIndex = ComboBoxPixRes.FindString(1)
            If TextBoxKrigingRes.Text = "" Then

                ' 30 is converted to the text "30", the default kriging resolution that
                ' PerformBWwork parses later.
                TextBoxKrigingRes.Text = 30
            End If

            uxErrorResult.Text = String.Format("   Statistical Error" + vbCrLf + vbCrLf + _
                                               "            Mean prediction errors           :{1}" + vbCrLf + _
                                               "            RMS prediction errors              :{0}" + vbCrLf + _
                                               "            Average kriging standar error      :{2}" + vbCrLf + _
                                               "            Mean standardized prediction errors:{3}" + vbCrLf + _
                                               "            RMS standardized prediction errors :{4}" + vbCrLf + _
                                            "            ", errors(0), errors(1), errors(2), errors(3), errors(4))


            UpdataCrossValidationRegression("Measured", "Predicted", "Cross Validation", 0, 1)

        End Sub

        ''' <summary>
        ''' Rebuilds the predicted table from the data and check data with the current engine, trend
        ''' and transformation, then fits fieldX against fieldY. The text is "fieldX = vals(1) +
        ''' vals(0)*fieldY r= vals(2)", rounded to three places; for vals {0.9, 1.5, 0.95} it reads
        ''' "Measured = 1.5 + 0.9*Predicted r= 0.95".
        ''' </summary>
        Private Sub UpdataCrossValidationRegression(ByVal fieldX As String, ByVal fieldY As String, ByVal title As String, ByVal indexListOfValuesX As Integer, ByVal indexListOfValuesY As Integer)

            Dim cv As New CalculateErrorsCrossValidation(Me.env.Data, Me.env.CheckData)

            cv.UpdatePredictedTable(dataK, env.Trend, env.Transformation)
            Dim vals As Double() = cv.CrossValidationRegression(fieldX, fieldY)

            Dim max As Double = dataK.GetMaxValuesZ()(1)


            uxRegression.Text = String.Format(fieldX + " = {1} + {0}*" + fieldY + " r= {2}", Math.Round(vals(0), 3), Math.Round(vals(1), 3), Math.Round(vals(2), 3))


            If title = "Cross Validation" Then
            End If


        End Sub

        Private Sub uxClose_Click(sender As System.Object, e As System.EventArgs)
            Me.Close()
        End Sub

        Private Sub ButtonCreateGrid_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCreateGrid.Click
            ' Grids the current model over the layer's extent in the background; the worker's
            ' completion adds the grid to the map.
            If dataK Is Nothing Then Return
            ' The grid uses the model the control shows, which may differ from the one
            ' cross-validation last used.
            dataK.SetKrigingModel(TheoreticalModelControl1.KrigingModel)
            CurrLayer = IO.Path.GetFileNameWithoutExtension(_PointLayer.LayerName) & "_" & env.Field & "_Kriging"
            ' The worker is created once and reused by later clicks.
            If _bw Is Nothing Then InitBW()
            Me.Cursor = Cursors.WaitCursor
            ' Needs ext and a numeric pixel-resolution combo, both set by cross-validation.
            SetupProgressbar("Creating Surface")
            ' Clicking again while the worker is busy requests cancellation instead of starting a
            ' second run.
            RunOrCancelBW()
        End Sub

        Private Sub uxError_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles uxError.CheckedChanged
            ' Only checking the box redraws the regression; unchecking it leaves the last text in
            ' place.
            If uxError.Checked = True Then
                UpdataCrossValidationRegression("Measured", "Error", "Error", 0, 2)
            End If

        End Sub

        Private Sub uxStdError_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles uxStdError.CheckedChanged

            If uxStdError.Checked = True Then

                UpdataCrossValidationRegression("Measured", "StdError", "Standard Error", 0, 3)
            End If

        End Sub


        Private Sub uxShowSearchDirection_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles uxShowSearchDirection.CheckedChanged
            AnisotropyControl1.Visible = uxShowSearchDirection.Checked
            ' Checked shows the directional semivariogram held by anisotropy; unchecked returns to
            ' the all-direction one.
            If uxShowSearchDirection.Checked = True Then

                graphicSemivariogram.Spatial = anisotropy
            Else
                graphicSemivariogram.Spatial = spatial
            End If

            Dim bm As Bitmap = graphicSemivariogram.CreateGraphicPar(TheoreticalModelControl1.TheoreticalModel.KrigingModel)

            pictureBox1.Image = bm
        End Sub

        Private Sub TabItem2_Click(sender As Object, e As EventArgs) Handles TabItem2.Click
            Me.Width = 693
        End Sub

        Private Sub TabItem4_Click(sender As Object, e As EventArgs) Handles TabItem4.Click
            Me.Width = 472
        End Sub

        Private Sub TabItem1_Click(sender As Object, e As EventArgs) Handles TabItem1.Click
            Me.Width = 454
        End Sub

#Region "Progress Bar"
        Private Sub AddProgress(ByVal line As String)
            ' Each line is stamped with the local time; DoEvents pumps pending messages so the
            ' text appears during long synchronous steps, which also lets other UI events run
            ' before it returns.
            ProgressTextbox.AppendText(String.Format("{0} {1} {2}", DateTime.Now.ToLongTimeString, line, Environment.NewLine))
            Application.DoEvents()

        End Sub
        Public Sub ProgressbarEnd(ByVal label As String)
            Me.ProgressLabel.Text = label
            ' Filling the bar to Maximum marks the end of the run, whatever the outcome.
            Me.progressBar1.Value = Me.progressBar1.Maximum
            AddProgress(label)
        End Sub
        Private Sub ProgressbarPerformStep(Optional ByVal label As String = Nothing)
            ' The default Nothing compares equal to String.Empty in VB, so calls without a label
            ' keep the current text.
            If label <> String.Empty Then Me.ProgressLabel.Text = label
            Me.progressBar1.PerformStep()
            Application.DoEvents()
        End Sub
        ''' <summary>
        ''' Sizes the bar to the number of grid columns plus 100; a width of 3000 at resolution 10
        ''' gives 300 + 100 = 400 steps. Convert.ToInt32 rounds to the nearest integer, with halves
        ''' going to the even value.
        ''' </summary>
        Public Sub SetupProgressbar(ByVal label As String)
            Dim min As Integer = 1
            Dim w As Double = Math.Abs(ext.LowerRightX - ext.UpperLeftX)
            Dim pixres As Double = Convert.ToDouble(ComboBoxPixRes.Text)
            Dim val As Integer = Convert.ToInt32(w / pixres) + 100
            SetupProgressbar(label, min, val, 1)
        End Sub
        Private Sub SetupProgressbar(ByVal label As String, ByVal min As Integer, ByVal max As Integer, ByVal [step] As Integer)
            Me.ProgressLabel.Text = label
            Me.ProgressLabel.Visible = True
            Me.progressBar1.Minimum = min
            Me.progressBar1.Maximum = max
            Me.progressBar1.Step = [step]
            Me.progressBar1.Value = min
            Me.progressBar1.Visible = True
            AddProgress(label)

        End Sub


#End Region


#Region "BW"

        Dim _bw As BackgroundWorker
        ''' <summary>
        ''' Runs on the worker thread; a cancellation requested before the work begins skips the
        ''' surface entirely.
        ''' </summary>
        Private Sub BwDoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
            Dim worker = TryCast(sender, BackgroundWorker)
            If worker Is Nothing Then
                Return
            End If

            If (worker.CancellationPending = True) Then
                e.Cancel = True
            Else
                PerformBWwork(e)
            End If
        End Sub

        Private Sub BwProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
            ' Each progress report advances the bar by one step.
            Me.progressBar1.PerformStep()
        End Sub

        Private Sub BwRunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)

            Me.Cursor = Cursors.Default
            ' An error is checked first, then cancellation; only a successful run goes on to load
            ' the grid.
            If e.Error IsNot Nothing Then
                ProgressbarEnd("The surface could not be created: " + e.Error.Message)
                Return
            End If
            If e.Cancelled Then
                ProgressbarEnd("The surface creation was cancelled.")
                Return
            End If
            ProgressbarEnd("The surface was created succesfully.")
            AddProgress("Adding Layer to Map")
            Dim tocStr As String
            Dim lyrSource As RalbeFen.Structures.LayerSource
            Dim exist As Integer
            If newGrid Is Nothing = False Then
                tocStr = ""
                Try
                    ' A return of -1 means the layer is not in the map yet, so a grid that is
                    ' already loaded is not added twice.
                    exist = map.GetLayerInfo(newGrid.LayerName, tocStr, lyrSource)
                    If exist = -1 Then
                        Cursor.Current = Cursors.WaitCursor
                        map.LoadSurferGrid(newGrid.LayerName)
                        ' An unscaled map is first scaled to the layer extents so the new grid is
                        ' in view.
                        If map.IsMapScaled = True Then
                            map.DrawMap()
                        Else
                            map.ScaleToExtents()
                            map.DrawMap()
                        End If
                        Cursor.Current = Cursors.Default
                    End If


                Catch ex As Exception
                    ' Any load or draw failure ends in this message, and the grid file stays on
                    ' disk.
                    MessageBox.Show("Could not load layer")
                End Try
            End If


        End Sub

        Private Sub RunOrCancelBW()
            ' determine if we are busy or not
            If (Not _bw.IsBusy = True) Then
                ' not busy, can run
                _bw.RunWorkerAsync()
            Else
                ' busy, request cancellation
                _bw.CancelAsync()
            End If
        End Sub

        ''' <summary>
        ''' Runs on the worker thread, so both resolution texts are read through Invoke on the UI
        ''' thread.
        ''' </summary>
        Private Sub PerformBWwork(e As DoWorkEventArgs)
            Dim pixresG As Double = Convert.ToDouble(Me.Invoke(New Func(Of String)(Function() ComboBoxPixRes.Text)))
            Dim pixres As Double = Convert.ToDouble(Me.Invoke(New Func(Of String)(Function() TextBoxKrigingRes.Text)))
            ' The text-box resolution goes first and the combo resolution second; the worker
            ' itself is passed as the last argument.
            newGrid = dataK.Surface(ext, _
                                    pixres, pixresG, CommonFunctions.mUTMZone, -32768, IO.Path.Combine(OutPutPath, CurrLayer + ".grd"), _bw)
            ' Records a cancellation requested during Surface, so the completion handler sees
            ' Cancelled and skips loading.
            e.Cancel = _bw.CancellationPending
        End Sub

        Private Sub InitBW()

            ' Both flags are required: ReportProgress throws without WorkerReportsProgress, and
            ' CancelAsync throws without WorkerSupportsCancellation.
            _bw = New BackgroundWorker With {.WorkerSupportsCancellation = True, .WorkerReportsProgress = True}


            AddHandler _bw.DoWork, AddressOf BwDoWork
            AddHandler _bw.RunWorkerCompleted, AddressOf BwRunWorkerCompleted
            AddHandler _bw.ProgressChanged, AddressOf BwProgressChanged


        End Sub



#End Region


    End Class
End Namespace
