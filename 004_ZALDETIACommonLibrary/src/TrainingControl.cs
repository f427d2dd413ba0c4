/*
 * Shows training links grouped in boxes down one side and loads the page of a clicked link into an
 * embedded browser beside them. Initialize builds a GroupBox for each group that has display data,
 * with one LinkLabel per displayable link, and sizes both to the screen DPI. It then picks the
 * browser: if the WebView2 runtime reports a version, WebView2 is shown and started
 * asynchronously; otherwise the older WebBrowser control is shown along with a link that installs
 * the runtime. The shared flag webViewRuntimePresent decides which control SetLinkSource and
 * ClearLinkSource drive, and it drops to false whenever WebView2 fails. Each click is logged to
 * performance data, and links to one particular site get an encrypted, date-based token appended.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Security.Cryptography;
using System.Text;
using System.IO;
using System.Drawing.Drawing2D;
using System.Web;
using static ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic;
using Microsoft.Web.WebView2.Core;

namespace ZALDETIA.CommonLibrary
{
    public class TrainingControl : UserControl
    {
        #region fields
        /// <summary>
        /// Help file and topic that the More Details button opens through TrainingHelper.ShowHelp.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Matched as a substring of the lowercased clicked link, so it must stay lowercase or no
        /// link will ever get a token.
        /// </summary>
        private const string c_FENMEROWebsite = "training-portal.example";

        /// <summary>
        /// EncryptString hashes this into the TripleDES key, so changing it changes every generated
        /// token.
        /// </summary>
        private const string c_Passphrase = "YOUR_TOKEN_PASSPHRASE";

        /// <summary>
        /// Layout sizes are in 96-DPI pixels and are scaled by DpiY / 96 where used; at 144 DPI the
        /// boundary spacer of 20 becomes 30.
        /// </summary>
        private const int c_iLinkLabelLocationX = 17;
        private const int c_iLinkLabelBoundarySpacer = 20;
        private const int c_iLinkLabelSpacer = 25;

        /// <summary>
        /// Gap around each group box, and also the padding added above and below it in its table
        /// row.
        /// </summary>
        private const int c_iGroupBoxLocationSpacer = 3;

        /// <summary>
        /// Page loaded when the Clear link is clicked.
        /// </summary>
        private const string BLANK_WEBSITE = "about:blank";

        /// <summary>
        /// Installer download address and the file name it is saved under in LocalApplicationData;
        /// the file is deleted once the install attempt ends.
        /// </summary>
        private const string WEBVIEW_RUNTIME_INSTALLER_LINK = "https://go.microsoft.com/fwlink/p/?LinkId=2124703";
        private const string WEBVIEW_RUNTIME_INSTALLER_EXECUTABLE = "MicrosoftEdgeWebview2Setup.exe";

        /// <summary>
        /// Set when WebView2 is started and only used in the crash log text; it stays empty if
        /// WebView2 never starts.
        /// </summary>
        private string userDataPath = string.Empty;

        /// <summary>
        /// Running sum of the row heights of every group box created on this instance; only
        /// CreateGroupBox changes it.
        /// </summary>
        private int m_iTotalGroupHeight;

        /// <summary>
        /// Does this machine have the webview2 runtime installed?
        /// </summary>
        private bool webViewRuntimePresent = false;

        /// <summary>
        /// True while Initialize builds the groups, so that the VisibleChanged handler does not
        /// start browser detection in the middle of the build.
        /// </summary>
        private bool isLoading = false;

        private System.ComponentModel.IContainer components = null;
        private TableLayoutPanel pnlGroups;
        private SplitContainer scBrowser;
        private SplitContainer scMain;
        private Panel pnlTitle;
        private Label lblLinkTitle;
        private HelpProvider hpHelpProvider;
        private LinkLabel lnkClear;
        private ToolTip ttpTraining;
        private Button btnMoreDetails;
        private Button btnEmail;
        private Microsoft.Web.WebView2.WinForms.WebView2 wvLink;
        private WebBrowser wbLink;
        private LinkLabel lnkInstallWebViewRuntime;
        private Panel pnlInstallWebViewRuntime;
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public TrainingControl()
        {
            InitializeComponent();
            // The title stays blank until a link is clicked.
            lblLinkTitle.Text = string.Empty;

            // Rescales the button images for the current DPI; buttons without an image are left
            // alone.
            AdjustButtonsThroughDPI(btnEmail);
            AdjustButtonsThroughDPI(btnMoreDetails);
        }

        /// <summary>
        /// Initialize Training Control Data
        /// </summary>
        /// <param name="Groups">Training Group List</param>
        public bool Initialize(TrainingGroupList Groups)
        {
            // Set before the null check, so the VisibleChanged handler stays blocked from the
            // start of the call.
            this.isLoading = true;

            // A null list builds nothing and reports failure.
            if (Groups == null)
                return false;

            // Layout is suspended so that adding rows and boxes does not reflow the panel each
            // time.
            pnlGroups.SuspendLayout();

            // Counts only groups that have display data, so rows stay contiguous; for groups
            // [empty, B, C], B goes in row 0 and C in row 1.
            int iLinkGroup = 0;
            for (int i = 0; i < Groups.Count; i++)
            {
                TrainingGroup Group = Groups[i];
                if (Group.HasDataForDisplay())
                {
                    iLinkGroup++;
                    // The first row is expected to come from the designer; each later group adds a
                    // row and its RowStyle.
                    if (iLinkGroup > 1)
                    {
                        pnlGroups.RowCount++;
                        pnlGroups.RowStyles.Add(new RowStyle());
                    }

                    // CreateGroupBox writes to RowStyles[counter - 1], so that style has to exist
                    // before this call.
                    pnlGroups.Controls.Add(CreateGroupBox(Group, iLinkGroup), 0, iLinkGroup - 1);
                }
            }

            // Runs after the groups are built, while isLoading is still true.
            InitializeBrowserControl();

            pnlGroups.ResumeLayout();

            this.isLoading = false;

            return true;
        }

        #region helpermethods

        /// <summary>
        /// Create Group Box Control
        /// </summary>
        /// <param name="Group">Training Group</param>
        /// <param name="GroupCounter">Which Group is it</param>
        /// <returns>Group Box Control</returns>
        public GroupBox CreateGroupBox(TrainingGroup Group, int GroupCounter)
        {
            // The Graphics object is only used to read DpiY for scaling.
            using (Graphics g = this.CreateGraphics())
            {
                GroupBox groupBoxControl = new GroupBox();
                groupBoxControl.SuspendLayout();
                groupBoxControl.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top;

                // Boxes are stacked by the running height total, offset by the scaled spacer.
                groupBoxControl.Location = new Point(Convert.ToInt32(c_iGroupBoxLocationSpacer * g.DpiY / 96), m_iTotalGroupHeight + Convert.ToInt32(c_iGroupBoxLocationSpacer * g.DpiY / 96));
                groupBoxControl.Name = "groupBox" + GroupCounter.ToString();

                // Leaves room for a vertical scroll bar so the boxes do not cause a horizontal
                // one.
                int iWidth = this.pnlGroups.Width - (c_iGroupBoxLocationSpacer * 2) - SystemInformation.VerticalScrollBarWidth;
                // Height is two boundary spacers plus one link spacer for each displayable link
                // after the first; at 96 DPI, three links give 20*2 + 2*25 = 90.
                int iHeight = Convert.ToInt32(c_iLinkLabelBoundarySpacer * g.DpiY / 96) * 2 + (Group.Links.Where(x => x.HasDataForDisplay()).Count() - 1) * Convert.ToInt32(c_iLinkLabelSpacer * g.DpiY / 96);
                groupBoxControl.Size = new Size(iWidth, iHeight);

                // The row is made absolute and padded by two spacers; the 90-pixel box above gets
                // a 96-pixel row.
                pnlGroups.RowStyles[GroupCounter - 1].SizeType = SizeType.Absolute;
                pnlGroups.RowStyles[GroupCounter - 1].Height = iHeight + Convert.ToInt32(c_iGroupBoxLocationSpacer * g.DpiY / 96) * 2;

                m_iTotalGroupHeight += iHeight + Convert.ToInt32(c_iGroupBoxLocationSpacer * g.DpiY / 96) * 2;
                groupBoxControl.Text = string.IsNullOrEmpty(Group.Name) ? UI.Strings.Unspecified : Group.Name;
                groupBoxControl.TabStop = false;

                // Counts only displayable links, so the labels are placed with no gaps where
                // skipped links would be.
                int iLinkCounter = 0;
                foreach (TrainingLink Link in Group.Links)
                {
                    if (Link.HasDataForDisplay())
                    {
                        iLinkCounter++;
                        groupBoxControl.Controls.Add(CreateLinkLabel(groupBoxControl, Link, iLinkCounter));
                    }
                }

                groupBoxControl.ResumeLayout(false);

                return groupBoxControl;
            }
        }

        /// <summary>
        /// Create Link Label Control
        /// </summary>
        /// <param name="GroupBoxControl">Group Box to Embed Link Control In</param>
        /// <param name="Link">Training Link</param>
        /// <param name="LinkCounter">Which Link in the Group are we working with</param>
        /// <returns>Link Label Control</returns>
        public LinkLabel CreateLinkLabel(GroupBox GroupBoxControl, TrainingLink Link, int LinkCounter)
        {
            using (Graphics g = this.CreateGraphics())
            {
                LinkLabel linkLabelControl = new LinkLabel();
                linkLabelControl.SuspendLayout();

                linkLabelControl.AutoSize = true;
                // Matches the height formula in CreateGroupBox; at 96 DPI the third link sits at
                // 20 + 2*25 = 70, leaving 20 pixels below it in a 90-pixel box.
                int iYPos = Convert.ToInt32(c_iLinkLabelBoundarySpacer * g.DpiY / 96) + ((LinkCounter - 1) * Convert.ToInt32(c_iLinkLabelSpacer * g.DpiY / 96));
                // The X offset is also scaled by DpiY, as are all sizes here.
                linkLabelControl.Location = new Point(Convert.ToInt32(c_iLinkLabelLocationX * g.DpiY / 96), iYPos);
                linkLabelControl.Name = "linkLabel1" + LinkCounter.ToString();
                linkLabelControl.Size = new Size(Convert.ToInt32(100 * g.DpiY / 96), Convert.ToInt32(13 * g.DpiY / 96));
                linkLabelControl.TabIndex = LinkCounter - 1;
                linkLabelControl.TabStop = true;
                linkLabelControl.Text = string.IsNullOrEmpty(Link.Name) ? UI.Strings.Unspecified : Link.Name;
                // The URL is kept in Tag and read back by LinkClicked.
                linkLabelControl.Tag = Link.Link;

                linkLabelControl.LinkClicked += new LinkLabelLinkClickedEventHandler(LinkClicked);

                linkLabelControl.ResumeLayout();

                return linkLabelControl;
            }
        }
        #endregion

        #region eventhandlers
        private void LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // Mark Link Visited
                LinkLabel link = (LinkLabel)sender;
                // The clicked label's text becomes the title above the browser.
                lblLinkTitle.Text = link.Text;

                // Trailing slashes and backslashes are trimmed before the link is logged and
                // before the token is added, so the token comes straight after the path.
                string linkTag = Convert.ToString(link.Tag).TrimEnd(new char[] { '/', '\\' });
                // Track Link in Performance Log
                AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(PerformanceData.OperationType.TrainingLinkUsed, false, (ConfiguratorTypes)(-1), null, false, linkTag);

                // If we are traveling to our main website add a token to the url
                if (linkTag.ToLower().Contains(c_FENMEROWebsite))
                {
                    // The token text is a fixed prefix plus the UTC day, month and year joined by
                    // dashes, with no zero padding, so day 5 of month 3 gives "5-3-" followed by
                    // the year; the token changes once per UTC day.
                    DateTime UTCNow = DateTime.UtcNow;
                    string origString = "FENMEROTraining" + UTCNow.Day.ToString() + "-" + UTCNow.Month.ToString() + "-" + UTCNow.Year.ToString();
                    string encryptedString = EncryptString(origString, c_Passphrase);
                    // Base64 output can contain '+', '/' and '=', so it is URL-encoded before
                    // being put into the query string.
                    linkTag = linkTag + "?token=" + HttpUtility.UrlEncode(encryptedString);
                }

                // Exceptions from loading the page, including from the fallback browser, end up in
                // the error box below.
                this.SetLinkSource(linkTag);
            }
            catch (Exception ex)
            {
                ZALDETIABox.Show(UI.Strings.ErrorDisplayingLink + " " + ex.Message, "Show Link", MessageBoxButtons.OK, SystemIcons.Error);
            }
        }

        private void btnMoreDetails_Click(object sender, EventArgs e)
        {
            try
            {
                // The cursor is reset on both the success and the error path, so a failure does
                // not leave the wait cursor on.
                Cursor = Cursors.WaitCursor;

                // The parent control is passed as the owner of the help window.
                TrainingHelper.ShowHelp(Parent, HELP_FILE_NAME, HELP_FILE_TOPIC);

                Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                Cursor = Cursors.Default;

                ZALDETIABox.Show(UI.Strings.ErrorDisplayingHelp + " " + ex.Message, UI.Strings.DisplayHelp, MessageBoxButtons.OK, SystemIcons.Error);
            }
        }

        private void btnEmail_Click(object sender, EventArgs e)
        {
            try
            {
                Cursor = Cursors.WaitCursor;

                // Same cursor handling as the help button.
                TrainingHelper.LaunchEmail();

                Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                Cursor = Cursors.Default;

                ZALDETIABox.Show(UI.Strings.ErrorLaunchingEmail + " " + ex.Message, UI.Strings.SendEmail, MessageBoxButtons.OK, SystemIcons.Error);
            }
        }

        private void lnkClear_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The page is cleared before the title is blanked.
            ClearLinkSource();
            lblLinkTitle.Text = string.Empty;
        }

        /// <summary>
        /// Encrpt the contents of a string
        /// </summary>
        /// <param name="OriginalString">The string to encrypt</param>
        /// <param name="Passphrase">Passphrase to encrypt with</param>
        /// <returns>An encrypted string</returns>
        private string EncryptString(string OriginalString, string Passphrase)
        {
            // Both the passphrase and the plaintext are read as UTF-8 bytes.
            UTF8Encoding objUTF8Encoder = new UTF8Encoding();

            // To hash passphrase
            using (MD5CryptoServiceProvider objMD5Util = new MD5CryptoServiceProvider())
            //Create TripleDES object to encrypt string
            using (TripleDESCryptoServiceProvider des = new TripleDESCryptoServiceProvider())
            {
                //Hash the passphrase with md5 to get key for 3des
                byte[] byteHash = objMD5Util.ComputeHash(objUTF8Encoder.GetBytes(Passphrase));

                des.Key = byteHash;
                // ECB with a fixed key is deterministic, so the same date text gives the same
                // token all day.
                des.Mode = CipherMode.ECB;
                // PKCS7 pads to 8-byte blocks; a 25-byte plaintext becomes 32 bytes of ciphertext
                // and then a 44-character Base64 string.
                des.Padding = PaddingMode.PKCS7;

                //Convert string to byte array and encrypt
                byte[] byteBuff = objUTF8Encoder.GetBytes(OriginalString);

                try
                {
                    return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(byteBuff, 0, byteBuff.Length));
                }
                finally
                {
                    // Key material is cleared in finally, so it is wiped even if encryption
                    // throws.
                    des.Clear();
                    objMD5Util.Clear();
                }
            }
        }

        /// <summary>
        /// Resize the image to support different dpi settings
        /// </summary>
        /// <param name="button"></param>
        private void AdjustButtonsThroughDPI(ButtonBase button)
        {
            Image imgBase = button.Image;
            if (imgBase == null)
                return;

            // GetImageStretchedDPI disposes the old image, so the button has to take the new one
            // straight away.
            Image image = GetImageStretchedDPI(imgBase);
            button.Image = image;
        }

        /// <summary>
        /// Gets image for current dpi render.
        /// </summary>
        /// <param name="imageIn"></param>
        /// <returns></returns>
        private Image GetImageStretchedDPI(Image imageIn)
        {
            using (Graphics g = this.CreateGraphics())
            {
                // At 144 DPI the scale is 1.5, so a 16x16 image becomes 24x24.
                float fScaleDPI = g.DpiY / 96f;
                int width = Convert.ToInt32(imageIn.Width * fScaleDPI);
                int height = Convert.ToInt32(imageIn.Height * fScaleDPI);

                Bitmap bmp = new Bitmap(width, height);

                using (Graphics graphics = Graphics.FromImage(bmp))
                {
                    InterpolationMode mode = InterpolationMode.HighQualityBicubic;
                    // At a scale of 2 or more, nearest-neighbour sampling keeps pixel edges hard
                    // instead of blurring them.
                    if (fScaleDPI >= 2f)
                        mode = InterpolationMode.NearestNeighbor;
                    graphics.InterpolationMode = mode;
                    graphics.DrawImage(imageIn, new Rectangle(0, 0, width, height));
                }

                // The input image is disposed here, and callers must not use it afterwards.
                imageIn.Dispose();
                return bmp;
            }
        }


        /// <summary>
        /// Resize Zoom after load to support different dpi settings
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void wbLink_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            using (Graphics g = this.CreateGraphics())
            {
                // Zoom follows DPI; at 120 DPI the body style becomes zoom:125%.
                if (wbLink.Document != null && wbLink.Document.Body != null)
                    wbLink.Document.Body.Style = string.Format("zoom:{0}%", Convert.ToInt32(100 * g.DpiY / 96));
            }
        }

        /// <summary>
        /// Loads the given web page into either the WebView2 control, or the WebBrowser control, whichever is available on the computer.
        /// </summary>
        /// <param name="address"></param>
        private void SetLinkSource(string address)
        {
            // The flag may have been cleared by a failed WebView2 start, in which case the
            // WebBrowser branch is used.
            if (this.webViewRuntimePresent)  // The WebView2Listener is present on this machine
            {
                try
                {
                    // Any exception here, including one from building the Uri, switches to the
                    // WebBrowser control.
                    this.wvLink.Source = new Uri(address);
                }
                catch (Exception)
                {
                    this.wvLink.Hide();
                    this.wbLink.Show();
                    this.webViewRuntimePresent = false;
                    // The flag is now false, so this recursion takes the WebBrowser branch and
                    // recurses at most once.
                    this.SetLinkSource(address);
                }
            }
            else
            {
                wbLink.Navigate(new Uri(address));
            }
        }

        /// <summary>
        /// Clears the websource
        /// </summary>
        private void ClearLinkSource()
        {
            if (this.webViewRuntimePresent)  // The WebView2Listener is present on this machine
            {
                // Uses whichever control is currently chosen, as SetLinkSource does.
                this.wvLink.Source = new Uri(BLANK_WEBSITE, UriKind.Absolute);
            }
            else
            {
                wbLink.Navigate(new Uri(BLANK_WEBSITE, UriKind.Absolute));
            }
        }

        /// <summary>
        /// Event handler that fires once initialization of the CoreWebView2 control is complete
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void wvLink_CoreWebView2InitializationCompleted(object sender, CoreWebView2InitializationCompletedEventArgs e)
        {
            // The flag follows the real start result, so a failed start sends later navigation to
            // WebBrowser.
            this.webViewRuntimePresent = e.IsSuccess;
            if (e.IsSuccess == true && wvLink != null && wvLink.CoreWebView2 != null && wvLink != null && wvLink.CoreWebView2 != null)
            {
                // Crashes of the browser process are written to a log file by
                // CoreWebView2_ProcessFailed.
                wvLink.CoreWebView2.ProcessFailed += CoreWebView2_ProcessFailed;
            }
            if (e.IsSuccess == false)
            {
                // On failure WebBrowser takes over the display area.
                this.wvLink.Hide();
                this.wbLink.Show();
            }
        }

        /// <summary>
        /// Setup and show the WebView2 control if the webview2 runtime is installed.  Otherwise setup and show the WebBrowser control, and the message and link.
        /// </summary>
        private void InitializeBrowserControl()
        {
            try
            {
                // Returns the installed runtime version; when no runtime is found it can throw
                // WebView2RuntimeNotFoundException, which is handled below.
                if (string.IsNullOrEmpty(CoreWebView2Environment.GetAvailableBrowserVersionString()) == false)
                {
                    // The WebView2Listener is present on this machine
                    this.webViewRuntimePresent = true;
                    this.pnlInstallWebViewRuntime.Hide();
                    this.wbLink.Hide();
                    this.wvLink.Show();
                    // Not awaited; this method returns at once and the result comes later through
                    // CoreWebView2InitializationCompleted.
                    InitializeWebView2Async();
                }
                else
                {
                    // The WebView2Listener is not present on this machine
                    this.webViewRuntimePresent = false;
                    // Shows the install link so the user can fetch the runtime.
                    this.pnlInstallWebViewRuntime.Show();
                    this.wvLink.Hide();
                    this.wbLink.Show();
                }
            }
            catch(WebView2RuntimeNotFoundException)
            {
                // The WebView2Listener is not present on this machine
                this.webViewRuntimePresent = false;
                // Same outcome as the empty-version branch.
                this.pnlInstallWebViewRuntime.Show();
                this.wbLink.Show();
            }
        }

        /// <summary>
        /// Initializes the WebView2 control.
        /// </summary>
        private async void InitializeWebView2Async()
        {
            try
            {
                // Browser profile data is kept in a subfolder of the per-user application data
                // path, which the crash log text also refers to.
                this.userDataPath = Path.Combine(Application.UserAppDataPath, "Paradigm");
                var environment = await CoreWebView2Environment.CreateAsync(null, this.userDataPath);
                // Completing this raises CoreWebView2InitializationCompleted, which sets
                // webViewRuntimePresent.
                await wvLink.EnsureCoreWebView2Async(environment);
            }
            catch // When an error occurs use the WebBrowser control instead.
            {
                // Only the visible control is switched here.
                wvLink.Hide();
                wbLink.Show();
            }
        }

        /// <summary>
        /// Handles the ProcessFailed event by logging the failure to a log file.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CoreWebView2_ProcessFailed(object sender, CoreWebView2ProcessFailedEventArgs e)
        {
            try
            {
                // Collects the failure details from the event args into a single text block.
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("An error has occurred in the CoreWebView2 process:");
                sb.AppendLine(string.Format("Process description: " + e.ProcessDescription));
                sb.AppendLine(string.Format("Reason for process failure: " + e.Reason.ToString()));
                sb.AppendLine(string.Format("Process failure kind: " + e.ProcessFailedKind.ToString()));
                sb.AppendLine(string.Format("Exit code: " + e.ExitCode.ToString()));
                sb.AppendLine(string.Format("There may be additional crash dump data in the {0}\\EBWebView\\Crashpad\\reports subdirectory.", this.userDataPath));
                // The relative path resolves against the process's current working directory, and
                // each failure is appended to the file.
                File.AppendAllText("CoreWebView2_ProcessFailed.log", sb.ToString());
            }
            catch // Display nothing on errors
            {
            }
        }

        /// <summary>
        /// Handles the LinkClicked event by downloading the WebView2 runtime installer, starting the the installer elevated, waiting to the installer process to end, then deleting the installer.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private async void lnkInstallWebViewRuntime_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Saved to LocalApplicationData and removed after the install attempt.
            string installerPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), WEBVIEW_RUNTIME_INSTALLER_EXECUTABLE);
            try
            {
                using (System.Net.WebClient webClient = new System.Net.WebClient())
                {
                    // The download is awaited, so the UI thread stays free.
                    await webClient.DownloadFileTaskAsync(new Uri(WEBVIEW_RUNTIME_INSTALLER_LINK), installerPath);
                }
                // The "runas" verb needs UseShellExecute and brings up an elevation prompt; if the
                // user declines, Start throws and the catch below ignores it.
                var proecess = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(installerPath, "/install") { UseShellExecute = true, Verb = "runas" });
                // The installer is waited for on a pool thread, so the UI stays responsive.
                await System.Threading.Tasks.Task.Run(() => proecess.WaitForExit());
                // Only a zero exit code triggers detection again, which switches to WebView2 if
                // the runtime is now found.
                if (proecess.ExitCode == 0)
                {
                    ClearLinkSource();
                    InitializeBrowserControl();
                }
            }
            catch // Display nothing on errors
            {
            }
            // The delete runs whether or not the install worked; File.Delete does not throw when
            // the file is missing.
            try
            {
                File.Delete(installerPath);
            }
            catch // Display nothing on errors
            {
            }
        }

        /// <summary>
        /// Handles the VisibleChanged event by possibly initializing the browser control if not currently loading, the control becomes visible and the webview2 runtime is not available on client machine.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TrainingControl_VisibleChanged(object sender, EventArgs e)
        {
            // Runtime detection is repeated each time the control is shown, so a runtime installed
            // meanwhile gets picked up, but not while Initialize is running.
            if (this.Visible == true && this.isLoading == false && this.webViewRuntimePresent == false)
            {
                InitializeBrowserControl();
            }
        }
        #endregion

        #region designer

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Only designer-owned components are disposed here.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the child controls from resources: the group table in one split pane, and the
        /// browsers, title bar and buttons in the other; it also wires up the event handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrainingControl));
            this.scBrowser = new SplitContainer();
            this.pnlInstallWebViewRuntime = new Panel();
            this.lnkInstallWebViewRuntime = new LinkLabel();
            this.wbLink = new WebBrowser();
            this.wvLink = new Microsoft.Web.WebView2.WinForms.WebView2();
            this.pnlTitle = new Panel();
            this.lnkClear = new LinkLabel();
            this.lblLinkTitle = new Label();
            this.btnEmail = new Button();
            this.btnMoreDetails = new Button();
            this.scMain = new SplitContainer();
            this.pnlGroups = new TableLayoutPanel();
            this.hpHelpProvider = new HelpProvider();
            this.ttpTraining = new ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.scBrowser)).BeginInit();
            this.scBrowser.Panel1.SuspendLayout();
            this.scBrowser.Panel2.SuspendLayout();
            this.scBrowser.SuspendLayout();
            this.pnlInstallWebViewRuntime.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.wvLink)).BeginInit();
            this.pnlTitle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scMain)).BeginInit();
            this.scMain.Panel1.SuspendLayout();
            this.scMain.Panel2.SuspendLayout();
            this.scMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // scBrowser
            // 
            resources.ApplyResources(this.scBrowser, "scBrowser");
            this.scBrowser.Name = "scBrowser";
            // 
            // scBrowser.Panel1
            // 
            this.scBrowser.Panel1.Controls.Add(this.pnlInstallWebViewRuntime);
            this.scBrowser.Panel1.Controls.Add(this.wbLink);
            this.scBrowser.Panel1.Controls.Add(this.wvLink);
            this.scBrowser.Panel1.Controls.Add(this.pnlTitle);
            resources.ApplyResources(this.scBrowser.Panel1, "scBrowser.Panel1");
            // 
            // scBrowser.Panel2
            // 
            this.scBrowser.Panel2.Controls.Add(this.btnEmail);
            this.scBrowser.Panel2.Controls.Add(this.btnMoreDetails);
            resources.ApplyResources(this.scBrowser.Panel2, "scBrowser.Panel2");
            // 
            // pnlInstallWebViewRuntime
            // 
            this.pnlInstallWebViewRuntime.Controls.Add(this.lnkInstallWebViewRuntime);
            resources.ApplyResources(this.pnlInstallWebViewRuntime, "pnlInstallWebViewRuntime");
            this.pnlInstallWebViewRuntime.Name = "pnlInstallWebViewRuntime";
            // 
            // lnkInstallWebViewRuntime
            // 
            resources.ApplyResources(this.lnkInstallWebViewRuntime, "lnkInstallWebViewRuntime");
            this.lnkInstallWebViewRuntime.Name = "lnkInstallWebViewRuntime";
            this.lnkInstallWebViewRuntime.TabStop = true;
            this.lnkInstallWebViewRuntime.LinkClicked += new LinkLabelLinkClickedEventHandler(this.lnkInstallWebViewRuntime_LinkClicked);
            // 
            // wbLink
            // 
            resources.ApplyResources(this.wbLink, "wbLink");
            this.wbLink.IsWebBrowserContextMenuEnabled = false;
            this.wbLink.Name = "wbLink";
            this.wbLink.ScriptErrorsSuppressed = true;
            this.wbLink.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(this.wbLink_DocumentCompleted);
            // 
            // wvLink
            // 
            this.wvLink.CreationProperties = null;
            this.wvLink.DefaultBackgroundColor = Color.White;
            resources.ApplyResources(this.wvLink, "wvLink");
            this.wvLink.Name = "wvLink";
            this.wvLink.ZoomFactor = 1D;
            this.wvLink.CoreWebView2InitializationCompleted += new EventHandler<CoreWebView2InitializationCompletedEventArgs>(this.wvLink_CoreWebView2InitializationCompleted);
            // 
            // pnlTitle
            // 
            this.pnlTitle.Controls.Add(this.lnkClear);
            this.pnlTitle.Controls.Add(this.lblLinkTitle);
            resources.ApplyResources(this.pnlTitle, "pnlTitle");
            this.pnlTitle.Name = "pnlTitle";
            // 
            // lnkClear
            // 
            resources.ApplyResources(this.lnkClear, "lnkClear");
            this.lnkClear.Name = "lnkClear";
            this.lnkClear.TabStop = true;
            this.ttpTraining.SetToolTip(this.lnkClear, resources.GetString("lnkClear.ToolTip"));
            this.lnkClear.LinkClicked += new LinkLabelLinkClickedEventHandler(this.lnkClear_LinkClicked);
            // 
            // lblLinkTitle
            // 
            resources.ApplyResources(this.lblLinkTitle, "lblLinkTitle");
            this.lblLinkTitle.Name = "lblLinkTitle";
            // 
            // btnEmail
            // 
            resources.ApplyResources(this.btnEmail, "btnEmail");
            this.btnEmail.Name = "btnEmail";
            this.btnEmail.UseVisualStyleBackColor = true;
            this.btnEmail.Click += new EventHandler(this.btnEmail_Click);
            // 
            // btnMoreDetails
            // 
            resources.ApplyResources(this.btnMoreDetails, "btnMoreDetails");
            this.btnMoreDetails.Name = "btnMoreDetails";
            this.btnMoreDetails.UseVisualStyleBackColor = true;
            this.btnMoreDetails.Click += new EventHandler(this.btnMoreDetails_Click);
            // 
            // scMain
            // 
            resources.ApplyResources(this.scMain, "scMain");
            this.scMain.Name = "scMain";
            // 
            // scMain.Panel1
            // 
            this.scMain.Panel1.Controls.Add(this.pnlGroups);
            resources.ApplyResources(this.scMain.Panel1, "scMain.Panel1");
            // 
            // scMain.Panel2
            // 
            this.scMain.Panel2.Controls.Add(this.scBrowser);
            resources.ApplyResources(this.scMain.Panel2, "scMain.Panel2");
            // 
            // pnlGroups
            // 
            resources.ApplyResources(this.pnlGroups, "pnlGroups");
            this.pnlGroups.Name = "pnlGroups";
            // 
            // TrainingControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.scMain);
            this.Name = "TrainingControl";
            this.VisibleChanged += new EventHandler(this.TrainingControl_VisibleChanged);
            this.scBrowser.Panel1.ResumeLayout(false);
            this.scBrowser.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scBrowser)).EndInit();
            this.scBrowser.ResumeLayout(false);
            this.pnlInstallWebViewRuntime.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.wvLink)).EndInit();
            this.pnlTitle.ResumeLayout(false);
            this.pnlTitle.PerformLayout();
            this.scMain.Panel1.ResumeLayout(false);
            this.scMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scMain)).EndInit();
            this.scMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
