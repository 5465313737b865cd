Imports OSGeo.OGR
Imports OSGeo.OSR
Imports System.Xml

Public Class GdalVector

    ''' <summary>
    ''' Returns the point in the destination system as {x, y}, transformed in place.
    ''' </summary>
    Public Shared Function ReprojectPoints(ByVal x As Double, ByVal y As Double, ByVal srcEPSGCode As Integer, ByVal destEPSGCode As Integer) As Double()
        Dim dst As Double() = New Double(1) {}
        Try
            Dim sourceSpatialRef As SpatialReference = New SpatialReference("")
            sourceSpatialRef.ImportFromEPSG(srcEPSGCode)
            Dim proj4 As String = ""
            ' Holds PROJ.4 text, used only for logging.
            sourceSpatialRef.ExportToProj4(proj4)
            Console.Out.WriteLine("SOURCE IsGeographic:" & sourceSpatialRef.IsGeographic() & " IsProjected:" & sourceSpatialRef.IsProjected() & " prj:" & proj4)
            Dim destSpatialRef As SpatialReference = New SpatialReference("")
            destSpatialRef.ImportFromEPSG(destEPSGCode)
            destSpatialRef.ExportToProj4(proj4)
            Console.Out.WriteLine("DEST IsGeographic:" & destSpatialRef.IsGeographic() & " IsProjected:" & destSpatialRef.IsProjected() & " prj:" & proj4)
            Dim coordinateTransform As CoordinateTransformation = New CoordinateTransformation(sourceSpatialRef, destSpatialRef)
            dst(0) = x
            dst(1) = y
            coordinateTransform.TransformPoint(dst)
            Console.Out.WriteLine("x:" & dst(0) & " y:" & dst(1))
            Console.Out.WriteLine("x:" & dst(0) & " y:" & dst(1))
            coordinateTransform.Dispose()
            destSpatialRef.Dispose()
            sourceSpatialRef.Dispose()
        Catch e As Exception
            Console.Out.WriteLine("Error occurred: " & e.Message)
            ' Any failure is passed on to the caller as an exception.
            Throw
        End Try

        Return dst
    End Function

    Public Shared Function ShpToKml(ByVal src_name As String, Optional ByVal dst_name As String = Nothing) As Boolean
        Dim src_vec As DataSource = Nothing
        Dim kml_ds As OSGeo.OGR.DataSource = Nothing
        Try
            Ogr.RegisterAll()
            ' in general it is not mandatory, since GDAL/OGR will register the KML driver for you
            Dim drv As Driver = Ogr.GetDriverByName("KML")
            ' Opened read-only.
            src_vec = OSGeo.OGR.Ogr.Open(src_name, 0)
            Dim options As String() = New String() {String.Empty}

            'we need to use the CopyDataSource method because
            'KML differs for the other formats in not
            'allowing to directly create the output,
            'since likely the file will be compressed
            drv = Ogr.GetDriverByName("KML")
            Dim tmpkml As String = ""
            ' In VB, comparing a string to Nothing with = is also true for an empty string, so ""
            ' writes beside the source too.
            If dst_name = Nothing Then
                ' write directly to a KML file beside the source file
                dst_name = System.IO.Path.ChangeExtension(src_name, ".kml")
                kml_ds = drv.CreateDataSource(dst_name, options)
                Dim i As Integer
                For i = 0 To src_vec.GetLayerCount() - 1
                    Dim lyr As OSGeo.OGR.Layer = src_vec.GetLayerByIndex(i)
                    kml_ds.CopyLayer(lyr, lyr.GetName(), options)
                Next
                ' close the file
                src_vec.Dispose()
                kml_ds.Dispose()
                MsgBox("KML file successfully saved as " + dst_name)
            Else
                ' Unique name per call, so concurrent merges do not share a temporary file.
                tmpkml = System.IO.Path.GetTempPath() & "tempkml_" & Guid.NewGuid().ToString("N") & ".kml"
                kml_ds = drv.CopyDataSource(src_vec, tmpkml, options)
                src_vec.Dispose() ' close the file
                kml_ds.Dispose() ' destroy the GDAL pointer
                Dim merged As Boolean = AppendKML(dst_name, tmpkml)
                System.IO.File.Delete(tmpkml)
                If Not merged Then Throw New GdalException("Merging KML into " + dst_name + " did not complete")
                MsgBox("KML file successfully saved as " + dst_name)
            End If
            Return True
        Catch ex As Exception
            If kml_ds IsNot Nothing Then kml_ds.Dispose()
            If src_vec IsNot Nothing Then src_vec.Dispose()
            ' Only the message is kept; the original exception and stack are dropped.
            Throw New GdalException(ex.Message.ToString)
        End Try
    End Function
    Private Shared Function AppendKML(ByVal kmlFile As String, ByVal tempKmlFile As String) As Boolean
        Dim xdoc As New XmlDocument()
        ' Stops the loader from fetching external resources referenced by the file.
        xdoc.XmlResolver = Nothing
        xdoc.Load(tempKmlFile)
        Dim xdoc2 As New XmlDocument()
        xdoc2.XmlResolver = Nothing
        xdoc2.Load(kmlFile)
        Try
            ' At this point merge the XML documents 
            ' simply by parsing the elements of the secondary documents 
            ' into the Node1 (Document) (Folder) Section of the primary
            For Each xn2 As XmlNode In xdoc.DocumentElement.ChildNodes
                For Each xn3 As XmlNode In xn2.ChildNodes
                    ' Folder elements are unwrapped: only their children are copied into the
                    ' target, not the Folder itself.
                    If xn3.Name = "Folder" Then
                        For Each xn As XmlNode In xn3
                            Dim importNode As XmlNode = xdoc2.ImportNode(xn, True)
                            ' Appends to the last child of the document's last node, so the
                            ' existing file must end with its root element, and that root's last
                            ' child must be the container.
                            xdoc2.LastChild.LastChild.AppendChild(importNode)
                        Next
                        Continue For
                    End If
                    Dim importNode2 As XmlNode = xdoc2.ImportNode(xn3, True)
                    xdoc2.LastChild.LastChild.AppendChild(importNode2)
                Next
            Next
            xdoc2.Save(kmlFile)
            Console.WriteLine("Completed merging XML documents")
            Return True
        Catch exp As Exception
            Console.WriteLine(exp.Message)
        End Try
        Return False
    End Function

End Class
