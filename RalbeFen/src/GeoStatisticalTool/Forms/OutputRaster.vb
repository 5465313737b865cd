' Collects raster output settings for a caller: the folder path, output name and two pixel-size
' values are read and written directly as the text of the boxes, while the layer name and extents
' are only held in fields. Two public methods switch the control to a reduced layout that hides
' the path, name, extension and first pixel-size inputs and relabels the create button. The folder
' button fills the path box, and a double-click counter on a label can reveal the pixel-size box
' again.
Namespace GeoStatisticalTool.Forms
Public Class OutputRaster
    Inherits System.Windows.Forms.UserControl

#Region "Private Variables"

    Private m_map As MapDisplayControl
    Private m_ext As Extents
    Private m_nameLayer As String
#End Region

#Region "Properties"
    Public Property NameLayer As String
        Get
            Return m_nameLayer
        End Get
        Set(ByVal value As String)
            m_nameLayer = value
        End Set
    End Property

    Public Property Ext() As Extents
        Get
            Return m_ext
        End Get
        Set(ByVal value As Extents)
            m_ext = value
        End Set
    End Property

    ''' <summary>
    ''' These values are the raw text of the boxes, so any parsing or validation is up to the
    ''' caller.
    ''' </summary>
    Public Property NameOutput() As String
        Get
            Return Me.uxName.Text
        End Get
        Set(ByVal value As String)
            Me.uxName.Text = value
        End Set
    End Property

    Public Property Path() As String
        Get
            Return Me.uxPathFile.Text
        End Get
        Set(ByVal value As String)
            Me.uxPathFile.Text = value
        End Set
    End Property

    Public Property Pixel() As String
        Get
            Return Me.uxPixelSize.Text
        End Get
        Set(ByVal value As String)
            Me.uxPixelSize.Text = value
        End Set
    End Property
    ''' <summary>
    ''' This wraps PixelSize2, a separate box from the one behind Pixel, and the reduced layout does
    ''' not hide it.
    ''' </summary>
    Public Property OutputPixelSize() As String
        Get
            Return Me.PixelSize2.Text
        End Get
        Set(ByVal value As String)
            Me.PixelSize2.Text = value
        End Set
    End Property
#End Region

#Region "Commands"

    Public Sub New()
        MyBase.New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Configure output
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConfigureOutput()
        ' Does exactly the same steps as OutputParameter, so calling either one gives the same
        ' layout.
        Me.uxCreate.Text = "Associate field"
        Me.label9.Visible = False
        Me.label10.Visible = False
        Me.label11.Visible = False
        Me.uxPathFile.Visible = False
        Me.uxSave.Visible = False
        Me.uxName.Visible = False
        Me.uxExtension.Visible = False
        Me.uxPixelSize.Visible = False
    End Sub
    ''' <summary>
    ''' Set Output Configuration
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OutputParameter()
        Me.uxCreate.Text = "Associate field"
        Me.label9.Visible = False
        Me.label10.Visible = False
        Me.label11.Visible = False
        Me.uxPathFile.Visible = False
        Me.uxSave.Visible = False
        Me.uxName.Visible = False
        Me.uxExtension.Visible = False
        Me.uxPixelSize.Visible = False
    End Sub

    ''' <summary>
    ''' Choose folder
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub uxSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uxSave.Click

        Dim browseFolder As New FolderBrowserDialog
        browseFolder.Description = "Select folder where it will store the interpolation"
        ' The dialog opens at whatever the path box currently holds.
        browseFolder.SelectedPath = Me.Path
        browseFolder.ShowNewFolderButton = False
        If browseFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A trailing backslash is appended so a file name can be joined straight onto Path.
            Me.uxPathFile.Text = browseFolder.SelectedPath & "\"
        End If
    End Sub
    ''' <summary>
    ''' Counts double-clicks on label11 and keeps its value for the life of the control.
    ''' </summary>
    Dim count As Integer = 0
    ''' <summary>
    ''' Raster output size
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub uxPixelSize_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label11.DoubleClick
        ' The test runs before the increment, so only the fourth double-click (count goes 0, 1, 2,
        ' 3) shows the box and Label1. After that count stays above 3, and later double-clicks do
        ' nothing.
        If count = 3 Then
            Me.uxPixelSize.Visible = True
            Me.Label1.Visible = True
        End If
        count += 1
    End Sub

#End Region

End Class
End Namespace
