// Stand-in for the QWhale Editor SyntaxEdit script editor (frmMapMathSng, frmMapMathMult): a standard
// multi-line TextBox with its Text and TextChanged, LoadFile/SaveFile of plain text, Selection
// (Copy, Cut, Paste, SelectAll), Find and the caret Position as column X and line Y, MoveTo, Source
// Begin/EndUpdate and Printing (a print dialog, then the text printed page by page). It shows every line
// and colours nothing: Outlining has no folds to collapse or expand.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;
using QWhale.Editor.TextSource;

namespace QWhale.Editor.TextSource
{
    [Flags]
    public enum SearchOptions
    {
        None = 0,
        CaseSensitive = 1,
        WholeWordsOnly = 2,
        /// <summary>Goes on from the top when the end is reached.</summary>
        EntireScope = 32,
        /// <summary>Also searches folded text (all text is shown here, so all is searched anyway).</summary>
        SearchHiddenText = 64
    }

    [Flags]
    public enum IndentOptions
    {
        None = 0
    }
}

namespace QWhale.Editor
{
    [Flags]
    public enum GutterOptions
    {
        None = 0
    }

    public class SyntaxEditGutter
    {
        public GutterOptions Options { get; set; }
    }

    public class SyntaxEditMargin
    {
        public bool ShowHints { get; set; }
    }

    /// <summary>Folding of blocks. The editor shows every line, so there is nothing to fold.</summary>
    public class SyntaxEditOutlining
    {
        public bool AllowOutlining { get; set; }

        public void FullCollapse() { }

        public void Expand(int line) { }
    }

    public class SyntaxEditSelection
    {
        private readonly SyntaxEdit _edit;

        internal SyntaxEditSelection(SyntaxEdit edit)
        {
            _edit = edit;
        }

        public void Copy() { _edit.Copy(); }
        public void Cut() { _edit.Cut(); }
        public void Paste() { _edit.Paste(); }
        public void SelectAll() { _edit.SelectAll(); }
    }

    /// <summary>Batches changes to the text: the editor's layout waits until the last EndUpdate.</summary>
    public class SyntaxEditSource
    {
        private readonly SyntaxEdit _edit;
        private int _updateCount;

        internal SyntaxEditSource(SyntaxEdit edit)
        {
            _edit = edit;
        }

        public void BeginUpdate()
        {
            if (_updateCount++ == 0) _edit.SuspendLayout();
        }

        public void EndUpdate()
        {
            if (_updateCount == 0) return;
            if (--_updateCount == 0)
            {
                _edit.ResumeLayout(true);
                _edit.Invalidate();
            }
        }
    }

    /// <summary>Prints the editor's text in its font, as many lines a page as fit.</summary>
    public class SyntaxEditPrinting
    {
        private readonly SyntaxEdit _edit;
        private readonly PrintDocument _document = new PrintDocument();
        private string[] _lines;
        private int _nextLine;

        internal SyntaxEditPrinting(SyntaxEdit edit)
        {
            _edit = edit;
            _document.BeginPrint += (s, e) => { _lines = _edit.Lines; _nextLine = 0; };
            _document.PrintPage += PrintPage;
        }

        public bool ShowPrintOptionsDialog { get; set; }

        public DialogResult ExecutePrintOptionsDialog()
        {
            using (PrintDialog dlg = new PrintDialog())
            {
                dlg.Document = _document;
                dlg.UseEXDialog = true;
                return dlg.ShowDialog(_edit.FindForm());
            }
        }

        public void Print()
        {
            _document.DocumentName = string.IsNullOrEmpty(_edit.FileName) ? "Script" : Path.GetFileName(_edit.FileName);
            _document.Print();
        }

        private void PrintPage(object sender, PrintPageEventArgs e)
        {
            Font font = _edit.Font;
            float lineHeight = font.GetHeight(e.Graphics);
            float y = e.MarginBounds.Top;
            using (StringFormat fmt = new StringFormat(StringFormatFlags.NoWrap) { Trimming = StringTrimming.EllipsisCharacter })
            {
                while (_nextLine < _lines.Length && y + lineHeight <= e.MarginBounds.Bottom)
                {
                    RectangleF r = new RectangleF(e.MarginBounds.Left, y, e.MarginBounds.Width, lineHeight);
                    e.Graphics.DrawString(_lines[_nextLine].Replace("\t", "    "), font, Brushes.Black, r, fmt);
                    y += lineHeight;
                    _nextLine++;
                }
            }
            e.HasMorePages = _nextLine < _lines.Length;
        }
    }

