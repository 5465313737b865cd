' Builds a touch keypad with the digits, Backspace, Enter and the current culture's decimal
' separator, and installs it as the inherited touch keyboard's only layout with the top bar
' hidden.
Imports DevComponents.DotNetBar.Keyboard
Imports DevComponents.DotNetBar

Public Class NumericKeyboard
    Inherits DevComponents.DotNetBar.Keyboard.TouchKeyboard

    Public Sub New()
        ' The numeric layout replaces the keyboard the base class would otherwise show.
        KeyboardControl.Keyboard = CreateNumberKeyboard()
        KeyboardControl.IsTopBarVisible = False
    End Sub

    Private Function CreateNumberKeyboard() As DevComponents.DotNetBar.Keyboard.Keyboard
        Dim kb As New DevComponents.DotNetBar.Keyboard.Keyboard
        Dim numLayout As New DevComponents.DotNetBar.Keyboard.LinearKeyboardLayout
        kb.Layouts.Add(numLayout)

        numLayout.AddKey("1", Nothing, "")
        numLayout.AddKey("2", Nothing, "")
        numLayout.AddKey("3", Nothing, "")
        ' A 5-unit gap separates the digit block from the function keys on the right.
        numLayout.AddSpace(5)
        numLayout.AddKey("Bcks", "{BACKSPACE}", "", 10, 10, DevComponents.DotNetBar.Keyboard.KeyStyle.Dark)
        numLayout.AddLine()
        numLayout.AddKey("4", Nothing, "")
        numLayout.AddKey("5", Nothing, "")
        numLayout.AddKey("6", Nothing, "")
        numLayout.AddSpace(5)
        ' Height 20 is twice the Backspace height, so Enter reaches down beside the 7-9 row.
        numLayout.AddKey("Enter", "{ENTER}", "", 10, 20, DevComponents.DotNetBar.Keyboard.KeyStyle.Dark)
        numLayout.AddLine()
        numLayout.AddKey("7", Nothing, "")
        numLayout.AddKey("8", Nothing, "")
        numLayout.AddKey("9", Nothing, "")
        numLayout.AddLine()
        numLayout.AddKey("0", Nothing, "", 21, 10, DevComponents.DotNetBar.Keyboard.KeyStyle.Normal)
        ' The separator is read once, when the keypad is built, so it shows "," instead of "."
        ' under comma cultures.
        numLayout.AddKey(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, Nothing, "", 10, 10, DevComponents.DotNetBar.Keyboard.KeyStyle.Dark)
        numLayout.AddSpace(5)
        numLayout.AddLine()
        Return kb
    End Function

End Class
