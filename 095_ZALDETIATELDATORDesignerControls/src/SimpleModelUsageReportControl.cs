/*
 * A WinForms user control that reports which complex models use a chosen simple model, rendered as
 * HTML in an embedded browser. Choosing a simple model in the toolbar combo box, or adding the
 * first item to the bound list, starts report building on a thread-pool thread through a
 * delegate's BeginInvoke. The callback marshals the HTML back to the UI thread with Invoke, where
 * the toolbar is re-enabled, the loading animation hidden and the page shown. Edit links in the
 * page call EditComplexModel through window.external, which takes a lock through the delegates
 * given to Initialize, opens an editor, saves on OK, releases the lock and rebuilds the report.
 */
namespace ZALDETIA.TELDATORDesigner.Controls
{
    using System;
    using System.IO;
    using System.Text;
    using System.Xml;
    using System.Data.SqlClient;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.ComponentModel;
    using System.Collections.Generic;
    using System.Windows.Forms;
    using System.Windows.Forms.Design;

    using ZALDETIA.TELDATORCore;
    using ZALDETIA.TELDATORCore.Elements.Model;
    using ZALDETIA.TELDATORDesigner.Controls.Forms;
    using global::TELDATORDesigner.Controls.Properties;

    /// <summary>
    /// COM visibility is needed because the constructor assigns this control to
    /// WebBrowser.ObjectForScripting, which rejects objects that are not COM-visible; page script
    /// reaches public members such as EditComplexModel through it.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class SimpleModelUsageReportControl : UserControl
    {
        /// <summary>
        /// Backing store for SimpleModels; it is the combo box DataSource, so items added or
        /// removed here show up in the selector.
        /// </summary>
        private BindingList<ModelOverview> oSimpleModels = new BindingList<ModelOverview>();

        /// <summary>
        /// Returns true when the lock on the given complex model was taken, handing the model back
        /// through the out parameter; EditComplexModel opens the editor only on true.
        /// </summary>
        public delegate bool ObtainComplexModelLockDelegate(Int32 ModelID, out ComplexModel ComplexModel);
        public delegate void ReleaseComplexModelLockDelegate();
        /// <summary>
        /// Both delegates stay null until Initialize runs and are invoked without a null check, so
        /// Initialize must come before any edit link is clicked.
        /// </summary>
        private ObtainComplexModelLockDelegate m_dObtainComplexModelLockDelegate;
        private ReleaseComplexModelLockDelegate m_dReleaseComplexModelLockDelegate;        

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ToolStrip tsMain;
        private System.Windows.Forms.ToolStripComboBox cbxSimpleModel;
        private System.Windows.Forms.WebBrowser wbMain;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.PictureBox picAnimation;
        /// <summary>
        /// Created through components with Enabled set in InitializeComponent, so it ticks every 50
        /// ms for the control's lifetime but only does work while the animation is visible.
        /// </summary>
        private System.Windows.Forms.Timer tmrAnimation;
		
		/// <summary>
		/// Builds a path covering every pixel whose color differs from the top-left pixel.
		/// </summary>
		/// <param name="im">The image to trace.</param>
		/// <returns>The path of the visible pixels.</returns>
		public static GraphicsPath Transparent(Image im)
		{
			// Copying into a Bitmap gives GetPixel access whatever the Image subtype; the copy is
			// disposed before returning, and the path keeps only plain rectangles.
			Bitmap bm = new Bitmap(im);
			GraphicsPath gp = new GraphicsPath();
			// The top-left pixel's color is taken as the background; pixels equal to it are left
			// out of the path.
			Color Transp = bm.GetPixel(0, 0);
			for (int x = 0; x <= bm.Width - 1; x++)
			{
				for (int y = 0; y <= bm.Height - 1; y++)
				{
					// One 1x1 rectangle per differing pixel, so a 100x55 image reads 5,500 pixels
					// and can add up to 5,500 rectangles on each call.
					if (!(bm.GetPixel(x, y).Equals(Transp)))
					{
						gp.AddRectangle(new Rectangle(x, y, 1, 1));
					} 
				} 
			} 
			bm.Dispose();
			return gp;
		}

        public event EventHandler SelectedSimpleModelChanged;
        public event EventHandler ReportGenerationComplete;

        public SimpleModelUsageReportControl()
        {
            InitializeComponent();

            //Set up the two-way data bindings...
            //The combo box will keep sync'ed up to the overall list of all simple models.
            cbxSimpleModel.ComboBox.DataSource = SimpleModels;
            // Name and ID are resolved as ModelOverview property names when the binding is set up;
            // the combo shows Name and uses ID as the value.
            cbxSimpleModel.ComboBox.DisplayMember = "Name";
            cbxSimpleModel.ComboBox.ValueMember = "ID";

            //Hook events...
            SimpleModels.ListChanged += new ListChangedEventHandler(SimpleModels_ListChanged);

            //Allow web browser control to call me...
            wbMain.ObjectForScripting = this;
        }

        /// <summary>
        /// Stores the lock callbacks as given; nothing checks them for null here.
        /// </summary>
        public void Initialize(ObtainComplexModelLockDelegate ObtainComplexModelLockDelegate, ReleaseComplexModelLockDelegate ReleaseComplexModelLockDelegate)
        {
            m_dObtainComplexModelLockDelegate = ObtainComplexModelLockDelegate;
            m_dReleaseComplexModelLockDelegate = ReleaseComplexModelLockDelegate;
        }

        // The all-simple-model list is synced up to the selector combo box...
        public BindingList<ModelOverview> SimpleModels
        {
            get { return oSimpleModels; }
        }

        /// <summary>
        /// Null when the combo has no selection, such as while SimpleModels is empty;
        /// OnSelectedSimpleModelChanged checks for that before building a report.
        /// </summary>
        public ModelOverview SelectedSimpleModel
        {
            get
            {
                if (cbxSimpleModel.SelectedItem != null)
                    return (ModelOverview)cbxSimpleModel.SelectedItem;
                else
                    return null;
            }
        }

        /// <summary>
        /// Reached from page script with the BackendID written into each edit link's onclick
        /// handler.
        /// </summary>
        public void EditComplexModel(Int32 ModelID)
        {
            ComplexModel cmToEdit;

            // When the lock is refused the editor is skipped, but the report below is still
            // rebuilt.
            if (m_dObtainComplexModelLockDelegate(ModelID, out cmToEdit))
            {
                // The finally releases the lock even if the dialog or the save throws, so a failed
                // save cannot leave the model locked.
                try
                {
                    // Uses ParentForm for the dialog icon, so the control has to be sited on a
                    // form when an edit link is clicked.
                    EditComplexModelForm oEditModelForm = new EditComplexModelForm(this.ParentForm.Icon);
                    oEditModelForm.SourceModel = cmToEdit;
                    if (oEditModelForm.ShowDialog(this) == DialogResult.OK)
                    {
                        // A fresh connection per save, disposed by the using block once
                        // SaveModelToDB returns.
                        using (SqlConnection oConnection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString))
                        {
                            CoreRoutines.SaveModelToDB(oEditModelForm.SourceModel, oConnection);
                        }
                    }
                }
                finally
                {
                    m_dReleaseComplexModelLockDelegate();
                }
            }

            //Reload the report...
            BeginGenerateReportHTML(SelectedSimpleModel.Name, SelectedSimpleModel.ID);
        }

