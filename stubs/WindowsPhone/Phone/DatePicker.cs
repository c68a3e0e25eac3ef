// Stand-in for the phone toolkit's DatePicker (Microsoft.Phone.Controls): a date value that reports its changes.
using System;
using System.Windows.Controls;

namespace Microsoft.Phone.Controls
{
    public partial class DatePicker : Control
    {
        private DateTime? _value;

        public DateTime? Value
        {
            get { return _value; }
            set
            {
                DateTime? old = _value;
                _value = value;
                if (old != value && ValueChanged != null)
                    ValueChanged(this, new DateTimeValueChangedEventArgs(old, value));
            }
        }

        public event EventHandler<DateTimeValueChangedEventArgs> ValueChanged;
    }
}
