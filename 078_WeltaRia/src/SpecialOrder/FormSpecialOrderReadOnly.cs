/*
 * Shows one special-order line item without letting the user change its fields: change documents,
 * list and dealer price, status, copy and approval flags, expiry, description and a drawing.
 * Initialize must run before the form is shown, because the Load handler reads the quote, line
 * item and master that Initialize stores. On load, the Yes/No combos are filled first, then the
 * status list, then LoadData and LoadImage, which select items in those combos and fill the other
 * controls. When the custom-process workflow is on, the status comes from the quote's
 * custom-process tasks for this line, and the approval controls are hidden. Edit asks the user to
 * confirm and then opens the configurator on the line item master. If the unit configuration hash
 * or any line's change document differs afterwards, the line's special-order state is reset and
 * the display is reloaded.
 */
#region Using directives

using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationConfiguration.CustomProcess;

#endregion

namespace WeltaRia.SpecialOrder
{
    public partial class FormSpecialOrderReadOnly : System.Windows.Forms.Form,ICustomProcessReadOnly
	{

		#region Private class variables/variables

		/// <summary>
		/// Set by Initialize; EditUnit uses it for the configurator list and the user's security
		/// check, and Initialize reads the app config from it.
		/// </summary>
		clsApplicationObject	        AppObject				 = null;

		private System.Windows.Forms.TextBox textDescription;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.TextBox textDealerPrice;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.ComboBox comboStatus;
		private System.Windows.Forms.ComboBox comboBoxCopy;
		private System.Windows.Forms.DateTimePicker dtExpireDate;
		private System.Windows.Forms.ComboBox comboApproval;
		private System.Windows.Forms.TextBox textPrice;
		private System.Windows.Forms.Label lblLineItem;
		private System.Windows.Forms.Label lblQuoteNumber;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.CheckBox checkNeverExpire;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label lblApproval;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.RichTextBox textDocument;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Button btnOK;
		private DorroTo.RenderControl.RenderControl drawControl1;
		private System.ComponentModel.Container components = null;
		private	clsQuotation			m_oQuote				 = null;
		private	clsLineItem				m_oLineItem			     = null;
		private System.Windows.Forms.RichTextBox textOrderFailed;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Button butEdit;
		private System.Windows.Forms.Button butCancel;
		private	clsLineItemMaster		m_oLineItemMaster	     = null;
        private CustomProcessConfiguration m_oCPC = null;
        /// <summary>
        /// Copied from the app config in Initialize; it switches how the status list is built, what
        /// LoadData selects, whether approval is shown, and whether EditUnit removes workflow
        /// tasks.
        /// </summary>
        private bool m_bEnableCustomProcessWF;
        /// <summary>
        /// LoadStatusList sets these two flags and LoadData reads them, so LoadStatusList has to
        /// run first.
        /// </summary>
        private bool m_bEngineeringStarted;
        private bool m_bEngineeringComplete;

		//programming points object
		AProgrammingPoints			m_oProgrammingPoints     = null;


		#endregion Private class variables

		#region Constructors

		/// <summary>
		/// Builds the controls only; the form has no data until Initialize is called.
		/// </summary>
		public FormSpecialOrderReadOnly()
		{
			InitializeComponent();			 
			
		}

