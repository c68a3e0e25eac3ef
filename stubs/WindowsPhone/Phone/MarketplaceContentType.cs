// Stand-in for Microsoft.Phone.Tasks.MarketplaceContentType: the kind of marketplace item to show.
namespace Microsoft.Phone.Tasks
{
    public enum MarketplaceContentType { Applications }
}
