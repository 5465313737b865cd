// Stand-in for the DevComponents DotNetBar.Keyboard on-screen keyboard (DialogInputBox, ucClientDivPlot,
// BrabeRix NumericKeyboard): KeyboardControl draws the keys of its Keyboard's first layout, scaled to its
// size, in the colours of its colour table, and a click on a key types the key into the focused box
// through SendKeys (the key's info in SendKeys form, such as "{ENTER}", or else its caption). The control
// never takes the focus itself. Without a Keyboard it shows a full keyboard with a Shift key.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Text;
using System.Windows.Forms;

namespace DevComponents.DotNetBar.Keyboard
{
    public enum KeyStyle
    {
        Normal = 0,
        Dark = 1,
        Light = 2
    }

    public class VirtualKeyboardColorTable
    {
        public Color BackgroundColor { get; set; } = Color.Black;
        public Color KeysColor { get; set; } = Color.FromArgb(48, 47, 55);
        public Color DarkKeysColor { get; set; } = Color.FromArgb(29, 28, 33);
        public Color LightKeysColor { get; set; } = Color.FromArgb(69, 68, 76);
        public Color PressedKeysColor { get; set; } = Color.FromArgb(16, 161, 81);
        public Color DownKeysColor { get; set; } = Color.White;
        public Color DownTextColor { get; set; } = Color.FromArgb(32, 32, 32);
        public Color TextColor { get; set; } = Color.White;
        public Color ToggleTextColor { get; set; } = Color.Green;
        public Color TopBarTextColor { get; set; } = Color.White;
    }

    /// <summary>One key of a layout, in layout units (a plain key is 10 by 10, keys stand 1 apart).</summary>
    internal class Key
    {
        internal Key(string caption, string info, string hint, RectangleF bounds, KeyStyle style)
        {
            Caption = caption ?? "";
            Info = info;
            Hint = hint ?? "";
            Bounds = bounds;
            Style = style;
        }

        public string Caption { get; }
        public string Info { get; }
        public string Hint { get; }
        public RectangleF Bounds { get; }
        public KeyStyle Style { get; }

        /// <summary>True for the Shift key of the default keyboard, which toggles capitals.</summary>
        internal bool IsShift
        {
            get { return Info == ShiftInfo; }
        }

        internal const string ShiftInfo = "{SHIFTLOCK}";
    }

    /// <summary>Keys laid out row by row: AddKey places a key to the right of the last, AddLine starts a new row.</summary>
    public class LinearKeyboardLayout
    {
        private const float Gap = 1f;
        private const float RowHeight = 10f;
        private readonly List<Key> _keys = new List<Key>();
        private float _x;
        private float _y;

        internal IList<Key> Keys
        {
            get { return _keys; }
        }

        public void AddKey(string caption, string info = null, string hint = null, int width = 10, int height = 10, KeyStyle style = KeyStyle.Normal)
        {
            _keys.Add(new Key(caption, info, hint, new RectangleF(_x, _y, width, height), style));
            _x += width + Gap;
        }

        public void AddSpace(int width)
        {
            _x += width + Gap;
        }

        public void AddLine()
        {
            _x = 0;
            _y += RowHeight + Gap;
        }

        /// <summary>The extent of all keys, in layout units.</summary>
        internal SizeF Extent
        {
            get
            {
                float w = 0, h = 0;
                foreach (Key k in _keys)
                {
                    w = Math.Max(w, k.Bounds.Right);
                    h = Math.Max(h, k.Bounds.Bottom);
                }
                return new SizeF(w, h);
            }
        }
    }

    public class Keyboard
    {
        public List<LinearKeyboardLayout> Layouts { get; } = new List<LinearKeyboardLayout>();

