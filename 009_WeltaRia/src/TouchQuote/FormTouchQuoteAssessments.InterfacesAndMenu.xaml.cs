/*
 * Runs the touch-quote window's lifecycle, its slide-out navigation menu and the modal-dialog
 * plumbing that the rest of the class shares. On load the window snaps to the screen's working
 * area and starts a one-second resize timer. In the TouchQuoteForWindows context it then syncs
 * presentations and quotes, builds the project list and quote list controls, and starts monitors
 * and background threads. Menu tiles are rebuilt from the current project and the loaded quote
 * models each time the menu opens, and tile clicks pass the line-grid close check before the view
 * changes. Dialogs are sited as user controls on m_oCurrentlyDisplayingModalUserControls, and the
 * resize timer, mask clicks, the threaded-message hide and window closing all treat the last entry
 * as the active dialog.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Shapes;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using System.Linq.Expressions;
using System.Reflection.Emit;
using ZALDETIA.WCF;
using System.Windows.Threading;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointResources;
using System.Windows.Forms;
using MessageBox = System.Windows.Forms.MessageBox;
using KeyEventArgs = System.Windows.Input.KeyEventArgs;
using KeyEventHandler = System.Windows.Input.KeyEventHandler;
using MouseWheelEventArgs = System.Windows.Input.MouseWheelEventArgs;
using MouseWheelEventHandler = System.Windows.Input.MouseWheelEventHandler;
using KeyboardNavigation = System.Windows.Input.KeyboardNavigation;

using MouseButtonEventArgs = System.Windows.Input.MouseButtonEventArgs;
using MouseButtonEventHandler = System.Windows.Input.MouseButtonEventHandler;
using Color = System.Windows.Media.Color;
using Path = System.IO.Path;
using UserControl = System.Windows.Controls.UserControl;
using Task = System.Threading.Tasks.Task;
using Encryption = ZALDETIA.CommonLibrary.Security.Encryption;
using ConfiguratorTypes = ZALDETIA.CommonLibrary.ConfiguratorTypes;

namespace WeltaRia.TouchQuote
{
    using Window = System.Windows.Window;
    public partial class FormTouchQuoteAssessments : WPFWindowWrapper, IAssessmentConfiguratorController, ITouchQuoteForWindowHost
    {
        #region IAssessmentConfiguratorController Members

        /// <summary>
        /// The configurator passes its dialog typed as object, so it must be a UserControl that
        /// also implements IModalUserControl, since RunModalDialogControlAsync casts to both.
        /// </summary>
        public async Task RunConfiguratorModalDialogControl(object ModalDialogControl)
        {
            await RunModalDialogControlAsync((UserControl)ModalDialogControl);
        }

        public void ShowThreadedMessage(string Message)
        {
            SiteBackgroundOperationMessage(Message);
        }

        /// <summary>
        /// Unsites whatever control is last in the modal list. It therefore removes the message
        /// sited by ShowThreadedMessage only when no other modal control has been sited after it,
        /// and the list must not be empty when this is called.
        /// </summary>
        public void HideThreadedMessage()
        {
            UnsiteModalUserControl(m_oCurrentlyDisplayingModalUserControls[m_oCurrentlyDisplayingModalUserControls.Count - 1]);
        }

        #endregion

        #region ITouchQuoteForWindowHost Members

        public string TitleBarColor
        {
            get { return m_sTitleBarColor; }
        }

        #endregion


        /// <summary>
        /// Activates the window once, on the first content render, so it takes focus when it first
        /// appears; HasBeenShown keeps later renders from activating it again.
        /// </summary>
        protected override void OnContentRendered(EventArgs e)
        {
            base.OnContentRendered(e);

            if (!HasBeenShown)
            {
                HasBeenShown = true;
                Activate();
            }
        }
       
        /// <summary>
        /// FormIsLoaded makes the setup below run once, even if Loaded is raised again.
        /// </summary>
        private async void Form_Loaded(object sender, RoutedEventArgs e)
        {
            if (!FormIsLoaded)
            {
                ApplicationLoading.CloseForm();
                FormIsLoaded = true;

                ((Window)this).WindowStartupLocation = System.Windows.WindowStartupLocation.Manual;
                // Sizes the window to the working area right away, while resizing is still
                // allowed, before the timer takes over the once-per-second checks.
                PerformPeriodicSizingUIAdjustments(null, null);
                ((Window)this).ResizeMode = System.Windows.ResizeMode.NoResize;

                // The timer re-runs the sizing adjustments every second, so the window follows
                // working-area changes and a keyboard-aware dialog stays above the touch keyboard.
                FormSizeTimer = new DispatcherTimer();
                FormSizeTimer.Tick += PerformPeriodicSizingUIAdjustments;
                FormSizeTimer.Interval = new TimeSpan(0, 0, 1);
                FormSizeTimer.Start();

                // Online TouchQuoteForWindows sessions sync presentations first, silently when
                // nothing is stale, and then quotes. A failed quote sync runs the finish logic and
                // returns before the application is initialized, so the thread manager and list
                // controls are never created in that case.
                if (ApplicationContext == TouchQuoteAssessmentsContext.TouchQuoteForWindows && !AppObject.User.LocalMode)
                {
                    await SynchronizePresentationsAsync(false);
                    if (!await DoSynchronizingQuotesAsync())
                    {
                        RunPostUploadFinishLogic(false, true);
                        return;
                    }
                }

                // Other contexts open straight into the assessment view for m_oQuote, and the
                // window closes if that view cannot be shown.
                if (ApplicationContext == TouchQuoteAssessmentsContext.TouchQuoteForWindows)
                {
                    InitializeTouchQuoteForWindowsApplication();
                }
                else if (!await ShowAssessmentViewForQuoteAsync(m_oQuote))
                {
                    ((Window)this).Close();
                }
            }
        }

        /// <summary>
        /// Compares each of the user's locally listed presentations with the file of the same
        /// ActualFileName in the TouchQuotePresentations folder beside the executing assembly. A
        /// file is stale when it is missing, empty, or its last write time differs from the
        /// presentation's Date; for example, a file written one second after the recorded Date is
        /// fetched again. The user is asked once about the whole stale set, and only the number of
        /// failures is reported.
        /// </summary>
        private async Task SynchronizePresentationsAsync(bool DisplayMessageIfThereIsNothingToSync)
        {
            List<WBCPresentation> oPresentations = AppObject.LocalDataAccess.GetTouchQuotePresentations(AppObject.User.UserID);
            string sPresentationFolder = Path.Combine(new FileInfo(Assembly.GetExecutingAssembly().Location).Directory.FullName, "TouchQuotePresentations");

            List<WBCPresentation> oPresentationsToLoad = new List<WBCPresentation>();
            foreach (WBCPresentation oPresentation in oPresentations)
            {
                FileInfo oPresentationFile = new FileInfo(Path.Combine(sPresentationFolder, oPresentation.ActualFileName));
                if (!oPresentationFile.Exists || oPresentationFile.Length == 0 || oPresentationFile.LastWriteTime != oPresentation.Date)
                {
                    oPresentationsToLoad.Add(oPresentation);
                }
            }

            if (oPresentationsToLoad.Count > 0)
            {
                // Declining leaves every stale file as it is until the next sync.
                if (await ShowMessageBoxAsync(Strings.TQ4WinUpdatePresentationsFromServerPrompt, MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    // Any nonzero failure count is reported in a single message rather than per
                    // presentation.
                    int FailedCount = await DoSynchronizingPresentations(oPresentationsToLoad, sPresentationFolder);
                    if (FailedCount > 0)
                    {
                        await ShowMessageBoxAsync(string.Format(Strings.TQ4WinFailedToSynchronizePresentations, FailedCount), MessageBoxButtons.OK);
                    }
                }
            }
            else if (DisplayMessageIfThereIsNothingToSync)
            {
                // In this code only the manual sync from the presentations view passes true, so
                // the sync at load stays quiet when every file is current.
                await ShowMessageBoxAsync(Strings.TQ4WinNoPresentationsToSynchronize, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// The monitor and thread-manager events are subscribed before anything is started. The
        /// start calls then run on a thread-pool task, so the UI thread goes on to build both list
        /// views without waiting for them.
        /// </summary>
        private void InitializeTouchQuoteForWindowsApplication()
        {
            // The version ID comes from the local configurator ID of the WindowAndDoor
            // configurator type.
            AppObject.VersionIDNoAppDomain = AppObject.LocalDataAccess.GetCurrentVersionID(AppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor));
            AppObject.CreateThreadLocalDataAccess();
            AppObject.CreateNetworkMonitor();
            AppObject.NetworkStatusChanged += m_oAppObject_NetworkStatusChanged;
            AppObject.CreateApplicationMonitor();
            AppObject.NewApplicationVersionFound += m_oAppObject_NewApplicationVersionFound;

            // The thread manager is created, wired, initialized and its threads created on the UI
            // thread. Only StartThreads runs in the background, using the thread set that
            // CreateAllThreads returned.
            m_oThreadManager = new ThreadManager.ThreadManager(AppObject, m_oProgrammingPoints);
            m_oThreadManager.RecieveMessage += m_oThreadManager_RecieveMessage;
            m_oThreadManager.RecieveOrderAckMessage += m_oThreadManager_RecieveOrderAckMessage;
            m_oThreadManager.Initialize();
            ThreadManager.CenterpointBackgroundThreads eBackgroundThreads = m_oThreadManager.CreateAllThreads();

            // This task is not awaited, so the views below are built while the monitors and
            // threads are still starting.
            Task.Run(() =>
            {
                AppObject.StartNetworkMonitor();
                AppObject.StartApplicationMonitor();
                m_oThreadManager.StartThreads(eBackgroundThreads);
            });

            // Both views are built once here and kept in ctlProjectList and ctlProjectQuotes.
            // PopulateMenu later reads the loaded quote models back from ctlProjectQuotes.
            ucTouchQuoteAssessmentProjects oProjectList = new ucTouchQuoteAssessmentProjects(ApplicationStopwatch, ApplicationStartupDate);
            oProjectList.HostForm = this;
            oProjectList.imgBackground.BrandedSource = BrandedWatermarkSource;
            oProjectList.OpenProject += OnOpenProjectAsync;
            oProjectList.DeleteProject += OnDeleteProjectAsync;
            oProjectList.Initialize(AppObject, FormStyles, InTouchMode);
            ctlProjectList = oProjectList;

            ucTouchQuoteAssessmentQuotes oProjectQuotes = new ucTouchQuoteAssessmentQuotes();
            oProjectQuotes.ActionSelected += OnQuoteActionSelected;
            oProjectQuotes.HostForm = this;
            oProjectQuotes.imgBackground.BrandedSource = BrandedWatermarkSource;
            oProjectQuotes.SetStyles(FormStyles, InTouchMode);
            ctlProjectQuotes = oProjectQuotes;

            ShowProjectListView();
        }

        private void m_oThreadManager_RecieveOrderAckMessage(Guid QuoteID)
        {
          
        }

        private void m_oThreadManager_RecieveMessage(bool RefreshLineItemControl, Guid QuoteID)
        {
            
        }

        /// <summary>
        /// Keeps the window covering the working area of the screen that holds MyParentForm,
        /// falling back to the primary screen when there is no parent form. Position and size are
        /// written only when one of them differs. The topmost modal control is then repositioned if
        /// its attribute asks it to stay above the touch keyboard.
        /// </summary>
        private void PerformPeriodicSizingUIAdjustments(object sender, EventArgs args)
        {
            Screen screen = null;
            if (MyParentForm != null)
            {
                screen = Screen.FromHandle(MyParentForm.Handle);
            }
            if (screen == null)
            {
                screen = Screen.PrimaryScreen;
            }

            double ScreenLeft = screen.WorkingArea.Left;
            double ScreenWidth = screen.WorkingArea.Width;
            double ScreenTop = screen.WorkingArea.Top;
            double ScreenHeight = screen.WorkingArea.Height;

            if (ScreenLeft != this.Left ||
                ScreenWidth != this.Width ||
                ScreenTop != this.Top ||
                ScreenHeight != this.Height)
            {
                this.Left = ScreenLeft;
                this.Width = ScreenWidth;
                this.Top = ScreenTop;
                this.Height = ScreenHeight;
            }

            // Only the last entry, the active dialog, is repositioned, and only after it has
            // loaded so that its ActualHeight has a measured value.
            if (m_oCurrentlyDisplayingModalUserControls.Count > 0)
            {
                UserControl oActiveUserControl = m_oCurrentlyDisplayingModalUserControls[m_oCurrentlyDisplayingModalUserControls.Count - 1];
                if (oActiveUserControl is IModalUserControl)
                {
                    if (oActiveUserControl.IsLoaded && GetModalUserControlProperties(oActiveUserControl).KeepAboveTouchKeyboard)
                    {
                        UIHelper.RECT? oKeyboardLocation = UIHelper.FindTouchKeyboardLocation();
                        if (oKeyboardLocation != null)
                        {
                            UIHelper.RECT keyboardLocation = oKeyboardLocation.Value;
                            double dialogHeight = oActiveUserControl.ActualHeight;
                            oActiveUserControl.VerticalAlignment = VerticalAlignment.Top;
                            // Centers the dialog in the gap between the window top and the
                            // keyboard top. For example, a keyboard top of 800, a window top of 0
                            // and a dialog height of 400 give a top margin of (800 - 0 - 400) / 2
                            // = 200. A dialog taller than the gap is clamped to a margin of 0.
                            oActiveUserControl.Margin = new Thickness(0, Math.Max((keyboardLocation.Top - Top - dialogHeight) / 2, 0), 0, 0);
                        }
                        else
                        {
                            // With no touch keyboard found, the dialog goes back to normal
                            // vertical centering with no margin.
                            oActiveUserControl.VerticalAlignment = VerticalAlignment.Center;
                            oActiveUserControl.Margin = new Thickness(0);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Controls without the attribute get a default-constructed one, so callers can read its
        /// properties without checking for null.
        /// </summary>
        private TouchQuoteModalUserControlAttribute GetModalUserControlProperties(UserControl UserControl)
        {
            TouchQuoteModalUserControlAttribute oProperties = (TouchQuoteModalUserControlAttribute)Attribute.GetCustomAttribute(UserControl.GetType(), typeof(TouchQuoteModalUserControlAttribute));
            if (oProperties == null)
            {
                oProperties = new TouchQuoteModalUserControlAttribute();
            }

            return oProperties;
        }


        /// <summary>
        /// Builds the shared FormStyles dictionary once. The decrypted default style sheet is
        /// processed for the rendering flag and the title bar color, at most one custom sheet is
        /// spliced in, and the combined XAML is parsed. The lock guards only the read and write of
        /// the shared fields, while the build itself runs outside it.
        /// </summary>
        public static void EnsureStyleDictionaryBuilt(string debugPath, string TitleBarColor)
        {
            ResourceDictionary oStyles;
            lock (m_oStyleLocker)
            {
                oStyles = FormStyles;
            }

            if (oStyles == null)
            {
                #region build style dictionary
                // True when the rendering tier held in the high word of RenderCapability.Tier
                // equals 2.
                bool renderWithSoftwareRendering = (RenderCapability.Tier >> 16) == 2;

                string ApplicationPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                // The default sheet always comes from the assembly folder; only the custom sheets
                // are looked up in debugPath when one is given.
                string ConfiguratorDirectoryPath = string.IsNullOrEmpty(debugPath) ? ApplicationPath : debugPath;

                Encryption oEncryption = new Encryption();
                string DefaultDictionaryText = oEncryption.Decrypt(Path.Combine(ApplicationPath, "WPFAssessmentLineItemControlStyleDictionary.enc")) + Environment.NewLine;

                DefaultDictionaryText = TouchQuoteWPFShared.ProcessTouchQuoteStandardStyleSheet(DefaultDictionaryText, renderWithSoftwareRendering, TitleBarColor);

                string CustomDictionaryPath = Path.Combine(ConfiguratorDirectoryPath, "CustomWPFAssessmentLineItemControlStyleDictionary.enc");
                string CustomDictionaryPathSoftwareMode = Path.Combine(ConfiguratorDirectoryPath, "CustomWPFAssessmentLineItemControlStyleDictionarySoftwareMode.enc");
                string CustomDictionaryPathSoftwareModeForHardware = Path.Combine(ConfiguratorDirectoryPath, "CustomWPFAssessmentLineItemControlStyleDictionarySoftwareModeForHardware.enc");

                // Candidates are tried in this order: the SoftwareModeForHardware file, only when
                // the rendering flag is true, then the SoftwareMode file, then the plain file. The
                // last two are checked whatever the flag is.
                string CustomDictionaryFileToInject = null;
                if (renderWithSoftwareRendering && File.Exists(CustomDictionaryPathSoftwareModeForHardware))
                {
                    CustomDictionaryFileToInject = CustomDictionaryPathSoftwareModeForHardware;
                }
                else if (File.Exists(CustomDictionaryPathSoftwareMode))
                {
                    CustomDictionaryFileToInject = CustomDictionaryPathSoftwareMode;
                }
                else if (File.Exists(CustomDictionaryPath))
                {
                    CustomDictionaryFileToInject = CustomDictionaryPath;
                }

                if (!string.IsNullOrEmpty(CustomDictionaryFileToInject))
                {
                    string CustomDictionaryText = oEncryption.Decrypt(CustomDictionaryFileToInject);
                    // The custom text goes just before the last closing ResourceDictionary tag, so
                    // its entries become members of the default dictionary. The default text must
                    // contain that tag, because LastIndexOf returns -1 otherwise and Insert
                    // throws.
                    int InsertPosition = DefaultDictionaryText.LastIndexOf("</ResourceDictionary>");
                    DefaultDictionaryText = DefaultDictionaryText.Insert(InsertPosition, CustomDictionaryText);
                }

                // A malformed merged sheet makes this parse throw, which leaves FormStyles unset
                // so a later call tries the build again.
                oStyles = (ResourceDictionary)XamlReader.Load(System.Xml.XmlReader.Create(new StringReader(DefaultDictionaryText)));
                lock (m_oStyleLocker)
                {
                    FormStyles = oStyles;
                    // ucPromptNumber receives the same dictionary instance, so its prompts use
                    // these styles too.
                    ucPromptNumber.PreloadedStyles = oStyles;
                }
                #endregion
            }
        }

        /// <summary>
        /// Shows/Hides the slide-out menu, also setting the color of the transparent mask covering the screen behind it.
        /// </summary>
        /// <param name="ShowMenu"></param>
        private void ToggleMenu(bool ShowMenu)
        {
            // The menu is repopulated on every open, so its tiles match the current view, project
            // and loaded quotes.
            if (ShowMenu)
            {
                PopulateMenu();
                this.grdSlideOut.Visibility = Visibility.Visible;
            }
            else
            {
                this.grdSlideOut.Visibility = Visibility.Hidden;
            }
            // While the menu is open, the mask is visible but not darkened, and a click on it
            // closes the menu through btnViewMask_Click.
            this.btnViewMask.IsDarkened = !ShowMenu;
            this.btnViewMask.Visibility = ShowMenu ? Visibility.Visible : Visibility.Collapsed;
        }

        /// <summary>
        /// Populates the items in the slide-out menu.
        /// </summary>
        private void PopulateMenu()
        {
            //Build the project/quote tree structure
            spProjectInfo.Children.Clear();
            // Indent levels give the tree its shape: 1 for the project list, 2 for project
            // information and the project, and 3 for its quotes. The project list tile is
            // highlighted only in the project list view.
            spProjectInfo.Children.Add(ConstructMenuTileButton(MenuTileType.ProjectList, null, 1, m_eCurrentFormView == CurrentFormView.ProjectList, "Project List", string.Empty, "ProjectList", ActiveIconColor));

            if (m_oCurrentProject != null)
            {
                //Project information
                spProjectInfo.Children.Add(ConstructMenuTileButton(MenuTileType.ProjectInformation, null, 2, false, "Project Information", string.Empty, "ProjectInformation", ProjectInformationIconColor));

                //Current project
                spProjectInfo.Children.Add(ConstructMenuTileButton(MenuTileType.Project, null, 2, m_eCurrentFormView == CurrentFormView.QuoteList, m_oCurrentProject.QuotationName, string.Empty, string.Empty, ActiveIconColor));

                // Quote tiles follow the order of the loaded quote models. A model gets a tile
                // only when some child relationship of the project has its QuotationID, and the
                // break stops at the first match, so a repeated relationship adds no second tile.
                if (m_oCurrentProject.ChildQuotes != null)
                {
                    foreach (TouchQuoteQuoteTileViewModel oQuoteTile in ((ucTouchQuoteAssessmentQuotes)ctlProjectQuotes).GetAllLoadedQuoteModels())
                    {
                        clsQuotation quote = oQuoteTile.Quote;
                        foreach (QuoteRelationShip relationship in (ZALDETIAArrayList3)m_oCurrentProject.ChildQuotes)
                        {
                            if (relationship.ChildID == quote.QuotationID)
                            {
                                // A quote tile is highlighted only while the line grid shows that
                                // same quote. Its price is the model's discounted customer price
                                // text, so the price line appears only when that text is not
                                // empty.
                                spProjectInfo.Children.Add(ConstructMenuTileButton(MenuTileType.Quote, relationship, 3, m_eCurrentFormView == CurrentFormView.AssessmentLineGrid && m_oQuote.QuotationID == relationship.ChildID, relationship.ChildQuoteName, oQuoteTile.DiscountedCustomerPriceCurrency, string.Empty, ActiveIconColor));
                                break;
                            }
                        }
                    }
                }
                
                // The pricing toggle appears only when configuration allows hiding customer
                // pricing, and its icon shows the hidden state only when the project's client also
                // hides prices.
                bool HideCustomerPriceEnabled = AppObject.AppConfig.AllowHideCustomerPricing;
                this.mnuLinePricing.Visibility = HideCustomerPriceEnabled ? Visibility.Visible : Visibility.Collapsed;
                UpdateLinePricingOptionImage(HideCustomerPriceEnabled && AppObject.HideCustomerPrice(m_oCurrentProject.ClientID, false));
            }
            else
            {
                // With no open project, the pricing toggle is always collapsed.
                this.mnuLinePricing.Visibility = System.Windows.Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Swaps the image on the line pricing toggle menu tile based on the state of the option.
        /// </summary>
        /// <param name="HidingLinePrices"></param>
        private void UpdateLinePricingOptionImage(bool HidingLinePrices)
        {
            // The icon is tinted InactiveIconColor while prices are hidden and ActiveIconColor
            // otherwise.
            this.mnuLinePricing.ImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon("pack://application:,,,/CenterpointForm;Component/TouchQuoteForWindowsOS/resources/TouchQuoteLinePrices.png", HidingLinePrices ? InactiveIconColor : ActiveIconColor);
        }

        /// <summary>
        /// Indent 1 leaves the description style null, so ProcessMenuTileButton falls back to
        /// MenuTileDescriptionFirstLevel. Deeper project-information tiles get their own
        /// description style.
        /// </summary>
        private MenuTileButton ConstructMenuTileButton(MenuTileType MenuTileType, QuoteRelationShip QuoteObject, int Indent, bool IsSelected, string Description, string Price, string ImageKey, Color IconColor)
        {
            var oMenuTileButton = new MenuTileButton(MenuTileType);
            oMenuTileButton.QuoteObject = QuoteObject;
            oMenuTileButton.IsHighlighted = IsSelected;
            oMenuTileButton.PriceText = Price;
            // An empty price collapses the price text, so tiles other than quotes show only a
            // description.
            oMenuTileButton.PriceVisibility = string.IsNullOrEmpty(Price) ? System.Windows.Visibility.Collapsed : System.Windows.Visibility.Visible;
            oMenuTileButton.Click += MenuTileButton_Click;

            string DescriptionStyle = null;
            if (Indent != 1)
            {
                DescriptionStyle = MenuTileType == MenuTileType.ProjectInformation ? "MenuTileDescriptionProjectInformation" : "MenuTileDescription";
            }

            ProcessMenuTileButton(oMenuTileButton, Description, DescriptionStyle, ImageKey, Indent, IconColor);

            return oMenuTileButton;
        }

        /// <summary>
        /// Styles are looked up by key in FormStyles. The indent key is MenuTileIndent plus the
        /// indent number, for example MenuTileIndent3 for a quote tile.
        /// </summary>
        private void ProcessMenuTileButton(MenuTileButton oMenuTileButton, string Description, string DescriptionStyle, string ImageKey, int Indent, Color IconColor)
        {
            MenuTileType eMenuTileType = oMenuTileButton.MenuTileType;
            oMenuTileButton.Style = UIHelper.GetStyle(StyleTarget.MenuTileButton, "MenuTile", FormStyles);
            oMenuTileButton.IndentStyle = UIHelper.GetStyle(StyleTarget.Border, "MenuTileIndent" + Indent.ToString(), FormStyles);
            oMenuTileButton.Template = (ControlTemplate)this.Resources["ctMenuTile"];

            if (eMenuTileType == MenuTileType.CenterPoint)
            {
                // The CenterPoint tile uses the configured application icon file when its path is
                // set and the file exists, and ApplicationIconActual otherwise.
                if (AppObject.AppConfig.ApplicationIcon.Length > 0 && File.Exists(AppObject.AppConfig.ApplicationIcon))
                {
                    Icon oApplicationIcon = new System.Drawing.Icon(AppObject.AppConfig.ApplicationIcon);
                    oMenuTileButton.ImageSource = DorroTo.LineItemControl.ImageConversion.ToBitmapSource(oApplicationIcon.ToBitmap());
                }
                else
                {
                    oMenuTileButton.ImageSource = DorroTo.LineItemControl.ImageConversion.ToBitmapSource(AppObject.AppConfig.ApplicationIconActual.ToBitmap());
                }
            }
            else if (eMenuTileType == MenuTileType.ProjectList ||
                eMenuTileType == MenuTileType.PresentationMode ||
                eMenuTileType == MenuTileType.QuickLinks ||
                eMenuTileType == MenuTileType.ToggleLinePrices ||
                eMenuTileType == MenuTileType.Help ||
                eMenuTileType == MenuTileType.ProjectInformation ||
                eMenuTileType == MenuTileType.Logout)
            {
                // Icon resources are named TouchQuote plus ImageKey; for example, ImageKey
                // ProjectList loads TouchQuoteProjectList.png tinted with IconColor. Project and
                // Quote tiles fall outside both branches and get no image.
                oMenuTileButton.ImageSource = TouchQuoteWPFShared.ConstructSingleColorIconFromTransparentBackgroundIcon("pack://application:,,,/CenterpointForm;Component/TouchQuoteForWindowsOS/resources/TouchQuote" + ImageKey + ".png", IconColor);
            }

            oMenuTileButton.ImageStyle = UIHelper.GetStyle(StyleTarget.Image, "MenuTile", FormStyles);
            oMenuTileButton.DescriptionStyle = UIHelper.GetStyle(StyleTarget.TextBlock, DescriptionStyle ?? "MenuTileDescriptionFirstLevel", FormStyles);
            oMenuTileButton.PriceStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "MenuTilePrice", FormStyles);

            oMenuTileButton.DescriptionText = Description;
            oMenuTileButton.DescriptionTextGridStyle = UIHelper.GetStyle(StyleTarget.Grid, "MenuTileDescriptionText", FormStyles);
        }

        /// <summary>
        /// Every tile except the pricing toggle closes the menu first. In the line grid view, the
        /// tile of the quote already shown does nothing more, and any other non-toggle tile goes
        /// ahead only when HandleClosingLineGridAsync agrees to leave the grid. The toggle keeps
        /// the grid open and updates it in place.
        /// </summary>
        private async void MenuTileButton_Click(object sender, RoutedEventArgs e)
        {
            MenuTileButton oMenuTileButton = (MenuTileButton)sender;
            MenuTileType eMenuTileType = oMenuTileButton.MenuTileType;

            if (eMenuTileType != MenuTileType.ToggleLinePrices)
            {
                ToggleMenu(false);
            }

            if (m_eCurrentFormView == CurrentFormView.AssessmentLineGrid)
            {
                // QuoteObject is set only on quote tiles, so the tile type must be tested before
                // ChildID is read.
                if (oMenuTileButton.MenuTileType == MenuTileType.Quote && m_oQuote.QuotationID == oMenuTileButton.QuoteObject.ChildID)
                {
                    return;
                }

                if (oMenuTileButton.MenuTileType != MenuTileType.ToggleLinePrices)
                {
                    if (!await HandleClosingLineGridAsync(false))
                    {
                        return;
                    }
                }
            }

            bool HidingLinePrices;

            switch (eMenuTileType)
            {
                case MenuTileType.ProjectList:
                case MenuTileType.CenterPoint:
                    // ProjectList and CenterPoint share the return to the project list.
                    // CenterPoint then sets NextQuotingAppUI to Paradigm and closes the window,
                    // which runs Form_Closing.
                    if (m_eCurrentFormView != CurrentFormView.ProjectList)
                    {
                        ReturnFromProjectToProjectList();
                    }
                    if (eMenuTileType == MenuTileType.CenterPoint)
                    {
                        NextQuotingAppUI = QuotingApplicationUI.Paradigm;
                        ((Window)this).Close();
                    }
                    break;
                case MenuTileType.ProjectInformation:
                    if (m_eCurrentFormView != CurrentFormView.ProjectInformation)
                    {
                        ShowProjectInformationView(false);
                    }
                    break;
                case MenuTileType.Project:
                    if (m_eCurrentFormView != CurrentFormView.QuoteList)
                    {
                        ShowQuoteListViewForCurrentProject();
                    }
                    break;
                case MenuTileType.Quote:
                    // The quote is loaded fresh by its child ID before its assessment view is
                    // shown.
                    clsQuotation oQuote = await DoLoadQuoteAsync(oMenuTileButton.QuoteObject.ChildID);
                    await ShowAssessmentViewForQuoteAsync(oQuote);
                    break;
                case MenuTileType.ToggleLinePrices:
                    // Flips the user's HideCustomerPricing preference and saves it at once. The
                    // grid is refreshed only while it is showing, using ShouldHidePriceInGrid.
                    HidingLinePrices = !AppObject.User.ApplicationPreferences.HideCustomerPricing;
                    AppObject.User.ApplicationPreferences.HideCustomerPricing = HidingLinePrices;
                    AppObject.User.ApplicationPreferences.Save();
                    UpdateLinePricingOptionImage(HidingLinePrices);
                    if (m_eCurrentFormView == CurrentFormView.AssessmentLineGrid)
                    {
                        ctlGrid.ShowHideCustomerPrice(ShouldHidePriceInGrid());
                    }
                    break;
                case MenuTileType.Logout:
                    await HandleFinishAsync(true);
                    break;
                case MenuTileType.PresentationMode:
                    ShowPresentationView();
                    break;
                case MenuTileType.QuickLinks:
                    await ShowMessageBoxAsync("Not implemented", MessageBoxButtons.OK);
                    break;
                case MenuTileType.Help:
                    await ShowMessageBoxAsync("Not implemented", MessageBoxButtons.OK);
                    break;
            }
        }

        private void btnMainMenu_Click(object sender, RoutedEventArgs e)
        {
            // In the presentations view, the main menu button acts as a back button and the menu
            // does not open.
            if (m_eCurrentFormView == CurrentFormView.Presentations)
            {
                ReturnToPreviousView();
                return;
            }
            
            ToggleMenu(true);
        }

        private void btnViewMask_Click(object sender, RoutedEventArgs e)
        {
            // With the menu closed, a mask click goes to the topmost modal control if it
            // implements IModalUserControl, and is ignored otherwise.
            if (SlideOutMenuIsOpen())
            {
                ToggleMenu(false);
            }
            else if (m_oCurrentlyDisplayingModalUserControls.Count > 0)
            {
                UserControl oActiveUserControl = m_oCurrentlyDisplayingModalUserControls[m_oCurrentlyDisplayingModalUserControls.Count - 1];
                if (oActiveUserControl is IModalUserControl)
                {
                    ((IModalUserControl)oActiveUserControl).HandleClickOutsideBounds();
                }
            }
        }

        private void DoBuild(LineItemMasterList linesToBuild)
        {
            // Customer list price codes for the quote's client are applied before the configurator
            // is obtained and run.
            AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);
            CallConfigurator oCallConfigurator = GetCallConfigurator(GetWindowHandle().Handle, m_oQuote);
            oCallConfigurator.UseLatestPK = false;
            // Updating the assessment from the configuration is enabled only in the
            // TouchQuoteForWindows context.
            oCallConfigurator.UpdateAssessmentBasedOnConfiguration = ApplicationContext == TouchQuoteAssessmentsContext.TouchQuoteForWindows;
            bool bConfiguredAtLeastOne = false;
            LineItemMasterList returnedMasters = null;
            try
            {
                bConfiguredAtLeastOne = oCallConfigurator.BuildLineItemMastersFromAssessment(linesToBuild, out returnedMasters, false, false);
            }
            catch (Exception ex)
            {
                // An exception is shown in the error dialog. The flag then stays false, so no
                // lines are applied.
                Errorhandler.ErrorHandler oErrorHandler = new Errorhandler.ErrorHandler(ex);
                oErrorHandler.ShowDialog();
            }

            if (bConfiguredAtLeastOne && returnedMasters != null)
            {
                // Each returned master goes through AfterConfigureLine in order, and the floating
                // buttons are refreshed once after all of them.
                for (int i = 0; i < returnedMasters.Count; i++)
                {
                    AfterConfigureLine(returnedMasters[i]);
                }
                UpdateFloatingButtons();
            }
        }

        /// <summary>
        /// The additional button's action depends on the view. In presentations it runs a manual
        /// sync that reports when nothing is stale, in project information it deletes the current
        /// project, and in other views it does nothing.
        /// </summary>
        private async void btnAdditional_Click(object sender, RoutedEventArgs e)
        {
            if (m_eCurrentFormView == CurrentFormView.Presentations)
            {
                await SynchronizePresentationsAsync(true);
            }
            else if (m_eCurrentFormView == CurrentFormView.ProjectInformation)
            {
                await OnDeleteProjectAsync(null, m_oCurrentProjectListObject);
            }
        }

        private static void UpdatePricingTotals(clsQuotation oQuote, ApplicationObject.clsApplicationObject AppObject)
        {
	        // Recomputes the quote's totals with the pricing parameters that AppObject gives for
	        // that quote.
	        Pricing.ProcessQuoteTotals(oQuote, AppObject.GetQuotePricingParams(oQuote));
        }

        private bool m_oAppObject_NetworkStatusChanged(bool NetWorkRunning)
        {
            return true;
        }

        private void m_oAppObject_NewApplicationVersionFound(FENMEROApplicationVersionDifferences versions)
        {
           
        }

        private void Form_Closed(object sender, EventArgs e)
        {
            // Teardown applies only in the TouchQuoteForWindows context. The null check covers
            // loads that returned before the thread manager was created, such as a failed quote
            // sync.
            if (ApplicationContext == TouchQuoteAssessmentsContext.TouchQuoteForWindows)
            {
                ReleaseCurrentProject();
                AppObject.StopNetworkMonitor();
                AppObject.StopApplicationMonitor();
                if (m_oThreadManager != null)
                {
                    // The upload thread is aborted before the manager is disposed.
                    m_oThreadManager.AbortUploadQuoteThread();
                    m_oThreadManager.Dispose();
                }
                
            }
        }

        /// <summary>
        /// A close with DialogResult set skips every check. Otherwise an open modal control blocks
        /// the close, and a dirty grid is asked about first. Contexts other than
        /// TouchQuoteForWindows run the finish logic. In TouchQuoteForWindows, DoBackgroundUpload
        /// decides whether the close must wait for the dirty quotes to upload.
        /// </summary>
        private async void Form_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            bool RunAsynchronousClose = false;
            List<Guid> oDirtyQuotesToUpload = null;
            bool DoRunPostUploadFinishLogic = false;
            if (!((Window)this).DialogResult.HasValue)
            {
                if (m_oCurrentlyDisplayingModalUserControls.Count > 0)
                {
                    e.Cancel = true;
                }
                else if (m_eCurrentFormView == CurrentFormView.AssessmentLineGrid && ctlGrid.QuoteIsDirty)
                {
                    // The grid asks the user after an await, so the close is cancelled first and
                    // started again once the user agrees to drop the grid's changes.
                    e.Cancel = true;
                    if (await HandleClosingLineGridAsync(false))
                    {
                        // Clearing the dirty flag lets the repeated Close pass this branch instead
                        // of asking again.
                        ctlGrid.QuoteIsDirty = false;
                        ((Window)this).Close();
                    }
                }
                else if (ApplicationContext != TouchQuoteAssessmentsContext.TouchQuoteForWindows)
                {	
                    DoRunPostUploadFinishLogic = true;
                }
                else
                {
                    // Cancel is set before any await, because WPF reads it as soon as the handler
                    // first returns. DoCloseAsync is then awaited at the end with the dirty quote
                    // IDs.
                    RunAsynchronousClose = DoBackgroundUpload(out oDirtyQuotesToUpload);
                    if (RunAsynchronousClose)
                    {
                        e.Cancel = true;
                    }
                    // The view goes back to the project list whether or not the upload runs in the
                    // background.
                    ReturnFromProjectToProjectList();
                    DoRunPostUploadFinishLogic = !RunAsynchronousClose;
                }
            }

            if (DoRunPostUploadFinishLogic)
            {
                RunPostUploadFinishLogic(false, false);
            }

            if (RunAsynchronousClose)
            {
                await DoCloseAsync(false, oDirtyQuotesToUpload);
            }
        }

        /// <summary>
        /// Sites the control, then blocks a thread-pool thread on its ResetEvent so the UI thread
        /// keeps running while the dialog is open. After the event is set, the control is unsited
        /// back on the calling context.
        /// </summary>
        public async Task RunModalDialogControlAsync(UserControl ThreadedDialogControl)
        {
            SiteModalUserControl(ThreadedDialogControl);

            await Task.Run(() =>
            {
                ((IModalUserControl)ThreadedDialogControl).ResetEvent.WaitOne();
            });

            UnsiteModalUserControl(ThreadedDialogControl);
        }

        /// <summary>
        /// Short messages become a touch message box with Yes and No buttons for ErrorYesOrNo and
        /// an OK button otherwise. The message's result is marked invalid for any ErrorOK message
        /// or a Cancel result. Long messages go to QuoteBusinessLogic with the window handle.
        /// </summary>
        private async Task ShowMessageBoxAsync(SubmitOrderHelper.InvalidQuoteMessage message)
        {
            if (!message.IsLongMessage)
            {
                MessageBoxButtons btn = message.MessageType == ErrorTypes.ErrorYesOrNo ? MessageBoxButtons.YesNo : MessageBoxButtons.OK;
                DialogResult result = await ShowMessageBoxAsync(message.MessageText, btn);
                if (message.MessageType == ErrorTypes.ErrorOK || result == System.Windows.Forms.DialogResult.Cancel)
                {
                    message.Result.IsValid = false;
                }
            }
            else
            {
                QuoteBusinessLogic.HandleValidationMessage(message, GetWindowHandle());
            }
        }

        public async Task<DialogResult> ShowMessageBoxAsync(string Message, MessageBoxButtons Buttons)
        {
            return await ShowMessageBoxAsync(Message, Buttons, null);
        }

        public async Task<DialogResult> ShowMessageBoxAsync(string Message, MessageBoxButtons Buttons, int? AutoCloseCountdown)
        {
            // With a countdown, OK is passed as the auto-close result; without one, both are null.
            // The value returned is whatever the control holds in Result once its reset event has
            // been set.
            DialogResult? AutoCloseResult = null;
            if (AutoCloseCountdown != null)
            {
                AutoCloseResult = System.Windows.Forms.DialogResult.OK;
            }
            ucTouchQuoteMessageBox oMessageBox = new ucTouchQuoteMessageBox(Message, Buttons, FormStyles, AutoCloseCountdown, AutoCloseResult);
            await RunModalDialogControlAsync(oMessageBox);
            return oMessageBox.Result;
        }

        private void Form_LayoutUpdated(object sender, EventArgs e)
        {
            // The content column always matches the window width. A percentage slide-out width
            // applies only when no absolute width is set; for example, a 1920-wide window with
            // 0.25 gives a 480-wide menu.
            colContent.Width = new GridLength(ActualWidth);
            if (SlideOutWidthPercentage > 0 && SlideOutWidthAbsolute <= 0)
            {
                grdSlideOut.Width = (ActualWidth * SlideOutWidthPercentage);
            }
        }

        private void grdMain_ManipulationBoundaryFeedback(object sender, ManipulationBoundaryFeedbackEventArgs e)
        {
            // Marking boundary feedback as handled stops WPF from shifting the window when a touch
            // pan reaches the end of scrollable content.
            e.Handled = true;
        }

        private void Form_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // Mouse-down previews go to the grid whatever the current view is.
            ctlGrid.ProcessPreviewMouseDown(sender, e);
        }
    }
}
