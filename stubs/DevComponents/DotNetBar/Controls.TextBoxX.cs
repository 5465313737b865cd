// Stand-in for the DevComponents DotNetBar.Controls TextBoxX (DialogInputBox): a standard TextBox with the
// border style settings the designer fills in, which with PreventEnterBeep swallows the Enter key press.
using System.Windows.Forms;

namespace DevComponents.DotNetBar.Controls
{
    public class TextBoxX : TextBox
    {
        private readonly StyleClassSettings _border = new StyleClassSettings();

        public StyleClassSettings Border
        {
            get { return _border; }
        }

        public bool PreventEnterBeep { get; set; }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (PreventEnterBeep && e.KeyChar == '\r') e.Handled = true;
        }
    }
}
