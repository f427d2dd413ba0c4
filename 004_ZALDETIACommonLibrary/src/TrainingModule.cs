/*
 * Shows a training form where each training area with displayable data becomes one owner-drawn tab
 * hosting a TrainingControl. Initialize sets the window title and hands the areas to
 * InitializeTrainingAreas, which builds the pages through CreateTrainingArea. Each page's Tag
 * carries its area code, so DefaultTabPage can only select a page after the tabs exist. The event
 * handlers track the maximized state, re-enable a disabled window when it is activated, and paint
 * each tab with a vertical gradient, rotating it when the tabs sit on the left or right.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This is the Training Module Form.
    /// </summary>
    public partial class TrainingModule : Form
    {
        // Used to center the UserControl (TrainingControl) in the TabControl (TrainingControlHost)
        private const Int32 c_iTabWidthSpacer = 8;
        /// <summary>
        /// The two spacers are subtracted from the tab control's size to give a new page's starting
        /// size, so a 400x300 tab control yields a 392x274 page.
        /// </summary>
        private const Int32 c_iTabHeightSpacer = 26;

        #region Public Properties

        /// <summary>
        /// Only Maximized and Normal change this, so while the form is minimized it still holds the
        /// last state before minimizing.
        /// </summary>
        public bool WasMaximized { get; private set; }

        #endregion

        #region Public Methods

        public TrainingModule()
        {
            InitializeComponent();
        }

        // Use this method if you want to load the Training Module with a bunch of domains.
        public void Initialize(TrainingData TrainingData)
        {
            // Error Check
            if (TrainingData == null)
            {
                // A null argument leaves the title and the tabs unchanged.
                return;
            }
            // Set the Training Title
            if (!String.IsNullOrEmpty(TrainingData.TrainingTitle))
            {
                // With no title, the form keeps the text applied from its resources.
                this.Text = TrainingData.TrainingTitle;
            }
            // Setup Domains for the Training Module
            if (TrainingData.Areas != null)
            {
                // Setup Tabs for each Domain
                this.InitializeTrainingAreas(TrainingData.Areas);
            }
        }

        // Initializes the Training Domains and their tabs.
        public void InitializeTrainingAreas(TrainingAreaList Areas)
        {
            // Only areas that are added are counted, so pages are numbered without gaps: if the
            // first of three areas has no data, the other two become tabPage1 and tabPage2.
            Int32 iDomains = 0;
            foreach (TrainingArea Area in Areas)
            {
                if (Area.HasDataForDisplay())
                {
                    iDomains++;
                    // Now make a tabbed control for each Area
                    tcAreas.Controls.Add(CreateTrainingArea(Area, iDomains));
                }
            }
            // New tabs are appended to any existing ones, because nothing is cleared first.
            this.Refresh();
        }

        /// <summary>
        /// Sets the specified tagged tab page as the default tab page.
        /// </summary>
        /// <param name="Code">The unique code of the tab page to default to.</param>
        public void DefaultTabPage(String Code)
        {
            // A null or empty code leaves the current selection as it is.
            if (String.IsNullOrEmpty(Code))
            {
                return;
            }

            foreach (TabPage page in tcAreas.TabPages)
            {
                // A page whose Tag is null converts to an empty string, so a page without a code
                // never matches.
                String sCode = Convert.ToString(page.Tag);
                if (!String.IsNullOrEmpty(sCode) && sCode.Equals(Code, StringComparison.OrdinalIgnoreCase))
                {
                    this.tcAreas.SelectedTab = page;
                    // If two pages share a code, the first one in tab order is selected.
                    break;
                }
            }
        }

        #endregion

        #region Private Methods

        // Creates a tab page (with an instance of TrainingControl) for a training domain
        private TabPage CreateTrainingArea(TrainingArea Area, Int32 AreaCounter)
        {
            // Create the tab control
            TabPage newPage = new TabPage();
            newPage.SuspendLayout();
            newPage.BackColor = System.Drawing.SystemColors.Control;
            newPage.Location = new System.Drawing.Point(4, 22);
            newPage.Name = "tabPage" + AreaCounter.ToString();
            newPage.Padding = new System.Windows.Forms.Padding(3);
            newPage.Size = new System.Drawing.Size(this.tcAreas.Width - TrainingModule.c_iTabWidthSpacer, this.tcAreas.Height - TrainingModule.c_iTabHeightSpacer);
            newPage.Dock = System.Windows.Forms.DockStyle.Fill;
            // The page index is zero-based, while the hosted control below uses the one-based
            // counter.
            newPage.TabIndex = AreaCounter - 1;
            newPage.Text = String.IsNullOrEmpty(Area.Name) ? CommonLibraryResources.Strings.Unspecified : Area.Name;
            newPage.UseVisualStyleBackColor = true;
            // DefaultTabPage matches against this code.
            newPage.Tag = Area.Code;

            TrainingControl newTrainingControl = new TrainingControl();
            newTrainingControl.SuspendLayout();
            newTrainingControl.BackColor = System.Drawing.SystemColors.Control;
            newTrainingControl.Dock = System.Windows.Forms.DockStyle.Fill;
            newTrainingControl.Location = new System.Drawing.Point(3, 3);
            // The 6-pixel reduction matches the page padding of 3 on each side.
            newTrainingControl.Size = new System.Drawing.Size(newPage.Width - 6, newPage.Height - 6);
            newTrainingControl.TabIndex = AreaCounter;
            newTrainingControl.Initialize(Area.Groups);
            newPage.Controls.Add(newTrainingControl);
            newTrainingControl.ResumeLayout(false);
            newPage.ResumeLayout(false);

            return newPage;
        }

        #endregion

        #region Event Handlers

        private void TrainingModule_Resize(object sender, EventArgs e)
        {
            // Minimized is ignored on purpose, so a restore can still tell whether the form was
            // maximized.
            if (this.WindowState == FormWindowState.Maximized)
            {
                this.WasMaximized = true;
            }
            else if (this.WindowState == FormWindowState.Normal)
            {
                this.WasMaximized = false;
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void TrainingModule_Activated(object sender, EventArgs e)
        {
            // When the form is activated while disabled, it enables itself again.
            if (!UIHelper.IsWindowEnabled(this.Handle))
            {
                UIHelper.EnableWindow(this.Handle, true);
            }

        }


        private void tcAreas_DrawItem(object sender, DrawItemEventArgs e)
        {

            // The tab control uses OwnerDrawFixed, so every tab's background, image and text are
            // painted here.
            TabPage page = tcAreas.TabPages[e.Index];
            Rectangle area = tcAreas.GetTabRect(e.Index);

            SolidBrush b = new SolidBrush(Color.Black);
            LinearGradientBrush g;

            StringFormat s = new StringFormat();
            s.Alignment = StringAlignment.Center;
            s.LineAlignment = StringAlignment.Center;

            if (Convert.ToBoolean(e.State & DrawItemState.Selected))
            {
                g = new LinearGradientBrush(area, Color.White, Color.FromArgb(190, 233, 247), LinearGradientMode.Vertical);
                b.Color = Color.Black;
                // The gradient is built from the rectangle before it grows, and each side then
                // gains 2 pixels, so an 80x20 tab fills 84x24.
                area.Inflate(2, 2);
            }
            else
            {
                g = new LinearGradientBrush(area, Color.FromArgb(242, 242, 242), Color.FromArgb(209, 209, 209), LinearGradientMode.Vertical);
                area.Inflate(2, 2);
            }

            // Side tabs are drawn around the tab's centre and turned 90 or 270 degrees, and the
            // rectangle is rebuilt at the origin with width and height swapped, so a 24x84 area
            // becomes (-42, -12, 84, 24) and the text runs along the tab.
            if (tcAreas.Alignment == TabAlignment.Left || tcAreas.Alignment == TabAlignment.Right)
            {
                float fAngle = 90f;
                if (tcAreas.Alignment == TabAlignment.Left)
                {
                    fAngle = 270f;
                }

                PointF pt = new PointF(area.Left + area.Width / 2, area.Top + area.Height / 2);
                e.Graphics.TranslateTransform(pt.X, pt.Y);
                e.Graphics.RotateTransform(fAngle);
                area = new Rectangle(-(area.Height / 2), -(area.Width / 2), area.Height, area.Width);
            }

            e.Graphics.FillRectangle(g, area);
            Rectangle rect = area;

            // An image is drawn 5 pixels in from the left and centred vertically, and the text
            // rectangle then starts after the image's width.
            if (page.ImageIndex > -1)
            {
                Image i = this.tcAreas.ImageList.Images[page.ImageIndex];
                float imageY = (float)(area.Bottom - area.Height / 2) - (float)(i.Height / 2);
                e.Graphics.DrawImage(this.tcAreas.ImageList.Images[page.ImageIndex], (float)(area.X + 5), imageY);
                rect = new Rectangle(area.X + i.Width, area.Y, area.Width - i.Width, area.Height);
            }

            e.Graphics.DrawString(page.Text, e.Font, b, rect, s);
            // Without this reset, the next tab drawn would inherit this tab's rotation and offset.
            e.Graphics.ResetTransform();

            g.Dispose();
            b.Dispose();
        }

        #endregion
    }
}
