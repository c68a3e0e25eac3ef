namespace C1.Phone.FlexGrid
{
	/// <summary>
	/// Represents a row in a <see cref="C1FlexGrid"/>.
	/// </summary>
	public class BoundRow : Row
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="dataItem">The bound data item represented by the row.</param>
		public BoundRow(object dataItem)
		{
			// DataItem holds the item given at construction.
			this.DataItem = dataItem;
		}
	}
}
