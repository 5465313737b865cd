Namespace LorleVelObjects

''' <summary>
''' Shared by the LorleVel yield readers: the map's ReSyncWithFile (MapDisplayControl.ShapefileIO) for
''' readers that hold no previous position.
''' </summary>
Friend Module YieldFileSync

    ''' <summary>
    ''' Steps forward one byte at a time until the next 16 bytes read as a latitude and longitude
    ''' pair that a record starts with (in range and not rounding to 0, as ValidRecord asks), and
    ''' leaves the reader on that pair. Reaching the end of the stream ends the scan with the
    ''' reader left at the end.
    ''' </summary>
    Friend Sub ResyncWithFile(ByVal BR As System.IO.BinaryReader)

        Dim Latitude As Double, Longitude As Double
        Dim RecLocated As Boolean

        Try
            While Not RecLocated

                Latitude = BR.ReadDouble()
                Longitude = BR.ReadDouble()

                If (Latitude > -90.0 And Latitude < 90.0) And Math.Round(Latitude, 0) <> 0 And _
                   (Longitude > -180.0 And Longitude < 180.0) And Math.Round(Longitude, 0) <> 0 Then
                    BR.BaseStream.Position = BR.BaseStream.Position - 16
                    RecLocated = True
                Else
                    BR.BaseStream.Position = BR.BaseStream.Position - 15
                    RecLocated = False
                End If
            End While

        Catch ex As Exception
        End Try

    End Sub
End Module

End Namespace
