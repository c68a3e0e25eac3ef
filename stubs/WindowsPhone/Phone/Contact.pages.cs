// Stand-in for Microsoft.Phone.UserData.Contact: the name that the contact page shows.
namespace Microsoft.Phone.UserData
{
    public partial class Contact
    {
        public string DisplayName { get; set; }
    }
}
