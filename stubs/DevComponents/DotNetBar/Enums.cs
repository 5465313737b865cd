// Stand-in for the DevComponents DotNetBar enums that the designers set (frmKriging,
// DialogThematicRasterNew, DialogInputBox): only the values they name, and a default where one is needed.
using System;

namespace DevComponents.DotNetBar
{
    public enum eCornerType
    {
        Square = 0
    }

    public enum eShortcut
    {
        None = 0,
        F2 = 113
    }

    public enum eBorderType
    {
        None = 0,
        SingleLine = 1
    }

    [Flags]
    public enum eBorderSide
    {
        None = 0,
        Left = 1,
        Right = 2,
        Top = 4,
        Bottom = 8,
        All = Left | Right | Top | Bottom
    }

    public enum eTabStripStyle
    {
        VS2005Dock = 0
    }

    public enum eTabStripAlignment
    {
        Top = 0,
        Bottom = 1,
        Left = 2,
        Right = 3
    }

    public enum eTabLayoutType
    {
        FixedWithNavigationBox = 0
    }

    public enum eButtonColor
    {
        OrangeWithBackground = 0
    }

    public enum eDotNetBarStyle
    {
        StyleManagerControlled = 0
    }
}
