// Stand-in for Microsoft.Phone.UserData.ContactPhoneNumber: one phone number of a contact.
namespace Microsoft.Phone.UserData
{
    public partial class ContactPhoneNumber
    {
        public string PhoneNumber { get; set; }
    }
}
