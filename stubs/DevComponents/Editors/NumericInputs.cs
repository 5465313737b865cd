// Stand-in for the DevComponents Editors DoubleInput and IntegerInput (DialogThematicRasterNew): standard
// up-down boxes holding a Double or an Integer kept within MinValue..MaxValue. The spin buttons and the
// mouse wheel step by Increment, typed text is taken on Enter and when the box is left (before Leave is
// raised), and ValueChanged is raised on every change of Value outside BeginInit/EndInit.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace DevComponents.Editors
{
    /// <summary>A button of an input box (calculator, free text): whether it shows and its shortcut key.</summary>
    public class InputButtonSettings
    {
        public bool Visible { get; set; }
        public eShortcut Shortcut { get; set; } = eShortcut.None;
    }

    /// <summary>What DoubleInput and IntegerInput share; values are held as Double.</summary>
    public abstract class NumericInputBase : UpDownBase, ISupportInitialize
    {
        private double _value;
        private double _min = double.MinValue;
        private double _max = double.MaxValue;
        private bool _initializing;
        private bool _showUpDown = true;

        protected NumericInputBase()
        {
            UpdateEditText();
        }

        public event EventHandler ValueChanged;

        /// <summary>
        /// BackgroundStyle and the two button settings are only stored here: no border style is
        /// painted, and no calculator or free-text button appears when Visible is set, unlike
        /// DotNetBar, which shows those buttons.
        /// </summary>
        public StyleClassSettings BackgroundStyle { get; } = new StyleClassSettings();
        public InputButtonSettings ButtonCalculator { get; } = new InputButtonSettings();
        public InputButtonSettings ButtonFreeText { get; } = new InputButtonSettings();

        public bool ShowUpDown
        {
            get { return _showUpDown; }
            set
            {
                _showUpDown = value;
                foreach (Control c in Controls)
                    if (!(c is TextBoxBase)) c.Visible = value;
            }
        }

        protected double CoreValue
        {
            get { return _value; }
            set { SetCoreValue(value); }
        }

        protected double CoreMin
        {
            get { return _min; }
            set { _min = value; if (!_initializing) SetCoreValue(_value); }
        }

        protected double CoreMax
        {
            get { return _max; }
            set { _max = value; if (!_initializing) SetCoreValue(_value); }
        }

        protected abstract double Step { get; }

        /// <summary>Rounds a value to what the box holds (whole numbers for IntegerInput).</summary>
        protected abstract double Normalize(double value);

        protected abstract string Format(double value);

        private void SetCoreValue(double value)
        {
            if (!_initializing)
            {
                if (value < _min) value = _min;
                if (value > _max) value = _max;
            }
            value = Normalize(value);
            bool changed = !value.Equals(_value);
            _value = value;
            UpdateEditText();
            if (changed && !_initializing)
            {
                EventHandler h = ValueChanged;
                if (h != null) h(this, EventArgs.Empty);
            }
        }

        public override void UpButton()
        {
            ParseText();
            SetCoreValue(_value + Step);
        }

        public override void DownButton()
        {
            ParseText();
            SetCoreValue(_value - Step);
        }

        protected override void UpdateEditText()
        {
            UserEdit = false;
            ChangingText = true;
            Text = Format(_value);
            ChangingText = false;
            UserEdit = false;
        }

        protected override void ValidateEditText()
        {
            ParseText();
        }

        /// <summary>Takes the typed text as the value; text that is no number puts the value back.</summary>
        private void ParseText()
        {
            double typed;
            if (double.TryParse(Text, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out typed))
                SetCoreValue(typed);
            else
                UpdateEditText();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Enter) ParseText();
        }

        protected override void OnLeave(EventArgs e)
        {
            ParseText();
            base.OnLeave(e);
        }

        public void BeginInit()
        {
            _initializing = true;
        }

        public void EndInit()
        {
            _initializing = false;
            double v = _value;
            if (v < _min) v = _min;
            if (v > _max) v = _max;
            _value = Normalize(v);
            UpdateEditText();
        }
    }

    public class DoubleInput : NumericInputBase
    {
        public double Value
        {
            get { return CoreValue; }
            set { CoreValue = value; }
        }

        public double MinValue
        {
            get { return CoreMin; }
            set { CoreMin = value; }
        }

        public double MaxValue
        {
            get { return CoreMax; }
            set { CoreMax = value; }
        }

        public double Increment { get; set; } = 1.0;

        protected override double Step
        {
            get { return Increment; }
        }

        protected override double Normalize(double value)
        {
            return value;
        }

        protected override string Format(double value)
        {
            return value.ToString(CultureInfo.CurrentCulture);
        }
    }

    public class IntegerInput : NumericInputBase
    {
        public IntegerInput()
        {
            CoreMin = int.MinValue;
            CoreMax = int.MaxValue;
        }

        public int Value
        {
            get { return (int)CoreValue; }
            set { CoreValue = value; }
        }

        public int MinValue
        {
            get { return (int)CoreMin; }
            set { CoreMin = value; }
        }

        public int MaxValue
        {
            get { return (int)CoreMax; }
            set { CoreMax = value; }
        }

        protected override double Step
        {
            // The spin buttons and the wheel always step by 1 in this stub, which has no Increment
            // property; DotNetBar's IntegerInput takes the step from its Increment.
            get { return 1.0; }
        }

        protected override double Normalize(double value)
        {
            return Math.Round(value, MidpointRounding.AwayFromZero);
        }

        protected override string Format(double value)
        {
            return ((int)value).ToString(CultureInfo.CurrentCulture);
        }
    }
}
