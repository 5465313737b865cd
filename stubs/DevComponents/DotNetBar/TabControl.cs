// Stand-in for the DevComponents DotNetBar TabControl, TabControlPanel and TabItem, as frmKriging's designer
// sets them up: the panels are the standard tab pages (so the tabs switch as usual), each TabItem names its
// panel's tab and raises Click when its tab is clicked, and a panel paints its gradient and border style.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class TabControl : System.Windows.Forms.TabControl, ISupportInitialize
    {
        private readonly List<TabItem> _tabs = new List<TabItem>();
        private eTabStripAlignment _tabAlignment = eTabStripAlignment.Top;

        /// <summary>The tab items in tab order; each one names the panel (tab page) it shows.</summary>
        public IList<TabItem> Tabs
        {
            // Adding an item to this list adds no tab. Only panels placed in Controls or TabPages
            // show as tabs here, whereas in DotNetBar the Tabs collection itself builds the tab
            // strip.
            get { return _tabs; }
        }

        /// <summary>
        /// These four are only stored and change nothing on screen here. In DotNetBar they let the
        /// user drag tabs into a new order, set the font of the selected tab, and choose the tab
        /// look and layout.
        /// </summary>
        public bool CanReorderTabs { get; set; }
        public Font SelectedTabFont { get; set; }
        public eTabStripStyle Style { get; set; }
        public eTabLayoutType TabLayoutType { get; set; }

        public eTabStripAlignment TabAlignment
        {
            get { return _tabAlignment; }
            set
            {
                _tabAlignment = value;
                switch (value)
                {
                    case eTabStripAlignment.Bottom: Alignment = System.Windows.Forms.TabAlignment.Bottom; break;
                    case eTabStripAlignment.Left: Multiline = true; Alignment = System.Windows.Forms.TabAlignment.Left; break;
                    case eTabStripAlignment.Right: Multiline = true; Alignment = System.Windows.Forms.TabAlignment.Right; break;
                    default: Alignment = System.Windows.Forms.TabAlignment.Top; break;
                }
            }
        }

        public int SelectedTabIndex
        {
            get { return SelectedIndex; }
            set { SelectedIndex = value; }
        }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>A click on a tab raises the Click of the TabItem attached to that tab's panel.</summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Left) return;
            for (int i = 0; i < TabCount; i++)
            {
                if (GetTabRect(i).Contains(e.Location))
                {
                    TabItem item = ItemOf(TabPages[i]);
                    if (item != null) item.PerformClick();
                    break;
                }
            }
        }

        private TabItem ItemOf(TabPage page)
        {
            TabControlPanel panel = page as TabControlPanel;
            if (panel != null && panel.TabItem != null) return panel.TabItem;
            foreach (TabItem item in _tabs)
                if (ReferenceEquals(item.AttachedControl, page)) return item;
            return null;
        }
    }

    /// <summary>The page of one tab; it paints its Style (gradient and border).</summary>
    public class TabControlPanel : TabPage
    {
        private readonly PanelGradientStyle _style = new PanelGradientStyle();

        public TabControlPanel()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
        }

        public PanelGradientStyle Style
        {
            get { return _style; }
        }

        public Color DisabledBackColor { get; set; } = Color.Empty;
        public TabItem TabItem { get; set; }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            Rectangle r = ClientRectangle;
            if (r.Width <= 0 || r.Height <= 0) return;
            if (!Enabled && !DisabledBackColor.IsEmpty)
            {
                using (SolidBrush b = new SolidBrush(DisabledBackColor)) e.Graphics.FillRectangle(b, r);
            }
            else if (!_style.BackColor1.Color.IsEmpty)
            {
                Color c2 = _style.BackColor2.Color.IsEmpty ? _style.BackColor1.Color : _style.BackColor2.Color;
                using (LinearGradientBrush b = new LinearGradientBrush(r, _style.BackColor1.Color, c2, _style.GradientAngle))
                    e.Graphics.FillRectangle(b, r);
            }
            else
            {
                base.OnPaintBackground(e);
            }

            if (_style.Border == eBorderType.SingleLine)
            {
                Color bc = _style.BorderColor.Color.IsEmpty ? SystemColors.ControlDark : _style.BorderColor.Color;
                using (Pen p = new Pen(bc))
                {
                    int right = r.Right - 1, bottom = r.Bottom - 1;
                    if ((_style.BorderSide & eBorderSide.Left) != 0) e.Graphics.DrawLine(p, r.Left, r.Top, r.Left, bottom);
                    if ((_style.BorderSide & eBorderSide.Right) != 0) e.Graphics.DrawLine(p, right, r.Top, right, bottom);
                    if ((_style.BorderSide & eBorderSide.Top) != 0) e.Graphics.DrawLine(p, r.Left, r.Top, right, r.Top);
                    if ((_style.BorderSide & eBorderSide.Bottom) != 0) e.Graphics.DrawLine(p, r.Left, bottom, right, bottom);
                }
            }
        }
    }

    /// <summary>A tab: its Text is the caption of the panel it is attached to.</summary>
    public class TabItem : Component
    {
        private Control _attached;
        private string _text = "";

        public TabItem() { }

        public TabItem(IContainer container)
        {
            if (container != null) container.Add(this);
        }

        public event EventHandler Click;

        public string Name { get; set; } = "";

        public Control AttachedControl
        {
            get { return _attached; }
            set
            {
                _attached = value;
                if (_attached != null) _attached.Text = _text;
            }
        }

        public string Text
        {
            get { return _text; }
            set
            {
                _text = value ?? "";
                if (_attached != null) _attached.Text = _text;
            }
        }

        internal void PerformClick()
        {
            EventHandler h = Click;
            if (h != null) h(this, EventArgs.Empty);
        }
    }
}
