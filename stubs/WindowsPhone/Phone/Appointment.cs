// Stand-in for Microsoft.Phone.UserData.Appointment: one entry of the PHONE_CALENDAR file.
using System;
using System.Collections.Generic;

namespace Microsoft.Phone.UserData
{
    public partial class Appointment
    {
        internal Appointment() { }

        public string Subject { get; internal set; }
        public DateTime StartTime { get; internal set; }
        public DateTime EndTime { get; internal set; }
        public bool IsAllDayEvent { get; internal set; }
        public bool IsPrivate { get; internal set; }
        public string Location { get; internal set; }
        public string Details { get; internal set; }
        public Account Account { get; internal set; }
        public IEnumerable<Attendee> Attendees { get; internal set; }
        public AppointmentStatus Status { get; internal set; }
    }
}
