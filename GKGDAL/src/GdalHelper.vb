' Prepares a GDAL folder before use: it moves the GEOR plugin into the plugins subfolder, writes
' OCI.dll from embedded resources when absent, prepends the folder to PATH, sets GDAL's plugin and
' data paths and registers drivers. Configure stores the folder in the shared PathToGDal field and
' reads IsGdalConfigured to decide whether to edit PATH.
Imports OSGeo.GDAL
Imports OSGeo.OGR
Imports OSGeo.OSR
Imports System.IO

Public NotInheritable Class GdalHelper
    Public Shared IsGdalConfigured As Boolean
    Public Shared PathToGDal As String

    Public Shared Sub Configure(ThePathToGDal As String)
        PathToGDal = ThePathToGDal
        Dim path As String = GdalHelper.PathToGDal

        Dim driver = New FileInfo(IO.Path.Combine(path, "gdal", "plugins", "gdal_GEOR.dll"))
        Dim file2 = New FileInfo(IO.Path.Combine(PathToGDal, "gdal_GEOR.dll"))
        ' The move happens only when the plugins copy is missing and a root copy exists, so an
        ' existing plugin is never overwritten.
        If driver.Exists = False And file2.Exists Then
            file2.MoveTo(IO.Path.Combine(path, "gdal", "plugins", "gdal_GEOR.dll"))
        End If


        Dim ociFile = New FileInfo(IO.Path.Combine(path, "OCI.dll"))
        If ociFile.Exists = False Then
            Dim b As Byte() = My.Resources.oci.ToArray()

            Dim f As New FileStream(ociFile.FullName, FileMode.Create)
            f.Write(b, 0, b.Length)
            f.Close()
        End If

        If path Is Nothing Then
            Throw New GdalException("Cannot get the executing assemblies location")
        End If
        Try
            If (Not IsGdalConfigured) Then
                Dim env As String = Environment.GetEnvironmentVariable("PATH")
                If env = Nothing Then
                    Throw New GdalException("Cannot get the environment path variable")
                End If
                ' Prepending puts the folder ahead of other PATH entries, so native libraries are
                ' looked up there first.
                Environment.SetEnvironmentVariable(
                    "PATH",
                    path & IO.Path.PathSeparator & env)
            End If
            Gdal.SetConfigOption("GDAL_DRIVER_PATH", IO.Path.Combine(path, "gdal", "plugins"))
            ' Where the folder holds no gdal-data, GDAL's data comes from the system's (Debian's gdal-data).
            Gdal.SetConfigOption("GDAL_DATA", If(Directory.Exists(IO.Path.Combine(path, "gdal-data")), IO.Path.Combine(path, "gdal-data"), "/usr/share/gdal"))
            ' Registration follows the options above so drivers load from the configured plugin
            ' path.
            Gdal.AllRegister()
        Catch ex As Exception
            ' just throw the exception, to provide more info
            Throw New GdalException("Error configuring the GDAL data extensions dependencies", ex)
        End Try

    End Sub
End Class
