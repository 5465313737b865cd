Imports System.Drawing.Drawing2D
''' <summary>
''' Colour-by-value legend. It splits values into ColorCount bands and maps each band to a
''' colour taken at even steps from the embedded 256-entry palette.
''' </summary>
Public Class LiveThematicLayer
    Private _ColorCount As Integer
    Private _LayerStats As Stats
    Private _PaletteFile As String
    Private _ColorByValueItems() As ColorByValItemWin
    Private _ColorByMethod As ColTabScaleMethod
    Private _BoundLayer As GK_DrawingLayer

    Sub New()

    End Sub

    ''' <summary>
    ''' ColorCount must be at least 1, because zero makes the integer division 254 \ ColorCount
    ''' throw. Above 254 the step becomes 0 and every band gets the first palette colour.
    ''' </summary>
    Sub New(DestLayer As GK_DrawingLayer, PaletteFileName As String, ColorCount As Integer, InitialMinVal As Double, InitialMaxVal As Double)
        _BoundLayer = DestLayer
        _PaletteFile = PaletteFileName
        _ColorCount = ColorCount
        _LayerStats = New Stats
        _LayerStats.IgnoreZeros = True
        GenerateColorByValItemsByFixedRange(InitialMinVal, InitialMaxVal)
    End Sub

    Public Property ColorCount() As Integer
        Get
            Return _ColorCount
        End Get
        Set(ByVal Value As Integer)
            _ColorCount = Value
        End Set
    End Property

    Public Property BoundLayer() As GK_DrawingLayer
        Get
            Return _BoundLayer
        End Get
        Set(ByVal Value As GK_DrawingLayer)
            _BoundLayer = Value
        End Set
    End Property

    Public Property PaletteFile() As String
        Get
            Return _PaletteFile
        End Get
        Set(ByVal Value As String)
            _PaletteFile = Value
        End Set
    End Property

    Public Property LayerStats() As Stats
        Get
            Return _LayerStats
        End Get
        Set(ByVal Value As Stats)
            _LayerStats = Value
        End Set
    End Property

    Public Property ColorByValueItems() As ColorByValItemWin()
        Get
            Return _ColorByValueItems
        End Get
        Set(ByVal Value As ColorByValItemWin())
            _ColorByValueItems = Value
        End Set
    End Property

    Public Property ColorByMethod() As ColTabScaleMethod
        Get
            Return _ColorByMethod
        End Get
        Set(ByVal Value As ColTabScaleMethod)
            _ColorByMethod = Value
        End Set
    End Property

    Public Sub GenerateColorByValItemsByFixedRange(ByVal MinVal As Double, ByVal MaxVal As Double)
        Dim clrs() As System.Drawing.Color = GetPaletteFromResource("Rainbow.COL_TAB")
        Dim MinOfRange As Double = MinVal
        ' Min 0, Max 100 and 4 colours give a step of 25. The loop then sets MinVal to 0, 25,
        ' 50 and 75, MaxVal to 25, 50, 75 and 100, and palette indexes to 0, 63, 126 and 189.
        Dim IncrementSize As Double = (MaxVal - MinOfRange) / _ColorCount
        Dim val As Integer
        ReDim _ColorByValueItems(_ColorCount - 1)
        ' Integer step across palette entries 0 to 254, so the white entry 255 is never
        ' chosen. 10 colours use 0, 25, ..., 225.
        Dim colorPosition As Integer = 254 \ ColorCount
        For F = 0 To _ColorCount - 1
            With _ColorByValueItems(F)
                .MinVal = MinOfRange + (IncrementSize * F)
                .MaxVal = MinOfRange + (IncrementSize * (F + 1))
                val = colorPosition * F
                .eColor = ColorToInteger(clrs(val))
            End With
        Next
    End Sub

    ''' <summary>
    ''' This sub reloads colors from a color table and changes the color for will values
    ''' ADDED 4.4.0.4
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GenerateColorByValItemsByStdDev(ByVal SDMult As Single)
        Dim clrs() As System.Drawing.Color = GetPaletteFromResource("Rainbow.COL_TAB")
        ' Needs _LayerStats with Mean and StdDev filled; the parameterless constructor leaves
        ' it Nothing. Mean 50, StdDev 10, SDMult 2 and 4 colours give a start of 30 and a step
        ' of 10, so the bands are 30-40, 40-50, 50-60 and 60-70.
        Dim MinOfRange As Double = _LayerStats.Mean - (_LayerStats.StdDev * SDMult)
        Dim IncrementSize As Double = ((_LayerStats.Mean + (_LayerStats.StdDev * SDMult)) - MinOfRange) / _ColorCount
        Dim val As Integer
        ReDim _ColorByValueItems(_ColorCount - 1)
        Dim colorPosition As Integer = 254 \ ColorCount
        For F = 0 To _ColorCount - 1
            With _ColorByValueItems(F)
                .MinVal = MinOfRange + (IncrementSize * F)
                .MaxVal = MinOfRange + (IncrementSize * (F + 1))
                val = colorPosition * F
                .eColor = ColorToInteger(clrs(val))
            End With
        Next
    End Sub
    ''' <summary>
    ''' Converts System.drawing.Color to RGB value expected by the engine's structures.
    ''' 3.1.0.62
    ''' </summary>
    ''' <param name="clr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ColorToInteger(ByVal clr As System.Drawing.Color) As Integer
        ' VB's RGB puts red in the low byte, then green, then blue: (255, 0, 0) is 255 and (0,
        ' 0, 255) is 16711680.
        Return RGB(CInt(clr.R), CInt(clr.G), CInt(clr.B))
    End Function
    ''' <summary>
    ''' Loads an array of System.Drawing.Color colors (for color tables and palettes) from a manifest resource.
    ''' </summary>
    ''' <param name="PaletteName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPaletteFromResource(ByVal PaletteName As String) As System.Drawing.Color()
        Dim stmReader As IO.Stream
        Dim iczReader As IO.BinaryReader
        Dim ThisAssembly As System.Reflection.Assembly
        'We want to load values from this assembly's manifest resources
        ThisAssembly = System.Reflection.Assembly.GetExecutingAssembly
        'By default, the name of the manifest will be:
        'RootNameSpace(after Project Properties) + "." + FolderNames + "." + FileName
        'OR
        '1.2.0:RootNameSpace(after Project Properties) + "." + FileName
        Dim strManifest As String = ThisAssembly.GetName.Name & "." & PaletteName
        ' Nothing when no resource of that name is embedded; the message box below is then the
        ' only signal before Nothing is returned.
        stmReader = ThisAssembly.GetManifestResourceStream(strManifest)
        If Not stmReader Is Nothing Then
            Dim L As Integer
            iczReader = New System.IO.BinaryReader(stmReader)
            ' The table starts with its colour count, as in every .COL_TAB (see LoadColorPalFromFile).
            iczReader.ReadInt32()
            Dim tmpColors(255) As System.Drawing.Color
            Dim TempQuad As RGBQuad
            'Read in 255 colors from the table; the last entry is white.
            For L = 0 To 254
                TempQuad.Red = iczReader.ReadByte
                TempQuad.Green = iczReader.ReadByte
                TempQuad.Blue = iczReader.ReadByte
                TempQuad.Reserved = iczReader.ReadByte
                tmpColors(L) = System.Drawing.Color.FromArgb(TempQuad.Red, TempQuad.Green, TempQuad.Blue)
            Next
            ' Entry 255 is always white, whatever the resource holds after byte 1020.
            tmpColors(255) = System.Drawing.Color.White
            'We don't need the binary reader anymore.
            iczReader.Close()
            stmReader.Close()
            Return tmpColors
        Else
            MessageBox.Show("Specified Resource File Not Found")
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the colour of the band that holds Value. Band F starts at its MaxVal (band 0 at the low
    ''' end of the colour bar), so a value takes the last band whose MaxVal it reaches; values below the
    ''' bar take band 0 and values above it the last band.
    ''' </summary>
    Public Function FindColor(ByVal Value As Double) As Color
        Dim Band As Integer = 0
        For F As Integer = 0 To _ColorByValueItems.Length - 1
            If Value >= _ColorByValueItems(F).MaxVal Then Band = F
        Next
        ' eColor is VB's RGB value, red in the low byte, which is an OLE colour.
        Return ColorTranslator.FromOle(_ColorByValueItems(Band).eColor)
    End Function

End Class
