// Stand-in for Microsoft.Phone.UserData.Contact: a phone contact; the stand-in keeps no pictures.
using System.IO;

namespace Microsoft.Phone.UserData
{
    public partial class Contact
    {
        /// <summary>Stand-in: no contact has a stored picture, so this is always null.</summary>
        public Stream GetPicture() { return null; }
    }
}
