// Stand-in for the phone toolkit's DateTimeValueChangedEventArgs (Microsoft.Phone.Controls).
using System;
namespace Microsoft.Phone.Controls
{
    public partial class DateTimeValueChangedEventArgs : EventArgs
    {
        public DateTimeValueChangedEventArgs(DateTime? oldDateTime, DateTime? newDateTime)
        {
            OldDateTime = oldDateTime;
            NewDateTime = newDateTime;
        }

        public DateTime? OldDateTime { get; private set; }
        public DateTime? NewDateTime { get; private set; }
    }
}
