' Holds helpers and fields shared across the application. The helpers turn byte arrays into text,
' split paths into folder names, filter keystrokes for numeric text boxes, center forms, read and
' write settings under a subkey of HKEY_LOCAL_MACHINE\Software, format values as fixed-width text
' and list serial port names in a combo box. None of these routines reads or writes the module's
' public fields, so they can be called in any order.
Imports System.IO.Ports
Imports System.Windows.Forms
Imports RalbeFen

Module modCommonFunctions

    ''' <summary>
    ''' Each byte becomes one character through Chr, so values above 127 go through the current ANSI
    ''' code page; an empty array returns an empty string.
    ''' </summary>
    Public Function ByteArrayToASCIIExt(ByVal b() As Byte) As String
        '********************************************************************************************
        '*	Purpose: Convert a Byte Array to an ASCII String
        '*	Inputs:
        '*ByteArray()-Array to convert
        '********************************************************************************************
        Dim ctr As Integer
        Dim strOut As String
        strOut = ""
        For ctr = 0 To b.Length - 1
            strOut += Chr(b(ctr))
        Next
        Return (strOut)
    End Function
    Public m_UTMZone As Integer
    Public RootDataPath As String
    Public DeskDataPath As String
    Public YDataDIR As String
    Public FieldID As String
    Public CNString As String
    Public CurrPos As MapDisplayControl.PositionObject
    Public DelayedPos As MapDisplayControl.PositionObject
    Public Const ByteNullVal As Byte = 255
    Public Const SingleNullVal As Single = 1.70141E+38F
    Public Const DoubleNullVal As Single = 1.70141E+38F
    Public Function AppPath() As String
        AppPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
    End Function

    Public Function ParsePathNametoDirArray(ByVal PathName As String) As String()
        ' Drops one trailing backslash so Split yields no empty last element: "C:\Data\Field1\"
        ' gives "C:", "Data", "Field1".
        If PathName.EndsWith("\") Then
            PathName = PathName.Remove(PathName.LastIndexOf("\"), 1)
        End If
        Return PathName.Split(System.Convert.ToChar("\"))
    End Function

    Public Sub NumbersOnlyInTextBoxFocusToNextControl(ByVal txtBoxCtrl As TextBox, ByVal e As KeyPressEventArgs, ByVal NextCtrl As Control)
        'moves focus to next control when user presses enter or tab key
        'numbers only in textbox; negatives, decimal point and backspace functions allowed
        Dim ValidText As String
        ValidText = "-.1234567890" & ControlChars.Cr & Chr(8)
        If InStr(ValidText, e.KeyChar) = 0 Then
            e.Handled = True
        End If

        ' Enter passes the first test because ControlChars.Cr is in ValidText. It is swallowed
        ' here after focus moves on.
        If e.KeyChar = ControlChars.Cr Then
            NextCtrl.Focus()
            e.Handled = True
        End If
    End Sub
    Public Sub CenterForm(ByVal Form2Center As System.Windows.Forms.Form)

        With Form2Center
            ' Centers on the primary screen's full bounds: a 1920x1080 screen and an 800x600 form
            ' give Left 560 and Top 240.
            .Left = CInt((Screen.PrimaryScreen.Bounds.Width / 2) - (.Width / 2))
            .Top = CInt((Screen.PrimaryScreen.Bounds.Height / 2) - (.Height / 2))
        End With
    End Sub

    Public Sub SaveSetting(ByVal BaseKey As String, ByVal SubKey As String, ByVal Value As Object)
        'The specified subkey is created immediately beneath the HKEY_LOCAL_MACHINE key. 
        Dim reg As Microsoft.Win32.RegistryKey
        reg = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\GK_DFR\" & BaseKey)
        reg.SetValue(SubKey, Value)
        reg.Close()
    End Sub
    Public Function GetSetting(ByVal BaseKey As String, ByVal SubKey As String, ByVal DefaultVal As Object) As Object
        Dim reg As Microsoft.Win32.RegistryKey
        Dim Entries() As String
        Dim OutVal As Object
        'Verify keys exist
        reg = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\GK_DFR\" & BaseKey)
        ' A key with no values yet cannot hold SubKey, so the default is stored and returned
        ' without a lookup.
        If reg.ValueCount > 0 Then
            OutVal = reg.GetValue(SubKey)
            Entries = reg.GetValueNames
            ' The name list is searched because GetValue returns Nothing for a missing name; when
            ' the name is absent, DefaultVal is written so the next call finds it.
            Dim aKeyIndex As Integer = Array.IndexOf(Of String)(Entries, SubKey)
            If aKeyIndex < 0 Then
                reg.SetValue(SubKey, DefaultVal)
                OutVal = DefaultVal
            Else
                'nothing else required
            End If
        Else 'key is invalid
            reg.SetValue(SubKey, DefaultVal)
            OutVal = DefaultVal
        End If

        reg.Close()
        Return OutVal

    End Function
    ''' <summary>
    ''' "C" cuts or space-pads text on the right to Length; "N" rounds, pads decimals with zeros,
    ''' then left-pads with PadChar but never shortens a number longer than Length. Any other
    ''' CharOrNum returns an empty string, and because Var is ByRef, a Nothing argument is replaced
    ''' in the caller's variable.
    ''' </summary>
    Public Function ToFixLenString(ByRef Var As Object, ByRef Length As Short, ByRef CharOrNum As String, ByVal PadChar As Char, Optional ByRef DecPoints As Short = 0) As String
        Dim NumChars As Integer
        Dim tempDblVar As Double
        Dim PadStr2 As String = ""
        Dim outstring As String = ""
        Dim pstring As String = ""
        Select Case CharOrNum.ToUpper
            Case "C" 'CHARACTER
                If IsNothing(Var) Then
                    Var = Space(Length)
                End If

                outstring = Space(Length)
                pstring = CStr(Var)
                ' Truncation here plus the LSet padding gives exactly Length characters: "ABCDEFG"
                ' at 4 gives "ABCD", and "AB" gives "AB  ".
                pstring = Microsoft.VisualBasic.Left(pstring, Length)
                outstring = LSet(pstring, Len(outstring))
            Case "N" 'NUMERIC PADS WITH NULLCHAR ON THE LEFT
                If IsNothing(Var) Then
                    Var = 0
                End If
                If DecPoints > 0 Then
                    tempDblVar = System.Convert.ToDouble(Var)
                    ' Math.Round rounds halves to even, and the invariant culture keeps "." as the
                    ' separator that the IndexOf calls look for.
                    tempDblVar = System.Math.Round(tempDblVar, DecPoints)
                    'setup for padding out decimal places
                    pstring = System.Convert.ToString(tempDblVar, System.Globalization.CultureInfo.InvariantCulture)
                    'now get number of decimal places
                    Dim pvalue As Integer = pstring.IndexOf(".")
                    If pvalue = -1 Then
                        pstring = pstring & ".0"
                    End If
                    pvalue = pstring.IndexOf(".")
                    ' For example, 5 with DecPoints 2 becomes "5.0", so NumChars is 1 and one zero
                    ' is appended to give "5.00"; with Length 8 and PadChar "0" the result is
                    ' "00005.00".
                    NumChars = pstring.Length - pvalue - 1
                    If NumChars < DecPoints Then
                        pstring = pstring & New String(System.Convert.ToChar("0"), (DecPoints - NumChars))
                    End If

                Else
                    'round output value Change back to number
                    tempDblVar = System.Convert.ToDouble(Var)
                    ' Halves round to even, so 2.5 becomes "2", and ToString here uses the current
                    ' culture.
                    pstring = System.Math.Round(tempDblVar, 0).ToString
                End If
                'Length Check-make sure that decimalnumber fits
                If pstring.Length < Length Then
                    PadStr2 = New String(PadChar, Length - Microsoft.VisualBasic.Len(pstring))
                End If
                outstring = PadStr2 & pstring
        End Select
        Return outstring
    End Function
    Public Sub EnumPorts(ByVal DestCombo As ComboBox)
        ' The data source is released first because the Items collection cannot be changed while a
        ' DataSource is bound.
        DestCombo.DataSource = Nothing
        DestCombo.Items.Clear()
        Dim sPorts() As String = SerialPort.GetPortNames
        ' Sorting compares strings, so "COM10" is listed before "COM2".
        Array.Sort(sPorts)
        DestCombo.DataSource = sPorts
    End Sub

End Module
