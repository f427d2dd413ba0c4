/*
 * Dialog window that hosts a ProductListViewModel: it routes the view model's close action to a
 * handler setting DialogResult to true, merges two product list resource dictionaries found beside
 * the executing assembly, and after closing returns the view model's selections.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.WPF;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Reflection;
using System.Windows;

namespace WeltaRia.DECGraphic.ProductList
{
    public partial class ProductListWindow : System.Windows.Window
    {
        #region Constructors

        public ProductListWindow(ProductListViewModel context)
        {
            InitializeComponent();

            // Hooked before DataContext is set, so choosing a tile ends the dialog with
            // DialogResult true.
            context.CloseAction = HandleViewModelRequestClose;
            Collection<ResourceDictionary> dictionaries = ResourceDictionaryManager.GetMergedResourceDictionaries(
                Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location),
                new List<string>() { "ProductListResourceDictionary.xaml", "CustomProductListResourceDictionary.xaml" });
            // A null result adds no dictionaries, and the window keeps only its own resources.
            if (dictionaries != null)
            {
                foreach (ResourceDictionary dictionary in dictionaries)
                {
                    Resources.MergedDictionaries.Add(dictionary);
                }
            }

            DataContext = context;
        }

        public ProductListSelections GetSelections()
        {
            return ((ProductListViewModel)DataContext).GetSelections();
        }

        #region Callbacks/handlers

        #region IRequestClose

        private void HandleViewModelRequestClose()
        {
            // Setting DialogResult on a window opened with ShowDialog closes it and makes
            // ShowDialog return true.
            DialogResult = true;
        }

        #endregion // IRequestClose

        #endregion // Callbacks/handlers

        #endregion // Constructors
    }
}
