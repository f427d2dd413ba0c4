/*
 * Modal dialog that hosts a MultilevelBomViewerControl and decides, on close, whether edits to the
 * bill of material are kept. The parameters constructor records the control's XML right after
 * initialization as a baseline. FormClosing compares that baseline with the control's current
 * newXML and asks the user to save only when the button panel is shown and neither Accept nor
 * Cancel was clicked. Accept, Cancel and a confirmed Apply to Work Order set flags or DialogResult
 * so the prompt is skipped, and the caller reads GetBOMXml and ApplyToWorkOrder afterwards.
 * Part-name searches from the control are relayed through this form's own event and result field.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
	public class MultilevelBomViewer : System.Windows.Forms.Form
    {
		#region Properties
		/*Help File Information*/
		private System.Windows.Forms.HelpProvider hpHelpProvider;                       
		private const string HELP_FILE_NAME = "CalnoVio.chm";                        //Name of the help file** 
		private const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Multilevel_BOM_Viewer_Form.htm"; //Help file topic (HTMLHelp only)
		#endregion
		/// <summary>
		/// Filled by a SearchPartNamesButtonClick subscriber during the event call; the relay
		/// handler copies it to the control and then empties it.
		/// </summary>
		public string SearchPartNamesResult;
		/// <summary>
		/// Baseline XML taken in the parameters constructor; it stays "" with the two-argument
		/// constructor, which never reads the control's XML.
		/// </summary>
		private string m_sOrigBOMXml = "";
		/// <summary>
		/// Set by the Cancel and Accept clicks, or by a confirmed Apply, so FormClosing does not
		/// prompt a second time.
		/// </summary>
		private bool m_CancelClicked = false;
		private bool m_AcceptClicked = false;
        public event EventHandler SearchPartNamesButtonClick;
        IEnumerable<string> m_LockedWorkOrders = new List<string>();

        #region Constructors
        /// <summary>
        /// Read-only variant: the button panel is always collapsed, the search event is not wired
        /// and no baseline is stored, so the save prompt in FormClosing can never appear.
        /// </summary>
        public MultilevelBomViewer(List<MultilevelBomWrapper> wrappers, bool internalUser)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            multilevelBomViewerControl1.Initialize(
                new MultiLevelBomViewerParameters() { Wrappers = wrappers, InternalUser = internalUser });
            this.splitContainer1.Panel2Collapsed = true;
        }

        public MultilevelBomViewer(MultiLevelBomViewerParameters parameters)
		{
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            // The Apply button is hidden unless the caller asks for it, even when the panel is
            // visible.
            btnApplyToWO.Visible = parameters.ShowApplyToWorkOrderButton;
            m_LockedWorkOrders = parameters.LockedWorkOrders;

            multilevelBomViewerControl1.Initialize(parameters);
            this.multilevelBomViewerControl1.SearchPartNamesButtonClick += new System.EventHandler(this.multilevelBomViewerControl1_SearchPartNamesButtonClick);
            // Must run after Initialize so the baseline reflects the loaded BOM rather than the
            // designer's null.
            m_sOrigBOMXml = multilevelBomViewerControl1.newXML;


            // Collapsing Panel2 removes Accept, Cancel and Apply, and also turns off the
            // unsaved-changes prompt, which checks this flag.
            if (!parameters.Editable)
			{
                splitContainer1.Panel2Collapsed = true;
			}
        }
        #endregion

        #region Methods
        /// <summary>
		/// Gets the Bill of Material Xml
		/// </summary>
		public string GetBOMXml()
		{
            // Returns the control's current XML whether or not the user accepted; callers should
            // check DialogResult first.
            return multilevelBomViewerControl1.newXML;
		}
		#endregion

        private SplitContainer splitContainer1;
        private Button btnAccept;
        private Button btnCancel;
        private Button btnApplyToWO;

        /// <summary>
        /// True only after the user confirmed the Apply to Work Order message box.
        /// </summary>
        public bool ApplyToWorkOrder { get; private set; }

        #region Windows Form Designer generated code
        private System.ComponentModel.Container components = null;
        private MultilevelBomViewerControl multilevelBomViewerControl1;

        protected override void Dispose(bool disposing)
        {
            if(disposing)
            {	
                if(components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
        }
		#endregion

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MultilevelBomViewer));
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.multilevelBomViewerControl1 = new ZALDETIA.CommonLibrary.MultilevelBomViewerControl();
            this.btnApplyToWO = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.multilevelBomViewerControl1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.btnApplyToWO);
            this.splitContainer1.Panel2.Controls.Add(this.btnCancel);
            this.splitContainer1.Panel2.Controls.Add(this.btnAccept);
            // 
            // multilevelBomViewerControl1
            // 
            resources.ApplyResources(this.multilevelBomViewerControl1, "multilevelBomViewerControl1");
            this.multilevelBomViewerControl1.isEditable = false;
            this.multilevelBomViewerControl1.Name = "multilevelBomViewerControl1";
            this.multilevelBomViewerControl1.newXML = null;
            // 
            // btnApplyToWO
            // 
            resources.ApplyResources(this.btnApplyToWO, "btnApplyToWO");
            this.btnApplyToWO.Name = "btnApplyToWO";
            this.btnApplyToWO.UseVisualStyleBackColor = true;
            this.btnApplyToWO.Click += new System.EventHandler(this.btnApplyToWO_Click);
            // 
            // MultilevelBomViewer
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitContainer1);
            this.Name = "MultilevelBomViewer";
            this.FormClosing += new FormClosingEventHandler(MultilevelBomViewer_FormClosing);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Runs on every close path, including the title bar close button. Example: the user edits
        /// a node and clicks the close box; Panel2 is visible, no flag is set and newXML differs
        /// from the baseline, so the Yes/No/Cancel prompt appears.
        /// </summary>
        void MultilevelBomViewer_FormClosing(object sender, FormClosingEventArgs e)
        {
            if(!splitContainer1.Panel2Collapsed && !m_CancelClicked && !m_AcceptClicked
                   && (m_sOrigBOMXml != multilevelBomViewerControl1.newXML) )
                    {
                      DialogResult dlgres = MessageBox.Show(ZALDETIA.CommonLibrary.UI.Strings.DoYouWantToSaveYourChanges, ZALDETIA.CommonLibrary.UI.Strings.MultilevelBOMViewer,
                                     MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                      // Yes maps to OK and No to Cancel. Cancel aborts the close by setting
                      // e.Cancel, so the dialog stays open.
                      if (dlgres == DialogResult.Yes)
                          this.DialogResult = DialogResult.OK;
                      else if (dlgres == DialogResult.No)
                          this.DialogResult = DialogResult.Cancel;
                      else if (dlgres == DialogResult.Cancel)
                          e.Cancel = true;
                    }
        }

        /// <summary>
        /// The button's DialogResult closes the form; the flag only stops the save prompt.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            m_CancelClicked = true;
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            m_AcceptClicked = true;
        }

        /// <summary>
        /// This button has no DialogResult, so the form stays open unless the user confirms. At
        /// that point, setting DialogResult closes it.
        /// </summary>
        private void btnApplyToWO_Click(object sender, EventArgs e)
        {
            StringBuilder lockedOrders = new StringBuilder();

            // Each locked order becomes a tab-indented line. For example, "A" and "B" give "\tA",
            // newline, "\tB", newline, and this block is inserted after two newlines in the
            // message.
            foreach (var lockedOrder in m_LockedWorkOrders)
            {
                lockedOrders.AppendLine("\t" + lockedOrder);
            }

            // A non-empty builder means at least one locked order exists, so the message lists
            // them; otherwise a plain confirmation is shown.
            if (lockedOrders.Length > 0)
            {
                var result = MessageBox.Show(string.Format("Your changes will be applied to all unlocked Work Orders in this Work Order Group. The following work order(s) are locked and will not be modified:" +
                    "{0}{0}{1}{2}Do you want to save your changes?",
                    Environment.NewLine, lockedOrders.ToString(), Environment.NewLine), "Locked Work Orders",
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);

                if (result == DialogResult.OK)
                {
                    this.DialogResult = DialogResult.OK;
                    this.ApplyToWorkOrder = true;
                    m_AcceptClicked = true;
                }
            }
            else
            {
                var result = MessageBox.Show(string.Format("Your changes will be applied to all Work Orders in this Work Order Group. Do you want to save your changes?",
                    Environment.NewLine, lockedOrders.ToString(), Environment.NewLine), "Apply to Work Order",
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk);

                if (result == DialogResult.OK)
                {
                    this.DialogResult = DialogResult.OK;
                    this.ApplyToWorkOrder = true;
                    m_AcceptClicked = true;
                }
            }

        }

        /// <summary>
        /// Forwards the control's search request to subscribers of this form's event, expecting
        /// them to set SearchPartNamesResult before returning.
        /// </summary>
        private void multilevelBomViewerControl1_SearchPartNamesButtonClick(
            object sender, EventArgs e)
        {
            if(SearchPartNamesButtonClick != null && multilevelBomViewerControl1 != null)
            {
                SearchPartNamesButtonClick(sender, e);
                // Clearing after the hand-off keeps a stale result from being passed again on the
                // next search; an empty result leaves the control's value untouched.
                if (!String.IsNullOrEmpty(SearchPartNamesResult))
                {
                    multilevelBomViewerControl1.SearchPartNamesResult =
                        SearchPartNamesResult;
                    SearchPartNamesResult = string.Empty;
                }
            }
        }

     }
 }
