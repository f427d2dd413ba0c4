using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    public partial class ctlParadigmWebView : UserControl
    {
        #region Event Declarations

        /// <summary>
        /// Callback signatures used by the host. The two bool-returning ones feed their result back
        /// into the navigation or new-window decision.
        /// </summary>
        public delegate bool BeforeFirstPageLoadDelegate();
        public delegate void AfterFirstPageLoadDelegate();
        public delegate bool SpawnNewBrowserDelegate(string uri);
        public delegate void DocumentTitleChangedDelegate();

        //Event is raised when about to begin navigating while the first page has not yet completed navigation.
        //NOTE: Returning True from this EventHandler lets the control check whether the link should be opened
        //      in a new browser window based on FileExtensionsThatSpawnNewBrowser.
        //ALSO NOTE: This event is required if using Control.FileExtensionsThatSpawnNewBrowser delegate so the
        //           control knows when to stop spawning new browser windows based on a URL file extension delegate
        public BeforeFirstPageLoadDelegate BeforeFirstPageLoad;

        //Event is raised when the document associated with the first link in the document has completed navigation.
        //NOTE: Navigation has not completed for other links/frames within the document to which to first link navigated to
        public AfterFirstPageLoadDelegate AfterFirstPageLoad;

        //By default, when the user attempts to open a new window (i.e. through a target="_blank" link or the window.open JavaScript method)
        //the control handles this by opening the requested window in another browser window. However, this functionality can be overridden
        //by setting this control's OpenNewBrowserWindowForAllNavigation property to True if the user is expected to use only one browser
        //window OR assigning a string array to this control's FileExtensionsThatSpawnNewBrowser property so the user is expected to open
        //new browser windows for specific file types (i.e. PDF, Word, Excel, etc...). Therefore, this control must be configured as follows:
        //
        //a. To open EVERY new window request in a new browser window:
        //   1) Set Control.OpenNewBrowserWindowForAllNavigation to True
        //
        //b. To open specific file types in a new browser window (i.e. "application/pdf"):
        //   1) Set Control.FileExtensionsThatSpawnNewBrowser to a string array of file extensions you want to open in a new browser window
        //   2) Set the BeforeFirstPageLoad and AfterFirstPageLoadDelegate events for this control
        //
        //By using method b, the control will:
        //1) Open all new window requests as expected during BeforeFirstPageLoad event (typically, when the start page is navigating).
        //2) Open all new window requests as expected during AfterFirstPageLoad to the end of the user session (typically, when the
        //   start page has completed navigation).
        //3) Open only new window requests for file extensions found within FileExtensionsThatSpawnNewBrowser during AfterFirstPageLoad event
        //   to the end of the user session (typically, when the start page has completed navigation). The file extension is determined
        //   to be everything after the last "." (i.e. www.anywebsite.pdf = "pdf")
        //
        //NOTE: New window requests ALWAYS use the default browser for the user's computer.
        public SpawnNewBrowserDelegate SpawnNewBrowser;
        public DocumentTitleChangedDelegate DocumentTitleChanged;

        #endregion

        #region Properties

        /// <summary>
        /// Neutral page that ClearLinkSource loads in whichever engine is active.
        /// </summary>
        private const string BLANK_WEBSITE = "about:blank";
        private const string WEBVIEW_RUNTIME_INSTALLER_LINK = "https://go.microsoft.com/fwlink/p/?LinkId=2124703";
        private const string WEBVIEW_RUNTIME_INSTALLER_EXECUTABLE = "MicrosoftEdgeWebview2Setup.exe";

        private bool _webViewRuntimePresent = false;
        private bool _forceWebBrowser = false;
        private bool _suppressScriptErrors = false;
        private bool _firstPageLoaded = false;
        private bool _isBusy = false;
        private bool _initialized = false;

        /// <summary>
        /// True only when a WebView2 runtime was detected and the caller did not force the legacy
        /// WebBrowser. Every member that branches on the engine reads this.
        /// </summary>
        private bool UseWebView
        {
            get { return _webViewRuntimePresent && !_forceWebBrowser; }
        }

        //Property that determines whether the WebBrowser control should NOT display script errors 
        //or allow the user to determine whether to display additional errors at a later time
        public bool ScriptErrorsSuppressed
        {
            get
            {
                return _suppressScriptErrors;
            }
            set
            {
                _suppressScriptErrors = value;

                // Before CoreWebView2 exists the value is only stored.
                // webView_CoreWebView2InitializationCompleted applies it once initialization
                // succeeds.
                if (UseWebView)
                {
                    if (webView.CoreWebView2 != null && webView.CoreWebView2.Settings != null)
                    {
                        webView.CoreWebView2.Settings.AreDefaultScriptDialogsEnabled = !value;
                    }
                }
                else
                {
                    webBrowser.ScriptErrorsSuppressed = value;
                }
            }
        }

        //Property that determines if all navigation (from BeforeFirstPageLoad) should open a new window (e.g. 
        //Should only set to True if you are only using one embedded window). False is the default and new 
        //navigation will navigate embedded.
        public bool OpenNewBrowserWindowForAllNavigation { get; set; }

        //Document title for the browser
        public string DocumentTitle
        {
            get
            {
                if (UseWebView)
                {
                    // Needs CoreWebView2 to exist, so reading this before WebView2 initialization
                    // completes dereferences null.
                    return webView.CoreWebView2.DocumentTitle;
                }
                else
                {
                    return webBrowser.DocumentTitle;
                }
            }
        }

        public bool IsBusy
        {
            get
            {
                if (UseWebView)
                {
                    // With WebView2 the busy flag is kept by this control. Navigating sets it and
                    // NavigationCompleted clears it.
                    return _isBusy;
                }
                else
                {
                    return webBrowser.IsBusy;
                }
            }
        }

        //Allow the list to be set to specify types of links to open in a new browser windows. 
        //Otherwise, all links will open in new browser windows when OpenNewBrowserWindowForAllNavigation = True
        //NOTE: This is handled in the code for Navigating and will cancel embedded navigation for any links that have extensions
        //      in this list when OpenNewBrowserWindowForAllNavigation = False (default). This will allow the control to open
        //      documents specified for this list is new windows and will embed all other documents in the Link address (default functionality)
        public List<string> FileExtensionsThatSpawnNewBrowser { get; set; }

        private string _userDataPath = string.Empty;
        private System.Uri _pendingSource = null;

        public WebView2 WebViewControl
        {
            get
            {
                if (!UseWebView)
                {
                    return null;
                }
                else
                {
                    return webView;
                }
            }
        }

        public WebBrowser WebBrowserControl
        {
            get
            {
                if (!UseWebView)
                {
                    return webBrowser;
                }
                else
                {
                    return null;
                }
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Engine selection is deferred here. The first Navigate or NavigateToFile call runs
        /// InitializeBrowserControl.
        /// </summary>
        public ctlParadigmWebView()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Chooses the engine immediately. Passing true keeps the legacy WebBrowser and never shows
        /// the install banner.
        /// </summary>
        public ctlParadigmWebView(bool forceWebBrowser = false)
        {
            InitializeComponent();

            _forceWebBrowser = forceWebBrowser;

            InitializeBrowserControl();
        }

        #endregion

        #region Public Methods

        public bool Navigate(string address)
        {
            try
            {
                // Lazy initialization for controls built with the parameterless constructor.
                if (!_initialized)
                {
                    InitializeBrowserControl();
                }

                if (UseWebView)
                {
                    try
                    {
                        // A relative or malformed address throws UriFormatException here and is
                        // reported as false.
                        System.Uri source = new System.Uri(address);
                        if (webView.CoreWebView2 == null)
                        {
                            // Applied once WebView2 initialization completes.
                            _pendingSource = source;
                        }
                        else
                        {
                            webView.Source = source;
                        }
                    }
                    catch (System.UriFormatException)
                    {
                        return false;
                    }

                    catch (System.Exception)
                    {
                        //The web view broke, so use the web browser
                        webView.Hide();
                        webBrowser.Show();
                        _webViewRuntimePresent = false;
                        Navigate(address);
                    }
                }
                else
                {
                    webBrowser.Navigate(new System.Uri(address));
                }

                return true;
            }

            catch (System.UriFormatException)
            {
                return false;
            }
        }

        public void NavigateToFile(string filePath)
        {
            if (!_initialized)
            {
                InitializeBrowserControl();
            }

            if (UseWebView)
            {
                Navigate(filePath);
            }
            else
            {
                // The legacy engine renders the file only as an image embedded in a generated
                // page.
                webBrowser.DocumentText = "<html><body><img src=\"" + filePath + "\"></body></html>";
            }
        }

        public void ClearLinkSource()
        {
            if (UseWebView)
            {
                webView.Source = new System.Uri(BLANK_WEBSITE, System.UriKind.Absolute);
            }
            else
            {
                webBrowser.Navigate(new System.Uri(BLANK_WEBSITE, System.UriKind.Absolute));
            }
        }

        public void ShowPrintDialog()
        {
            if (UseWebView)
            {
                // Requires an initialized CoreWebView2.
                webView.CoreWebView2.ShowPrintUI();
            }
            else
            {
                webBrowser.ShowPrintDialog();
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Picks the engine. WebView2 events are not attached here because CoreWebView2 does not
        /// exist until asynchronous initialization finishes; the initialization-completed handler
        /// attaches them. The legacy engine's events are attached at once.
        /// </summary>
        private void InitializeBrowserControl()
        {
            try
            {
                if (!_forceWebBrowser && !string.IsNullOrEmpty(CoreWebView2Environment.GetAvailableBrowserVersionString()))
                {
                    _webViewRuntimePresent = true;
                    pnlInstallWebViewRuntime.Hide();
                    webBrowser.Hide();
                    webView.Show();
                    InitializeWebView2Async();
                }
                else
                {
                    _webViewRuntimePresent = false;

                    if (!_forceWebBrowser)
                    {
                        pnlInstallWebViewRuntime.Show();
                    }

                    webView.Hide();
                    webBrowser.Show();

                    AttachBrowsingEvents();
                }
            }
            catch (WebView2RuntimeNotFoundException)
            {
                _webViewRuntimePresent = false;
                pnlInstallWebViewRuntime.Show();
                webView.Hide();
                webBrowser.Show();

                AttachBrowsingEvents();
            }

            // Set on every path so that lazy initialization runs only once.
            _initialized = true;
        }

        /// <summary>
        /// async void, so every exception must be caught inside. The browser data folder is placed
        /// under the per-user application data path.
        /// </summary>
        private async void InitializeWebView2Async()
        {
            try
            {
                //Set the user path to always use the local app path - otherwise if C: drive is not writable, it will fail
                _userDataPath = Path.Combine(Application.UserAppDataPath, "Paradigm");
                var webViewEnvironment = await CoreWebView2Environment.CreateAsync(null, _userDataPath);

                await webView.EnsureCoreWebView2Async(webViewEnvironment);

                if (_pendingSource != null)
                {
                    webView.Source = _pendingSource;
                    _pendingSource = null;
                }
            }
            catch
            {
                webView.Hide();
                webBrowser.Show();
            }
        }

        /// <summary>
        /// With WebView2 this dereferences CoreWebView2, so call it only after initialization
        /// succeeded.
        /// </summary>
        private void AttachBrowsingEvents()
        {
            if (UseWebView)
            {
                webView.CoreWebView2.ProcessFailed += webView_ProcessFailed;
                webView.CoreWebView2.NewWindowRequested += webView_NewWindowRequested;
                webView.NavigationStarting += webView_NavigationStarting;
                webView.NavigationCompleted += webView_NavigationCompleted;
                webView.CoreWebView2.DocumentTitleChanged += webView_DocumentTitleChanged;
            }
            else
            {
                webBrowser.NewWindow += webBrowser_NewWindow;
                webBrowser.Navigating += webBrowser_Navigating;
                webBrowser.Navigated += webBrowser_Navigated;
                webBrowser.DocumentTitleChanged += webBrowser_DocumentTitleChanged;
            }
        }

        private void DetachBrowsingEvents()
        {
            // The null check covers disposal before WebView2 initialization has completed.
            if (UseWebView && webView.CoreWebView2 != null)
            {
                webView.CoreWebView2.NewWindowRequested -= webView_NewWindowRequested;
                webView.NavigationStarting -= webView_NavigationStarting;
                webView.NavigationCompleted -= webView_NavigationCompleted;
                webView.CoreWebView2.ProcessFailed -= webView_ProcessFailed;
            }
            else
            {
                webBrowser.NewWindow -= webBrowser_NewWindow;
                webBrowser.Navigating -= webBrowser_Navigating;
                webBrowser.Navigated -= webBrowser_Navigated;
            }
        }
        /// <summary>
        /// Returns whether the embedded navigation is cancelled. Before the first page loads,
        /// BeforeFirstPageLoad decides. After it, a target with a listed extension is sent to the
        /// default browser, and OpenNewBrowserWindowForAllNavigation sends every other navigation
        /// out.
        /// </summary>
        private bool Navigating(string uri)
        {
            _isBusy = true;

            bool cancel = false;

            if (!_firstPageLoaded && BeforeFirstPageLoad != null)
            {
                cancel = BeforeFirstPageLoad();
            }

            if (!cancel)
            {
                cancel = SpawnNewBrowserIfRequired(uri);
            }

            if (!cancel && _firstPageLoaded && this.OpenNewBrowserWindowForAllNavigation)
            {
                //force a new browser window
                OpenInDefaultBrowser(uri);
                cancel = true;
            }

            return cancel;
        }

        private void NavigationCompleted()
        {
            // AfterFirstPageLoad fires at most once. The first-page flag is set even when no
            // handler is attached.
            if (!_firstPageLoaded && AfterFirstPageLoad != null)
            {
                AfterFirstPageLoad();
            }

            _firstPageLoaded = true;
            _isBusy = false;
        }

        private bool SpawnNewBrowserIfRequired(string targetUri)
        {
            bool spawn = false;

            //If we are expected to open specific file types in a new browser window,
            //then spawn a new browser for these extensions
            if (_firstPageLoaded && this.FileExtensionsThatSpawnNewBrowser != null)
            {
                foreach (string fileExtension in this.FileExtensionsThatSpawnNewBrowser)
                {
                    if (targetUri.EndsWith(fileExtension, System.StringComparison.InvariantCultureIgnoreCase))
                    {
                        spawn = OpenInDefaultBrowser(targetUri);
                        break;
                    }
                }
            }

            return spawn;
        }

        /// <summary>
        /// Only absolute http or https addresses go to the shell. Anything else returns false, so
        /// that navigation is not cancelled.
        /// </summary>
        private static bool OpenInDefaultBrowser(string uri)
        {
            System.Uri parsed;
            if (!System.Uri.TryCreate(uri, System.UriKind.Absolute, out parsed) ||
                (parsed.Scheme != System.Uri.UriSchemeHttp && parsed.Scheme != System.Uri.UriSchemeHttps))
            {
                return false;
            }

            Process.Start(parsed.AbsoluteUri);
            return true;
        }

        private void webView_DocumentTitleChanged(object sender, object e)
        {
            this.DocumentTitleChanged?.Invoke();
        }

        private void webView_NavigationCompleted(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            this.NavigationCompleted();
        }

        private void webView_NavigationStarting(object sender, CoreWebView2NavigationStartingEventArgs e)
        {
            e.Cancel = Navigating(e.Uri);
        }

        private void webView_NewWindowRequested(object sender, CoreWebView2NewWindowRequestedEventArgs e)
        {
            // Until the first page has loaded, new-window requests keep the engine's default
            // handling.
            if (_firstPageLoaded && this.SpawnNewBrowser != null)
            {
                // Setting Handled to true suppresses WebView2's own popup window.
                e.Handled = this.SpawnNewBrowser(e.Uri);
            }
        }

        private void webView_CoreWebView2InitializationCompleted(object sender, CoreWebView2InitializationCompletedEventArgs e)
        {
            // Engine state follows the real initialization result, not just the earlier runtime
            // detection.
            _webViewRuntimePresent = e.IsSuccess;

            if (e.IsSuccess && webView != null && webView.CoreWebView2 != null)
            {
                if (webView != null && webView.CoreWebView2 != null)
                {
                    AttachBrowsingEvents();
                    // Applies a ScriptErrorsSuppressed value that was set before CoreWebView2
                    // existed.
                    webView.CoreWebView2.Settings.AreDefaultScriptDialogsEnabled = !this._suppressScriptErrors;
                }
            }

            //force use of web browser if there is any issue with WebView2
            if (!e.IsSuccess)
            {
                webView.Hide();
                webBrowser.Show();
            }
        }

        private void webView_ProcessFailed(object sender, CoreWebView2ProcessFailedEventArgs e)
        {
            //crash handling
            try
            {
                StringBuilder errorList = new StringBuilder();
                errorList.AppendLine("An error has occurred in the CoreWebView2 process:");
                errorList.AppendLine($"Process description: {e.ProcessDescription}");
                errorList.AppendLine($"Reason for process failure: {e.Reason}");
                errorList.AppendLine($"Process failure kind: {e.ProcessFailedKind}");
                errorList.AppendLine($"Exit code: {e.ExitCode}");
                errorList.AppendLine($"There may be additional crash dump data in the {_userDataPath}\\EBWebView\\Crashpad\\reports subdirectory.");

                // A relative path, so the log lands in the process's current directory. Errors are
                // swallowed so the crash handler itself cannot throw.
                File.AppendAllText("CoreWebView2_ProcessFailed.log", errorList.ToString());

            }
            catch { }
        }

        #endregion

        #region WebBrowser Events

        private void webBrowser_DocumentTitleChanged(object sender, System.EventArgs e)
        {
            this.DocumentTitleChanged?.Invoke();
        }

        private void webBrowser_Navigated(object sender, System.Windows.Forms.WebBrowserNavigatedEventArgs e)
        {
            this.NavigationCompleted();
        }

        private void webBrowser_Navigating(object sender, System.Windows.Forms.WebBrowserNavigatingEventArgs e)
        {
            e.Cancel = Navigating(e.Url.ToString());
        }

        private void webBrowser_NewWindow(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (_firstPageLoaded && this.SpawnNewBrowser != null)
            {
                // Passes the current page's URL, because this event does not expose the requested
                // one.
                WebBrowser currentBrowser = (WebBrowser)sender;
                e.Cancel = this.SpawnNewBrowser(currentBrowser.Url.ToString());
            }
        }
        #endregion

        #region WebView2 Events
        private void lnkInstallWebViewRuntime_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The installer is saved to the current user's temporary folder and deleted
            // afterwards.
            string scriptInstallerLocation = Path.Combine(Path.GetTempPath(), WEBVIEW_RUNTIME_INSTALLER_EXECUTABLE);
            Process msEdgeInstallProcess;

            try
            {
                //download the new WebView2 runtime
                using (var client = new WebClient())
                {
                    client.DownloadFile(WEBVIEW_RUNTIME_INSTALLER_LINK, scriptInstallerLocation);
                }

                //perform install
                //To verify this was the actual code, it was signed with a Microsoft certificate which you can verify on the download page (https://go.microsoft.com/fwlink/p/?LinkId=2124703)
                msEdgeInstallProcess = Process.Start(new ProcessStartInfo(scriptInstallerLocation, "/install") { UseShellExecute = true, Verb = "runas" });
            }
            catch (System.Exception)
            {
                return;
            }

            // Blocks the UI thread, polling once per second until the installer exits.
            do
            {
            } while (!msEdgeInstallProcess.WaitForExit(1000));

            //if WebView is installed, then reset the browser display
            if (msEdgeInstallProcess.ExitCode == 0)
            {
                this.ClearLinkSource();
                InitializeBrowserControl();
            }

            try
            {
                File.Delete(scriptInstallerLocation);
            }
            catch { }
        }

        #endregion

        public void RunScripts(List<string> scriptsToExecute)
        {
            // Scripts run only under WebView2. Each call is started without awaiting its result.
            if (UseWebView)
            {
                foreach (string scriptToExecute in scriptsToExecute)
                {
                    webView.ExecuteScriptAsync(scriptToExecute);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Handlers are removed before the child controls are disposed.
            DetachBrowsingEvents();

            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
    }
}
