/*
 * Builds a training panel from a TrainingGroupList. Initialize adds one GroupBox per displayable
 * group into the pnlGroups table, and each box holds one LinkLabel per displayable link. Clicking
 * a link shows its name as the title and loads its URL in the embedded browser. Positions and
 * sizes are base pixel values multiplied by DpiY/96, and m_iTotalGroupHeight carries the running
 * height of the groups built so far, so CreateGroupBox has to be called in display order. URLs
 * that match the website constant get a date-based token appended, encrypted with TripleDES and
 * URL-encoded. The two buttons hand off to TrainingHelper, and each loaded page has its body zoom
 * set to the DPI percentage.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.CodeDom.Compiler;
    using System.Diagnostics.CodeAnalysis;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Security.Cryptography;
    using System.Text;
    using System.Web;
    using System.Windows.Forms;

    public partial class TrainingControl : UserControl
    {
        /// <summary>
        /// Passed to TrainingHelper.ShowHelp, which joins the file name to the stored application
        /// path.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// LinkClicked appends a token query to any link whose lower-cased URL contains this text.
        /// </summary>
        private const string c_FENMEROWebsite = "training-portal.example";
        /// <summary>
        /// EncryptString hashes this passphrase into the TripleDES key.
        /// </summary>
        private const string c_Passphrase = "<training-passphrase>";

        #region Global Variables
        // These are needed to address sizing issues relative to the dpi configuration.
        private const int c_iLinkLabelLocationX = 17;
        /// <summary>
        /// These are base pixel values at 96 DPI, and each use multiplies them by DpiY/96 and
        /// rounds. The boundary spacer is the top and bottom margin inside a group box, the link
        /// spacer is the vertical step between links, and the group spacer is the gap around each
        /// group.
        /// </summary>
        private const int c_iLinkLabelBoundarySpacer = 20;
        private const int c_iLinkLabelSpacer = 25;
        private const int c_iGroupBoxLocationSpacer = 3;
        /// <summary>
        /// Running sum of group heights plus their spacing, used as the Y of the next group box.
        /// Nothing in this class resets it, so it only grows.
        /// </summary>
        private int m_iTotalGroupHeight;
        #endregion

        #region Constructors

        /// <summary>
        /// Clears the title text and rescales each button's image for the current DPI. A button
        /// without an image is left unchanged.
        /// </summary>
        public TrainingControl()
        {
            InitializeComponent();
            lblLinkTitle.Text = string.Empty;
            AdjustButtonsThroughDPI(btnEmail);
            AdjustButtonsThroughDPI(btnMoreDetails);
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns false and adds nothing when Groups is null or empty. Otherwise it returns true,
        /// even if no group has data to show. counter counts only shown groups, so it gives both
        /// the table row and the name suffix. For example, if group 0 is skipped and groups 1 and 2
        /// are shown, they land in rows 0 and 1.
        /// </summary>
        public bool Initialize(TrainingGroupList Groups)
        {
            if (Groups == null || Groups.Count == 0)
            {
                return false;
            }
            pnlGroups.SuspendLayout();
            int counter = 0;

            for (int i = 0; i < Groups.Count; i++)
            {
                TrainingGroup group = Groups[i];
                if (group.HasDataForDisplay())
                {
                    // Be defensive.
                    counter++;

                    // This is not the first GroupBox so we need a new row for it.
                    if (counter > 1)
                    {
                        // The first shown group goes into the table's existing first row. Each
                        // later group adds a row and a RowStyle, so that RowStyles[counter - 1]
                        // exists when CreateGroupBox sets its height.
                        pnlGroups.RowCount += 1;
                        pnlGroups.RowStyles.Add(new RowStyle());
                    }

                    // Add the GroupBox control to the TableLayout grid.
                    pnlGroups.Controls.Add(CreateGroupBox(group, counter), 0, counter - 1);
                }
            }
            // Layout was suspended, so the new rows and boxes are laid out once here.
            pnlGroups.ResumeLayout();
            return true;
        }

        /// <summary>
        /// The box height is two boundary spacers plus one link spacer per link after the first,
        /// counted over all links, including links later skipped. At 144 DPI (scale 1.5), 20
        /// becomes 30 and 25 becomes 38 (37.5 rounds to even), so three links give 30*2 + 2*38 =
        /// 136. With no links the second term is negative: 40 - 25 = 15 at 96 DPI.
        /// </summary>
        public GroupBox CreateGroupBox(TrainingGroup Group, int GroupCounter)
        {
            using (Graphics createGraphics = this.CreateGraphics())
            {
                GroupBox oGroup = new GroupBox();
                oGroup.SuspendLayout();

                oGroup.Anchor = ((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right);
                // Y stacks this box below the earlier ones using the running total plus one scaled
                // spacer.
                oGroup.Location = new Point(Convert.ToInt32(c_iGroupBoxLocationSpacer * (createGraphics.DpiY / 96)), m_iTotalGroupHeight + Convert.ToInt32(c_iGroupBoxLocationSpacer * (createGraphics.DpiY / 96)));
                oGroup.Name = "groupBox" + GroupCounter;
                // The width fills the table minus the spacer on both sides and room for a vertical
                // scrollbar. This spacer is not DPI-scaled.
                int iGroupBoxWidth = pnlGroups.Width - (c_iGroupBoxLocationSpacer * 2) - SystemInformation.VerticalScrollBarWidth;
                int iGroupBoxHeight = Convert.ToInt32(c_iLinkLabelBoundarySpacer * (createGraphics.DpiY / 96)) * 2 + (Group.Links.Count - 1) * Convert.ToInt32(c_iLinkLabelSpacer * (createGraphics.DpiY / 96));
                oGroup.Size = new Size(iGroupBoxWidth, iGroupBoxHeight);
                // The row gets a fixed height: the box plus a scaled spacer above and below. At
                // 144 DPI, 3*1.5 = 4.5 rounds to 4, so 136 + 8 = 144, and the same 144 is added to
                // the running total.
                pnlGroups.RowStyles[GroupCounter - 1].SizeType = SizeType.Absolute;
                pnlGroups.RowStyles[GroupCounter - 1].Height = ((float)iGroupBoxHeight) + (Convert.ToInt32(c_iGroupBoxLocationSpacer * (createGraphics.DpiY / 96)) * 2);
                m_iTotalGroupHeight += iGroupBoxHeight + ((Convert.ToInt32(c_iGroupBoxLocationSpacer * (createGraphics.DpiY / 96))) * 2);
                // A null or empty group name shows the resource text for unspecified.
                oGroup.Text = string.IsNullOrEmpty(Group.Name) ? CommonLibraryResources.Strings.Unspecified : Group.Name;
                oGroup.TabStop = false;

                // Counts only displayable links, so skipped links leave no vertical gap and
                // TabIndex stays consecutive.
                int LinkCounter = 0;
                foreach (TrainingLink link in Group.Links)
                {
                    if (link.HasDataForDisplay())
                    {
                        // Be defensive.
                        LinkCounter++;
                        oGroup.Controls.Add(CreateLinkLabel(oGroup, link, LinkCounter));
                    }
                }

                oGroup.ResumeLayout(false);
                return oGroup;
            }
        }

        /// <summary>
        /// Y is the boundary spacer plus one link spacer per earlier shown link, so at 96 DPI the
        /// third link sits at 20 + 2*25 = 70. The URL is kept in Tag for LinkClicked to read, and
        /// the caller adds the label to its group box.
        /// </summary>
        public LinkLabel CreateLinkLabel(GroupBox GroupBoxControl, TrainingLink Link, int LinkCounter)
        {
            using (Graphics createGraphics = this.CreateGraphics())
            {
                LinkLabel oLink = new LinkLabel();
                oLink.SuspendLayout();

                oLink.AutoSize = true;
                int iLocationY = Convert.ToInt32(c_iLinkLabelBoundarySpacer * (createGraphics.DpiY / 96)) + (LinkCounter - 1) * Convert.ToInt32(c_iLinkLabelSpacer * (createGraphics.DpiY / 96));
                oLink.Location = new Point(Convert.ToInt32(c_iLinkLabelLocationX * (createGraphics.DpiY / 96)), iLocationY);
                oLink.Name = "linkLabel1" + LinkCounter;
                oLink.Size = new Size(Convert.ToInt32(100 * (createGraphics.DpiY / 96)), Convert.ToInt32(13 * (createGraphics.DpiY / 96)));
                // TabIndex is zero-based within each group box.
                oLink.TabIndex = LinkCounter - 1;
                oLink.TabStop = true;
                oLink.Text = string.IsNullOrEmpty(Link.Name) ? CommonLibraryResources.Strings.Unspecified : Link.Name;
                oLink.Tag = Link.Link;
                oLink.LinkClicked += new LinkLabelLinkClickedEventHandler(LinkClicked);

                oLink.ResumeLayout();
                return oLink;
            }
        }

        /// <summary>
        /// Convert.ToString turns a null Tag into an empty string. Trailing slashes and backslashes
        /// are stripped before any token is added, so "a/b/" becomes "a/b?token=...". A usage
        /// record with the URL is written before navigation. Any exception from these steps is
        /// shown in a message box, and the title set above stays.
        /// </summary>
        private void LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                LinkLabel oLinkLabel = (LinkLabel)sender;
                lblLinkTitle.Text = oLinkLabel.Text;
                string sURL = Convert.ToString(oLinkLabel.Tag).TrimEnd('/', '\\');

                PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(PerformanceData.OperationType.TrainingLinkUsed, false, ConfiguratorTypes.ErrorCode, null, false, sURL);

                if (sURL.ToLower().Contains(c_FENMEROWebsite))
                {
                    // This obscure value should prevent the webpage from being viewed outside of the training module.
                    DateTime oUTCdate = DateTime.UtcNow;
                    // The plain token is a fixed prefix plus the UTC day, month and year, unpadded
                    // and joined by hyphens, so it changes at UTC midnight.
                    string sUTCdateCode = "FENMEROTraining" + oUTCdate.Day + "-" + oUTCdate.Month + "-" + oUTCdate.Year;
                    // Encode UTC string with key
                    sUTCdateCode = EncryptString(sUTCdateCode, c_Passphrase);
                    // Base64 output can contain +, / and =, so it is URL-encoded before use.
                    // "?token=" is appended whether or not the URL already has a query.
                    sURL = sURL + "?token=" + HttpUtility.UrlEncode(sUTCdateCode);
                }
                wbLink.Navigate(sURL);
            }
            catch (Exception ex)
            {
                ZALDETIABox.Show(CommonLibraryResources.Strings.ErrorDisplayingLink + " " + ex.Message, "Show Link", MessageBoxButtons.OK, SystemIcons.Error);
            }
        }
        #endregion

        #region Event Handlers

        /// <summary>
        /// Shows a wait cursor during the call and restores it on both success and failure.
        /// ShowHelp reads the data given to TrainingHelper.Initialize, and if none was stored, the
        /// resulting exception is shown in the message box.
        /// </summary>
        private void btnMoreDetails_Click(object sender, EventArgs e)
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;
                TrainingHelper.ShowHelp(this.Parent, HELP_FILE_NAME, HELP_FILE_TOPIC);
                this.Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                this.Cursor = Cursors.Default;
                ZALDETIABox.Show(CommonLibraryResources.Strings.ErrorDisplayingHelp + " " + ex.Message, CommonLibraryResources.Strings.DisplayHelp, MessageBoxButtons.OK, SystemIcons.Error);
            }
        }

        /// <summary>
        /// Uses the same cursor handling as the help button. LaunchEmail also needs TrainingHelper
        /// to hold data, or it throws and the error is displayed.
        /// </summary>
        private void btnEmail_Click(object sender, EventArgs e)
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;
                TrainingHelper.LaunchEmail();
                this.Cursor = Cursors.Default;
            }
            catch (Exception ex)
            {
                this.Cursor = Cursors.Default;
                ZALDETIABox.Show(CommonLibraryResources.Strings.ErrorLaunchingEmail + " " + ex.Message, CommonLibraryResources.Strings.SendEmail, MessageBoxButtons.OK, SystemIcons.Error);
            }
        }

        /// <summary>
        /// Navigating to an empty string and clearing the title return the panel to its no-link
        /// state.
        /// </summary>
        private void lnkClear_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            wbLink.Navigate(string.Empty);
            lblLinkTitle.Text = string.Empty;
        }
        #endregion

        #region Private Methods

        // The following object and methods are to firm the URL within the buttons and links up in case certain attributes are needed to activate a particular web page's functionality.
        private string EncryptString(string OriginalString, string Passphrase)
        {
            // The key is the 16-byte MD5 hash of the UTF-8 passphrase, used as a TripleDES key.
            // ECB mode with PKCS7 padding makes the output deterministic: the same text and
            // passphrase give the same Base64 string. The finally block clears both algorithm
            // objects even if encryption throws.
            byte[] encode = null;
            UTF8Encoding utf8Encode = new UTF8Encoding();
            MD5CryptoServiceProvider md5Encoder = new MD5CryptoServiceProvider();
            TripleDESCryptoServiceProvider sipleDesCryptoService = new TripleDESCryptoServiceProvider();

            // Trying to limit viewing of the website to the FENMERO Training Module.
            byte[] key = md5Encoder.ComputeHash(utf8Encode.GetBytes(Passphrase));
            sipleDesCryptoService.Key = key;
            sipleDesCryptoService.Mode = CipherMode.ECB;
            sipleDesCryptoService.Padding = PaddingMode.PKCS7;
            byte[] OriginalStringbytes = utf8Encode.GetBytes(OriginalString);
            try
            {
                // The whole input is encrypted in one call, with padding up to a multiple of 8
                // bytes. For example, 23 bytes become 24, which encode to 32 Base64 characters.
                encode = sipleDesCryptoService.CreateEncryptor().TransformFinalBlock(OriginalStringbytes, 0, OriginalStringbytes.Length);
            }
            finally
            {
                sipleDesCryptoService.Clear();
                md5Encoder.Clear();
            }
            return Convert.ToBase64String(encode);
        }

        /// <summary>
        /// Swaps the button image for a scaled copy. GetImageStretchedDPI disposes the original, so
        /// the old Image object must not be used afterwards.
        /// </summary>
        private void AdjustButtonsThroughDPI(ButtonBase button)
        {
            Image image = button.Image;
            if (image == null)
            {
                return;
            }

            Image imageStretchedDpi = GetImageStretchedDPI(image);
            button.Image = imageStretchedDpi;
        }

        /// <summary>
        /// At 96 DPI the scale is 1 and the size is kept, while at 192 DPI a 16x16 image becomes
        /// 32x32. Scales of 2 or more switch from bicubic to nearest-neighbour interpolation.
        /// </summary>
        private Image GetImageStretchedDPI(Image imageIn)
        {
            using (Graphics createGraphics = this.CreateGraphics())
            {
                float dpiScale = createGraphics.DpiY / 96f;
                var width = Convert.ToInt32(imageIn.Width * dpiScale);
                var height = Convert.ToInt32(imageIn.Height * dpiScale);

                var newBitmap = new Bitmap(width, height);

                using (Graphics g = Graphics.FromImage(newBitmap))
                {
                    var interpMode = InterpolationMode.HighQualityBicubic;
                    if (dpiScale >= 2.0f)
                    {
                        interpMode = InterpolationMode.NearestNeighbor;
                    }
                    g.InterpolationMode = interpMode;
                    g.DrawImage(imageIn, new System.Drawing.Rectangle(0, 0, width, height));
                }
                // The caller's image is disposed here, and the caller receives a new bitmap it
                // owns.
                imageIn.Dispose();

                return newBitmap;
            }
        }

        /// <summary>
        /// After each page load, sets an inline CSS zoom on the body to the DPI percentage, for
        /// example 150% at 144 DPI. This overwrites the body's inline style. Loads with no document
        /// or body are skipped.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA1806:DoNotIgnoreMethodResults", MessageId = "System.Windows.Forms.Control.set_Size(System.Drawing.Size)")]
        private void wbLink_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            using (Graphics createGraphics = this.CreateGraphics())
            {
                if (wbLink.Document != null && wbLink.Document.Body != null)
                {
                    wbLink.Document.Body.Style = string.Format("zoom:{0}%", Convert.ToInt32(100 * (createGraphics.DpiY / 96)));
                }
            }
        }
        #endregion
    }
}
