using System;
using System.Windows.Forms;

namespace Dalsadex.WinForms
{
    /// <summary>
    /// Check box bound to an arbitrary value: CheckValue maps to the check state through
    /// TrueValue, FalseValue and NullValue (the indeterminate state).
    /// </summary>
    public class NCheckBox : CheckBox
    {
        private object _nullValue = DBNull.Value;
        private object _trueValue = true;
        private object _falseValue = false;

        public event EventHandler CheckValueChanged;

        public object NullValue
        {
            get { return _nullValue; }
            set { _nullValue = value; }
        }

        public object TrueValue
        {
            get { return _trueValue; }
            set { _trueValue = value; }
        }

        public object FalseValue
        {
            get { return _falseValue; }
            set { _falseValue = value; }
        }

        public object CheckValue
        {
            get
            {
                switch (CheckState)
                {
                    case CheckState.Checked: return _trueValue;
                    case CheckState.Unchecked: return _falseValue;
                    default: return _nullValue;
                }
            }
            set { CheckState = FromCheckValue(value); }
        }

        public CheckState FromCheckValue(object value)
        {
            if (Equals(value, _trueValue)) return CheckState.Checked;
            if (Equals(value, _falseValue)) return CheckState.Unchecked;
            return CheckState.Indeterminate;
        }

        protected override void OnCheckStateChanged(EventArgs e)
        {
            base.OnCheckStateChanged(e);
            if (CheckValueChanged != null)
                CheckValueChanged(this, EventArgs.Empty);
        }
    }
}