        /// <summary>The full keyboard shown by a KeyboardControl that is given none.</summary>
        internal static Keyboard CreateDefault()
        {
            LinearKeyboardLayout l = new LinearKeyboardLayout();
            foreach (char c in "1234567890") l.AddKey(c.ToString());
            l.AddKey("Bcks", "{BACKSPACE}", "", 21, 10, KeyStyle.Dark);
            l.AddLine();
            l.AddSpace(4);
            foreach (char c in "qwertyuiop") l.AddKey(c.ToString());
            l.AddKey("-");
            l.AddLine();
            l.AddSpace(8);
            foreach (char c in "asdfghjkl") l.AddKey(c.ToString());
            l.AddKey("Enter", "{ENTER}", "", 24, 10, KeyStyle.Dark);
            l.AddLine();
            l.AddKey("Shift", Key.ShiftInfo, "", 21, 10, KeyStyle.Dark);
            foreach (char c in "zxcvbnm,.") l.AddKey(c.ToString());
            l.AddKey("/");
            l.AddLine();
            l.AddSpace(32);
            l.AddKey("Space", " ", "", 76, 10, KeyStyle.Light);
            Keyboard kb = new Keyboard();
            kb.Layouts.Add(l);
            return kb;
        }
    }

    /// <summary>Draws the keyboard flat: filled key rectangles on the background colour.</summary>
    public class FlatStyleRenderer
    {
        public VirtualKeyboardColorTable ColorTable { get; set; }
        public bool ForceAntiAlias { get; set; }

        internal void DrawBackground(Graphics g, Rectangle bounds, VirtualKeyboardColorTable colors)
        {
            using (SolidBrush b = new SolidBrush(colors.BackgroundColor)) g.FillRectangle(b, bounds);
        }

