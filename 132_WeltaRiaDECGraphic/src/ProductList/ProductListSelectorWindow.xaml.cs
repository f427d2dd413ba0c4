namespace WeltaRia.DECGraphic.ProductList
{
	using System;
	using System.Collections.ObjectModel;
	using System.Collections.Generic;
	using System.IO;
	using System.Reflection;
    using System.Windows;
    using System.Windows.Controls;
	using ZALDETIA.CommonLibrary.WPF;
	using WeltaRia.BusinessLogic;
	using ZALDETIA.CommonLibrary;


	/// <summary>
	/// Interaction logic for ProductListSelectorWindow.xaml
	/// </summary>
	public partial class ProductListSelectorWindow : Window
	{
		private bool _skipped = false;
		private ProductListSelectorViewModel _viewModel;


		public ProductListSelectorWindow(ProductListSelectorViewModel viewModel)
		{
			this.InitializeComponent();

			this._viewModel = viewModel;
			// The view model closes the dialog by calling this action, which sets DialogResult to
			// true.
			viewModel.CloseAction = new Action(this.HandleViewModelRequestClose);
			this.DataContext = viewModel;

			// Both dictionaries are loaded from the folder of this assembly.
			Collection<ResourceDictionary> resourceDictionary =	ResourceDictionaryManager.GetMergedResourceDictionaries(
				Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), 
				new List<string> { "ProductListResourceDictionary.xaml", "CustomProductListResourceDictionary.xaml" });

			if (resourceDictionary != null)
			{
				foreach (var dictionary in resourceDictionary)
				{
					this.Resources.MergedDictionaries.Add(dictionary);
				}
			}
		}


		public ProductListSelections GetSelections()
		{
			// Skip still ends with DialogResult true, so this flag is what tells a skip apart from
			// a real selection.
			if (this._skipped || this._viewModel.ProductListViewModel == null)
				return null;
			return this._viewModel.ProductListViewModel.GetSelections();
		}


		/// <summary>
		/// Shows the product list selector when the configuration and the user's security allow it.
		/// </summary>
		/// <param name="configuration">The combined product selection and configurator configuration.</param>
		/// <param name="selections">The selections made, or null if none.</param>
		/// <param name="parentWindowHandle">The handle of the parent window, or IntPtr.Zero.</param>
		/// <returns>True if the operation was not canceled. False to indicate the operation was canceled by the user.</returns>
		public static bool ShowProductList(CombinedProductSelectionAndDECConfiguration configuration, out ProductListSelections selections, IntPtr parentWindowHandle)
		{
			// When the dialog is not allowed, this returns true with null selections, the same as
			// a skip.
			if (configuration == null ||
				!configuration.Debug ||
				configuration.User == null ||
				!configuration.User.ValidateSecurity("ShowProductLists"))
			{
				selections = null;
				return true;
			}

			ProductListSelectorWindow psw = new ProductListSelectorWindow(new ProductListSelectorViewModel(configuration.AllDataAccess));
			if (parentWindowHandle != IntPtr.Zero)
				psw.SetWPFWindowWithParentHandle(parentWindowHandle);

			// Closing the window any other way leaves DialogResult unset, which is treated as a
			// cancel.
			if(psw.ShowDialog().GetValueOrDefault(false))
			{
				selections = psw.GetSelections();
				return true;
			}
			else
			{
				selections = null;
				return false;
			}
		}


		private void HandleViewModelRequestClose()
		{
			this.DialogResult = true;
		}


		private void buttonSkip_Click(object sender, RoutedEventArgs e)
		{
			this._skipped = true;
			this.DialogResult = true;
		}
	}
}
