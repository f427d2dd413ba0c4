/*
 * Keeps the product list control disabled until it has a DataContext, and re-checks on each
 * DataContext change so that it enables once a list is bound.
 */
namespace WeltaRia.DECGraphic.ProductList
{
	using System.Windows;
	using System.Windows.Controls;


	public partial class ProductListControl : UserControl
	{
		public ProductListControl()
		{
			InitializeComponent();
			DisableUntilListSelected();
		}

		private void DisableUntilListSelected()
		{
			this.IsEnabled = this.DataContext != null;
		}

		protected override void OnPropertyChanged(DependencyPropertyChangedEventArgs e)
		{
			base.OnPropertyChanged(e);

			if (e.Property.Name.Equals("DataContext"))
			{
				DisableUntilListSelected();
			}
		}
	}
}
