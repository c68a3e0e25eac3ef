// Stand-in for Microsoft.Phone.UserData.AppointmentStatus: the free/busy state of an appointment.
namespace Microsoft.Phone.UserData
{
    public enum AppointmentStatus { Free, Tentative, Busy, OutOfOffice }
}
