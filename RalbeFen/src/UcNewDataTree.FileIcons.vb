' Maps a file's extension to a layer source tag and an image list index for the data tree, and
' refills tree nodes when a node is expanded. GetIconIndexAndTag returns 0 for a recognised
' extension and -1 otherwise; in the -1 case it leaves both ByRef arguments unchanged. For
' shapefiles it asks the destination map control for the geometry type to choose the icon.
' BeforeExpand builds the node's disk path from the tree start path and records it as the active
' layer and selected path. It then rebuilds the node's children with AddFolders and AddFiles.
Option Compare Text

Imports System.IO
Imports RalbeFen.Structures

Partial Public Class UcNewDataTree
    Inherits System.Windows.Forms.UserControl

    Private Function GetIconIndexAndTag(ByVal FileName As String, _
                                            ByRef ImageIndex As Int32, _
                                             ByRef FileTag As LayerSource) As Integer

        ' Option Compare Text already makes the Case matches case-insensitive, so ".shp" and
        ' ".SHP" take the same branch.
        Dim FileExt As String = Path.GetExtension(FileName).ToUpper

        Select Case FileExt.ToUpper


            Case ".ASC"
                FileTag = LayerSource.ESRI_ASC_GRID
                ImageIndex = 5

            Case ".GRD"
                FileTag = LayerSource.Surfer6Grid
                ImageIndex = 5


            Case ".MIF"
                FileTag = LayerSource.MAPINFOMidMif
                ImageIndex = 15


            Case ".TAB"
                FileTag = LayerSource.MAPINFOTab
                ImageIndex = 16

            Case ".SHP"
                FileTag = LayerSource.SHPFile
                ' The geometry type is read from the file itself. Types matched by the empty cases
                ' below, and any type not listed, leave ImageIndex at whatever value the caller
                ' passed in.
                Dim shpType As DrawObjectType = _DestMapControl.GetSHPType(FileName)
                Select Case shpType

                    Case 12

                    Case 14
                    Case DrawObjectType.Point
                        ImageIndex = 8

                    Case DrawObjectType.Line
                        ImageIndex = 9 'Line
                    Case DrawObjectType.PolyLine
                        ImageIndex = 9 'Line

                    Case DrawObjectType.Polygon, DrawObjectType.PolygonZ
                        ImageIndex = 10 'Polygon

                    Case DrawObjectType.PointZ
                        ImageIndex = 12 'Point
                    Case DrawObjectType.PolyLineZ
                        ImageIndex = 13 'Line


                End Select


            Case ".DBF"
                FileTag = LayerSource.DBFFile
                ImageIndex = 17


            Case ".CSV"
                FileTag = LayerSource.CSVFile
                ImageIndex = 17


            ' The log, yield and BYF formats are all tagged as shapefile sources and share icon
            ' 14.
            Case ".PFR_LOG"
                FileTag = LayerSource.SHPFile
                ImageIndex = 14


            Case ".GKT_LOG"
                FileTag = LayerSource.SHPFile
                ImageIndex = 14


            Case ".GKT_YLD"
                FileTag = LayerSource.SHPFile
                ImageIndex = 14

            Case ".BYF", ".GKT_BYF"
                FileTag = LayerSource.SHPFile
                ImageIndex = 14

            Case ".JPG"
                FileTag = LayerSource.JPGFile
                ImageIndex = 1

            Case ".ECW"
                FileTag = LayerSource.ECWFile
                ImageIndex = 7

            Case ".JP2"
                FileTag = LayerSource.JPEG2000
                ImageIndex = 19


            Case ".BMP"
                FileTag = LayerSource.BMPFile
                ImageIndex = 0

            Case ".TIF"
                FileTag = LayerSource.TIFFile
                ImageIndex = 2

            Case ".SID"
                FileTag = LayerSource.SIDFile
                ImageIndex = 4


            Case ".RCD", ".EVP", ".JOB"
                FileTag = LayerSource.MIDTECH_RCDFile
                ImageIndex = 3

            Case Else
                Return -1
        End Select

        ' Zero tells the caller the extension was recognised and both outputs were set, except
        ' ImageIndex in the shapefile cases noted above.
        Return 0


    End Function ' GetIconIndexAndTag

    Private Sub TreeView1_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand

        mActiveLayer = _TreeStartPath + e.Node.FullPath
        ' The trailing backslash gives every path the same directory form before the branch below.
        If Not mActiveLayer.EndsWith("\") Then mActiveLayer += "\"
        If Convert.ToInt32(e.Node.Tag) = LayerSource.Directory Then
            _SelItemPath = mActiveLayer
        Else
            ' GetDirectoryName only strips the appended separator here, so "C:\Data\a.shp\"
            ' becomes "C:\Data\a.shp".
            _SelItemPath = Path.GetDirectoryName(mActiveLayer)
        End If

        TreeView1.BeginUpdate()
        ' Clearing first stops a node that is expanded again from getting duplicate children, and
        ' BeginUpdate holds off redrawing until the refill ends.
        e.Node.Nodes.Clear()
        AddFolders(e.Node)
        AddFiles(e.Node)
        TreeView1.EndUpdate()
    End Sub


End Class
