// Stand-in for Silverlight's System.ComponentModel.GroupDescription.
using System.Globalization;

namespace System.ComponentModel
{
    /// <summary>Says which group an item belongs to at one level.</summary>
    public abstract partial class GroupDescription
    {
        /// <summary>Gets the name of the group that holds the item.</summary>
        public abstract object GroupNameFromItem(object item, int level, CultureInfo culture);
    }
}
