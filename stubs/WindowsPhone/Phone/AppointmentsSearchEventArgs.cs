// Stand-in for Microsoft.Phone.UserData.AppointmentsSearchEventArgs: the answer to one Appointments.SearchAsync.
using System;
using System.Collections.Generic;

namespace Microsoft.Phone.UserData
{
    public partial class AppointmentsSearchEventArgs : EventArgs
    {
        internal AppointmentsSearchEventArgs(DateTime start, DateTime end, IEnumerable<Appointment> results, object state)
        {
            StartTimeInclusive = start;
            EndTimeInclusive = end;
            Results = results;
            State = state;
        }

        public DateTime StartTimeInclusive { get; private set; }
        public DateTime EndTimeInclusive { get; private set; }
        public IEnumerable<Appointment> Results { get; private set; }
        public object State { get; private set; }
    }
}
