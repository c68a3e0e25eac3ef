// Stand-in for Microsoft.Phone.UserData.ContactEmailAddress: one e-mail address of a contact.
namespace Microsoft.Phone.UserData
{
    public partial class ContactEmailAddress
    {
        public string EmailAddress { get; set; }
    }
}
