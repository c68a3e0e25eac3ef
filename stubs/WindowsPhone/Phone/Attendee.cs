// Stand-in for Microsoft.Phone.UserData.Attendee: one attendee of an appointment, read from the PHONE_CALENDAR file.
namespace Microsoft.Phone.UserData
{
    public partial class Attendee
    {
        public string DisplayName { get; internal set; }
        public string EmailAddress { get; internal set; }
    }
}
