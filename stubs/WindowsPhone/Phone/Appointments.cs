// Stand-in for Microsoft.Phone.UserData.Appointments: searches the PHONE_CALENDAR file (see PhoneCalendar.cs).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Threading;

namespace Microsoft.Phone.UserData
{
    public partial class Appointments
    {
        public event EventHandler<AppointmentsSearchEventArgs> SearchCompleted;

        public IEnumerable<Account> Accounts
        {
            get
            {
                List<Account> accounts;
                List<Appointment> appointments;
                PhoneCalendar.Read(out accounts, out appointments);
                return accounts;
            }
        }

        /// <summary>
        /// Finds the appointments of the account (by name) that overlap start..end, earliest first, at most
        /// maximumItems of them; SearchCompleted is raised through the dispatcher, as on the phone.
        /// </summary>
        public void SearchAsync(DateTime start, DateTime end, int maximumItems, Account account, object state)
        {
            List<Account> accounts;
            List<Appointment> appointments;
            PhoneCalendar.Read(out accounts, out appointments);
            var results = appointments
                .Where(a => account == null || a.Account.Name == account.Name)
                .Where(a => a.StartTime <= end && a.EndTime >= start)
                .OrderBy(a => a.StartTime)
                .Take(maximumItems)
                .ToList();
            Dispatcher.Current.BeginInvoke(new Action(() =>
            {
                var h = SearchCompleted;
                if (h != null) h(this, new AppointmentsSearchEventArgs(start, end, results, state));
            }));
        }
    }
}