        internal void DrawTopBar(Graphics g, Rectangle bounds, string text, Font font, VirtualKeyboardColorTable colors)
        {
            TextRenderer.DrawText(g, text ?? "", font, bounds, colors.TopBarTextColor,
                TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        }

        internal void DrawKey(Graphics g, Key key, RectangleF bounds, bool pressed, bool down, bool shifted, Font font, VirtualKeyboardColorTable colors)
        {
            if (ForceAntiAlias)
            {
                g.SmoothingMode = SmoothingMode.AntiAlias;
                g.TextRenderingHint = TextRenderingHint.AntiAlias;
            }
            Color back = pressed ? colors.PressedKeysColor
                : down ? colors.DownKeysColor
                : key.Style == KeyStyle.Dark ? colors.DarkKeysColor
                : key.Style == KeyStyle.Light ? colors.LightKeysColor
                : colors.KeysColor;
            Color fore = down && !pressed ? colors.DownTextColor : key.IsShift ? colors.ToggleTextColor : colors.TextColor;
            using (SolidBrush b = new SolidBrush(back)) g.FillRectangle(b, bounds);

            string caption = shifted && key.Info == null ? key.Caption.ToUpper() : key.Caption;
            Rectangle r = Rectangle.Round(bounds);
            TextRenderer.DrawText(g, caption, font, r, fore,
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
            if (key.Hint.Length > 0)
            {
                using (Font small = new Font(font.FontFamily, Math.Max(6f, font.Size * 0.7f)))
                    TextRenderer.DrawText(g, key.Hint, small, new Rectangle(r.X + 2, r.Y + 1, r.Width - 4, r.Height / 2), fore,
                        TextFormatFlags.Right | TextFormatFlags.Top | TextFormatFlags.SingleLine);
            }
        }
    }

    /// <summary>The on-screen keyboard control.</summary>
    public class KeyboardControl : Control
    {
        private const int TopBarHeight = 20;
        private Keyboard _keyboard;
        private Key _pressedKey;
        private bool _shifted;
        private bool _topBarVisible = true;

        public KeyboardControl()
        {
            SetStyle(ControlStyles.Selectable, false);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            TabStop = false;
            ColorTable = new VirtualKeyboardColorTable();
            Renderer = new FlatStyleRenderer();
            _keyboard = Keyboard.CreateDefault();
        }

        public VirtualKeyboardColorTable ColorTable { get; set; }
        public FlatStyleRenderer Renderer { get; set; }

        public Keyboard Keyboard
        {
            get { return _keyboard; }
            set
            {
                _keyboard = value;
                _pressedKey = null;
                Invalidate();
            }
        }

        /// <summary>Whether the bar over the keys, showing Text, is drawn.</summary>
        public bool IsTopBarVisible
        {
            get { return _topBarVisible; }
            set { _topBarVisible = value; Invalidate(); }
        }

        private LinearKeyboardLayout CurrentLayout
        {
            get { return _keyboard != null && _keyboard.Layouts.Count > 0 ? _keyboard.Layouts[0] : null; }
        }

        private VirtualKeyboardColorTable Colors
        {
            get
            {
                if (Renderer != null && Renderer.ColorTable != null) return Renderer.ColorTable;
                return ColorTable ?? new VirtualKeyboardColorTable();
            }
        }

        private Rectangle KeysArea
        {
            get
            {
                Rectangle r = ClientRectangle;
                if (_topBarVisible) { r.Y += TopBarHeight; r.Height -= TopBarHeight; }
                r.Inflate(-3, -3);
                return r;
            }
        }

        /// <summary>Where a key stands on the control: the layout stretched over the keys area.</summary>
        private RectangleF KeyBounds(Key key, SizeF extent, Rectangle area)
        {
            float sx = extent.Width > 0 ? area.Width / extent.Width : 1f;
            float sy = extent.Height > 0 ? area.Height / extent.Height : 1f;
            return new RectangleF(area.X + key.Bounds.X * sx, area.Y + key.Bounds.Y * sy, key.Bounds.Width * sx, key.Bounds.Height * sy);
        }

        private Key KeyAt(Point p)
        {
            LinearKeyboardLayout layout = CurrentLayout;
            if (layout == null) return null;
            SizeF extent = layout.Extent;
            Rectangle area = KeysArea;
            foreach (Key k in layout.Keys)
                if (KeyBounds(k, extent, area).Contains(p)) return k;
            return null;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            FlatStyleRenderer renderer = Renderer ?? new FlatStyleRenderer();
            VirtualKeyboardColorTable colors = Colors;
            renderer.DrawBackground(e.Graphics, ClientRectangle, colors);
            if (_topBarVisible)
                renderer.DrawTopBar(e.Graphics, new Rectangle(4, 0, Width - 8, TopBarHeight), Text, Font, colors);
            LinearKeyboardLayout layout = CurrentLayout;
            if (layout == null) return;
            SizeF extent = layout.Extent;
            Rectangle area = KeysArea;
            foreach (Key k in layout.Keys)
                renderer.DrawKey(e.Graphics, k, KeyBounds(k, extent, area), ReferenceEquals(k, _pressedKey), k.IsShift && _shifted, _shifted, Font, colors);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            _pressedKey = KeyAt(e.Location);
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            Key key = _pressedKey;
            _pressedKey = null;
            Invalidate();
            if (key == null || !ReferenceEquals(key, KeyAt(e.Location))) return;
            if (key.IsShift)
            {
                _shifted = !_shifted;
                return;
            }
            if (key.Info != null)
            {
                SendKeys.Send(key.Info);
            }
            else
            {
                SendKeys.Send(Escape(_shifted ? key.Caption.ToUpper() : key.Caption));
                if (_shifted) { _shifted = false; Invalidate(); }
            }
        }

        /// <summary>Puts the characters SendKeys reads as commands in braces, so they are typed as they are.</summary>
        private static string Escape(string text)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in text)
            {
                if ("+^%~(){}[]".IndexOf(c) >= 0) sb.Append('{').Append(c).Append('}');
                else sb.Append(c);
            }
            return sb.ToString();
        }
    }

    /// <summary>A keyboard component holding a KeyboardControl, with the size and place it floats at.</summary>
    public class TouchKeyboard : Component
    {
        public TouchKeyboard()
        {
            KeyboardControl = new KeyboardControl();
        }

        public KeyboardControl KeyboardControl { get; }

        public Point Location { get; set; }
        public Point FloatingLocation { get; set; }
        public Size FloatingSize { get; set; }

        public Size Size
        {
            get { return KeyboardControl.Size; }
            set { KeyboardControl.Size = value; }
        }

        public string Text
        {
            get { return KeyboardControl.Text; }
            set { KeyboardControl.Text = value; }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) KeyboardControl.Dispose();
            base.Dispose(disposing);
        }
    }
}
