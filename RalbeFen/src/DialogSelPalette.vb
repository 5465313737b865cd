' Lists the .COL_TAB palette files in CommonFunctions.mPalPath and applies the chosen one to a
' raster on a MapDisplayControl. InitMapLink must run before the list is used, because both list
' handlers and Button1 rely on the map and raster name it stores. Selecting a name loads that
' palette for the raster and redraws the map. Button1 saves the raster's bitmap changes to its
' source file.
Option Compare Text
Imports System.IO
Public Class DialogSelPalette
    Dim DI As DirectoryInfo
    Dim Pals() As FileInfo
    Dim X As Integer
    Dim DestMapLink As MapDisplayControl
    Dim DestRaster As String
    Sub InitMapLink(ByVal DestMap As MapDisplayControl, ByVal DestRasterIn As String)
        DestMapLink = DestMap
        DestRaster = DestRasterIn
    End Sub
    Private Sub frmSelPalette_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DI = New DirectoryInfo(CommonFunctions.mPalPath)
        If DI.Exists = True Then
            Pals = DI.GetFiles()
            Me.ListBox1.BeginUpdate()
            For X = 0 To Pals.Length - 1
                ' Option Compare Text makes this comparison case-insensitive, so .col_tab files
                ' also match.
                If Pals(X).Extension = ".COL_TAB" Then
                    Me.ListBox1.Items.Add(System.IO.Path.GetFileNameWithoutExtension(Pals(X).Name))
                End If
            Next
            Me.ListBox1.EndUpdate()
        Else
            ' A missing palette folder is created, and the list stays empty.
            DI.Create()
        End If
    End Sub

    Private Sub ListBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.Click
        Dim IDX As Integer
        IDX = ListBox1.SelectedIndex
        If IDX < 0 Then Exit Sub
        Dim pal As String
        Dim fname As String
        fname = Convert.ToString(ListBox1.Items(IDX))
        If fname <> "" Then
            ' The extension stripped for display is added back to form the palette file name.
            pal = fname + ".COL_TAB"
            DestMapLink.LoadColorPalette(pal, DestRaster)
            DestMapLink.DrawMap()
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim LayerTemp As GK_RasterLayer
        LayerTemp = DestMapLink.GetCopyOfRaster(DestRaster)
        LayerTemp.SaveBitmapChangesToFile(DestRaster, LayerTemp.RasterSource)
    End Sub
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim IDX As Integer
        IDX = ListBox1.SelectedIndex
        Dim pal As String
        Dim fname As String
        fname = Convert.ToString(ListBox1.Items(IDX))
        If fname <> "" Then
            pal = fname + ".COL_TAB"
            DestMapLink.LoadColorPalette(pal, DestRaster)
            DestMapLink.DrawMap()
        End If
    End Sub
End Class
