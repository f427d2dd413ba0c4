/*
 * Training window that shows one tab per displayable TrainingArea. Each tab is filled by a
 * TrainingControl built from the area's groups, and the area code is kept in the tab's Tag so
 * DefaultTabPage can select a tab by code. Tabs are owner-drawn with gradient backgrounds, with
 * the text rotated when the tabs sit on the left or right. Resize records whether the window was
 * last maximized or normal, which TrainingHelper reads to restore a minimized window. Activated
 * re-enables the window handle when it has been disabled.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    public partial class TrainingModule : Form
    {
        /// <summary>
        /// Pixel margins subtracted from the tab control's size when sizing new pages and their
        /// controls. The height margin is 8 * 3 + 2 = 26. Both pages and controls are docked to
        /// fill, so docking sets their final size.
        /// </summary>
        private const int c_iTabWidthSpacer = 8;
        private const int c_iTabHeightSpacer = 8 * 3 + 2;

        public TrainingModule()
        {
            InitializeComponent();
        }

        #region Properties

        public bool WasMaximized
        {
            get;
            private set;
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// A null TrainingData, empty title or null area list leaves the designer defaults in
        /// place.
        /// </summary>
        public void Initialize(TrainingData TrainingData)
        {
            if (TrainingData != null)
            {
                if (!string.IsNullOrEmpty(TrainingData.TrainingTitle))
                {
                    this.Text = TrainingData.TrainingTitle;
                }
                if (TrainingData.Areas != null)
                {
                    InitializeTrainingAreas(TrainingData.Areas);
                }
            }
        }

        /// <summary>
        /// Counts only displayable areas, so page names and tab indexes stay consecutive when areas
        /// are skipped. Calling this again appends more tabs without removing existing ones.
        /// </summary>
        public void InitializeTrainingAreas(TrainingAreaList Areas)
        {
            int iCounter = 0;
            foreach (ZALDETIA.CommonLibrary.TrainingArea area in Areas)
            {
                if (area.HasDataForDisplay())
                {
                    iCounter++;
                    tcAreas.Controls.Add(CreateTrainingArea(area, iCounter));
                }
            }
            this.Refresh();
        }

        /// <summary>
        /// Compares Code with each tab's Tag ignoring case and selects the first match. A null or
        /// empty code, or no match, leaves the selection unchanged.
        /// </summary>
        public void DefaultTabPage(string Code)
        {
            if (string.IsNullOrEmpty(Code))
            {
                return;
            }

            foreach (TabPage page in tcAreas.TabPages)
            {
                string sTag = Convert.ToString(page.Tag);
                if (!string.IsNullOrEmpty(sTag) && sTag.Equals(Code, StringComparison.OrdinalIgnoreCase))
                {
                    tcAreas.SelectedTab = page;
                    break;
                }
            }
        }

        /// <summary>
        /// An area whose group list is null or empty still gets a page; its TrainingControl's
        /// Initialize returns false and adds no group boxes.
        /// </summary>
        private TabPage CreateTrainingArea(ZALDETIA.CommonLibrary.TrainingArea Area, int AreaCounter)
        {
            TabPage newPage = new TabPage();
            newPage.SuspendLayout();

            newPage.BackColor = System.Drawing.SystemColors.Control;
            newPage.Location = new System.Drawing.Point(4, 22);
            newPage.Name = "tabPage" + AreaCounter;
            newPage.Padding = new System.Windows.Forms.Padding(3);
            newPage.Size = new System.Drawing.Size(tcAreas.Width - c_iTabWidthSpacer, tcAreas.Height - c_iTabHeightSpacer);
            newPage.Dock = DockStyle.Fill;
            newPage.TabIndex = AreaCounter - 1;
            newPage.Text = (string.IsNullOrEmpty(Area.Name) ? CommonLibraryResources.Strings.Unspecified : Area.Name);
            newPage.UseVisualStyleBackColor = true;
            newPage.Tag = Area.Code;

            // Add TrainingControl within each TabPage instance.
            TrainingControl control = new ZALDETIA.CommonLibrary.TrainingControl();
            control.SuspendLayout();
            control.BackColor = System.Drawing.SystemColors.Control;
            control.Dock = DockStyle.Fill;
            control.Location = new System.Drawing.Point(3, 3);
            // Initial size is the page size less 6 pixels each way (8 - 2), before Dock Fill
            // resizes the control to the page.
            control.Size = new System.Drawing.Size(newPage.Width - c_iTabWidthSpacer + 2, newPage.Height - c_iTabWidthSpacer + 2);
            control.TabIndex = AreaCounter;
            control.Initialize(Area.Groups);

            newPage.Controls.Add(control);
            control.ResumeLayout(false);

            newPage.ResumeLayout(false);
            return newPage;
        }
        #endregion

        #region Event handlers

        /// <summary>
        /// Only Maximized and Normal update WasMaximized. Minimizing keeps the earlier value, so
        /// restoring from minimized returns to the state held before.
        /// </summary>
        private void TrainingModule_Resize(object sender, EventArgs e)
        {
            if (this.WindowState == FormWindowState.Maximized)
            {
                WasMaximized = true;
                return;
            }
            else if (this.WindowState == FormWindowState.Normal)
            {
                WasMaximized = false;
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void TrainingModule_Activated(object sender, EventArgs e)
        {
            // The main form may be disabled if the user opens training from the main form and then switches to training form,
            //      then switches back to main form.
            if (UIHelper.IsWindowEnabled(this.Handle) == false)
            {
                UIHelper.EnableWindow(this.Handle, true);
            }
        }

        /// <summary>
        /// Selected tabs get a white-to-light-blue vertical gradient and other tabs a
        /// light-to-mid-gray one, both on a box inflated by 2 pixels. For left or right tabs,
        /// drawing is moved to the tab centre and rotated 270 or 90 degrees. The box is then
        /// rebuilt around the origin with width and height swapped, so an inflated 20x80 tab
        /// becomes (-40,-10) with size 80x20. The transform is reset and both brushes are disposed
        /// at the end.
        /// </summary>
        private void tcAreas_DrawItem(object sender, DrawItemEventArgs e)
        {
            TabPage page = tcAreas.TabPages[e.Index];
            Rectangle orgBox = tcAreas.GetTabRect(e.Index);
            SolidBrush forebrush = new SolidBrush(Color.Black);
            LinearGradientBrush backbrush;
            StringFormat sf = new StringFormat();
            sf.Alignment = StringAlignment.Center;
            sf.LineAlignment = StringAlignment.Center;

            if (Convert.ToBoolean(e.State & DrawItemState.Selected))
            {
                backbrush = new LinearGradientBrush(orgBox, Color.White, Color.FromArgb(190, 233, 247),
                                                    LinearGradientMode.Vertical);
                forebrush.Color = Color.Black;
                orgBox.Inflate(2, 2);
            }
            else
            {
                backbrush = new LinearGradientBrush(orgBox, Color.FromArgb(242, 242, 242), Color.FromArgb(209, 209, 209),
                                                    LinearGradientMode.Vertical);
                orgBox.Inflate(2, 2);
            }

            if (tcAreas.Alignment == TabAlignment.Left || tcAreas.Alignment == TabAlignment.Right)
            {
                float rotateAngle = 90;
                if (tcAreas.Alignment == TabAlignment.Left)
                    rotateAngle = 270;
                PointF cpoint = new PointF(orgBox.Left + orgBox.Width / 2, orgBox.Top + orgBox.Height / 2);
                e.Graphics.TranslateTransform(cpoint.X, cpoint.Y);
                e.Graphics.RotateTransform(rotateAngle);
                orgBox = new Rectangle(-orgBox.Height / 2, -orgBox.Width / 2, orgBox.Height, orgBox.Width);
            }

            e.Graphics.FillRectangle(backbrush, orgBox);
            Rectangle orgBox2 = orgBox;
            // When the page has an image, the image is drawn 5 pixels in and centred vertically.
            // The text rectangle then starts after the image's width.
            if (page.ImageIndex > -1)
            {
                Image imageIcon = tcAreas.ImageList.Images[page.ImageIndex];

                float y = orgBox.Bottom - orgBox.Height / 2 - imageIcon.Height / 2;
                e.Graphics.DrawImage(tcAreas.ImageList.Images[page.ImageIndex], orgBox.X + 5, y);

                orgBox2 = new Rectangle(orgBox.X + imageIcon.Width, orgBox.Y, orgBox.Width - imageIcon.Width, orgBox.Height);
            }
            e.Graphics.DrawString(page.Text, e.Font, forebrush, orgBox2, sf);
            e.Graphics.ResetTransform();
            backbrush.Dispose();
            forebrush.Dispose();
        }
        #endregion
    }
}
