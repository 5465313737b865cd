' Turns toolbar clicks into mode changes and actions on an assigned map display control.
' ButtonClick maps each button's position in ToolBar1 to one map setting or action. It keeps two
' button groups exclusive: the selection filter buttons at 10 to 12 and the selection mode buttons
' at 14 to 16. UpdateFindDrawingButtons lets the host push the mode group's state back from the
' map, with the ExternalCall flag raised while it runs. Printing is handed to the host through
' PrintTheMap.
Imports RalbeFen.Structures

Public Class ucMapToolbar


    ''' <summary>
    ''' Raised by the print button with no event arguments, so the host does the printing.
    ''' </summary>
    Public Event PrintTheMap(ByVal sender As Object, ByVal e As System.EventArgs)

#Region " Member Variables "

    Private mDestMapControl As RalbeFen.MapDisplayControl

    ''' <summary>
    ''' True only while UpdateFindDrawingButtons runs; while it is set, ButtonClick changes neither
    ''' the map nor the buttons.
    ''' </summary>
    Private ExternalCall As Boolean

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Must be assigned before any button is clicked, since ButtonClick uses it without checking
    ''' for Nothing.
    ''' </summary>
    Public Property DestMapControl() As RalbeFen.MapDisplayControl
        Get
            Return mDestMapControl
        End Get
        Set(ByVal Value As RalbeFen.MapDisplayControl)
            mDestMapControl = Value
        End Set
    End Property

#End Region

#Region " Private Methods "

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' Dispatch is by position, so reordering or inserting buttons in ToolBar1 shifts every
        ' case below.
        Dim btnIndex As Integer = ToolBar1.Buttons.IndexOf(e.Button)

        If ExternalCall = False Then

            Select Case btnIndex
                Case 0
                    ' Fits the whole map to the view, then redraws so the new scale shows at once.
                    mDestMapControl.ScaleToExtents()
                    mDestMapControl.DrawMap()

                Case 1
                    mDestMapControl.ZoomRectangle = True
                Case 2
                    mDestMapControl.ZoomInOnClick = True
                Case 3
                    mDestMapControl.ZoomOutOnClick = True
                Case 4
                    mDestMapControl.PanOnClick = True
                Case 5
                    mDestMapControl.SetFindDrawing = True
                Case 6
                    mDestMapControl.Measure = True
                Case 7
                    mDestMapControl.Profile = True

                Case 8
                    RaiseEvent PrintTheMap(Me, Nothing)
                    ' Repaints the map after the host's print handler returns.
                    DestMapControl.Invalidate()

                ' Buttons 10 to 12 act as one exclusive filter group. For example, clicking 11
                ' releases 10 and 12 and sets the filter to polygons.
                Case 10
                    ToolBar1.Buttons(11).Pushed = False
                    ToolBar1.Buttons(12).Pushed = False
                    mDestMapControl.SelectionFilter = ObjectSelectionFilter.Select_Lines
                Case 11
                    ToolBar1.Buttons(10).Pushed = False
                    ToolBar1.Buttons(12).Pushed = False
                    mDestMapControl.SelectionFilter = ObjectSelectionFilter.Select_Polygons
                Case 12
                    ToolBar1.Buttons(10).Pushed = False
                    ToolBar1.Buttons(11).Pushed = False
                    mDestMapControl.SelectionFilter = ObjectSelectionFilter.Select_Points
                ' Buttons 14 to 16 form an exclusive selection mode group. Find-drawing is set to
                ' the clicked button's Pushed value, so the mode changes even when that value
                ' turns find-drawing off.
                Case 14
                    ToolBar1.Buttons(15).Pushed = False
                    ToolBar1.Buttons(16).Pushed = False
                    mDestMapControl.SelectionMode = ObjectSelectionOperator.SelectMode_Replace
                    mDestMapControl.SetFindDrawing = e.Button.Pushed
                Case 15
                    ToolBar1.Buttons(14).Pushed = False
                    ToolBar1.Buttons(16).Pushed = False
                    mDestMapControl.SelectionMode = ObjectSelectionOperator.SelectMode_Add
                    mDestMapControl.SetFindDrawing = e.Button.Pushed
                Case 16
                    ToolBar1.Buttons(14).Pushed = False
                    ToolBar1.Buttons(15).Pushed = False
                    mDestMapControl.SelectionMode = ObjectSelectionOperator.SelectMode_Subtract
                    mDestMapControl.SetFindDrawing = e.Button.Pushed

                Case 17
                    mDestMapControl.ClearSelectedObjects()
                    mDestMapControl.ClearSelectedObjectCollection()

                Case 19
                Case 20
                    mDestMapControl.SelectByRectangle = True
                Case 21
                Case 22

            End Select
        End If

    End Sub

#End Region

#Region " Public Methods "

    Public WriteOnly Property ShowProfile() As Boolean
        Set(ByVal Value As Boolean)
            btnProfile.Visible = Value
        End Set
    End Property

    Public WriteOnly Property ShowPrint() As Boolean
        Set(ByVal Value As Boolean)
            btnPrint.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors a find-drawing state set elsewhere onto buttons 14 to 16. With find-drawing on, only
    ''' the button for the given mode is pushed. A mode outside the three cases leaves the buttons
    ''' as they were.
    ''' </summary>
    Public Sub UpdateFindDrawingButtons(ByVal FindDrawingOn As Boolean, ByVal SelectionMode As ObjectSelectionOperator)

        ExternalCall = True

        If FindDrawingOn = True Then
            Select Case SelectionMode
                Case ObjectSelectionOperator.SelectMode_Replace
                    ToolBar1.Buttons(14).Pushed = True
                    ToolBar1.Buttons(15).Pushed = False
                    ToolBar1.Buttons(16).Pushed = False
                Case ObjectSelectionOperator.SelectMode_Add
                    ToolBar1.Buttons(14).Pushed = False
                    ToolBar1.Buttons(15).Pushed = True
                    ToolBar1.Buttons(16).Pushed = False
                Case ObjectSelectionOperator.SelectMode_Subtract
                    ToolBar1.Buttons(14).Pushed = False
                    ToolBar1.Buttons(15).Pushed = False
                    ToolBar1.Buttons(16).Pushed = True
            End Select
        Else
            ' With find-drawing off, all three mode buttons are released whatever the mode is.
            ToolBar1.Buttons(14).Pushed = False
            ToolBar1.Buttons(15).Pushed = False
            ToolBar1.Buttons(16).Pushed = False

        End If

        ' Cleared at the end so that later user clicks are handled again.
        ExternalCall = False

    End Sub
#End Region

End Class
