/*
 * Hosts the main configurator control, ctlMainConfigurator, in a WPF window and manages the
 * window's life cycle around it. The full constructor loads saved preferences to choose the window
 * state and size, optionally parents the window to a host handle, and initializes the control.
 * Loaded and ContentRendered then hand one-time first-load and first-render calls to it. While a
 * unit configurator is open, it sits in grdMainWindow above a visible mask, the main control is
 * disabled, and key events go to the unit configurator. Closing, whether by Escape or by the
 * window, may ask for confirmation, then shuts any unit configurator, saves the window placement
 * and writes performance totals.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Media.Imaging;
using System.Windows.Media.TextFormatting;


using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Errorhandler;

using System.Drawing;
using System.Media;
using System.Resources;
using System.IO;
using System;
using System.Drawing.Imaging;
using System.Windows.Interop;


namespace WeltaRia.DECGraphic
{
    public partial class CombinedProductSelectionAndDEC : System.Windows.Window, IDisposable, IConfigurationDEC
    {
        #region Dependency properties

        public static readonly DependencyProperty IsSubconfiguratorProperty = DependencyProperty.Register("IsSubconfigurator", typeof(bool), typeof(CombinedProductSelectionAndDEC));
        /// <summary>
        /// Backs BehindSubconfigurator, so that value can take part in WPF bindings and styles.
        /// </summary>
        public static readonly DependencyProperty BehindSubconfiguratorProperty = DependencyProperty.Register("BehindSubconfigurator", typeof(bool), typeof(CombinedProductSelectionAndDEC));

        #endregion

        #region Private variables

        internal delegate void AddAnswerIcon(ImageTypes imageType, BitmapImage source);
        internal delegate void SetInfolinkIconImage(BitmapImage oInfolinkIcon);
        /// <summary>
        /// The full constructor copies both help constants into HelpFileName and HelpFileTopic; F1
        /// help stays disabled while either property is empty.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Product_Configurator/Using_the_Product_Configurator.htm";
        /// <summary>
        /// Set once by Dispose(bool), so repeated Dispose calls destroy the configurator controls
        /// only once.
        /// </summary>
        private bool m_bDisposed;
        /// <summary>
        /// Non-null only between AddUnitConfigurator and CloseUnitConfigurator; while it is set,
        /// key events go to it instead of ctlMainConfigurator, and both close paths shut it first.
        /// </summary>
        private UXConfiguratorControl UnitConfiguratorControl;
        /// <summary>
        /// Win32 menu flags passed to RemoveMenu in Window_Loaded; MF_BYPOSITION makes the second
        /// argument a zero-based item position rather than a command ID.
        /// </summary>
        private const int MF_BYPOSITION = 0x400;
        private const int MF_DISABLED = 0x00000002;
        #endregion
        #region External methods

        [System.Runtime.InteropServices.DllImport("user32.dll")]
        private static extern IntPtr GetSystemMenu(IntPtr hwnd, int revert);

        [System.Runtime.InteropServices.DllImport("user32.dll")]
        private static extern int GetMenuItemCount(IntPtr hmenu);

        [System.Runtime.InteropServices.DllImport("user32.dll")]
        private static extern int RemoveMenu(IntPtr hmenu, int npos, int wflags);

        [System.Runtime.InteropServices.DllImport("user32.dll")]
        private static extern int DrawMenuBar(IntPtr hwnd);

        #endregion

        #region Properties

        /// <summary>
        /// One-time guards: Loaded can fire again when a WPF element re-enters the visual tree, so
        /// first-load and first-render work is gated on these flags.
        /// </summary>
        private bool HasBeenLoaded { get; set; }
        private bool HasBeenRendered { get; set; }
        /// <summary>
        /// Reads straight through to ctlMainConfigurator; Window_KeyDown sets it to false there
        /// when Escape closes the window.
        /// </summary>
        public bool? FormWasAccepted
        {
            get
            {
                return ctlMainConfigurator.FormWasAccepted;
            }
        }
        public bool IsSubconfigurator
        {
            get
            {
                return false;
            }
            set
            {
            }
        }
        public bool BehindSubconfigurator
        {
            get
            {
                return (bool)GetValue(BehindSubconfiguratorProperty);
            }
            set
            {
                SetValue(BehindSubconfiguratorProperty, value);
            }
        }
        public bool PickingNomenclature { get; set; }
        public bool FeatureSearch { get; set; }
        public bool UsedGuidedProductSelection { get; set; }
        public ApplicationPrefs ConfiguratorPreferences { get; set; }
        public string HelpFileName { get; set; }
        public string HelpFileTopic { get; set; }

        #endregion

        /// <summary>
        /// Only builds the XAML and arranges it in a 1024 by 768 rectangle; it loads no
        /// preferences, registers no help command and never initializes ctlMainConfigurator.
        /// </summary>
        public CombinedProductSelectionAndDEC()
        {
            InitializeComponent();
            this.Arrange(new Rect(0, 0, 1024, 768));
        }

        /// <summary>
        /// Create an instance of CombinedProductSelectionAndDEC
        /// </summary>
        /// <param name="Configuration">Configuration info</param>
        /// <param name="Context">context of configuration</param>
        /// <param name="SubconfiguratorContextInformation">subconfigurator context information</param>
        /// <param name="oLimitation">limitation to handle after initializing, if any</param>
        /// <remarks>
        /// Overload allows for configuration chain, context chain and subconfigurator information to
        /// be handed to configurator.
        /// </remarks>
        public CombinedProductSelectionAndDEC(CombinedProductSelectionAndDECConfiguration Configuration, ConfigurationSessionContexts Context, SubconfiguratorContextInformation SubconfiguratorContextInformation = null, Limitations oLimitation = null)
        {
            InitializeComponent();

            HelpFileName = HELP_FILE_NAME;
            HelpFileTopic = HELP_FILE_TOPIC;
            // F1 is routed through the ApplicationCommands.Help binding, and CanExecuteHelp
            // enables it only when both help strings are non-empty.
            CommandBindings.Add(new CommandBinding(ApplicationCommands.Help, F1Help_Pressed, CanExecuteHelp));

            // Set the prefs saved file path
            string strMDBDataPath = Configuration.MainDataAccess.AppMDBPath + @"\Configurators\PP\PP1\";

            // Preferences sit under the application MDB path; for example, an AppMDBPath of
            // C:\Data gives the folder C:\Data\Configurators\PP\PP1\.
            ConfiguratorPreferences = new ApplicationPrefs(strMDBDataPath);

            // Load must run before the window-state choice below, which reads DECLayout,
            // DECMaximized, PreserveConfiguratorSize and DECSize from it.
            ConfiguratorPreferences.Load();

            // If the window needs a custom icon use it.
            if (Configuration.FormIcon != null)
            {
                SetIconFromWinFormsIcon(Configuration.FormIcon);
            }

            // Assign correct WindowState for DecLayout.  If DECFormLayouts.DpiSensitive is in use the state will set when
            // WindowPositionService loads the window placement after this method.  
            if (ConfiguratorPreferences.DECLayout == ApplicationPrefs.DECFormLayouts.DpiSensitive)
            {
                // Maximized wins if any of three conditions holds: the last session closed
                // maximized, the app config forces maximizing, or size preservation is off. Only
                // otherwise is the saved DECSize restored in the Normal state.
                if (ConfiguratorPreferences.DECMaximized || Configuration.ConfiguratorAppConfig.AlwaysMaximizeConfigurator || ConfiguratorPreferences.PreserveConfiguratorSize == false)
                {
                    WindowState = WindowState.Maximized;
                }
                else
                {
                    WindowState = WindowState.Normal;
                    Height = ConfiguratorPreferences.DECSize.Height;
                    Width = ConfiguratorPreferences.DECSize.Width;
                }
            }
            else
            {
                // This will ensure the convert to quote form is visible when initially loaded.
                WindowState = System.Windows.WindowState.Maximized;
            }


            // Establish a connection with the CenterPoint window/container.
            if (Configuration.ParentWindowHandle != IntPtr.Zero)
            {
                // Skipped when the configuration gives IntPtr.Zero, which leaves the window
                // without a parent.
                ZALDETIA.CommonLibrary.UIHelper.SetWPFWindowWithParentHandle(this, Configuration.ParentWindowHandle);
            }

            // Hide the unit configurator mask.
            rectUnitConfiguratorMask.Visibility = Visibility.Hidden;

            // Initialize the configurator.
            ctlMainConfigurator.Initialize(Configuration, Context, SubconfiguratorContextInformation, this);

            // The limitation is handed over only after Initialize, so the configurator already
            // holds its configuration and context when it handles it.
            if (oLimitation != null)
                ctlMainConfigurator.HandleLimitationContainerDoubleClick(oLimitation);
        }

        /// <summary>
        /// Sets the form icon from a WinForms icon.
        /// </summary>
        /// <param name="WinFormsIcon"></param>
        public void SetIconFromWinFormsIcon(Icon WinFormsIcon)
        {
            // The WinForms icon is drawn to a bitmap, saved as PNG into memory and decoded again
            // to get a WPF image, and the first decoded frame becomes the window icon.
            System.IO.MemoryStream ms = new System.IO.MemoryStream();

            WinFormsIcon.ToBitmap().Save(ms, ImageFormat.Png);
            // Rewinding is required because Save leaves the position at the end of the data, and
            // the decoder would otherwise read nothing.
            ms.Seek(0, System.IO.SeekOrigin.Begin);

            PngBitmapDecoder decoder = new PngBitmapDecoder(ms, BitmapCreateOptions.None, BitmapCacheOption.Default);

            Icon = decoder.Frames[0];
        }

        private void CanExecuteHelp(object sender, CanExecuteRoutedEventArgs e)
        {
            e.CanExecute = (!string.IsNullOrEmpty(HelpFileName) && !string.IsNullOrEmpty(HelpFileTopic));
        }

        private void F1Help_Pressed(Object sender, ExecutedRoutedEventArgs e)
        {
            System.Windows.Forms.Help.ShowHelp(null, HelpFileName, HelpFileTopic);
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // Invoking an empty action synchronously at ContextIdle priority makes this handler
            // wait until the dispatcher has drained queued work of higher priority, such as layout
            // and rendering, before first-load handling starts.
            this.Dispatcher.Invoke(new Action(() => { }), System.Windows.Threading.DispatcherPriority.ContextIdle, null);
            if (!HasBeenLoaded)
            {
                HasBeenLoaded = true;


                // The system menu is trimmed only when InSunRoomConfigurator is set; the window
                // handle already exists by the time Loaded runs.
                if (ctlMainConfigurator.Configuration.MainDataAccess.InSunRoomConfigurator)
                {
                    // Get this window's handle
                    IntPtr hwnd = new WindowInteropHelper(this).Handle;
                    // Get the Close option from the window menu
                    IntPtr hMenu = GetSystemMenu(hwnd, 0);
                    int n = GetMenuItemCount(hMenu);
                    // The last item (n - 1) is removed before n - 2, so the first removal does not
                    // shift the position of the second; with 7 items, positions 6 and then 5 are
                    // removed.
                    RemoveMenu(hMenu, n - 1, MF_BYPOSITION | MF_DISABLED);
                    RemoveMenu(hMenu, n - 2, MF_BYPOSITION | MF_DISABLED);
                    // Force a redraw of the menu.   
                    DrawMenuBar(hwnd);

                }

                // Runs once per window, after the optional menu change.
                ctlMainConfigurator.HandleFirstLoad();
            }
        }

        public void DisplayErrorHandlerForm(Exception ex)
        {
            // The using block disposes the error form once its modal dialog returns.
            using (ErrorHandler dError = new ErrorHandler(ex))
            {
                dError.ShowDialog();
            }
        }

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            try
            {
                // Confirmation is asked only for an unfinished, editable session with
                // InSunRoomConfigurator unset. Any answer but Yes cancels the close and skips all
                // saving below. Escape sets FormIsFinished before calling Close, so that path is
                // not asked twice.
                if (!ctlMainConfigurator.FormIsFinished && !ctlMainConfigurator.Configuration.MainDataAccess.InSunRoomConfigurator && !ctlMainConfigurator.Configuration.ReadOnly)
                {
                    System.Windows.Forms.Form frm = new ZALDETIAMessageBox(Strings.ConfiguratorEscapePrompt, Strings.CloseConfigurator, System.Windows.Forms.MessageBoxButtons.YesNo);
                    frm.ShowDialog();

                    if (frm.DialogResult != System.Windows.Forms.DialogResult.Yes)
                    {
                        e.Cancel = true;
                        return;
                    }
                }

                // Set this to true.  Even if the ApplicationPrefs object get's overwritten the WPFWindowsPositionService
                // will know to load the placements.
                ConfiguratorPreferences.HasDECFormSettings = true;

                // Make sure the unit configurator gets closed.
                if (UnitConfiguratorControl != null)
                {
                    // The unit configurator is shut before HandleWindowClosing, so the main
                    // control is enabled again and has received OnCloseUnitConfigurator before it
                    // handles closing.
                    CloseUnitConfigurator();
                }

                ctlMainConfigurator.HandleWindowClosing();

                // Set whether we're maximized or not.
                ConfiguratorPreferences.DECMaximized = WindowState == WindowState.Maximized;
                // Convert.ToInt32 rounds each double to the nearest integer, with halves going to
                // the even number: a Width of 1023.5 is stored as 1024 and 1022.5 as 1022.
                ConfiguratorPreferences.DECSize = new System.Drawing.Size(Convert.ToInt32(Width), Convert.ToInt32(Height));

                // Reached only when the close was not cancelled above, so a declined prompt leaves
                // the stored preferences untouched.
                ConfiguratorPreferences.Save();

                //Write performance records
                if (ctlMainConfigurator.Configuration.ConfiguratorAppObject != null &&
                    ctlMainConfigurator.Configuration.ConfiguratorAppObject.RecordPerformanceData &&
                    AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    // Each flag adds one operation-total record with a count of 1 for all
                    // configurator types, and both records can be written in the same close.
                    if (PickingNomenclature)
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.NomenclatureSearch, true, ConfiguratorTypes.All, 1, true);
                    }

                    if (UsedGuidedProductSelection)
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.GuidedProductSelectionSearch, true, ConfiguratorTypes.All, 1, true);
                    }
                }
            } catch (Exception ex)
            {
                // An exception anywhere above is shown here and leaves e.Cancel false, so the
                // window still closes, and the later steps, such as saving preferences, are
                // skipped.
                DisplayErrorHandlerForm(ex);
            }

        }

        private void Window_Closed(object sender, EventArgs e)
        {
            // Runs only after closing was allowed; Window_Closing has already called
            // HandleWindowClosing by this point.
            ctlMainConfigurator.HandleWindowClosed();


        }

        private void Window_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape is never forwarded to the configurator controls; when the form is finished or
            // InSunRoomConfigurator is set, it does nothing at all.
            if (e.Key == Key.Escape)
            {
                if ((ctlMainConfigurator.FormIsFinished == false) && (ctlMainConfigurator.Configuration.MainDataAccess.InSunRoomConfigurator == false))
                {
                    // Read-only sessions close on Escape without a prompt.
                    if (!ctlMainConfigurator.Configuration.ReadOnly)
                    {
                        System.Windows.Forms.Form frm = new ZALDETIAMessageBox(Strings.ConfiguratorEscapePrompt, Strings.CloseConfigurator, System.Windows.Forms.MessageBoxButtons.YesNo);
                        frm.ShowDialog();

                        if (frm.DialogResult != System.Windows.Forms.DialogResult.Yes)
                        {
                            return;
                        }
                    }

                    if (UnitConfiguratorControl != null)
                    {
                        CloseUnitConfigurator();
                    }

                    // Marking the form finished before Close makes Window_Closing skip its prompt,
                    // and FormWasAccepted then reports false to callers.
                    ctlMainConfigurator.FormIsFinished = true;
                    ctlMainConfigurator.FormWasAccepted = false;
                    Close();
                }
            }
            else
            {
                (UnitConfiguratorControl ?? ctlMainConfigurator).HandleKeyDown(e.Key);
            }
        }

        /// <summary>
        /// Key-up goes to the open unit configurator if there is one, otherwise to the main
        /// control; unlike key-down, Escape is forwarded here as well.
        /// </summary>
        private void Window_KeyUp(object sender, KeyEventArgs e)
        {
            (UnitConfiguratorControl ?? ctlMainConfigurator).HandleKeyUp(e.Key);
        }

        private void Window_ContentRendered(object sender, EventArgs e)
        {
            // HandleAfterFirstRendered is called at most once per window, even if ContentRendered
            // fires again.
            if (!HasBeenRendered)
            {
                HasBeenRendered = true;
                ctlMainConfigurator.HandleAfterFirstRendered();
            }
        }

        /// <summary>
        /// Destroys the configurator controls through Dispose(true); calls after the first do
        /// nothing.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (m_bDisposed == false)
            {
                if (disposing)
                {
                    // A unit configurator that is the same object as ctlMainConfigurator is
                    // skipped here, so Destroy is not called on that object twice.
                    if ((UnitConfiguratorControl != null) && !ReferenceEquals(UnitConfiguratorControl, ctlMainConfigurator))
                    {
                        UnitConfiguratorControl.Destroy();
                    }

                    if (ctlMainConfigurator != null)
                    {
                        ctlMainConfigurator.Destroy();
                    }
                }
                // Set even when disposing is false, and in that case no controls are destroyed.
                m_bDisposed = true;
            }
        }


        /// <summary>
        /// Shows a unit configurator over the main one: the main control is disabled, the new
        /// control is added to grdMainWindow, and the mask rectangle is made visible to cover the
        /// main control.
        /// </summary>
        public void AddUnitConfigurator(UXConfiguratorControl UnitConfigurator)
        {
            UnitConfiguratorControl = UnitConfigurator;

            // Dispatcher.Invoke runs the change on the window's UI thread and waits for it, so the
            // main control is disabled before the new one is added.
            this.Dispatcher.Invoke(new Action(() => { ctlMainConfigurator.IsEnabled = false; }));

            grdMainWindow.Children.Add(UnitConfigurator);

            rectUnitConfiguratorMask.Visibility = Visibility.Visible;
        }

        public void CloseUnitConfigurator()
        {
            // The field is cleared before anything else, so key routing returns to
            // ctlMainConfigurator and a second call finds nothing to close.
            UXConfiguratorControl oUnitConfigurator = UnitConfiguratorControl;

            if (oUnitConfigurator != null)
            {
                UnitConfiguratorControl = null;

                grdMainWindow.Children.Remove(oUnitConfigurator);

                this.Dispatcher.Invoke(new Action(() => { ctlMainConfigurator.IsEnabled = true; }));
                rectUnitConfiguratorMask.Visibility = Visibility.Hidden;

                // OnCloseUnitConfigurator receives the control after the main control is enabled
                // and the mask hidden, and before Destroy runs on that control.
                ctlMainConfigurator.OnCloseUnitConfigurator(oUnitConfigurator);

                oUnitConfigurator.Destroy();
            }
        }

        public void SetStyles(ResourceDictionary Styles)
        {
            // Styles are looked up by key in the given dictionary: "MainWindow" for the window and
            // "UnitConfiguratorMask" for the mask; ClearStyles sets both back to null.
            Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.Window, "MainWindow", Styles);
            rectUnitConfiguratorMask.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.Rectangle, "UnitConfiguratorMask", Styles);
        }

        public void ClearStyles()
        {
            Style = null;
            rectUnitConfiguratorMask.Style = null;
        }
    }
}
