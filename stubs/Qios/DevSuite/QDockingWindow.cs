// Stand-in for the Qios.DevSuite docking window (base of RalbeFen's frmDBEditQDock): a standard Form that
// floats on its own (it docks nowhere), shows in the taskbar as ShowInTaskbarUndocked says, and, with
// CanClose off, is not closed from its close box. The docking, sliding and font-scope settings are kept as set.
using System;
using System.Windows.Forms;

namespace Qios.DevSuite.Components
{
    public enum QFontScope
    {
        None = 0
    }

    public class QDockingWindow : Form
    {
        public bool CanClose { get; set; } = true;
        public bool CanDockLeft { get; set; } = true;
        public bool CanDockRight { get; set; } = true;
        public bool CanDockTop { get; set; } = true;
        public QFontScope FontScope { get; set; }
        public bool SlideWithMotion { get; set; } = true;
        public int SlidingTime { get; set; }

        public bool ShowInTaskbarUndocked
        {
            get { return ShowInTaskbar; }
            set { ShowInTaskbar = value; }
        }

        private const int WM_SYSCOMMAND = 0x112;
        private const int SC_CLOSE = 0xF060;
        private bool _closeBoxPressed;

        /// <summary>The close box sends SC_CLOSE; with CanClose off it is dropped, and so is the close that Mono sends after it.</summary>
        protected override void WndProc(ref Message m)
        {
            if (!CanClose && m.Msg == WM_SYSCOMMAND && ((int)m.WParam & 0xFFF0) == SC_CLOSE)
            {
                _closeBoxPressed = true;
                if (IsHandleCreated) BeginInvoke((Action)(() => _closeBoxPressed = false));
                return;
            }
            base.WndProc(ref m);
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            if (_closeBoxPressed && e.CloseReason == CloseReason.UserClosing) e.Cancel = true;
            base.OnFormClosing(e);
        }
    }
}
