/*
 * Hosts the part selector window around a PartSelectorMainContext. The constructor stores the
 * configuration, data access, image path and two price-hiding flags, then merges the style
 * dictionaries found beside the executing assembly into the window resources. On the first Loaded
 * event it initializes partsMainControl, builds the context from all parts and the full tree, and
 * makes it the DataContext. GetPartsAdded reads the result back from that context, and Closed
 * disposes it. Text boxes get select-all behaviour through class handlers registered once per
 * process.
 */
using ZALDETIA.CommonLibrary.WPF;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;

namespace PartSelectorUI
{
    public partial class MainWindow : Window
    {
        private IDataAccess _dataAccess;
        private PartsAppConfig _partsAppConfig;
        private bool _isLoaded;
        private PartSelectorMainContext _mainContext;
        private string _partsImagePath;
        private bool _hidePrice;
        private bool _hidePriceInGrid;
        /// <summary>
        /// Static, so it is shared by every MainWindow in the process, unlike _isLoaded, which
        /// belongs to one window.
        /// </summary>
        private static bool _classHandlersRegistered;

        public MainWindow(PartsAppConfig partsAppConfig, IDataAccess dataAccess, string partsImagePath, bool hidePrice, bool hidePriceinGrid)
        {
            InitializeComponent();
            _partsAppConfig = partsAppConfig;
            _dataAccess = dataAccess;
            _partsImagePath = partsImagePath;
            _hidePrice = hidePrice;
            _hidePriceInGrid = hidePriceinGrid;
            //Get default Style resource dictionary and Custom Style resource dictionary.
            List<string> dictionaries = new List<string> { @"PartsResourceDictionary.xaml", @"CustomPartsResourceDictionary.xaml" };
            string resourceDictionariesPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // WPF resolves a key from the last merged dictionary that defines it, so the order in
            // which the manager returns the dictionaries decides which style wins. A null result
            // leaves only the window's own resources.
            Collection<ResourceDictionary> collection = ResourceDictionaryManager.GetMergedResourceDictionaries(resourceDictionariesPath, dictionaries);
            //Merge customStyleResourceDictionary with defaultStyleResourceDictionary
            if (collection != null)
            {
                foreach (var dictionary in collection)
                {
                    this.Resources.MergedDictionaries.Add(dictionary);
                }
            }
        }

        #region Public Methods

        /// <summary>
        /// This is lazily enumerated and works only after Window_Loaded has created _mainContext.
        /// Each yielded Part comes from UpdatedPart, which writes the edited quantity and cut
        /// length into that Part during enumeration.
        /// </summary>
        public IEnumerable<Part> GetPartsAdded()
        {
            if (_mainContext.PartsAdded != null && _mainContext.PartsAdded.Count > 0)
            {
                foreach (PartViewModel part in _mainContext.PartsAdded)
                {
                    yield return part.UpdatedPart;
                }
            }
        }
        #endregion

        #region Private Methods

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // Loaded can fire more than once. Class handlers apply to every TextBox in the process
            // and cannot be removed, so they are registered once per process and the guard keeps
            // data loading to a single run.
            if (!this._isLoaded)
            {
                partsMainControl.Initialize(this);
                // All parts and the full tree are loaded here in one pass, and the
                // fractional-quantity switch comes from the app config.
                _mainContext = new PartSelectorMainContext(_dataAccess.GetAllParts(), _dataAccess.GetFullTree(), _hidePrice, _hidePriceInGrid, _partsImagePath, _partsAppConfig.EnableFractionalQuantityParts);
                this.DataContext = _mainContext;
                _isLoaded = true;
                if (!_classHandlersRegistered)
                {
                    _classHandlersRegistered = true;
                    EventManager.RegisterClassHandler(typeof(TextBox),
                    TextBox.GotFocusEvent, new RoutedEventHandler(TextBox_GotFocus));
                    // This is registered on Window rather than TextBox because GotMouseCapture
                    // bubbles up to the window, and Window_MouseCapture checks OriginalSource to
                    // find the TextBox that took the capture.
                    EventManager.RegisterClassHandler(typeof(Window),
                    TextBox.GotMouseCaptureEvent, new RoutedEventHandler(Window_MouseCapture));
                }
            }
        }

        static void TextBox_GotFocus(object sender, RoutedEventArgs e)
        {
            // The class handler is registered for TextBox only, so sender is a TextBox here.
            TextBox textBox = sender as TextBox;
            textBox.SelectAll();
        }

        static void Window_MouseCapture(object sender, RoutedEventArgs e)
        {
            TextBox textBox = e.OriginalSource as TextBox;
            if (textBox != null)
            {
                textBox.SelectAll();
            }
        }

        private void Window_Closed(object sender, System.EventArgs e)
        {
            if (_mainContext != null)
            {
                _mainContext.Dispose();
            }
        }
        #endregion
    }
}