        /// <summary>
        /// Disables the toolbar so no new selection can start a second build while this one runs;
        /// OnReportGenerationComplete undoes both changes.
        /// </summary>
        private void BeginGenerateReportHTML(String SimpleModelID, Int32 SimpleModelBackendID)
        {
            tsMain.Enabled = false;
            picAnimation.Visible = true;

            GenerateReportHTMLDelegate dMethod = new GenerateReportHTMLDelegate(GenerateReportHTML);
            // GenerateReportHTML runs on a thread-pool thread; the delegate itself is passed as
            // async state so the callback can call EndInvoke on the same instance.
            dMethod.BeginInvoke(SimpleModelID, SimpleModelBackendID, new AsyncCallback(EndGenerateReportHTML), dMethod);
        }

        /// <summary>
        /// Runs on the worker thread: EndInvoke yields the HTML or rethrows any exception from
        /// GenerateReportHTML, and Invoke blocks until the UI thread has applied the result.
        /// </summary>
        private void EndGenerateReportHTML(IAsyncResult Result)
        {
            GenerateReportHTMLDelegate dMethod = Result.AsyncState as GenerateReportHTMLDelegate;
            this.Invoke(new OnReportGenerationCompleteDelegate(OnReportGenerationComplete), new object[] { dMethod.EndInvoke(Result) });
        }

