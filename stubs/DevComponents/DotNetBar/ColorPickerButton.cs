// Stand-in for the DevComponents DotNetBar ColorPickerButton (DialogThematicRasterNew): a button that opens a
// ColorDialog, keeps the chosen colour in SelectedColor, shows it in SelectedColorImageRectangle over its
// image and raises SelectedColorChanged whenever SelectedColor changes.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class ColorPickerButton : Button
    {
        private Color _selectedColor = Color.Empty;

        public event EventHandler SelectedColorChanged;

        public eButtonColor ColorTable { get; set; }
        public bool DisplayThemeColors { get; set; } = true;
        public eDotNetBarStyle Style { get; set; }
        public bool ThemeAware { get; set; }

        /// <summary>Where the selected colour is painted, relative to the image (or to the centre when there is none).</summary>
        public Rectangle SelectedColorImageRectangle { get; set; } = new Rectangle(2, 2, 12, 12);

        public Color SelectedColor
        {
            get { return _selectedColor; }
            set
            {
                if (_selectedColor == value) return;
                _selectedColor = value;
                Invalidate();
                EventHandler h = SelectedColorChanged;
                if (h != null) h(this, EventArgs.Empty);
            }
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (ColorDialog dlg = new ColorDialog())
            {
                dlg.FullOpen = true;
                if (!_selectedColor.IsEmpty) dlg.Color = _selectedColor;
                if (dlg.ShowDialog(FindForm()) == DialogResult.OK) SelectedColor = dlg.Color;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (_selectedColor.IsEmpty) return;
            Rectangle r = SelectedColorImageRectangle;
            Point origin = Image != null
                ? new Point((Width - Image.Width) / 2, (Height - Image.Height) / 2)
                : new Point((Width - r.Width) / 2 - r.X, (Height - r.Height) / 2 - r.Y);
            r.Offset(origin);
            using (SolidBrush b = new SolidBrush(_selectedColor)) e.Graphics.FillRectangle(b, r);
            e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, r);
        }
    }
}
