// Stand-in for the DevComponents DotNetBar style settings that the designers fill in: the style class and
// corner of an input box or text box border (BackgroundStyle, Border), and a tab panel's gradient and
// border (TabControlPanel.Style), which TabControlPanel paints.
using System.Drawing;

namespace DevComponents.DotNetBar
{
    /// <summary>Style class name and corner shape of an input's background or a text box's border.</summary>
    public class StyleClassSettings
    {
        public string Class { get; set; } = "";
        public eCornerType CornerType { get; set; } = eCornerType.Square;
    }

    /// <summary>A colour setting of a panel style (BackColor1.Color, BorderColor.Color).</summary>
    public class StyleColor
    {
        public Color Color { get; set; } = Color.Empty;
    }

    /// <summary>Gradient background and border of a tab panel.</summary>
    public class PanelGradientStyle
    {
        public StyleColor BackColor1 { get; } = new StyleColor();
        public StyleColor BackColor2 { get; } = new StyleColor();
        public StyleColor BorderColor { get; } = new StyleColor();
        public eBorderType Border { get; set; } = eBorderType.None;
        public eBorderSide BorderSide { get; set; } = eBorderSide.All;
        public int GradientAngle { get; set; } = 90;
    }
}