        private delegate String GenerateReportHTMLDelegate(String SimpleModelID, Int32 SimpleModelBackendID);
        /// <summary>
        /// Runs off the UI thread, so it reads only the database and its arguments, never the
        /// controls; the filter compares against SimpleModelBackendID.
        /// </summary>
        private String GenerateReportHTML(String SimpleModelID, Int32 SimpleModelBackendID)
        {
            StringBuilder oBuilder = new StringBuilder();
            XmlWriterSettings oSettings = new XmlWriterSettings();
            
            XmlWriter oWriter = XmlWriter.Create(oBuilder, oSettings);
            using (SqlConnection oConnection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusDatabaseConnectionString))
            {
                //Get the complex models...
                List<ComplexModel> lUnFilteredComplexModels = new List<ComplexModel>();
                // When loading reports failure nothing is written, the builder stays empty and an
                // empty string is returned, so the browser shows a blank page.
                if (CoreRoutines.LoadComplexModelsFromDB(lUnFilteredComplexModels, oConnection, null))
                {
                    //Filter...
                    List<ComplexModel> lComplexModels = new List<ComplexModel>();
                    // A complex model is kept if any child detail has the requested backend ID;
                    // the break stops at the first match so each model is added once. With backend
                    // ID 7, a model whose children are 3 and 7 is kept and one with only 5 is
                    // dropped.
                    foreach (ComplexModel oUnFiltered in lUnFilteredComplexModels)
                    {
                        Boolean bInclude = false;
                        foreach (ComplexModelChildModelDetail oModelDetail in oUnFiltered.Models)
                        {
                            if (oModelDetail.ModelBackendID == SimpleModelBackendID)
                            {
                                bInclude = true;
                                break;
                            }
                        }

                        if (bInclude)
                            lComplexModels.Add(oUnFiltered);
                    }

                    //Write the HTML...
                    oWriter.WriteStartElement("html");

                    oWriter.WriteStartElement("head");
                    {
                        oWriter.WriteStartElement("style");
                        {
                            // The class names here (ReportHeader, ModelOuterItem, ModelInnerItem)
                            // are the ones written as class attributes on the divs below.
                            oWriter.WriteString("BODY { font-family: gill, helvetica, sans-serif; font-size:9pt; background-color:#FFFFCC}" +
                                                "TABLE { border=\"0\" }" +
                                                "A:link {color:blue}" +
                                                "A:Visited {color:blue}" +
                                                "td{color:black; font-size:9pt;}" +
                                                "td.ID{font-style:italic;}" +
                                                "td.Header{font-weight: bold}" +
                                                "div.ReportHeader{text-decoration:underline}" +
                                                "div.ModelOuterItem{border:1px solid black; background-color:#FFCC66}" +
                                                "div.ModelInnerItem{margin:5px 5px 5px 5px}" +
                                                "td.Description{}" +
                                                "td.Errors{}" +
                                                "td.Title{font-weight: bold; color:white}" +
                                                "td.Action{}"
                                               );
                        }
                        oWriter.WriteEndElement();
                    }
                    oWriter.WriteEndElement();

                    oWriter.WriteStartElement("body");
                    {
                        oWriter.WriteStartElement("div");
                        {
                            oWriter.WriteAttributeString("class", "ReportHeader");
                            oWriter.WriteStartElement("h3");
                            {
                                oWriter.WriteString("Simple Model Usage Report");
                            }
                            oWriter.WriteEndElement();
                        }
                        oWriter.WriteEndElement();

                        // An empty filter result gives a single explanatory div instead of model
                        // blocks.
                        if (lComplexModels.Count > 0)
                        {
                            foreach (ComplexModel oModel in lComplexModels)
                            {
                                oWriter.WriteStartElement("div");
                                oWriter.WriteAttributeString("style", "{margin:5px 5px 5px 5px}");
                                {
                                    oWriter.WriteStartElement("div");
                                    oWriter.WriteAttributeString("class", "ModelOuterItem");
                                    {
                                        oWriter.WriteStartElement("div");
                                        oWriter.WriteAttributeString("class", "ModelInnerItem");
                                        {
                                            oWriter.WriteStartElement("div");
                                            oWriter.WriteAttributeString("align", "left");
                                            {
                                                oWriter.WriteStartElement("b");
                                                {
                                                    oWriter.WriteString("Complex Model Name:  ");
                                                }
                                                oWriter.WriteEndElement();
                                                // WriteString escapes markup characters in the ID,
                                                // so it is shown as text rather than parsed as HTML.
                                                oWriter.WriteString(oModel.ID);
                                            }
                                            oWriter.WriteEndElement();

                                            oWriter.WriteStartElement("div");
                                            oWriter.WriteAttributeString("align", "right");
                                            {
                                                oWriter.WriteStartElement("a");
                                                oWriter.WriteAttributeString("href", "\"\"");
                                                // The backend ID is concatenated unquoted into
                                                // script, and window.external routes the call to
                                                // this control's public EditComplexModel method.
                                                oWriter.WriteAttributeString("onclick", "window.external.EditComplexModel(" + oModel.BackendID + ")");
                                                {
                                                    oWriter.WriteString("Edit Complex Model");
                                                }
                                                oWriter.WriteEndElement();
                                            }
                                            oWriter.WriteEndElement();
                                        }
                                        oWriter.WriteEndElement();
                                    }
                                    oWriter.WriteEndElement();
                                }
                                oWriter.WriteEndElement();
                            }
                        }
                        else
                        {
                            oWriter.WriteStartElement("div");
                            {
                                oWriter.WriteString("The selected simple model is not used by any complex models.");
                            }
                            oWriter.WriteEndElement();
                        }

                    }
                    oWriter.WriteEndElement();

                    oWriter.WriteEndElement();

                    // Close flushes the writer into the builder; ToString before this could miss
                    // buffered output.
                    oWriter.Close();
                }
            }

