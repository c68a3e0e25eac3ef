// Stand-in specific (no phone counterpart): the phone's calendar, read from the JSON file that the environment
// variable PHONE_CALENDAR names. Without the variable the phone has no accounts and no appointments.
//
//   { "accounts": [ "Work", "Home" ],
//     "appointments": [ { "subject": "Dentist", "start": "2025-03-04T10:00", "end": "2025-03-04T11:00",
//                         "account": "Home", "allDay": false, "private": false, "location": "Main St 1",
//                         "details": "...", "status": "Busy",
//                         "attendees": [ { "name": "Ann", "email": "ann@example.org" } ] } ] }
//
// Times are read with the invariant culture; every member but "subject", "start" and "end" may be left out.
// An account named only by an appointment is added after the listed ones.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text.Json;

namespace Microsoft.Phone.UserData
{
    internal static class PhoneCalendar
    {
        internal const string Variable = "PHONE_CALENDAR";

        /// <summary>Reads the file afresh, so a test or the host may change it between searches.</summary>
        internal static void Read(out List<Account> accounts, out List<Appointment> appointments)
        {
            accounts = new List<Account>();
            appointments = new List<Appointment>();
            var path = Environment.GetEnvironmentVariable(Variable);
            if (string.IsNullOrEmpty(path)) return;
            using (var doc = JsonDocument.Parse(File.ReadAllText(path)))
            {
                var root = doc.RootElement;
                JsonElement list;
                if (root.TryGetProperty("accounts", out list))
                    foreach (var a in list.EnumerateArray()) AccountNamed(accounts, a.GetString());
                if (!root.TryGetProperty("appointments", out list)) return;
                foreach (var a in list.EnumerateArray())
                {
                    var attendees = new List<Attendee>();
                    JsonElement people;
                    if (a.TryGetProperty("attendees", out people))
                        foreach (var p in people.EnumerateArray())
                            attendees.Add(new Attendee { DisplayName = Text(p, "name"), EmailAddress = Text(p, "email") });
                    var status = Text(a, "status");
                    appointments.Add(new Appointment
                    {
                        Subject = Text(a, "subject"),
                        StartTime = DateTime.Parse(Text(a, "start"), CultureInfo.InvariantCulture),
                        EndTime = DateTime.Parse(Text(a, "end"), CultureInfo.InvariantCulture),
                        Account = AccountNamed(accounts, Text(a, "account") ?? ""),
                        IsAllDayEvent = Flag(a, "allDay"),
                        IsPrivate = Flag(a, "private"),
                        Location = Text(a, "location"),
                        Details = Text(a, "details"),
                        Status = status == null ? AppointmentStatus.Busy : (AppointmentStatus)Enum.Parse(typeof(AppointmentStatus), status),
                        Attendees = attendees
                    });
                }
            }
        }

        static Account AccountNamed(List<Account> accounts, string name)
        {
            var found = accounts.Find(a => a.Name == name);
            if (found == null) accounts.Add(found = new Account(name));
            return found;
        }

        static string Text(JsonElement e, string name)
        {
            JsonElement v;
            return e.TryGetProperty(name, out v) ? v.GetString() : null;
        }

        static bool Flag(JsonElement e, string name)
        {
            JsonElement v;
            return e.TryGetProperty(name, out v) && v.GetBoolean();
        }
    }
}
