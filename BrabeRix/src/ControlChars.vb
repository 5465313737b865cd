''' <summary>
''' The control characters of the serial streams. VB's ControlChars has no Stx, the start-of-text
''' byte (2) that separates the yield monitor's frames, so this one stands in for it here with the
''' Cr and Lf the program also reads from it.
''' </summary>
Friend NotInheritable Class ControlChars
    Public Const Stx As Char = ChrW(2)
    Public Const Cr As Char = ChrW(13)
    Public Const Lf As Char = ChrW(10)
End Class
