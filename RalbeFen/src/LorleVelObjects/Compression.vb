Imports System.IO
Imports System.IO.Compression
Namespace LorleVelObjects
''' <summary>
''' Gzip helpers. Each method copies data in 64 KB chunks until a read returns 0.
''' </summary>
Public Class Compression
    Public Sub CompressFile(ByVal FilePathIn As String, ByVal filePathOut As String)

        'instantiate a stream for the source file
        Dim Source As New FileStream(FilePathIn, FileMode.Open, FileAccess.Read)

        'instantiate a stream for the destination file
        'this stream will be wrapped up in a gzip stream
        Dim target As New FileStream(filePathOut, FileMode.Create)

        'instantiate the gzip stream
        Dim gzs As New GZipStream(target, CompressionMode.Compress)

        'create a 64k byte array as a buffer to store data that has been extracted,
        'yet not saved anywhere
        ' in fact this could be a single byte array, but a larger array
        ' is probably more efficient
        Dim BufferSize As Integer = 65536
        Dim buffer(BufferSize - 1) As Byte

        'declare and initialize a variable to hold the number of bytes read from the source
        Dim ByteCount As Integer = 0

        ' Read may return fewer bytes than asked, so only ByteCount bytes are written each time.
        Do
            ByteCount = Source.Read(buffer, 0, BufferSize)
            If ByteCount = 0 Then
                Exit Do
            End If
            gzs.Write(buffer, 0, ByteCount)
        Loop

        ' Closing the gzip stream writes the gzip trailer and also closes the target file. Without
        ' it the output is incomplete.
        gzs.Close()
        Source.Close()

    End Sub
    Public Sub DeCompressFile(ByVal FilePathIn As String, ByVal filePathOut As String)

        'instantiate a stream for the compressed source file
        Dim ExtractedFile As New FileStream(FilePathIn, FileMode.Open, FileAccess.Read)

        'instantiate the gzip stream
        Dim gzs As New GZipStream(ExtractedFile, CompressionMode.Decompress)

        ' This stream is the decompressed output. FileMode.Create replaces any existing file.
        Dim Source As FileStream = Nothing

        'create a 64k byte array as a buffer to store data that has been extracted,
        'yet not saved anywhere
        ' in fact this could be a single byte array, but a larger array
        ' is probably more efficient
        Dim BufferSize As Integer = 65536
        Dim Buffer(BufferSize - 1) As Byte

        'declare and initialize a variable to hold the number of bytes read from the source
        Dim ByteCount As Integer = 0
        Try
            Source = New FileStream(filePathOut, FileMode.Create)
            Do
                ByteCount = gzs.Read(Buffer, 0, BufferSize)
                If ByteCount = 0 Then
                    Exit Do
                End If
                Source.Write(Buffer, 0, ByteCount)
            Loop
        Finally
            gzs.Close()
            If Source IsNot Nothing Then Source.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Compresses from the stream's current position to its end. The caller keeps ownership of
    ''' StreamIn, which stays open.
    ''' </summary>
    Public Sub CompressFileStreamToFile(ByVal StreamIn As FileStream, ByVal FilePathOut As String)


        'instantiate a stream for the destination file
        'this stream will be wrapped up in a gzip stream
        Dim target As New FileStream(FilePathOut, FileMode.Create)

        'instantiate the gzip stream
        Dim gzs As New GZipStream(target, CompressionMode.Compress)

        'create a 64k byte array as a buffer to store data that has been extracted,
        'yet not saved anywhere
        ' in fact this could be a single byte array, but a larger array
        ' is probably more efficient
        Dim BufferSize As Integer = 65536
        Dim buffer(BufferSize - 1) As Byte

        'declare and initialize a variable to hold the number of bytes read from the source
        Dim ByteCount As Integer = 0

        Do
            ByteCount = StreamIn.Read(buffer, 0, BufferSize)
            If ByteCount = 0 Then
                Exit Do
            End If
            gzs.Write(buffer, 0, ByteCount)
        Loop

        ' Closes the target file through the gzip stream. StreamIn is left open for the caller.
        gzs.Close()

    End Sub
    ''' <summary>
    ''' Appends decompressed bytes at the memory stream's current position.
    ''' </summary>
    Public Sub DeCompressFileToMemoryStream(ByVal FilePathIn As String, ByVal mems As MemoryStream)

        'instantiate a stream for the compressed source file
        Dim ExtractedFile As New FileStream(FilePathIn, FileMode.Open, FileAccess.Read)

        'instantiate the gzip stream
        Dim gzs As New GZipStream(ExtractedFile, CompressionMode.Decompress)

        'create a 64k byte array as a buffer to store data that has been extracted,
        'yet not saved anywhere
        ' in fact this could be a single byte array, but a larger array
        ' is probably more efficient
        Dim BufferSize As Integer = 65536
        Dim Buffer(BufferSize - 1) As Byte

        'declare and initialize a variable to hold the number of bytes read from the source
        Dim ByteCount As Integer = 0
        Try
            Do
                ByteCount = gzs.Read(Buffer, 0, BufferSize)
                If ByteCount = 0 Then
                    Exit Do
                End If
                ' The memory stream's position ends after the data, so the caller must rewind it
                ' before reading.
                mems.Write(Buffer, 0, ByteCount)
            Loop
        Finally
            ' Closes only the compressed file. The memory stream stays open.
            gzs.Close()
        End Try

    End Sub
End Class
End Namespace
