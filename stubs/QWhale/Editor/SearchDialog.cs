// Stand-in for the QWhale Editor search dialog (frmMapMathSng, frmMapMathMult): a small form that finds
// text in a SyntaxEdit and, opened for replacing, replaces the found text one at a time or everywhere.
using System;
using System.Drawing;
using System.Windows.Forms;
using QWhale.Editor.TextSource;

namespace QWhale.Editor.Dialogs
{
    public class SearchDialog : Form
    {
        private readonly TextBox _findText = new TextBox();
        private readonly TextBox _replaceText = new TextBox();
        private readonly Label _replaceLabel = new Label();
        private readonly CheckBox _matchCase = new CheckBox();
        private readonly CheckBox _wholeWord = new CheckBox();
        private readonly Button _findNext = new Button();
        private readonly Button _replace = new Button();
        private readonly Button _replaceAll = new Button();
        private readonly Button _close = new Button();
        private SyntaxEdit _edit;

        public SearchDialog()
        {
            Text = "Find";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 130);

            Label findLabel = new Label { Text = "Find what:", Location = new Point(10, 14), AutoSize = true };
            _findText.SetBounds(100, 10, 210, 20);
            _replaceLabel.Text = "Replace with:";
            _replaceLabel.Location = new Point(10, 42);
            _replaceLabel.AutoSize = true;
            _replaceText.SetBounds(100, 38, 210, 20);
            _matchCase.Text = "Match case";
            _matchCase.SetBounds(10, 70, 150, 20);
            _wholeWord.Text = "Whole words only";
            _wholeWord.SetBounds(10, 94, 150, 20);
            _findNext.Text = "Find Next";
            _findNext.SetBounds(320, 8, 90, 24);
            _replace.Text = "Replace";
            _replace.SetBounds(320, 36, 90, 24);
            _replaceAll.Text = "Replace All";
            _replaceAll.SetBounds(320, 64, 90, 24);
            _close.Text = "Close";
            _close.SetBounds(320, 96, 90, 24);
            _close.DialogResult = DialogResult.Cancel;

            _findNext.Click += (s, e) => FindNext();
            _replace.Click += (s, e) => ReplaceOne();
            _replaceAll.Click += (s, e) => ReplaceAll();
            _close.Click += (s, e) => Close();

            Controls.AddRange(new Control[] { findLabel, _findText, _replaceLabel, _replaceText, _matchCase, _wholeWord, _findNext, _replace, _replaceAll, _close });
            AcceptButton = _findNext;
            CancelButton = _close;
        }

        /// <summary>Opens the dialog on an editor, modal or not, for finding or for replacing.</summary>
        public DialogResult Execute(SyntaxEdit edit, bool modal, bool replace)
        {
            _edit = edit;
            Text = replace ? "Replace" : "Find";
            _replaceLabel.Visible = _replaceText.Visible = _replace.Visible = _replaceAll.Visible = replace;
            if (edit.SelectionLength > 0 && edit.SelectedText.IndexOf('\n') < 0) _findText.Text = edit.SelectedText;
            Form owner = edit.FindForm();
            if (modal) return ShowDialog(owner);
            Show(owner);
            return DialogResult.None;
        }

        private SearchOptions Options
        {
            get
            {
                SearchOptions o = SearchOptions.EntireScope;
                if (_matchCase.Checked) o |= SearchOptions.CaseSensitive;
                if (_wholeWord.Checked) o |= SearchOptions.WholeWordsOnly;
                return o;
            }
        }

        private bool FindNext()
        {
            if (_edit == null || _findText.Text.Length == 0) return false;
            bool found = _edit.Find(_findText.Text, Options);
            if (!found) MessageBox.Show(this, "\"" + _findText.Text + "\" was not found.", Text);
            return found;
        }

        private bool SelectionMatches()
        {
            StringComparison cmp = _matchCase.Checked ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            return _edit.SelectionLength > 0 && string.Equals(_edit.SelectedText, _findText.Text, cmp);
        }

        private void ReplaceOne()
        {
            if (_edit == null || _findText.Text.Length == 0) return;
            if (SelectionMatches()) _edit.SelectedText = _replaceText.Text;
            FindNext();
        }

        private void ReplaceAll()
        {
            if (_edit == null || _findText.Text.Length == 0) return;
            SearchOptions o = Options & ~SearchOptions.EntireScope;
            int count = 0;
            _edit.Source.BeginUpdate();
            _edit.Select(0, 0);
            while (_edit.Find(_findText.Text, o))
            {
                _edit.SelectedText = _replaceText.Text;
                count++;
            }
            _edit.Source.EndUpdate();
            MessageBox.Show(this, count + " replaced.", Text);
        }
    }
}
