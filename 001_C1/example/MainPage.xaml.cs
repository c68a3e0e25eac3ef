using System;
using System.Collections.Generic;
using System.Windows;
using Microsoft.Phone.Controls;

namespace C1.Example
{
    /// <summary>
    /// The example's page: a grid bound to a short list of products.
    /// </summary>
    public partial class MainPage : PhoneApplicationPage
    {
        /// <summary>
        /// Loads MainPage.xaml and gives the grid its list through the page's DataContext.
        /// </summary>
        public MainPage()
        {
            Application.LoadComponent(this, new Uri("/C1.Example;component/MainPage.xaml", UriKind.Relative));
            DataContext = new List<Product>
            {
                new Product { Name = "Apples", Price = 1.20m, Quantity = 12, InStock = true },
                new Product { Name = "Bread", Price = 2.45m, Quantity = 3, InStock = true },
                new Product { Name = "Cheese", Price = 4.90m, Quantity = 0, InStock = false },
                new Product { Name = "Dates", Price = 3.10m, Quantity = 7, InStock = true },
            };
        }
    }
}
