''' <summary>
''' A ComboBox that lists a fixed palette of solid brushes and draws each entry as a colour swatch
''' followed by the colour's name. The constructor switches to owner drawing, fills the palette,
''' selects the first entry and hooks DrawItems to paint every row. SetComboFromColor picks the
''' entry nearest to a given colour by summing per-channel differences.
''' </summary>
Public Class ucColorCombo
    Inherits ComboBox

    Public Sub New()
        Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        FillItems()
        ' Items(0) exists only because FillItems ran first; reversing the two calls would throw on
        ' the empty list.
        Me.SelectedItem = Items(0)
        AddHandler DrawItem, AddressOf DrawItems
    End Sub

    Protected Sub FillItems()
        DisplayMember = "Color"
        Items.Add(Brushes.Black)
        Items.Add(Brushes.DarkRed)
        Items.Add(Brushes.Red)
        Items.Add(Brushes.Crimson)
        Items.Add(Brushes.OrangeRed)
        Items.Add(Brushes.Orange)
        Items.Add(Brushes.Gold)
        Items.Add(Brushes.Yellow)
        Items.Add(Brushes.GreenYellow)
        Items.Add(Brushes.Lime)
        Items.Add(Brushes.LimeGreen)
        Items.Add(Brushes.Green)
        Items.Add(Brushes.DarkGreen)
        Items.Add(Brushes.LightSkyBlue)
        Items.Add(Brushes.CornflowerBlue)
        Items.Add(Brushes.DodgerBlue)
        Items.Add(Brushes.LightBlue)
        Items.Add(Brushes.DeepSkyBlue)
        Items.Add(Brushes.Blue)
        Items.Add(Brushes.DarkBlue)
        Items.Add(Brushes.Magenta)
        Items.Add(Brushes.Purple)
        Items.Add(Brushes.Gray)
        Items.Add(Brushes.LightGray)
        Items.Add(Brushes.White)
    End Sub

    Private Sub DrawItems(ByVal sender As Object, ByVal die As DrawItemEventArgs)
        ' Index is -1 when there is no item to paint, such as an empty edit area, so nothing is
        ' drawn.
        If die.Index = -1 OrElse sender Is Nothing Then
            Exit Sub
        End If

        ' The cast holds because FillItems adds only Brushes members, which are SolidBrush
        ' instances.
        Dim BrushColor As SolidBrush = CType(CType(sender, ComboBox).Items(die.Index), SolidBrush)
        Dim Grafic As Graphics = die.Graphics

        die.DrawBackground()
        die.DrawFocusRectangle()

        ' The swatch is a 30-pixel-wide box inset one pixel from the row's top-left, with the name
        ' drawn from X + 30.
        Dim r As Rectangle = die.Bounds
        r.Offset(1, 1)
        r.Width = 30
        r.Height -= 2
        Using ForePen As New Pen(die.ForeColor)
            Grafic.DrawRectangle(ForePen, r)
        End Using

        r.Offset(0, 0)
        r.Width -= 1
        r.Height -= 1
        Grafic.FillRectangle(BrushColor, r)
        Using ForeBrush As New SolidBrush(die.ForeColor)
            ' Color.ToString gives "Color [Red]", so skipping the 7-character prefix and dropping
            ' the closing bracket leaves "Red".
            Grafic.DrawString(BrushColor.Color.ToString.Substring(7, BrushColor.Color.ToString.Length - 8), Me.Font, _
                ForeBrush, CSng(die.Bounds.X + 30), CSng(die.Bounds.Y + 1))
        End Using
    End Sub

    Public Sub SetComboFromColor(ByVal InColor As Color)
        Dim ItemIndex As Integer = 0
        Dim MatchIndex As Integer = 0
        ' Starts at the largest Single so the first item always becomes the initial match.
        Dim MaxSimilarity As Single = Single.MaxValue
        Dim Similarity As Single
        Dim RedDif As Integer, GreenDif As Integer, BlueDif As Integer, AlfaDif As Integer
        Dim InRGB As Structures.RGBQuad = WinAPI.ColorToRGBQuad(InColor)

        For Each CurColor As SolidBrush In Items
            Dim CurRGB As Structures.RGBQuad = WinAPI.ColorToRGBQuad(CurColor.Color)
            RedDif = Math.Abs(CInt(CurRGB.Red) - InRGB.Red)
            GreenDif = Math.Abs(CInt(CurRGB.Green) - InRGB.Green)
            BlueDif = Math.Abs(CInt(CurRGB.Blue) - InRGB.Blue)
            AlfaDif = Math.Abs(CInt(CurRGB.Reserved) - InRGB.Reserved)
            Similarity = RedDif + GreenDif + BlueDif + AlfaDif
            ' The strict comparison keeps the earlier item on ties, so with equal distances Black
            ' beats White.
            If Similarity < MaxSimilarity Then
                MatchIndex = ItemIndex
                MaxSimilarity = Similarity
            End If
            ItemIndex += 1
        Next

        Me.SelectedIndex = MatchIndex
    End Sub

End Class
