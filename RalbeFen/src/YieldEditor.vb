' Reads, writes and merges binary yield files of fixed 119-byte records using VB random-access
' file I/O, with one BinaryYieldSite per record. It can also export sites to a comma-separated
' text layout, and it can launch the external yield editor program with file and settings
' switches, waiting for that program to exit. Read and write raise Progress about every tenth of
' the records. Option Compare Text makes the string tests in OpenYieldEditor compare without
' regard to case, and there Nothing compares equal to "".
Option Compare Text
Imports System.IO

Public Class YieldEditor

    ''' <summary>
    ''' The fields add up to 119 bytes (4 + 1 + 4 + 8 doubles of 8 + 3 Integers of 4 + 32 + 2),
    ''' which is the record length used by every FileOpen in this class.
    ''' </summary>
    <Serializable()> _
    Public Structure BinaryYieldSite
        Public RecordID As Integer
        Public Mappable As Byte
        Public MachineID As Integer
        Public Longitude As Double
        Public Latitude As Double
        Public Elevation As Double
        Public Moisture As Double
        Public Swath As Double
        Public Distance As Double
        Public Flow As Double
        Public Duration As Double
        Public Flags As Integer
        Public Pass As Integer
        Public Time1970 As Integer
        <VBFixedString(32)> Public LoadVar As String
        Public YEflag As Short
    End Structure

    Public Event Progress(ByVal Process As String, ByVal Progress As Integer)
    Public Event YieldEditorClosed()

    Public Function ReadYieldSitesYEFormat(ByVal Filename As String) As List(Of BinaryYieldSite)
        Dim finfo As New System.IO.FileInfo(Filename)
        Dim TempBYF As BinaryYieldSite
        Dim i As Integer
        Dim ff As Integer
        Dim numberOfRecords As Integer
        ff = FreeFile()
        Dim BYFOut As New List(Of BinaryYieldSite)
        ' The record count comes from the file length, rounded rather than truncated: 1190 bytes
        ' gives 10 records.
        numberOfRecords = Convert.ToInt32(finfo.Length / 119)
        FileOpen(ff, Filename, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead, 119)
        Dim count As Integer = 0
        ' CInt rounds half to even, so with five or fewer records progSteps is 0, count never
        ' equals it, and no Progress is raised.
        Dim progSteps As Integer = CInt(numberOfRecords / 10)
        For i = 1 To numberOfRecords
            TempBYF = New BinaryYieldSite
            ' Random-mode record numbers start at 1, so record i is read at byte offset (i - 1) *
            ' 119.
            FileGet(ff, TempBYF, i)
            BYFOut.Add(TempBYF)
            count = count + 1
            If count = progSteps Then
                count = 0
                RaiseEvent Progress("Reading BYF File", Convert.ToInt32(i / numberOfRecords * 100))
            End If
        Next i
        FileClose(ff)
        Return BYFOut
    End Function
    ' Merge one or more YE BYF file into 1
    Public Sub MergeBYFFiles(ByVal InputFiles As List(Of String), ByVal OutputFile As String)
        Dim ff As Integer
        ff = FreeFile()
        Dim BYFIn As New List(Of BinaryYieldSite)
        Dim TempBYF As BinaryYieldSite
        Dim j0, i0 As Integer
        ' i0 is the next output record number across all inputs, and j0 is the 1-based position of
        ' the current input file.
        i0 = 1
        j0 = 1
        ' The output is deleted first so that records left over from an earlier, longer file don't
        ' remain after the new records.
        IO.File.Delete(OutputFile)
        FileOpen(ff, OutputFile, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Default, 119)
        For Each inFile As String In InputFiles
            Dim ff0 As Integer
            Dim fInfo0 As New System.IO.FileInfo(inFile)
            Dim i, nREc As Integer
            ff0 = FreeFile()
            nREc = Convert.ToInt32(fInfo0.Length / 119)
            FileOpen(ff0, inFile, OpenMode.Random, OpenAccess.Read, OpenShare.LockRead, 119)
            For i = 1 To nREc
                TempBYF = New BinaryYieldSite
                FileGet(ff0, TempBYF, i)
                ' Each record's MachineID is overwritten with its source file's position: inputs
                ' of 3 and 2 records give records 1 to 3 MachineID 1 and records 4 and 5 MachineID
                ' 2.
                TempBYF.MachineID = j0
                FilePut(ff, TempBYF, i0)
                i0 += 1
            Next
            FileClose(ff0)
            j0 += 1
        Next
        FileClose(ff)
    End Sub

    Public Sub WriteYieldSitesYEFormat(ByVal FileName As String, ByVal BYFIn As List(Of BinaryYieldSite))
        Dim ff As Integer
        ff = FreeFile()
        Dim i, numberOfRecords As Integer
        Dim count As Integer
        Dim progSteps As Integer
        numberOfRecords = BYFIn.Count
        progSteps = CInt(numberOfRecords / 10)
        ' Opening in Random mode does not truncate, so any existing file is removed before
        ' writing. Record number -1 writes at the next position.
        IO.File.Delete(FileName)
        FileOpen(ff, FileName, OpenMode.Random, OpenAccess.ReadWrite, OpenShare.Default, 119)
        For Each Bin As BinaryYieldSite In BYFIn
            FilePut(ff, Bin, -1)
            ' i starts at 0 and counts records written, for the progress percentage.
            i += 1
            count += 1
            If count = progSteps Then
                count = 0
                RaiseEvent Progress("Writing BYF File", Convert.ToInt32(i / numberOfRecords * 100))
            End If
        Next
        FileClose(ff)
    End Sub

    Public Sub OpenYieldEditor(ByVal InputFileName As String, ByVal OutputFileName As String, ByVal InputSettingsFile As String, ByVal OutputSettingsFile As String)
        ' The install folder is looked for under the 32-bit program folder first, then the 64-bit
        ' one; if neither exists, nothing runs and YieldEditorClosed is not raised.
        Dim YeDir As String = "C:\Program Files (x86)\Yield_Editor\"
        Dim dir As New System.IO.DirectoryInfo(YeDir)
        If Not dir.Exists Then
            YeDir = "C:\Program Files\Yield_Editor\"
            dir = New System.IO.DirectoryInfo(YeDir)
        End If
        If dir.Exists Then
            ' Setting the process's current directory lets the bare program name below resolve
            ' inside the install folder.
            My.Computer.FileSystem.CurrentDirectory = YeDir
            Dim execut As String = "yieldeditor"
            Dim file As New IO.FileInfo(execut)
            Dim inputFile As String
            Dim outputFile As String
            Dim inputSet As String
            Dim outputSet As String
            ' An empty or Nothing data file still produces its switch with an empty quoted value.
            If Not InputFileName = "" Then
                inputFile = " /dIN=" & Chr(34) & InputFileName & Chr(34)
            Else
                inputFile = " /dIN=" & Chr(34) & Chr(34)
            End If
            If Not OutputFileName = "" Then
                outputFile = " /dOUT=" & Chr(34) & OutputFileName & Chr(34)
            Else
                outputFile = " /dOUT=" & Chr(34) & Chr(34)
            End If
            ' Empty settings paths fall back to default.set in the install folder.
            If Not InputSettingsFile = "" Then
                inputSet = " /fIN=" & Chr(34) & InputSettingsFile & Chr(34)
            Else
                inputSet = " /fIN=" & Chr(34) & YeDir & "\default.set" & Chr(34)
            End If
            If Not OutputSettingsFile = "" Then
                outputSet = " /fOUT=" & Chr(34) & OutputSettingsFile & Chr(34)
            Else
                outputSet = " /fOUT=" & Chr(34) & YeDir & "default.set" & Chr(34)
            End If
            execut = execut & inputFile & outputFile & inputSet & outputSet
            ' Shell with Wait set to True blocks this thread until the editor exits, and only then
            ' is YieldEditorClosed raised.
            Dim ShellCommand As Integer = Shell(execut, AppWinStyle.NormalFocus, True)
            RaiseEvent YieldEditorClosed()
        End If

    End Sub

    ''' <summary>
    ''' Writes the sites in the fixed-column layout of the legacy reader's advanced text export
    ''' (GKLegacyYieldReader.ExportGKTYLDFIletoALAdvancedTxt), one line a site with no header row. The
    ''' field is named after the output file; the columns the sites don't hold are its constants.
    ''' </summary>
    Public Sub WriteYieldSitesAglAdvTextFormat(ByVal FileName As String, ByVal BYFIn As List(Of BinaryYieldSite))
        Dim swOUT As New StreamWriter(FileName)
        Dim strOut As String
        Dim strFieldName As String = Path.GetFileNameWithoutExtension(FileName)
        For Each Bin As BinaryYieldSite In BYFIn
            With Bin
                ' Columns are longitude, latitude, flow, time, duration, distance, swath and
                ' moisture, then the fixed 33, the pass number and the fixed 20030000.
                strOut = .Longitude & "," & .Latitude & "," & .Flow & "," & .Time1970 & "," & .Duration & "," & .Distance & ","
                strOut = strOut & .Swath & "," & .Moisture & ",33," & .Pass & ",20030000," & """F1:" & strFieldName & ""","
                ' Trim strips the padding of the fixed 32-character LoadVar; a file named
                ' North40.txt gives the field column "F1:North40".
                strOut = strOut & """L1:" & Trim(.LoadVar) & """,""Sugarbeets"""
                strOut = strOut & ",7,0," & .Elevation
            End With
            swOUT.WriteLine(strOut)
        Next
        ' Closing the writer flushes the buffered lines to disk.
        swOUT.Close()
    End Sub


End Class
