namespace C1.Example
{
    /// <summary>
    /// A product of the example's list: one row of the grid.
    /// </summary>
    public class Product
    {
        /// <summary>
        /// Gets or sets the product's name.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets the price of one unit.
        /// </summary>
        public decimal Price { get; set; }

        /// <summary>
        /// Gets or sets how many units there are.
        /// </summary>
        public int Quantity { get; set; }

        /// <summary>
        /// Gets or sets whether the product can be ordered.
        /// </summary>
        public bool InStock { get; set; }
    }
}
