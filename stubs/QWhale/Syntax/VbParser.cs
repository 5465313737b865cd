// Stand-in for the QWhale Syntax VB parser and its option flags (frmMapMathSng, frmMapMathMult). The
// stand-in editor is a plain text box that colours nothing, so the parser only keeps what the designer
// sets on it (its options, start state and the colour scheme from the form's resources).
using System.ComponentModel;

namespace QWhale.Syntax
{
    [System.Flags]
    public enum SyntaxOptions
    {
        None = 0
    }
}

namespace QWhale.Syntax.Parsers
{
    public class VbParser : Component
    {
        public int DefaultState { get; set; }
        public QWhale.Syntax.SyntaxOptions Options { get; set; }
        public string XmlScheme { get; set; } = "";
    }
}
