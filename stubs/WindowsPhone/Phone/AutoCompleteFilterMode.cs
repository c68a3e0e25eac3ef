// Stand-in for the phone toolkit's AutoCompleteFilterMode: the one mode the app uses.
namespace Microsoft.Phone.Controls
{
    public enum AutoCompleteFilterMode { Contains }
}
