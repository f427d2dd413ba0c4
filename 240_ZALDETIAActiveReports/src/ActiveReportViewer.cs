/*
 * Wraps one of two ActiveReports viewer controls behind a single API, building the older
 * DataDynamics viewer or the newer GrapeCity viewer from the layout type given to the constructor.
 * Each public member checks LayoutType and forwards to a private V2 or V9 twin, which casts
 * ViewerControl back to its own viewer type. Toolbar clicks from either viewer are reduced to an
 * identifier and a caption and passed to ToolClickHandler. HandleInvoiceFormUI adds an email
 * button and a special-order-contract button whose IDs also reach that handler, and Dispose
 * unhooks the viewer events before disposing the control.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;

using DataDynamics.ActiveReports.Toolbar;

using Button = DataDynamics.ActiveReports.Toolbar.Button;
using Document = DataDynamics.ActiveReports.Document.Document;
using Padding = System.Windows.Forms.Padding;
using PlaceHolder = DataDynamics.ActiveReports.Toolbar.PlaceHolder;
using TabControl = System.Windows.Forms.TabControl;
using ZoomCombo = DataDynamics.ActiveReports.Viewer.ZoomCombo;

using Viewer = DataDynamics.ActiveReports.Viewer.Viewer;

namespace ZALDETIA.ActiveReports
{
    /// <summary>
    /// Owns the viewer control it creates; callers place ViewerControl in a form and must call
    /// Dispose to detach the event handlers and release the control.
    /// </summary>
    public class ActiveReportViewer : IDisposable
    {
        public const Int32 PRINT_BUTTON_ID = 2;

        private System.Windows.Forms.Button EmailButton;
        private System.Windows.Forms.Button PrintSOCButton;

        /// <summary>
        /// Set once in the constructor; every dispatching member branches on it, so it must keep
        /// matching the concrete type held in ViewerControl.
        /// </summary>
        public ActiveReportLayoutType LayoutType { get; private set; }
        public UserControl         ViewerControl { get; private set; }
        /// <summary>
        /// May be null; each click path checks it before invoking, and Dispose sets it back to
        /// null.
        /// </summary>
        public ViewerToolClick   ToolClickHandler { get; set; }

        public ActiveReportViewer(ActiveReportLayoutType LayoutType)
        {
            this.LayoutType = LayoutType;

            // Only Version2 selects the DataDynamics viewer; any other layout value gets the
            // GrapeCity viewer.
            this.ViewerControl = LayoutType == ActiveReportLayoutType.Version2
                ? this.CreateReportViewerObjectV2()
                : this.CreateReportViewerObjectV9();

            // These settings apply to whichever viewer was built, so both variants fill their
            // parent and take first tab order.
            this.ViewerControl.BackColor = SystemColors.Control;
            this.ViewerControl.Name      = "activeReportsViewer";
            this.ViewerControl.Dock      = DockStyle.Fill;
            this.ViewerControl.TabIndex  = 0;
        }

        #region V2 Methods
        /// <summary>
        /// The V2 path stores these as the tool Id and the V9 path as the button Tag; either way
        /// they are what ToolClickHandler receives for the two added buttons.
        /// </summary>
        public const Int32 EMAIL_BUTTON_ID = 9993;
        public const Int32 PRINT_SOC_BUTTON_ID = 9994;

        private UserControl CreateReportViewerObjectV2()
        {
            // The nested initializers without new set properties on the sub-objects the viewer
            // already owns (ReportViewer, TableOfContents, Toolbar) rather than replacing them.
            Viewer viewer = new Viewer
            {
                 ReportViewer =
                 {
                     CurrentPage = 0,
                     MultiplePageCols = 3,
                     MultiplePageRows = 2,
                     ViewType = DataDynamics.ActiveReports.Viewer.ViewType.SinglePage
                 },
                 TableOfContents =
                 {
                     Text = "Contents",
                     Width = 200
                 },
                 Toolbar =
                 {
                     Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((Byte)(0)))
                 }
            };

            // Both handlers are removed again in DisposeV2, so they must be attached to this same
            // viewer instance.
            viewer.Paint += new PaintEventHandler(this.ViewerV2_Paint);
            viewer.ToolClick += new ToolClickEventHandler(this.ViewerV2_ToolClick);

            return viewer;
        }

        private void SetRepositionPageV2(Boolean RepositionPage)
        {
            ((Viewer)this.ViewerControl).ReportViewer.RepositionPage = RepositionPage;
        }

        private void SetRulerVisibleV2(Boolean RulerVisible)
        {
            ((Viewer)this.ViewerControl).ReportViewer.RulerVisible = RulerVisible;
        }

        private void SetZoomV2(Single Zoom)
        {
            ((Viewer)this.ViewerControl).ReportViewer.Zoom = Zoom;
        }

        private void SetTableOfContentsTextV2(String Text)
        {
            ((Viewer)this.ViewerControl).TableOfContents.Text = Text;
        }

        /// <summary>
        /// Builds a fresh wrapper on each call around the viewer's current document, tagged with
        /// this viewer's layout type.
        /// </summary>
        private ActiveReportDocument GetDocumentV2()
        {
            return new ActiveReportDocument((Document)((Viewer)this.ViewerControl).Document, this.LayoutType);
        }


        /// <summary>
        /// The cast expects the wrapper to hold a DataDynamics Document; a wrapper holding the V9
        /// document type throws InvalidCastException here.
        /// </summary>
        public void SetDocumentFromDocumentV2(ActiveReportDocument DocumentWrapper)
        {
            ((Viewer)this.ViewerControl).Document = (Document)DocumentWrapper.DocumentObject;
        }

        private void SetDocumentFromReportV2(ActiveReportWrapper Report)
        {
            ((Viewer)this.ViewerControl).Document = ((DataDynamics.ActiveReports.ActiveReport)Report.ReportObject).Document;
        }

        private void SetToolbarVisibilityV2(Boolean ToolbarIsVisible)
        {
            ((Viewer)this.ViewerControl).Toolbar.Visible = ToolbarIsVisible;
        }

        /// <summary>
        /// Edits the stock V2 toolbar by position: it optionally swaps in two custom buttons, then
        /// relabels tools at fixed indices, refills the zoom list, renames the contents tabs and
        /// trims items for non-English cultures.
        /// </summary>
        private void HandleInvoiceFormUIV2(Boolean DisplaySpecialReportButtons, String SystemNameRetailQuoteSingularCaps)
        {
            #region Special Report Button Codes
            Button newButton;
            Viewer viewer = (Viewer)this.ViewerControl;

            if (DisplaySpecialReportButtons)
            {
                // The icon is appended to the toolbar's image list so the email button can refer
                // to it by ImageIndex.
                viewer.Toolbar.Images.Images.Add(Strings.XPMessage);

                newButton = new Button();
                newButton.Caption = String.Format(Strings.EmailCaption, SystemNameRetailQuoteSingularCaps);
                newButton.ToolTip = newButton.Caption;
                newButton.ImageIndex = 13;
                newButton.ButtonStyle = ButtonStyle.TextAndIcon;
                newButton.Id = EMAIL_BUTTON_ID;
                // Replacing rather than only inserting keeps the tool count unchanged; with 22
                // tools, index 3 is removed and the email button takes its place, so the later
                // index-based lookups in this method still see 22 entries.
                if (viewer.Toolbar.Tools.Count > 4) viewer.Toolbar.Tools.RemoveAt(3);
                viewer.Toolbar.Tools.Insert(3, newButton);

                newButton = new Button();
                newButton.Caption = Strings.PrintSpecialOrderContractCaption;
                newButton.ToolTip = Strings.PrintSpecialOrderContract;
                newButton.ImageIndex = 1;
                newButton.ButtonStyle = ButtonStyle.TextAndIcon;
                newButton.Id = PRINT_SOC_BUTTON_ID;
                // Same replace-in-place step at index 4; the Count guard makes sure a tool exists
                // there to remove.
                if (viewer.Toolbar.Tools.Count > 5) viewer.Toolbar.Tools.RemoveAt(4);
                viewer.Toolbar.Tools.Insert(4, newButton);
            }

            // These indices assume the default V2 toolbar layout; index 14 must be a PlaceHolder
            // whose control is a ZoomCombo or the casts below throw.
            viewer.Toolbar.Tools[0].ToolTip = Strings.TableOfContents;
            viewer.Toolbar.Tools[2].ToolTip = Strings.Print;
            viewer.Toolbar.Tools[2].Caption = Strings.PrintCaption;
            viewer.Toolbar.Tools[4].ToolTip = Strings.Copy;
            viewer.Toolbar.Tools[6].ToolTip = Strings.Find;
            viewer.Toolbar.Tools[8].ToolTip = Strings.SinglePageView;
            viewer.Toolbar.Tools[9].ToolTip = Strings.MultiplePageView;
            viewer.Toolbar.Tools[10].ToolTip = Strings.ContinuousScroll;
            viewer.Toolbar.Tools[12].ToolTip = Strings.ZoomOut;
            viewer.Toolbar.Tools[13].ToolTip = Strings.ZoomIn;
            PlaceHolder ph = (PlaceHolder)viewer.Toolbar.Tools[14];
            ph.ToolTip = Strings.ZoomCombo;
            ZoomCombo zc = (ZoomCombo)ph.Control;
            // Clearing first means repeated calls leave one copy of each zoom entry instead of
            // adding duplicates.
            zc.Items.Clear();
            zc.Items.Add(Strings.Percent10);
            zc.Items.Add(Strings.Percent25);
            zc.Items.Add(Strings.Percent50);
            zc.Items.Add(Strings.Percent75);
            zc.Items.Add(Strings.Percent100);
            zc.Items.Add(Strings.Percent200);
            zc.Items.Add(Strings.Percent400);
            zc.Items.Add(Strings.Percent800);
            zc.Items.Add(Strings.PageWidth);
            zc.Items.Add(Strings.FullPage);
            viewer.Toolbar.Tools[16].ToolTip = Strings.PreviousPage;
            viewer.Toolbar.Tools[17].ToolTip = Strings.NextPage;
            viewer.Toolbar.Tools[18].ToolTip = Strings.CurrentPageNumber;
            viewer.Toolbar.Tools[20].ToolTip = Strings.BackwardTooltip;
            viewer.Toolbar.Tools[20].Caption = Strings.Backward;
            viewer.Toolbar.Tools[21].ToolTip = Strings.ForwardTooltip;
            viewer.Toolbar.Tools[21].Caption = Strings.Forward;

            viewer.TableOfContents.Text = Strings.Contents;
            // TableOfContents exposes no public handle to its inner control, so a non-public
            // instance property named Control is read through reflection; the GetProperty result
            // is used without a null check, so a viewer lacking that property throws here.
            Object navControl = viewer.TableOfContents.GetType().GetProperty("Control", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(viewer.TableOfContents, null);
            if (navControl != null)
            {
                // Takes the first non-public property typed exactly as TabControl and stops after
                // it, so only one tab control is relabeled.
                foreach (PropertyInfo edp in navControl.GetType().GetProperties(BindingFlags.Instance | BindingFlags.NonPublic))
                {
                    if (edp.PropertyType.Equals(typeof(TabControl)))
                    {
                        TabControl tc = (TabControl)edp.GetValue(navControl, null);
                        if (tc != null && tc.TabPages.Count == 2)
                        {
                            tc.TabPages[0].Text = Strings.TableOfContents;
                        }
                        tc.TabPages[1].Text = Strings.ThumbnailView; //hub item 51410
                        break;
                    }
                }
            }

            // The test is a case-insensitive substring search on the culture name, so "en-US" or
            // "en-GB" keeps these tools while "fr-FR" or "de-DE" runs this block.
            if (Thread.CurrentThread.CurrentCulture.Name.IndexOf("en", StringComparison.OrdinalIgnoreCase) < 0)
            {
                viewer.Toolbar.Tools[9].Visible = false; //hide multiple page view toolbutton, hub item 56547
                viewer.Toolbar.Tools[20].ToolTip = String.Empty; //hub item 51410
                viewer.Toolbar.Tools[20].Caption = String.Empty; //hub item 51410
                viewer.Toolbar.Tools[21].ToolTip = String.Empty; //hub item 51410
                viewer.Toolbar.Tools[21].Caption = String.Empty; //hub item 51410
            }
            #endregion
        }

        private void DisposeV2()
        {
            Viewer viewer = (Viewer)this.ViewerControl;
            viewer.Paint -= this.ViewerV2_Paint;
            viewer.ToolClick -= this.ViewerV2_ToolClick;
        }

        /// <summary>
        /// Maps a designer alignment action to a check that every selected object already uses that
        /// alignment, using the DataDynamics TextAlignment enum; an unknown action name throws.
        /// </summary>
        private static Boolean IsAlignmentCurrentlyUsedV2(String DesignerAction, IEnumerable<Object> Objects)
        {
            switch (DesignerAction)
            {
                case "FormatTextAlignCenter"  : return ActiveReportViewer.IsButtonChecked<DataDynamics.ActiveReports.TextAlignment>("Alignment", m => m == DataDynamics.ActiveReports.TextAlignment.Center, Objects);
                case "FormatTextAlignJustify" : return ActiveReportViewer.IsButtonChecked<DataDynamics.ActiveReports.TextAlignment>("Alignment", m => m == DataDynamics.ActiveReports.TextAlignment.Justify, Objects);
                case "FormatTextAlignLeft"    : return ActiveReportViewer.IsButtonChecked<DataDynamics.ActiveReports.TextAlignment>("Alignment", m => m == DataDynamics.ActiveReports.TextAlignment.Left, Objects);
                case "FormatTextAlignRight"   : return ActiveReportViewer.IsButtonChecked<DataDynamics.ActiveReports.TextAlignment>("Alignment", m => m == DataDynamics.ActiveReports.TextAlignment.Right, Objects);
                                       default: throw new Exception("Invalid Alignment Designer Action Value: " + DesignerAction);
            }
        }

        #region Event Handlers
        /// <summary>
        /// Forwards the clicked tool's own Id and Caption, so stock tools and the two added buttons
        /// reach ToolClickHandler through this one path.
        /// </summary>
        private void ViewerV2_ToolClick(Object sender, ToolClickEventArgs e)
        {
            if (this.ToolClickHandler != null)
            {
                this.ToolClickHandler(e.Tool.Id, e.Tool.Caption);
            }
        }

        /// <summary>
        /// Runs on every repaint and switches the view to MultiplePage each time, overriding the
        /// SinglePage view set at creation; it also enables tool 8 and disables tool 10 on each
        /// pass.
        /// </summary>
        private void ViewerV2_Paint(Object sender, PaintEventArgs e)
        {
            Viewer viewer = (Viewer)this.ViewerControl;

            viewer.ReportViewer.ViewType = DataDynamics.ActiveReports.Viewer.ViewType.MultiplePage;
            viewer.Toolbar.Tools[8].Enabled = true;
            viewer.Toolbar.Tools[10].Enabled = false;
        }
        #endregion
        #endregion

        #region V9 Methods
        /// <summary>
        /// Unlike V2, the view type starts as MultiplePage and no Paint handler is attached; only
        /// the toolstrip's ItemClicked event is hooked.
        /// </summary>
        private UserControl CreateReportViewerObjectV9()
        {
            GrapeCity.ActiveReports.Viewer.Win.Viewer viewer = new GrapeCity.ActiveReports.Viewer.Win.Viewer
            {
                CurrentPage = 0,
                MultiplePageCols = 3,
                MultiplePageRows = 2,
                ViewType = GrapeCity.Viewer.Common.Model.ViewType.MultiplePage,

                Toolbar =
                {
                    ToolStrip =
                    {
                        Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((Byte)(0)))
                    }
                }
            };

            viewer.Toolbar.ToolStrip.ItemClicked += new ToolStripItemClickedEventHandler(this.ViewerV9_ToolClick);

            return viewer;
        }

        private void SetRepositionPageV9(Boolean RepositionPage)
        {
            ((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).ReportViewer.RepositionPage = RepositionPage;
        }

        private void SetRulerVisibleV9(Boolean RulerVisible)
        {
        }

        private void SetZoomV9(Single Zoom)
        {
            ((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).ReportViewer.Zoom = Zoom;
        }

        private void SetTableOfContentsTextV9(String Text)
        {
            ((GrapeCity.ActiveReports.Viewer.Win.SidebarPanel)((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).TableOfContents).Text = Text;
        }

        private ActiveReportDocument GetDocumentV9()
        {
            // The cast requires the viewer to hold a SectionDocument; any other document type
            // makes it throw.
            return new ActiveReportDocument((GrapeCity.ActiveReports.Document.SectionDocument)((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).Document, this.LayoutType);
        }

        public void SetDocumentFromDocumentV9(ActiveReportDocument DocumentWrapper)
        {
            ((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).Document = (GrapeCity.ActiveReports.Document.SectionDocument)DocumentWrapper.DocumentObject;
        }

        /// <summary>
        /// Takes the Document of the wrapped SectionReport, so the report object must be the
        /// GrapeCity type for the cast to succeed.
        /// </summary>
        private void SetDocumentFromReportV9(ActiveReportWrapper Report)
        {
            ((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).Document = ((GrapeCity.ActiveReports.SectionReport)Report.ReportObject).Document;
        }

        private void SetToolbarVisibilityV9(Boolean ToolbarIsVisible)
        {
            ((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).Toolbar.ToolStrip.Visible = ToolbarIsVisible;
        }

        /// <summary>
        /// Finds toolstrip items by name instead of by position, then replaces the first separator
        /// after the print button with the email button and the copy button with the contract
        /// button.
        /// </summary>
        private void HandleInvoiceFormUIV9(Boolean DisplaySpecialReportButtons, String SystemNameRetailQuoteSingularCaps)
        {
            #region Special Report Button Codes
            Int32 index;
            ToolStripItem toolbarprintbutton = null;
            ToolStripItem toolbarsep = null;
            ToolStripItem toolbarcopybutton = null;
            Boolean foundToolbarPrint = false;
            ToolStripButton newButton;
            ToolStrip toolStrip = ((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).Toolbar.ToolStrip;

            if (DisplaySpecialReportButtons)
            {
                // One pass records three items: the print button, the first separator found after
                // it, and the first item named tsbCopy.
                foreach (ToolStripItem item in toolStrip.Items)
                {
                    String itemName = item.Name;
                    if (itemName == "tsbPrint")
                    {
                        foundToolbarPrint = true;
                        toolbarprintbutton = item;
                    }
                    // Requiring foundToolbarPrint means separators that come before tsbPrint are
                    // ignored.
                    if ((toolbarsep == null) && (foundToolbarPrint == true) && (item is ToolStripSeparator))
                    {
                        toolbarsep = item;
                    }
                    if ((toolbarcopybutton == null) && (itemName == "tsbCopy"))
                    {
                        toolbarcopybutton = item;
                    }
                }

                newButton = new ToolStripButton();
                newButton.Text = String.Format(Strings.EmailCaption, SystemNameRetailQuoteSingularCaps);
                newButton.ToolTipText = newButton.Text;
                newButton.Image = Strings.XPMessage;
                newButton.TextImageRelation = TextImageRelation.ImageBeforeText;
                // The ID is stored in Tag so ViewerV9_ToolClick can recognise this button and
                // leave it to its own Click handler.
                newButton.Tag = EMAIL_BUTTON_ID;
                newButton.Click += new EventHandler(this.btnSpecialReportButton_Click);
                // Removing and inserting at the same index keeps the item count and the positions
                // of all other items unchanged.
                index = toolStrip.Items.IndexOf(toolbarsep);
                toolStrip.Items.RemoveAt(index);
                toolStrip.Items.Insert(index, newButton);

                newButton = new ToolStripButton();
                newButton.Text = Strings.PrintSpecialOrderContractCaption;
                newButton.ToolTipText = Strings.PrintSpecialOrderContract;
                // The contract button reuses the print button's image, so tsbPrint must have been
                // found.
                newButton.Image = toolbarprintbutton.Image;
                newButton.TextImageRelation = TextImageRelation.ImageBeforeText;
                newButton.Tag = PRINT_SOC_BUTTON_ID;
                newButton.Click += new EventHandler(this.btnSpecialReportButton_Click);
                index = toolStrip.Items.IndexOf(toolbarcopybutton);
                toolStrip.Items.RemoveAt(index);
                toolStrip.Items.Insert(index, newButton);
            }
            #endregion
        }

        #region Event Handlers
        /// <summary>
        /// Handles Click for both added V9 buttons; Convert.ToInt64 turns the Int32 stored in Tag
        /// into the ID passed on, alongside the button text.
        /// </summary>
        private void btnSpecialReportButton_Click(object sender, EventArgs e)
        {
            if (this.ToolClickHandler != null)
            {
                ToolStripButton button = (ToolStripButton)sender;
                this.ToolClickHandler(Convert.ToInt64(button.Tag), button.Text);
            }
        }

        /// <summary>
        /// Detaches the ItemClicked handler from the toolstrip of the viewer held in ViewerControl,
        /// and the Click handler of any button held in the two fields.
        /// </summary>
        private void DisposeV9()
        {
            if(this.PrintSOCButton != null) this.PrintSOCButton.Click -= new System.EventHandler(this.btnSpecialReportButton_Click);
            if(this.EmailButton != null) this.EmailButton.Click -= new System.EventHandler(this.btnSpecialReportButton_Click);
            ((GrapeCity.ActiveReports.Viewer.Win.Viewer)this.ViewerControl).Toolbar.ToolStrip.ItemClicked -= this.ViewerV9_ToolClick;
        }

        /// <summary>
        /// Same mapping as the V2 version but compares against the GrapeCity Rendering
        /// TextAlignment values; an unknown action name throws.
        /// </summary>
        private static Boolean IsAlignmentCurrentlyUsedV9(String DesignerAction, IEnumerable<Object> Objects)
        {
            switch (DesignerAction)
            {
                case "FormatTextAlignCenter"  : return ActiveReportViewer.IsButtonChecked<GrapeCity.ActiveReports.Rendering.TextAlignment>("Alignment", m => m == GrapeCity.ActiveReports.Rendering.TextAlignment.Center, Objects);
                case "FormatTextAlignJustify" : return ActiveReportViewer.IsButtonChecked<GrapeCity.ActiveReports.Rendering.TextAlignment>("Alignment", m => m == GrapeCity.ActiveReports.Rendering.TextAlignment.Justify, Objects);
                case "FormatTextAlignLeft"    : return ActiveReportViewer.IsButtonChecked<GrapeCity.ActiveReports.Rendering.TextAlignment>("Alignment", m => m == GrapeCity.ActiveReports.Rendering.TextAlignment.Left, Objects);
                case "FormatTextAlignRight"   : return ActiveReportViewer.IsButtonChecked<GrapeCity.ActiveReports.Rendering.TextAlignment>("Alignment", m => m == GrapeCity.ActiveReports.Rendering.TextAlignment.Right, Objects);
                                       default: throw new Exception("Invalid Alignment Designer Action Value: " + DesignerAction);
            }
        }

        /// <summary>
        /// ItemClicked fires for every item, including the two added buttons that already report
        /// through btnSpecialReportButton_Click, so those are skipped here to avoid reporting one
        /// click twice.
        /// </summary>
        private void ViewerV9_ToolClick(Object sender, ToolStripItemClickedEventArgs e)
        {
            if(this.ToolClickHandler != null)
            {
                if (e.ClickedItem is ToolStripButton)
                {
                    ToolStripButton button = (ToolStripButton)e.ClickedItem;

                    // Stock buttons have a null Tag and are reported; a Tag holding either special
                    // ID is left out.
                    if (button.Tag == null || ((Int32)button.Tag != EMAIL_BUTTON_ID && (Int32)button.Tag != PRINT_SOC_BUTTON_ID))
                    {
                        // V9 stock items are reported by their index in the toolstrip and their
                        // item name, not by an Id as in V2.
                        this.ToolClickHandler(((ToolStrip)sender).Items.IndexOf(e.ClickedItem), e.ClickedItem.Name);
                    }
                }
                else
                {
                    this.ToolClickHandler(((ToolStrip)sender).Items.IndexOf(e.ClickedItem), e.ClickedItem.Name);
                }
            }
        }
        #endregion
        #endregion

        #region General Exposed Items
        /// <summary>
        /// Write-only; the value is forwarded to the active viewer's ReportViewer.RepositionPage.
        /// </summary>
        public Boolean RepositionPage
        {
            set
            {
                if (this.LayoutType == ActiveReportLayoutType.Version2) this.SetRepositionPageV2(value);
                else                                                    this.SetRepositionPageV9(value);
            }
        }
        
        /// <summary>
        /// Write-only; the value is handed to the setter that matches the layout type.
        /// </summary>
        public Boolean RulerVisible
        {
            set
            {
                if (this.LayoutType == ActiveReportLayoutType.Version2)
                {
                    SetRulerVisibleV2(value);
                } 
                else
                {
                    SetRulerVisibleV9(value);
                }
            }
        }

        /// <summary>
        /// Write-only; the value is assigned straight to ReportViewer.Zoom of the active viewer
        /// without range checks.
        /// </summary>
        public Single Zoom
        {
            set
            {
                if (this.LayoutType == ActiveReportLayoutType.Version2) this.SetZoomV2(value);
                else                                                    this.SetZoomV9(value);
            }
        }
        
        /// <summary>
        /// For V9 the table of contents is cast to SidebarPanel before its Text is set.
        /// </summary>
        public String TableOfContentsText
        {
            set
            {
                if (this.LayoutType == ActiveReportLayoutType.Version2) this.SetTableOfContentsTextV2(value);
                else                                                    this.SetTableOfContentsTextV9(value);
            }
        }

        /// <summary>
        /// Returns true only if every object has the named public property and every value of type
        /// T passes the predicate; a missing property on any object returns false at once, values
        /// of another type are skipped, and an empty sequence returns true. Example: two text boxes
        /// aligned Center and Left with a Center predicate return false at the second.
        /// </summary>
        public static Boolean IsButtonChecked<T>(String property, Func<T, Boolean> predicate, IEnumerable<Object> Objects)
        {
            foreach (Object m in Objects)
            {
                PropertyInfo p = m.GetType().GetProperty(property);
                if (p == null)
                {
                    return false;
                }

                Object initialValue = p.GetValue(m, null);
                if (initialValue is T)
                {
                    if (!predicate((T)initialValue))
                        return false;
                }
            }

            return true;
        }
        #endregion

        #region General Exposed Methods
        /// <summary>
        /// Returns a new wrapper on each call, built from the viewer's current document.
        /// </summary>
        public ActiveReportDocument GetDocument()
        {
            if (this.LayoutType == ActiveReportLayoutType.Version2)
            {
                return this.GetDocumentV2();
            }
            else
            {
                return this.GetDocumentV9();
            }
        }

        /// <summary>
        /// The wrapper must come from a viewer of the same layout type, because each branch casts
        /// DocumentObject to its own document class.
        /// </summary>
        public void SetDocument(ActiveReportDocument DocumentWrapper)
        {
            if (this.LayoutType == ActiveReportLayoutType.Version2)
            {
                this.SetDocumentFromDocumentV2(DocumentWrapper);
            }
            else
            {
                this.SetDocumentFromDocumentV9(DocumentWrapper);
            }
        }

        /// <summary>
        /// Overload that shows the document a report wrapper's report object already holds, rather
        /// than a standalone document.
        /// </summary>
        public void SetDocument(ActiveReportWrapper ActiveReportWrapper)
        {
            if (this.LayoutType == ActiveReportLayoutType.Version2)
            {
                this.SetDocumentFromReportV2(ActiveReportWrapper);
            }
            else
            {
                this.SetDocumentFromReportV9(ActiveReportWrapper);
            }
        }

        /// <summary>
        /// Must run after the viewer's toolbar exists, since both variants look up or replace
        /// existing toolbar items.
        /// </summary>
        public void HandleInvoiceFormUI(Boolean DisplaySpecialReportButtons, String SystemNameRetailQuoteSingularCaps)
        {
            if (this.LayoutType == ActiveReportLayoutType.Version2)
            {
                this.HandleInvoiceFormUIV2(DisplaySpecialReportButtons, SystemNameRetailQuoteSingularCaps);
            }
            else
            {
                this.HandleInvoiceFormUIV9(DisplaySpecialReportButtons, SystemNameRetailQuoteSingularCaps);
            }
        }

        public void SetToolbarVisibility(Boolean ToolbarIsVisible)
        {
            if (this.LayoutType == ActiveReportLayoutType.Version2)
            {
                this.SetToolbarVisibilityV2(ToolbarIsVisible);
            }
            else
            {
                this.SetToolbarVisibilityV9(ToolbarIsVisible);
            }
        }

        /// <summary>
        /// Static so a designer can ask whether its selected objects all use one alignment without
        /// building a viewer; the layout type picks the matching enum.
        /// </summary>
        public static Boolean IsAlignmentCurrentlyUsed(String DesignerAction, IEnumerable<Object> Objects, ActiveReportLayoutType LayoutType)
        {
            if (LayoutType == ActiveReportLayoutType.Version2)
            {
                return ActiveReportViewer.IsAlignmentCurrentlyUsedV2(DesignerAction, Objects);
            }
            else
            {
                return ActiveReportViewer.IsAlignmentCurrentlyUsedV9(DesignerAction, Objects);
            }
        }
        #endregion

        #region Disposability
        /// <summary>
        /// Event handlers are removed before the control is disposed; when ViewerControl is null
        /// only ToolClickHandler is cleared.
        /// </summary>
        public void Dispose()
        {
            if (this.ViewerControl != null)
            {
                if (this.LayoutType == ActiveReportLayoutType.Version2)
                {
                    this.DisposeV2();
                }
                else
                {
                    this.DisposeV9();
                }

                this.ViewerControl.Dispose();
            }

            this.ToolClickHandler = null;
        }
        #endregion
    }
}
