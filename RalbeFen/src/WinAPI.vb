Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Text

Public Module WinAPI
    ' GetDC/ReleaseDC, CreatePen/SelectObject/DeleteObject, SetROP2, Polyline and GetShortPathName
    ' have managed bodies: Windows' user32/gdi32/kernel32 are not there under Mono. A device
    ' context is a handle to the control it draws on, its selected pen and its drawing mode.
    Private Class ManagedDC
        Public Target As Control
        Public hPen As IntPtr
        Public DrawMode As ROP = ROP.R2_COPYPEN
    End Class
    Private DCs As New Dictionary(Of IntPtr, ManagedDC)
    Private GdiObjects As New Dictionary(Of IntPtr, IDisposable)
    Private NextHandle As Integer = 0

    Private Function AddGdiObject(ByVal Obj As IDisposable) As IntPtr
        NextHandle += 1
        GdiObjects.Add(New IntPtr(NextHandle), Obj)
        Return New IntPtr(NextHandle)
    End Function

    Public Const SRCAND As Integer = &H8800C6         ' (DWORD) dest = source AND dest
    Public Const SRCPAINT As Integer = &HEE0086       ' (DWORD) dest = source OR dest
    Public Const SRCCOPY As Integer = &HCC0020        ' (DWORD) dest = source

    Public Const DIB_RGB_COLORS As Integer = &H0 'color table in RGBs
    Public Const BI_RGB As Integer = 0
    Public Const BI_bitfields As Integer = 3


    Public Enum BrushColorSource
        DIB_RGB_COLORS = 0 '/* color table in RGBs */ 
        DIB_PAL_COLORS = 1
        ' color table in palette indices
    End Enum

    Public Enum APIBrushStyle
        BS_SOLID = 0
        BS_NULL = 1
        ''' <summary>
        ''' BS_HOLLOW is an alias for BS_NULL.
        ''' </summary>
        BS_HOLLOW = BS_NULL
        BS_HATCHED = 2
        BS_PATTERN = 3
        BS_INDEXED = 4
        BS_DIBPATTERN = 5
        BS_DIBPATTERNPT = 6
        BS_PATTERN8X8 = 7
        BS_DIBPATTERN8X8 = 8
    End Enum

    Public Enum APIHatchStyle
        HS_HORIZONTAL = 0 ' ----- 
        HS_VERTICAL = 1 ' ||||| 
        HS_FDIAGONAL = 2 ' \\\\\ 
        HS_BDIAGONAL = 3 ' ///// 
        HS_CROSS = 4 ' +++++ 
        HS_DIAGCROSS = 5 ' xxxxx 
        HS_FDIAGONAL1 = 6
        HS_BDIAGONAL1 = 7
        HS_SOLID = 8
    End Enum

    ''' <summary>
    ''' Field order and sizes must match the native LOGBRUSH, because CreateBrushIndirect reads it
    ''' by reference.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(LayoutKind.Sequential)> _
    Public Structure LOGBRUSH
        Public lbStyle As Integer ' four bytes
        Public lbColor As Integer ' four bytes
        Public lbHatch As Integer ' four bytes
    End Structure

    ''' <summary>
    ''' lpPolyCounts holds nCount vertex counts. Their sum must not exceed the length of lpPoint.
    ''' </summary>
    <DllImport("gdi32")> Public Function PolyPolygon(ByVal hdc As IntPtr, ByVal lpPoint() As Point, ByVal lpPolyCounts() As Integer, ByVal nCount As Integer) As Integer
    End Function

    Public Enum APIBKMode
        TRANSPARENT = 1
        OPAQUE = 2
    End Enum

    <DllImport("gdi32")> Public Function SetBkColor(ByVal hdc As IntPtr, ByVal crColor As Integer) As Integer
    End Function

    'returns previous background mode, or zero on error
    <DllImport("gdi32")> Public Function SetBkMode(ByVal hdc As IntPtr, ByVal nBkMode As Integer) As Integer
    End Function

    'GDI Drawing Functions
    'CreatePen - Create a Win32 Pen Object
    'SelectObject - Select different GDI drawing objects (i.e. pens, brushes, etc)

    'Create Pen
    Public Enum ApiPenStyle
        PS_SOLID = 0
        PS_DASH = 1 ' --------  
        PS_DOT = 2 ' .......   
        PS_DASHDOT = 3 ' _._._._   
        PS_DASHDOTDOT = 4 ' _.._.._   
        PS_NULL = 5
        PSINSIDEFRAME = 6
    End Enum

    ''' <summary>
    ''' Pens and brushes created here must be freed with DeleteObject after they are deselected from
    ''' any DC.
    ''' </summary>
    Public Function CreatePen(ByVal fnPenStyle As ApiPenStyle, ByVal nWidth As Integer, ByVal crColor As Integer) As IntPtr
        Dim NewPen As New Pen(IntegerToColor(crColor), Math.Max(nWidth, 1))
        Select Case fnPenStyle
            Case ApiPenStyle.PS_DASH : NewPen.DashStyle = Drawing2D.DashStyle.Dash
            Case ApiPenStyle.PS_DOT : NewPen.DashStyle = Drawing2D.DashStyle.Dot
            Case ApiPenStyle.PS_DASHDOT : NewPen.DashStyle = Drawing2D.DashStyle.DashDot
            Case ApiPenStyle.PS_DASHDOTDOT : NewPen.DashStyle = Drawing2D.DashStyle.DashDotDot
        End Select
        Return AddGdiObject(NewPen)
    End Function

    'CreateBrushIndirect

    <DllImport("gdi32")> Public Function CreateBrushIndirect(ByRef lpLogBrush As LOGBRUSH) As IntPtr
    End Function

    '-------------------------------------
    '// A handle to the object being replaced.  This value is NULL
    '//   if an error occurs.
    'Select Object
    Public Function SelectObject(ByVal hdc As IntPtr, ByVal hObject As IntPtr) As IntPtr
        Dim DC As ManagedDC = Nothing
        If Not DCs.TryGetValue(hdc, DC) Then Return IntPtr.Zero
        Dim OldPen As IntPtr = DC.hPen
        DC.hPen = hObject
        Return OldPen
    End Function

    'DeleteObject

    Public Function DeleteObject(ByVal hObject As IntPtr) As IntPtr
        Dim Obj As IDisposable = Nothing
        If Not GdiObjects.TryGetValue(hObject, Obj) Then Return IntPtr.Zero
        Obj.Dispose()
        GdiObjects.Remove(hObject)
        Return New IntPtr(1)
    End Function

    '//////////////////////////////////////////////////////////
    '// This function retrieves the window that has captured the
    '// mouse and receives mouse events when the cursor has been moved 
    '// outside the active area of the window.
    '//////////////////////////////////////////////////////////

    '// Return values:
    '//     If no window has captured the mouse, the return value is NULL

    <DllImport("user32")> Public Function GetCapture() As IntPtr
    End Function

    '////////////////////////////////////////////////////////////
    '// Retrieves a common device context (DC) for a window.
    '////////////////////////////////////////////////////////////

    '// Return values:
    '//     If a Device context is retrieved, the return value is the
    '//     device context itself, otherwise 0 if an error occured.
    '// Get Device context
    Public Function GetDC(ByVal hwnd As IntPtr) As IntPtr
        Dim Ctl As Control = Control.FromHandle(hwnd)
        If Ctl Is Nothing Then Return IntPtr.Zero
        Dim DC As New ManagedDC
        DC.Target = Ctl
        NextHandle += 1
        DCs.Add(New IntPtr(NextHandle), DC)
        Return New IntPtr(NextHandle)
    End Function

    'ReleaseDC
    Public Function ReleaseDC(ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As IntPtr
        If Not DCs.Remove(hdc) Then Return IntPtr.Zero
        Return New IntPtr(1)
    End Function

    Public Enum ROP
        R2_BLACK = (1)
        R2_NOTMERGEPEN = (2)
        R2_MASKNOTPEN = (3)
        R2_NOTCOPYPEN = (4)
        R2_MASKPENNOT = (5)
        R2_NOT = (6)
        R2_XORPEN = (7)
        R2_NOTMASKPEN = (8)
        R2_MASKPEN = (9)
        R2_NOTXORPEN = (10)
        R2_NOP = (11)
        R2_MERGENOTPEN = (12)
        R2_COPYPEN = (13)
        R2_MERGEPENNOT = (14)
        R2_MERGEPEN = (15)
        R2_WHITE = (16)
        ''' <summary>
        ''' R2_LAST shares the value 16 with R2_WHITE.
        ''' </summary>
        R2_LAST = (16)
    End Enum

    Public Function SetROP2(ByVal hDC As IntPtr, ByVal ROP As ROP) As Integer
        Dim DC As ManagedDC = Nothing
        If Not DCs.TryGetValue(hDC, DC) Then Return 0
        Dim OldROP As ROP = DC.DrawMode
        DC.DrawMode = ROP
        Return OldROP
    End Function

    ''' <summary>
    ''' PointCount must be at least 2 and no more than the length of Points.
    ''' </summary>
    Public Function apiPolyline(ByVal hdc As IntPtr, ByVal Points As Point(), ByVal PointCount As Integer) As Boolean
        Dim DC As ManagedDC = Nothing
        If Not DCs.TryGetValue(hdc, DC) OrElse PointCount < 2 Then Return False
        If DC.DrawMode = ROP.R2_XORPEN Or DC.DrawMode = ROP.R2_NOT Or DC.DrawMode = ROP.R2_NOTXORPEN Then
            ' Reversible lines (XOR on the screen): drawing the same line again erases it.
            For I As Integer = 1 To PointCount - 1
                ControlPaint.DrawReversibleLine(DC.Target.PointToScreen(Points(I - 1)), DC.Target.PointToScreen(Points(I)), DC.Target.BackColor)
            Next
        Else
            Dim Obj As IDisposable = Nothing
            Dim LinePen As Pen = Pens.Black
            If GdiObjects.TryGetValue(DC.hPen, Obj) AndAlso TypeOf Obj Is Pen Then LinePen = DirectCast(Obj, Pen)
            Dim PolyPts(PointCount - 1) As Point
            Array.Copy(Points, PolyPts, PointCount)
            Using G As Graphics = DC.Target.CreateGraphics
                G.DrawLines(LinePen, PolyPts)
            End Using
        End If
        Return True
    End Function

    <DllImport("gdi32")> _
   Public Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
    End Function

    <DllImport("gdi32")> _
    Public Function DeleteDC(ByVal hdc As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' dwRop takes one of the SRC constants declared at the top of this module.
    ''' </summary>
    <DllImport("gdi32")> _
    Public Function BitBlt(ByVal hDestDC As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    End Function

    'Long Path Name To Short Path Name!
    ''' <summary>
    ''' There are no 8.3 names here: the path itself is the short name. As the Windows call, it
    ''' returns 0 for a path that does not exist, and the size needed (with the terminator) when
    ''' the buffer is too small.
    ''' </summary>
    Public Function GetShortPathName(ByVal lpszLongPath As String, ByVal lpszShortPath As StringBuilder, ByVal cchBuffer As Int32) As Int32
        If Not (System.IO.File.Exists(lpszLongPath) Or System.IO.Directory.Exists(lpszLongPath)) Then Return 0
        If lpszLongPath.Length + 1 > cchBuffer Then Return lpszLongPath.Length + 1
        lpszShortPath.Length = 0
        lpszShortPath.Append(lpszLongPath)
        Return lpszLongPath.Length
    End Function

    ''' <summary>
    ''' Reads a Win32 COLORREF, &amp;H00BBGGRR, so the low byte is red. For example, &amp;H0000FF
    ''' gives Red 255, Green 0, Blue 0.
    ''' </summary>
    Public Function IntegerToRGBQuad(ByVal IntIn As Integer) As Structures.RGBQuad
        Dim IntQ As Structures.RGBQuad
        Dim nVal As Integer

        nVal = (IntIn And &HFF0000) \ 65536
        IntQ.Blue = CByte(nVal)

        nVal = (IntIn And &HFF00) \ 256
        IntQ.Green = CByte(nVal)

        nVal = IntIn And &HFF
        IntQ.Red = CByte(nVal)
        Return IntQ
    End Function

    ''' <summary>
    ''' Uses the same &amp;H00BBGGRR layout as IntegerToRGBQuad. The result is always fully opaque,
    ''' with alpha 255.
    ''' </summary>
    Public Function IntegerToColor(ByVal IntIn As Integer) As Color
        Dim IntQ As Structures.RGBQuad
        Dim nVal As Integer
        Dim nVal1 As Integer
        Dim nVal2 As Integer

        nVal = (IntIn And &HFF0000) \ 65536
        nVal1 = (IntIn And &HFF00) \ 256
        nVal2 = IntIn And &HFF

        IntQ.Red = CByte(nVal2)
        IntQ.Green = CByte(nVal1)
        IntQ.Blue = CByte(nVal)
        Return Color.FromArgb(nVal2, nVal1, nVal)
    End Function

    ''' <summary>
    ''' RGB puts red in the low byte, so this round-trips with IntegerToColor. Alpha is dropped.
    ''' </summary>
    Public Function ColorToInteger(ByVal clr As Color) As Integer
        Return RGB(clr.R, clr.G, clr.B)
    End Function

    Public Function RGBQuadToColor(ByVal RGBIn As Structures.RGBQuad) As Color
        Return Color.FromArgb(RGBIn.Red, RGBIn.Green, RGBIn.Blue)
    End Function

    ''' <summary>
    ''' ToArgb packs a Color as &amp;HAARRGGBB, so bits 16-23 hold red here, not blue as in the
    ''' Win32 layout. For example, FromArgb(255, 10, 20, 30) gives &amp;HFF0A141E, and masking
    ''' yields Red 10, Green 20, Blue 30. The mask also discards the alpha sign bits.
    ''' </summary>
    Public Function ColorToRGBQuad(ByVal InColor As Color) As Structures.RGBQuad
        Dim mRGB As Structures.RGBQuad
        Dim InInt As Integer = InColor.ToArgb

        Dim Blu As Long
        Dim Rd As Long
        Dim Grn As Long
        Rd = (InInt And &HFF0000) \ 65536
        Grn = (InInt And &HFF00L) \ 256L
        Blu = InInt And &HFF

        mRGB.Red = CType(Rd, Byte)
        mRGB.Green = CType(Grn, Byte)
        mRGB.Blue = CType(Blu, Byte)
        mRGB.Reserved = Nothing

        Return mRGB
    End Function

    ''' <summary>
    ''' A missing file is ignored. Delete errors are shown to the user and not passed to the caller.
    ''' </summary>
    Public Sub Recycle(ByVal PathToRecycle As String)
        If System.IO.File.Exists(PathToRecycle) = True Then
            Try
                My.Computer.FileSystem.DeleteFile(PathToRecycle, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            Catch ex As IO.DirectoryNotFoundException
                ' Mono's Microsoft.VisualBasic takes the file for a folder in this overload; it has no recycle bin, so the file is deleted.
                My.Computer.FileSystem.DeleteFile(PathToRecycle)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike Recycle, exceptions from DeleteDirectory reach the caller. A missing folder is
    ''' ignored.
    ''' </summary>
    Public Sub RecycleFolder(ByVal FolderName As String)
        If System.IO.Directory.Exists(FolderName) Then
            My.Computer.FileSystem.DeleteDirectory(FolderName, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If
    End Sub

    ''' <summary>
    ''' StringBuilder starts at its default capacity. When that is too small, GetShortPathName
    ''' returns the size it needs, so the buffer is grown and the call is repeated. For example, a
    ''' 40-character short path returns 41 and the capacity becomes 42. If the path is not found,
    ''' the call returns 0 and the result is an empty string.
    ''' </summary>
    Public Function ConvertLongPathToShort(ByVal longPathName As String) As String
        Dim shortPathName As New StringBuilder()
        Dim temp As Integer = GetShortPathName(longPathName, shortPathName, shortPathName.Capacity)
        If temp >= shortPathName.Capacity Then
            shortPathName.Capacity = temp + 1
            GetShortPathName(longPathName, shortPathName, shortPathName.Capacity)
        End If
        Return shortPathName.ToString()
    End Function
End Module