            return oBuilder.ToString();
        }

        /// <summary>
        /// Builds a report only when something is selected, then raises SelectedSimpleModelChanged
        /// whether or not a report was started.
        /// </summary>
        protected virtual void OnSelectedSimpleModelChanged()
        {       
            if (SelectedSimpleModel != null)
                BeginGenerateReportHTML(SelectedSimpleModel.Name, SelectedSimpleModel.ID);

            if (SelectedSimpleModelChanged != null)
                SelectedSimpleModelChanged(this, new EventArgs());
        }

        private delegate void OnReportGenerationCompleteDelegate(String GeneratedHTML);
        /// <summary>
        /// Runs on the UI thread through Invoke from EndGenerateReportHTML and reverses the toolbar
        /// and animation state set by BeginGenerateReportHTML.
        /// </summary>
        protected virtual void OnReportGenerationComplete(String GeneratedHTML)
        {
            tsMain.Enabled = true;
            picAnimation.Visible = false;
            // Setting DocumentText loads the page asynchronously, so ReportGenerationComplete may
            // fire before the browser has finished rendering.
            wbMain.DocumentText = GeneratedHTML;
            cbxSimpleModel.Focus();
            if (ReportGenerationComplete != null)
                ReportGenerationComplete(this, new EventArgs());
        }

        private void cbxSimpleModel_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedSimpleModelChanged();
        }

        /// <summary>
        /// Only the add that brings the list to one item triggers a report, so the first model
        /// loaded gets a report and later adds leave the current one alone.
        /// </summary>
        private void SimpleModels_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemAdded && SimpleModels.Count == 1)
                OnSelectedSimpleModelChanged();
        }

		/// <summary>
		/// While the loading picture is visible, each tick clips the picture box to the
		/// non-background pixels of its current image, making the background color see-through.
		/// </summary>
		private void tmrAnimation_Tick(object sender, EventArgs e)
		{
			if (picAnimation.Visible)
			{
				GraphicsPath gPath = Transparent(picAnimation.Image);
				picAnimation.Region = new Region(gPath);
			} 
		}

        /// <summary>
        /// components owns tmrAnimation, so disposing it also stops and releases the timer.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-generated layout; the picture box starts hidden and the timer starts enabled,
        /// matching the state that BeginGenerateReportHTML and OnReportGenerationComplete switch
        /// between.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tsMain = new System.Windows.Forms.ToolStrip();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.cbxSimpleModel = new System.Windows.Forms.ToolStripComboBox();
            this.wbMain = new System.Windows.Forms.WebBrowser();
            this.picAnimation = new System.Windows.Forms.PictureBox();
            this.tmrAnimation = new System.Windows.Forms.Timer(this.components);
            this.tsMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picAnimation)).BeginInit();
            this.SuspendLayout();
            // 
            // tsMain
            // 
            this.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel1,
            this.cbxSimpleModel});
            this.tsMain.Location = new System.Drawing.Point(0, 0);
            this.tsMain.Name = "tsMain";
            this.tsMain.Size = new System.Drawing.Size(659, 25);
            this.tsMain.TabIndex = 0;
            this.tsMain.Text = "toolStrip1";
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            this.toolStripLabel1.Size = new System.Drawing.Size(89, 22);
            this.toolStripLabel1.Text = "Simple Model:  ";
            // 
            // cbxSimpleModel
            // 
            this.cbxSimpleModel.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest;
            this.cbxSimpleModel.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbxSimpleModel.Name = "cbxSimpleModel";
            this.cbxSimpleModel.Size = new System.Drawing.Size(200, 25);
            this.cbxSimpleModel.SelectedIndexChanged += new System.EventHandler(this.cbxSimpleModel_SelectedIndexChanged);
            // 
            // wbMain
            // 
            this.wbMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wbMain.Location = new System.Drawing.Point(0, 25);
            this.wbMain.MinimumSize = new System.Drawing.Size(20, 20);
            this.wbMain.Name = "wbMain";
            this.wbMain.Size = new System.Drawing.Size(659, 604);
            this.wbMain.TabIndex = 1;
            // 
            // picAnimation
            // 
            this.picAnimation.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.picAnimation.Image = global::TELDATORDesigner.Controls.Properties.Resources.LoadingAnimation;
            this.picAnimation.Location = new System.Drawing.Point(0, 574);
            this.picAnimation.Name = "picAnimation";
            this.picAnimation.Size = new System.Drawing.Size(659, 55);
            this.picAnimation.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.picAnimation.TabIndex = 2;
            this.picAnimation.TabStop = false;
            this.picAnimation.Visible = false;
            // 
            // tmrAnimation
            // 
            this.tmrAnimation.Enabled = true;
            this.tmrAnimation.Interval = 50;
            this.tmrAnimation.Tick += new System.EventHandler(this.tmrAnimation_Tick);
            // 
            // SimpleModelUsageReportControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.picAnimation);
            this.Controls.Add(this.wbMain);
            this.Controls.Add(this.tsMain);
            this.Name = "SimpleModelUsageReportControl";
            this.Size = new System.Drawing.Size(659, 629);
            this.tsMain.ResumeLayout(false);
            this.tsMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picAnimation)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
