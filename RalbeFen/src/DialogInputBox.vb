' Shows a prompt that returns one string, optionally masked or limited to numeric characters, with
' an on-screen keypad when touch input is enabled. Callers configure it through SetCaptions before
' it is shown, because Load reads the numeric flag that SetCaptions stores. Enter or the apply
' button put the default into an empty box, copy the text into the field that Value reads, and
' hide rather than close the form, so the value stays readable afterwards.
Option Compare Text

Public Class DialogInputBox
    Private DefVal As String
    Private _InputData As String
    Private NumOnly As Boolean
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Me.DialogResult = DialogResult.OK
        If txtOut.Text = "" Then
            txtOut.Text = DefVal
        End If
        _InputData = txtOut.Text
        Me.Value = _InputData
        Me.Hide()
    End Sub
    Private Sub txtOut_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOut.KeyPress
        ' The filter runs before the Enter check, and it marks Enter as handled too, but the check
        ' below still sees the key.
        If NumOnly Then
            NumbersOnly(txtOut, e)
        End If
        If e.KeyChar = Chr(13) Then
            If txtOut.Text = "" Then
                txtOut.Text = DefVal
            End If
            _InputData = txtOut.Text
            e.Handled = True
            Me.DialogResult = DialogResult.OK
            Me.Hide()
        End If
    End Sub
    Public Sub SetCaptions(ByVal Caption As String, ByVal FormCaption As String, ByVal DefaultVal As String, ByVal RestrictToNumeric As Boolean,
                           ByVal PasswordChars As Boolean)
        ' With the button's DialogResult set, clicking it dismisses a modally shown form with OK.
        btnApply.DialogResult = DialogResult.OK
        DefVal = DefaultVal
        lblCaption.Text = Caption
        Me.Text = FormCaption
        NumOnly = RestrictToNumeric
        If PasswordChars Then
            txtOut.UseSystemPasswordChar = True
        Else
            txtOut.UseSystemPasswordChar = False
        End If

        If txtOut.CanSelect = True Then
            txtOut.Select()
        End If
    End Sub

    Private Sub gkInputBox_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If CommonFunctions.TouchEnabled Then
            ' NumOnly must already be set, so SetCaptions has to run before the form first loads.
            If NumOnly Then
                KeyboardControl1.Keyboard = CreateNumericKeyboard()
                KeyboardControl1.Invalidate()
            End If
            KeyboardControl1.Visible = True
            Me.Height = 380
        Else
            KeyboardControl1.Visible = False
            Me.Height = 180
        End If
        CommonFunctions.CenterForm(Me)

        If txtOut.CanSelect = True Then
            txtOut.Select()
        End If
    End Sub

    Public Property Value() As String
        Set(ByVal Value As String)
            _InputData = Value
        End Set
        Get
            Return _InputData
        End Get
    End Property
    Private Sub NumbersOnly(ByVal txtBoxCtrl As TextBox, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' InStr returns 0 when the key is not in the allowed set, so any other key is swallowed,
        ' while backspace and Enter still pass.
        If InStr("-.1234567890" & Chr(13) & Chr(8), e.KeyChar) = 0 Then
            e.Handled = True
        End If
        ' Enter is marked handled so the text box does not act on it.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If
    End Sub
    Private Function CreateNumericKeyboard() As DevComponents.DotNetBar.Keyboard.Keyboard
        Dim numericKeyboard As New DevComponents.DotNetBar.Keyboard.Keyboard()
        Dim Layout As New DevComponents.DotNetBar.Keyboard.LinearKeyboardLayout()
        Layout.AddKey("7")
        Layout.AddKey("8")
        Layout.AddKey("9")
        Layout.AddLine()
        Layout.AddKey("4")
        Layout.AddKey("5")
        Layout.AddKey("6")
        Layout.AddLine()
        Layout.AddKey("1")
        Layout.AddKey("2")
        Layout.AddKey("3")
        ' This key emits the {ENTER} key sequence rather than a character.
        Layout.AddKey("Enter", "{ENTER}", "", 10, 21)
        Layout.AddLine()
        Layout.AddKey("0", Nothing, "", 21)
        Layout.AddKey(".")
        numericKeyboard.Layouts.Add(Layout)
        Return numericKeyboard
    End Function

End Class
