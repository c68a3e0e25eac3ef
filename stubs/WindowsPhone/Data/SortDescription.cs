// Stand-in for Silverlight's System.ComponentModel.SortDescription.
namespace System.ComponentModel
{
    /// <summary>A property to sort by and the direction.</summary>
    public struct SortDescription
    {
        /// <summary>Creates a sort description.</summary>
        public SortDescription(string propertyName, ListSortDirection direction)
        {
            PropertyName = propertyName;
            Direction = direction;
        }
        /// <summary>The property sorted by.</summary>
        public string PropertyName { get; set; }
        /// <summary>The sort direction.</summary>
        public ListSortDirection Direction { get; set; }
    }
}
