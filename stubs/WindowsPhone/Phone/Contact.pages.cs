// Stand-in for Microsoft.Phone.UserData.Contact: the name, phone numbers and e-mail addresses that the contact page shows.
using System.Collections.Generic;

namespace Microsoft.Phone.UserData
{
    public partial class Contact
    {
        public string DisplayName { get; set; }
        public IEnumerable<ContactPhoneNumber> PhoneNumbers { get; set; }
        public IEnumerable<ContactEmailAddress> EmailAddresses { get; set; }
    }
}
