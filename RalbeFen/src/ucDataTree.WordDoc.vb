' Menu handling on the data tree that makes sure a field's Word document exists and then opens it.
' The click handler builds the path to Field.docx in the current field folder. Only when that file
' is missing does it call OpenWordDoc to write a new document holding a single heading line. The
' file is then handed to the shell to open.
Imports System.IO
Imports BitMiracle.LibTiff.Classic
Imports DevComponents.DotNetBar
Imports RalbeFen.Structures
Imports GK_GDAL
Imports System.Text
Imports RalbeFen.GK_Core_Functions
Imports Qios.DevSuite.Components
Imports DevComponents.DotNetBar.Rendering
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Linq

Imports System.Threading.Thread
Imports RalbeFen.Structures.EnumDataType
Imports RalbeFen.Structures.EnumObjectType

Partial Public Class ucDataTree
    Inherits System.Windows.Forms.UserControl

#Region "Events"
    ''' <summary>
    ''' Handler signatures for the events this control raises; each passes the selected item or
    ''' layer name as a string.
    ''' </summary>
    Public Delegate Sub CreateGridFromPointsEventHandler(ByVal SelectedItem As String)

    Public Delegate Sub CreateGridFromPolygonsEventHandler(ByVal SelectedItem As String)

    Public Delegate Sub LayerAddedEventHandler(ByVal LayerName As String)

    Public Delegate Sub LayerRemovedEventHandler(ByVal LayerName As String)

    Public Delegate Sub OpenAgriImagisEventHandler(ByVal Client As String, ByVal Grower As String, ByVal Farm As String, ByVal Field As String, ByVal SHPFile As String, ByVal OutPath As String)

    Public Delegate Sub SelectedItemChangedEventHandler(ByVal SelectedItem As String, ByVal SelTag As Structures.LayerSource)
#End Region


    Private Sub ToolStripMenuFieldDoc_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuFieldDoc.Click
        Dim filename As String = Path.Combine(CommonFunctions.mFieldFolder, "Field.docx")
        Dim fi As New FileInfo(filename)

        ' An existing Field.docx is never overwritten, so notes already written in it are kept.
        If fi.Exists = False Then
            ' The header uses the three folder names just before the last element of the split, so
            ' the folder path needs at least four elements. For example, "C:\A\B\C\D\E" splits
            ' into six parts and yields "B-C-D".
            Dim flds = CommonFunctions.mFieldFolder.Split("\")
            OpenWordDoc(filename, "Field Level Documentation for " & flds(flds.Count - 4) & "-" & flds(flds.Count - 3) & "-" & flds(flds.Count - 2))
        End If

        ' The path is wrapped in quotes so that a path with spaces stays one name. The shell then
        ' opens the file with the program associated with .docx.
        System.Diagnostics.Process.Start("""" & filename & """")

    End Sub

    ''' <summary>
    ''' The Using block disposes the package, which saves and closes the file before the caller
    ''' opens it.
    ''' </summary>
    Private Sub OpenWordDoc(ByVal FileName As String, ByVal TextforHeader As String)
        'http://gallery.technet.microsoft.com/office/8a9c3828-6582-472c-ae07-30fe130b11a3
        Using wordDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Create(FileName, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
            wordDocument.AddMainDocumentPart()
            ' The body holds exactly one paragraph, with one run of the header text.
            wordDocument.MainDocumentPart.Document = New DocumentFormat.OpenXml.Wordprocessing.Document(New DocumentFormat.OpenXml.Wordprocessing.Body(New DocumentFormat.OpenXml.Wordprocessing.Paragraph(New DocumentFormat.OpenXml.Wordprocessing.Run(New DocumentFormat.OpenXml.Wordprocessing.Text(TextforHeader)))))

            '############################ Apply Paragraph and Run properties####################################
            Dim tRun As DocumentFormat.OpenXml.Wordprocessing.Run = wordDocument.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Run)().First()
            Dim runProperties As New DocumentFormat.OpenXml.Wordprocessing.RunProperties()
            Dim runFont As New DocumentFormat.OpenXml.Wordprocessing.RunFonts()
            runFont.Ascii = "Arial"
            ' Font size is given in half-points, so "24" gives 12-point text.
            Dim fontSize As New DocumentFormat.OpenXml.Wordprocessing.FontSize() With {.Val =
             New DocumentFormat.OpenXml.StringValue("24")}
            runProperties.Append(runFont)
            runProperties.Append(fontSize)
            ' Run properties must be the run's first child, hence PrependChild rather than Append.
            tRun.PrependChild(Of DocumentFormat.OpenXml.Wordprocessing.RunProperties)(runProperties)


        End Using
    End Sub

    Private Sub TreeView1_ContextMenuChanged(sender As Object, e As System.EventArgs) Handles TreeView1.ContextMenuChanged

    End Sub

End Class