        /// <summary>
        /// Stores the custom-process configuration, then delegates to the other overload, whose
        /// parameter order is different.
        /// </summary>
        public void Initialize(clsQuotation quote, clsLineItem lineItem, ref clsLineItemMaster lineItemMaster, ZALDETIA.ApplicationObject.clsApplicationObject appObject, AProgrammingPoints ProgrammingPoints, CustomProcessConfiguration cpc)
        {
            m_oCPC = cpc;
            Initialize(appObject, quote, ref lineItemMaster, lineItem, ProgrammingPoints);
        }
		/// <summary>
		/// The master is passed by ref but only copied into the field. EditUnit passes the field on
		/// by ref, so callers should read LineItemMaster afterwards rather than their own
		/// reference.
		/// </summary>
		public void Initialize(clsApplicationObject appObject, clsQuotation oQuote, ref clsLineItemMaster oLineItemMaster,  clsLineItem oLineItem,AProgrammingPoints ProgrammingPoints)
		{
			AppObject = appObject;
			this.Icon = appObject.AppConfig.ApplicationIconActual;
			m_oQuote = oQuote;
			m_oLineItem = oLineItem;
			m_oLineItemMaster = oLineItemMaster;
			m_oProgrammingPoints = ProgrammingPoints;
            m_bEnableCustomProcessWF = appObject.AppConfig.EnableCustomProcessWF;
            m_bEngineeringStarted = false;
            // Approval is handled by workflow tasks in this mode, so the approval combo and its
            // label are hidden.
            if (m_bEnableCustomProcessWF) {
                lblApproval.Visible = false;
                comboApproval.Visible = false;
            }
            drawControl1.HideDimensions = true;
            drawControl1.HideTextPrimes = false;
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Returns the field, which EditUnit may have reassigned through the configurator call.
		/// </summary>
		public clsLineItemMaster LineItemMaster
		{
			get {return m_oLineItemMaster;}
		}

		#endregion

		#region Private Methods

        /// <summary>
        /// With the workflow on, the combo holds the open QuoteTask objects for this line. Example:
        /// tasks Finished and BeingRevised give one task item, with started true and complete
        /// false. If the line has tasks but none are open, the combo shows "Engineering Complete";
        /// if it has none, it shows "Engineering not started".
        /// </summary>
        private void LoadStatusList()
        {
            comboStatus.BeginUpdate();
            comboStatus.Items.Clear();
            if (m_bEnableCustomProcessWF) {
                // Engineering is assumed complete until an open task for this line is found.
                m_bEngineeringComplete = true; 
                foreach (QuoteTask qt in m_oQuote.QuoteWFInfo.Tasks) {
                    if (qt.Type == TaskTypes.CustomProcess && qt.LineItemID == m_oLineItem.LineItemID) {
                        if (qt.Status==QuoteTaskStatuses.AssignedForEng || qt.Status==QuoteTaskStatuses.BeingRevised) {
                            m_bEngineeringComplete = false;
                            comboStatus.Items.Add(qt);
                        }
                        // Any custom-process task for this line counts as engineering started,
                        // whatever its status.
                        m_bEngineeringStarted = true;
                    }
                }
                if (comboStatus.Items.Count==0) {
                    if (!m_bEngineeringStarted) {
                        comboStatus.Items.Add("Engineering not started");
                    }
                    else {
                        comboStatus.Items.Add("Engineering Complete");
                    }
                }
            }
            else {
                // Lists every SpecialOrderStatus name, so LoadData can later select the current
                // status by its text.
                foreach (string status in Enum.GetNames(typeof(SpecialOrderStatus))) {
                    comboStatus.Items.Add(status);
                }
            }
            // Each branch adds at least one item, so index 0 exists.
            comboStatus.SelectedIndex  = 0;
		    comboStatus.EndUpdate();
        }
		private void LoadData()
		{
			textDocument.Text = m_oLineItem.SpecialOrderChangesDocument;
			// Prices are shown only when special pricing has been set; otherwise both fields show
			// "0".
			if(m_oLineItem.SpecialUnitPricingSet)
			{
				textPrice.Text = m_oLineItem.ListPrice.ToString();
				textDealerPrice.Text = m_oLineItem.DealerPrice.ToString();
			}
			else
			{
				textPrice.Text = "0";
				textDealerPrice.Text = "0";
			}

            if (m_bEnableCustomProcessWF) { 
                //Select the AssignedToEng or BeingRevised if enabled.
                if (m_bEngineeringStarted && !m_bEngineeringComplete) { 
                    foreach (QuoteTask qt in comboStatus.Items) {
                        if (qt.Status == QuoteTaskStatuses.AssignedForEng || qt.Status == QuoteTaskStatuses.BeingRevised) {
                            comboStatus.SelectedItem = qt;
                            break;
                        }
                    }
                }
            }
            else {
                // On a DropDownList combo, setting Text selects the item whose text matches the
                // enum name.
                comboStatus.Text = m_oLineItem.specialOrderStatus.ToString();
            }
			
			// Index 1 is "Yes" and index 0 is "No", following the order the Load handler adds them
			// in.
			if(m_oLineItem.SpecialOrderCanCopy == true)
			{
				comboBoxCopy.SelectedIndex = 1;
			}
			else
			{
				comboBoxCopy.SelectedIndex = 0;
			}
			if(!m_bEnableCustomProcessWF) {
			    if(m_oLineItem.SpecialOrderApproval == true)
			    {
				    comboApproval.SelectedIndex = 1;
			    }
			    else
			    {
				    comboApproval.SelectedIndex = 0;
			    }
            }
			// DateTime.MinValue stands for no expiry, so the box is checked and the date picker is
			// disabled.
			if(m_oLineItem.SpecialOrderExpireDate == DateTime.MinValue)
			{
				checkNeverExpire.Checked = true ;
				dtExpireDate.Enabled = false;
			}
			else
			{
				checkNeverExpire.Checked = false;
				dtExpireDate.Value = m_oLineItem.SpecialOrderExpireDate;
			}

			textDescription.Text = m_oLineItem.Description;
			textOrderFailed.Text = m_oLineItem.SpecialOrderChangesNotApproved;		
		}
		/// <summary>
		/// Uses the special unit drawing when one is set, otherwise the configured drawing primes.
		/// A null or empty result leaves the current drawing as it is.
		/// </summary>
		private void LoadImage()
		{
					
			ArrayList oDrawArray = null;

			if(m_oLineItem.SpecialUnitDrawingSet)
			{
				PrimeConverter oConvert = new PrimeConverter();
				oDrawArray = oConvert.ConvertStreamToPrimes(m_oLineItem.SpecialUnitDrawing);
			}
			else
			{
				PrimeConverter oConvert = new PrimeConverter();
				oDrawArray = oConvert.ConvertStreamToPrimes(m_oLineItem.SerializedDrawingPrimes);
			}
			if((oDrawArray != null) && (oDrawArray.Count > 0))
			{
				drawControl1.PrimeContainers = oDrawArray;
				drawControl1.Redraw();
			}	
		}
		#endregion

		private void btnOK_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// The combos must have their items before LoadData sets SelectedIndex, and LoadStatusList
		/// must run before LoadData because of the flags it sets.
		/// </summary>
		private void FormSpecialOrderReadOnly_Load(object sender, System.EventArgs e)
		{
			comboApproval.Items.Add("No");
			comboApproval.Items.Add("Yes");
			
			comboBoxCopy.Items.Add("No");
			comboBoxCopy.Items.Add("Yes");

			this.LoadStatusList();
			// Shows the master's display number and the line number joined by a dash, for example
			// "3-2".
			this.lblLineItem .Text = m_oLineItemMaster.NumberForDisplay.ToString() + "-" + m_oLineItem.Number.ToString();
			this.lblQuoteNumber.Text = m_oQuote.UserQuoteNumber;
			this.LoadData();
			this.LoadImage();
		}

		private void butEdit_Click(object sender, System.EventArgs e)
		{
			// Editing goes ahead only if the user accepts the warning with OK.
			if(MessageBox.Show(this, WeltaRia.CenterpointQuoteControlsResources.Strings.ThisLineHasAlreadyBeenApprovedChangingTheUnitWillRemoveTheApproval, WeltaRia.CenterpointQuoteControlsResources.Strings.Warning, MessageBoxButtons.OKCancel) == DialogResult.OK)
			{
				this.EditUnit();
			}
		}

		/// <summary>
		/// Builds a table of configurators keyed by ConfiguratorID; Hashtable.Add throws if an ID
		/// appears twice. If no configurator matches the master, MasterStruct stays a default
		/// struct. An empty list makes the method do nothing.
		/// </summary>
		private void EditUnit()
		{
			ConfiguratorStructList oList = AppObject.LocalDataAccess.GetAllConfigurators(false, false);
			Hashtable theHash = new Hashtable(); 
			foreach(ConfiguratorStruct oStruct in oList)
			{
				theHash.Add(oStruct.ConfiguratorID, oStruct);                            
			}
			ConfiguratorStruct MasterStruct = new ConfiguratorStruct();
			if (oList.Count > 0 ) 
			{				
				foreach (ConfiguratorStruct ToLoadStruct in oList)
				{
					if (ToLoadStruct.ConfiguratorID == m_oLineItemMaster.ConfiguratorID )
					{
						MasterStruct = ToLoadStruct;
						break;
					}
				}						

				ZALDETIA.CallOldParadigm.CallConfigurator oCallConfigurator = new ZALDETIA.CallOldParadigm.CallConfigurator(MasterStruct, AppObject, m_oProgrammingPoints, m_oQuote, theHash);
				oCallConfigurator.ParentWindowHandle = this.Handle;
				// The quote is treated as read-only unless the user holds the ModifyReadOnlyQuotes
				// right.
				bool bReadOnlyQuote = (m_oQuote.ReadOnly && !AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"));
				// Takes a snapshot before the edit: the unit configuration hash, plus every line's
				// change document joined with "|||", so the two can be compared afterwards.
				string strOldHash = m_oLineItemMaster.UnitConfigurationHashCode;
			    string strHash = "";
                foreach (clsLineItem litem in m_oLineItemMaster.LineItems) {
                    strHash += litem.SpecialOrderChangesDocument + "|||";
                }
			    if (oCallConfigurator.CallConfiguratorEditLineItemMaster(ref m_oLineItemMaster,true,bReadOnlyQuote,false,false) == true) 
				{
			        string strNewHash = m_oLineItemMaster.UnitConfigurationHashCode;
                    string strNewHash2 = "";
                    foreach (clsLineItem litem in m_oLineItemMaster.LineItems) {            
                        strNewHash2 += litem.SpecialOrderChangesDocument + "|||";
                    }              
                    // A change to either the configuration hash or any change document invalidates
                    // this line's special-order work.
                    if (strOldHash != strNewHash || strHash != strNewHash2)
				    {
					    foreach(clsLineItem item in m_oLineItemMaster.LineItems)
					    {						
						    if(item.LineItemID == m_oLineItem.LineItemID)
						    {
							    // Rebinds to the instance in the master's current list, so the
							    // reload shows the edited item.
							    m_oLineItem = item;
							    // Clears completion, approval, pricing and the special drawing,
							    // and sets the status back to Submitted.
							    item.SpecialOrderProcessComplete = false;
							    item.SpecialOrderApproval = false;
							    item.specialOrderStatus = SpecialOrderStatus.Submitted;
							    item.SpecialOrderOpened = false;
							    item.SpecialOrderEmailSent = DateTime.MinValue;
							    item.SpecialUnitPricingSet = false;
							    item.ListPrice = 0;
							    item.DealerPrice = 0;
							    item.OverrideDealerPrice = false;
							    item.SpecialUnitDrawingSet = false;
                                // With the workflow on, this line's custom-process tasks are
                                // removed as well.
                                if (m_bEnableCustomProcessWF)
                                    QuoteWFInfo.RemoveAllCustomProcessTasksForLine(m_oQuote.QuoteWFInfo, m_oLineItem.LineItemID);
							    this.LoadData();
							    this.LoadImage();
							    // Line item IDs are matched one at a time, so the method stops
							    // after the first match.
							    return;
						    }
					    }
				    }
                }
			}
		}
	}
}
