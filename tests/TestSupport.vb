Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports RalbeFen

''' <summary>
''' Helpers the test classes share: the GDAL tools, the members of forms and controls, a grey default palette and a small raster.
''' </summary>
Friend Module TestSupport

    ' The handler WhenShown has waiting on Application.Idle; each test class takes it off in Dispose.
    Friend IdleHandler As EventHandler

    Friend Sub RunGdal(ByVal Tool As String, ByVal Args As String)
        Dim Info As New ProcessStartInfo(Tool, Args) With {.UseShellExecute = False}
        Using P As Process = Process.Start(Info)
            P.WaitForExit()
            Assert.Equal(0, P.ExitCode)
        End Using
    End Sub

    Friend Function Find(Of T As Control)(ByVal Owner As Control, ByVal Name As String) As T
        Return DirectCast(Owner.Controls.Find(Name, True)(0), T)
    End Function

    ' A member of a form or control (most are Friend or Private), as its own buttons reach it.
    Friend Function Member(ByVal Owner As Object, ByVal Name As String) As Object
        Dim Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim Prop As Reflection.PropertyInfo = Owner.GetType().GetProperty(Name, Flags)
        If Prop IsNot Nothing Then Return Prop.GetValue(Owner)
        Return Owner.GetType().GetField(Name, Flags).GetValue(Owner)
    End Function

    ' Runs Act and closes each message box it shows, as a user would (Mono keeps the text in
    ' msgbox_text); returns their texts.
    Friend Function Answered(ByVal Act As Action) As List(Of String)
        Dim Messages As New List(Of String)
        Dim Closer As EventHandler = Sub(s, e)
                                         For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(m) m.Visible AndAlso m.GetType.Name = "MessageBoxForm").ToArray
                                             Messages.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                             f.Close()
                                         Next
                                     End Sub
        AddHandler Application.Idle, Closer
        Act()
        Application.DoEvents()
        RemoveHandler Application.Idle, Closer
        Return Messages
    End Function

    ' Runs Answer on the first shown form of type T, once, from the message loop of its ShowDialog.
    Friend Sub WhenShown(Of T As Form)(ByVal Answer As Action(Of T))
        IdleHandler = Sub(s, e)
                          For Each f As Form In Application.OpenForms
                              Dim d As T = TryCast(f, T)
                              If d IsNot Nothing AndAlso d.Visible Then
                                  RemoveHandler Application.Idle, IdleHandler
                                  IdleHandler = Nothing
                                  Answer(d)
                                  Exit For
                              End If
                          Next
                      End Sub
        AddHandler Application.Idle, IdleHandler
    End Sub

    ' Runs Action, closing the windows it shows from a timer on the same thread.
    Friend Sub ClosingShownWindows(ByVal Action As Action)
        Dim T As New Timer With {.Interval = 300}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   F.Close()
                               Next
                           End Sub
        T.Start()
        Try
            Action()
        Finally
            T.Dispose()
        End Try
    End Sub

    ' New layers take the default palette, found in the palette folder: a grey one in Folder.
    Friend Sub GreyPalette(ByVal Folder As String)
        Dim Pal As New List(Of Byte)(BitConverter.GetBytes(256))
        For I As Integer = 0 To 255
            Pal.AddRange({CByte(I), CByte(I), CByte(I), CByte(0)})
        Next
        CommonFunctions.mPalPath = Folder & Path.DirectorySeparatorChar
        CommonFunctions.mDefColorTable = Path.Combine(Folder, "grey.COL_TAB")
        File.WriteAllBytes(CommonFunctions.mDefColorTable, Pal.ToArray())
    End Sub

    ' W x H cells holding column + 10 x row.
    Friend Function Ramp(ByVal W As Integer, ByVal H As Integer) As Single(,)
        Dim Vals(W - 1, H - 1) As Single
        For C As Integer = 0 To W - 1
            For R As Integer = 0 To H - 1
                Vals(C, R) = C + 10 * R
            Next
        Next
        Return Vals
    End Function

    ' A raster of 10 m cells from (500000, 4000000) holding Vals(column, row), gridded from one sample per cell centre.
    Friend Function GridOf(ByVal Name As String, ByVal Vals As Single(,)) As GK_RasterLayer
        Dim W As Integer = Vals.GetLength(0), H As Integer = Vals.GetLength(1)
        Dim X(W * H - 1) As Double, Y(W * H - 1) As Double, Z(W * H - 1) As Double
        For C As Integer = 0 To W - 1
            For R As Integer = 0 To H - 1
                X(C * H + R) = 500005 + C * 10
                Y(C * H + R) = 4000000 + H * 10 - 5 - R * 10
                Z(C * H + R) = Vals(C, R)
            Next
        Next
        Return New GKSurfacing.InverseDistance().GridDataInverseDistance(Name, 500000, 4000000 + H * 10, 500000 + W * 10, 4000000, 10, X, Y, Z, 2, Name, "", 2)
    End Function

End Module