    public class SyntaxEdit : TextBox
    {
        public SyntaxEdit()
        {
            Multiline = true;
            AcceptsReturn = true;
            WordWrap = false;
            ScrollBars = ScrollBars.Both;
            Gutter = new SyntaxEditGutter();
            EditMargin = new SyntaxEditMargin();
            Outlining = new SyntaxEditOutlining();
            Selection = new SyntaxEditSelection(this);
            Source = new SyntaxEditSource(this);
            Printing = new SyntaxEditPrinting(this);
        }

        public SyntaxEdit(IContainer container) : this()
        {
            if (container != null) container.Add(this);
        }

        public SyntaxEditGutter Gutter { get; }
        public SyntaxEditMargin EditMargin { get; }
        public SyntaxEditOutlining Outlining { get; }
        public SyntaxEditSelection Selection { get; }
        public SyntaxEditSource Source { get; }
        public SyntaxEditPrinting Printing { get; }

        public bool AutoCorrection { get; set; }
        public IndentOptions IndentOptions { get; set; }

        /// <summary>The parser the designer attaches (QWhale.Syntax.Parsers.VbParser).</summary>
        public object Lexer { get; set; }

        /// <summary>The file last loaded or saved.</summary>
        internal string FileName { get; private set; }

        public bool AcceptTabs
        {
            get { return AcceptsTab; }
            set { AcceptsTab = value; }
        }

        public bool KeepCaretOnLostFocus
        {
            get { return !HideSelection; }
            set { HideSelection = !value; }
        }

        public void LoadFile(string fileName)
        {
            Text = File.ReadAllText(fileName);
            FileName = fileName;
            Select(0, 0);
        }

        public void SaveFile(string fileName)
        {
            File.WriteAllText(fileName, Text);
            FileName = fileName;
        }

        /// <summary>The caret: X is the column, Y the line (both from 0), counted in Text.</summary>
        public Point Position
        {
            get
            {
                string all = Text;
                int index = Math.Min(SelectionStart, all.Length);
                int line = 0;
                for (int i = 0; i < index; i++)
                    if (all[i] == '\n') line++;
                int lineStart = index == 0 ? 0 : all.LastIndexOf('\n', index - 1) + 1;
                return new Point(index - lineStart, line);
            }
            set { MoveTo(value); }
        }

        /// <summary>Puts the caret at column X of line Y (within the text) and scrolls it into view.</summary>
        public void MoveTo(Point position)
        {
            string all = Text;
            int index = 0;
            for (int line = 0; line < position.Y && index >= 0; line++)
            {
                index = all.IndexOf('\n', index);
                if (index >= 0) index++;
            }
            if (index < 0) index = all.Length;
            int lineEnd = all.IndexOf('\n', index);
            if (lineEnd < 0) lineEnd = all.Length;
            if (lineEnd > index && all[lineEnd - 1] == '\r') lineEnd--;
            Select(Math.Min(lineEnd, index + Math.Max(0, position.X)), 0);
            ScrollToCaret();
        }

        /// <summary>Finds text after the selection (from the top again with EntireScope) and selects it.</summary>
        public bool Find(string text, SearchOptions options)
        {
            if (string.IsNullOrEmpty(text)) return false;
            string all = Text;
            int from = Math.Min(all.Length, SelectionStart + SelectionLength);
            int found = IndexOf(all, text, from, all.Length, options);
            if (found < 0 && (options & SearchOptions.EntireScope) != 0)
                found = IndexOf(all, text, 0, Math.Min(all.Length, from + text.Length - 1), options);
            if (found < 0) return false;
            Select(found, text.Length);
            ScrollToCaret();
            return true;
        }

        private static int IndexOf(string all, string text, int start, int end, SearchOptions options)
        {
            StringComparison cmp = (options & SearchOptions.CaseSensitive) != 0 ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            int i = start;
            while (i <= end - text.Length)
            {
                int found = all.IndexOf(text, i, end - i, cmp);
                if (found < 0) return -1;
                if ((options & SearchOptions.WholeWordsOnly) == 0 || IsWholeWord(all, found, text.Length)) return found;
                i = found + 1;
            }
            return -1;
        }

        private static bool IsWholeWord(string all, int index, int length)
        {
            bool before = index == 0 || !IsWordChar(all[index - 1]);
            bool after = index + length >= all.Length || !IsWordChar(all[index + length]);
            return before && after;
        }

        private static bool IsWordChar(char c)
        {
            return char.IsLetterOrDigit(c) || c == '_';
        }
    }
}
