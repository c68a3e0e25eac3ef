// Stand-in for Microsoft.Phone.UserData.Account: a calendar account of the phone, read from the PHONE_CALENDAR file.
namespace Microsoft.Phone.UserData
{
    public partial class Account
    {
        internal Account(string name) { Name = name; }

        public string Name { get; private set; }
    }
}
