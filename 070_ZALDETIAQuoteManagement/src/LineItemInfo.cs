using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.QuoteManagement
{
	/// <summary>
	/// Dialog form for one line item. SaveData changes m_oLineItem, its child lines and
	/// m_oLineItemMaster in place, and the caller can read the master back through LineItemMaster.
	/// </summary>
	public class LineItemInfo : Form
	{
        /// <summary>
        /// Created in the constructor rather than by the designer. It ties the form's caption help
        /// button to one topic in the compiled help file named below.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Quote_Header/Additional_Line_Information_Form.htm";
		private clsLineItem m_oLineItem;
		/// <summary>
		/// Copy taken with SmartClone in the constructor. The discountable checkbox handler and the
		/// discount and net price Leave handlers compute pricing on this copy, not on m_oLineItem.
		/// </summary>
		private clsLineItem m_oLineItemClone;
		private clsLineItemMaster m_oLineItemMaster;
		private AProgrammingPoints m_oProgrammingPoints;
		private clsApplicationObject m_oAppObject;
		private clsQuotation m_oQuote;
		private ZALDETIA.IDataAccess.IDataAccess m_oDataAccess;

		private bool m_bIsPOUser;
		/// <summary>
		/// Set by user edits made outside loading. btnCancel_Click offers to save only when this
		/// flag is set and Accept is enabled.
		/// </summary>
		private bool m_bIsDirty;
		/// <summary>
		/// True while the form writes its own values into controls. Every change handler checks it
		/// so that those writes do not count as user edits.
		/// </summary>
		private bool m_bLoading;
		/// <summary>
		/// Re-entrancy guards. m_bPercentChange, m_bAdjFactorChange and m_bDollarChange are raised
		/// while code rewrites the discount, adjustment factor or net price text, so the matching
		/// Leave, TextChanged and Validated handlers skip that write.
		/// </summary>
		private bool m_bPercentChange;
		private bool m_bAdjFactorChange;
		private bool m_bDollarChange;
		/// <summary>
		/// Set only by handlers for fields that SaveData stores. While it stays false,
		/// btnAccept_Click closes the dialog as Cancel without saving anything.
		/// </summary>
		private bool m_bDataChanged;
		/// <summary>
		/// Adjustment factor kept as a fraction: a typed "12.5 %" becomes 0.125. SaveData copies it
		/// to PriceAdjustmentFactor only while txtAdjFactor is enabled.
		/// </summary>
		private float m_fAdjustmentFactor;
		/// <summary>
		/// Unit net price shared by the price handlers. txtNetPrice_Validated redisplays it in
		/// currency format.
		/// </summary>
		private double m_dNetPrice;
		private bool m_ShowCodeData;
		private bool m_ShowLineData = true;
		private bool m_bProductTypeSectionVisible;
		private bool m_bShowPOData;
		/// <summary>
		/// Quote discount passed in by the caller. A value of -1 turns off cascading discounts to
		/// child lines when SaveData reprices for a reason code.
		/// </summary>
		private float m_fQuoteDiscount;
		/// <summary>
		/// Set when a delivery date change has moved the manufacturing date. SaveData then pushes
		/// that date onto every line in the tree, even when the PO panel is not being saved.
		/// </summary>
		private bool m_bDeliveryDateChangedManfDate;
		/// <summary>
		/// Both markup percentages are fractions, so 0.15 means 15. The text boxes show them
		/// multiplied by 100.
		/// </summary>
		private double m_dEffectiveMarkupPct;
		private double m_dAppliedMarkupPct;
		/// <summary>
		/// Records that the user has already agreed to repeat special-order approval, so
		/// ValidateQuantity asks only once per dialog.
		/// </summary>
		private bool m_bReapprovalAccepted;
		/// <summary>
		/// Filled in the constructor only when PO functionality is enabled. When it stays null,
		/// InitializeControls treats the status codes as missing.
		/// </summary>
		private POLineItemStatusCodeList m_oPOCodeList = null;
		/// <summary>
		/// Computed once in the constructor. It makes the line read-only, blocks the reorder
		/// checkbox and is passed to the reorder details dialog.
		/// </summary>
		private bool m_bLineIsPastLRD;
		/// <summary>
		/// Holds the most recent scaling factor that the form received in ScaleControl.
		/// </summary>
		private SizeF m_sFactor;

		#region Designer fields
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Button btnAccept;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.TextBox txtAdjFactor;
		private System.Windows.Forms.Label lblAdjFactor;
		private System.Windows.Forms.Panel pnlDescription;
		private System.Windows.Forms.TextBox txtDescription;
		private System.Windows.Forms.Label lblDescription;
		private System.Windows.Forms.Panel pnlCodes;
		private System.Windows.Forms.TextBox txtRefSequenceNum;
		private System.Windows.Forms.Label lblRefSeqNum;
		private System.Windows.Forms.TextBox txtRefItemNum;
		private System.Windows.Forms.Label lblRefItemNum;
		private System.Windows.Forms.TextBox txtRefSpacerNum;
		private System.Windows.Forms.Label lblRefSpacerNum;
		private System.Windows.Forms.Label lblRefOrderNum;
		private System.Windows.Forms.Label lblResponsibilityCode;
		private System.Windows.Forms.TextBox txtRefOrderNum;
		private System.Windows.Forms.Label lblReasonCode;
		private System.Windows.Forms.Panel pnlPOData;
		private System.Windows.Forms.GroupBox gbPOFields;
		private System.Windows.Forms.TextBox txtLocation;
		private DorroTo.ZALDETIACalendarControl.DatePicker dpManuDate;
		private System.Windows.Forms.CheckBox chkBranchWork;
		private System.Windows.Forms.Label lblManufDate;
		private System.Windows.Forms.ComboBox cbTaskID;
		private System.Windows.Forms.Label lblTaskID;
		private System.Windows.Forms.TextBox txtQuantity;
		private System.Windows.Forms.Label lblQuantity;
		private System.Windows.Forms.Label lblLocation;
		private System.Windows.Forms.TextBox txtPartNumber;
		private System.Windows.Forms.Label lblPartNumber;
		private System.Windows.Forms.GroupBox gbSpecialInstructions;
		private System.Windows.Forms.Label lblSpecialInstructions;
		private System.Windows.Forms.TextBox txtSpecialInstructions;
		private System.Windows.Forms.Panel pnlLineData;
		private System.Windows.Forms.GroupBox gbRoughOpening;
		private System.Windows.Forms.TextBox txtRoughHeight;
		private System.Windows.Forms.Label lblRoughHeight;
		private System.Windows.Forms.TextBox txtRoughWidth;
		private System.Windows.Forms.Label lblRoughWidth;
		private System.Windows.Forms.GroupBox gbPricing;
		private System.Windows.Forms.TextBox txtExtNetPrice;
		private System.Windows.Forms.TextBox txtNetPrice;
		private System.Windows.Forms.TextBox txtAppDiscount;
		private System.Windows.Forms.Label lblExtNetPrice;
		private System.Windows.Forms.Label lblNetPrice;
		private System.Windows.Forms.Label lblAppDiscount;
		private System.Windows.Forms.TextBox txtListPrice;
		private System.Windows.Forms.Label lblListPrice;
		private System.Windows.Forms.CheckBox chkPreFinished;
		private System.Windows.Forms.CheckBox chkCommissionable;
		private System.Windows.Forms.CheckBox chkDiscountable;
		private System.Windows.Forms.CheckBox chkTaxable;
		private System.Windows.Forms.TextBox txtBookDate;
		private System.Windows.Forms.Label lblBookDate;
		private System.Windows.Forms.TextBox txtJambDepth;
		private System.Windows.Forms.Label lblJambDepth;
		private System.Windows.Forms.ComboBox cboResponsibilityCode;
		private System.Windows.Forms.ComboBox cboReasonCode;
		private System.Windows.Forms.Label lblReasonDate;
		private System.Windows.Forms.DateTimePicker dtReason;
		private System.Windows.Forms.GroupBox gbCodes;
		private System.Windows.Forms.Panel pnlProjectInfo;
		private System.Windows.Forms.Label lblProjectName;
		private System.Windows.Forms.Label lblPONumber;
		private System.Windows.Forms.TextBox txtPONumber;
		private System.Windows.Forms.TextBox txtProjectName;
		private System.Windows.Forms.Label lblAppDiscountPercent;
		private System.Windows.Forms.ComboBox cmbLocked;
		private System.Windows.Forms.Label lblLocked;
		private System.Windows.Forms.Panel pnlBottom;
		private System.Windows.Forms.TextBox txtCPRNumber;
		private System.Windows.Forms.Label lblCPRNumber;
		private System.Windows.Forms.TextBox txtComment;
		private System.Windows.Forms.Label lblComment;
		private DorroTo.ZALDETIACalendarControl.DatePicker datePickerDeliveryDate;
		private System.Windows.Forms.Label lblDeliveryDate;
		private System.Windows.Forms.Panel pnlInstallation;
		private System.Windows.Forms.GroupBox grpInstallation;
		private System.Windows.Forms.ComboBox cmbInstalledByManufacturer;
		private System.Windows.Forms.Label lblInstalledByManufacturer;
		private System.Windows.Forms.TextBox txtInstallationCharge;
		private System.Windows.Forms.Label lblInstallationCharge;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox txtEffDiscount;
		private System.Windows.Forms.Label lblEffDiscount;
		private System.Windows.Forms.ToolTip ttValueAdd;
		private System.Windows.Forms.Panel pnlManufacturing;
		private System.Windows.Forms.GroupBox gbxManufacturing;
		private System.Windows.Forms.CheckBox chkNotManufactured;
		private System.Windows.Forms.Panel pnlProductType;
		private System.Windows.Forms.Label lblProductType;
		private System.Windows.Forms.ComboBox cboProductType;
		private System.Windows.Forms.Panel pnlReorderFlag;
		private System.Windows.Forms.GroupBox gbxReorder;
		private System.Windows.Forms.Button btnReorderDetails;
		private System.Windows.Forms.CheckBox chkReorderFlag;
		private System.Windows.Forms.FlowLayoutPanel flpReorderFlag;
		private System.Windows.Forms.FlowLayoutPanel flpType;
		#endregion

        #region CONSTRUCTOR

        /// <summary>
        /// Dereferences AppObject, Quote, SelectedLineItem and SelectedLineItemMaster here or in
        /// the load methods it calls, so none of them may be null. fQuoteDiscount is kept for the
        /// reason-code repricing in SaveData.
        /// </summary>
        public LineItemInfo(Icon AppIcon, clsLineItemMaster SelectedLineItemMaster, clsLineItem SelectedLineItem, AProgrammingPoints ProgrammingPoints, clsApplicationObject AppObject, clsQuotation Quote, float fQuoteDiscount)
		{
			// Designer controls must exist before any of the setup below touches them.
			InitializeComponent();

            //help
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            // With HelpButton on and the topic navigator, help requests on this form open the
            // given page of the help file.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = AppIcon;
			m_oLineItem = SelectedLineItem;
			m_oLineItemClone = (clsLineItem)m_oLineItem.SmartClone();
			m_oProgrammingPoints = ProgrammingPoints;
			m_oAppObject = AppObject;
			m_oQuote = Quote;
			m_oDataAccess = AppObject.DataAccess;
			this.m_oLineItemMaster = SelectedLineItemMaster;

			m_fQuoteDiscount = fQuoteDiscount;

			// The code panel is shown only when configuration allows it and the user does not hold
			// the security right that hides code information.
			m_ShowCodeData = m_oAppObject.AppConfig.LineItemInfoShowCodes && !m_oAppObject.User.ValidateSecurity("MayNotSeeCodesInfoOnLIInfoScreen");
			m_ShowLineData = m_oAppObject.AppConfig.LineItemInfoShowInfo;
			// The product type section depends only on configuration. InitializeControls both
			// shows that section and counts it in the form height when this flag is set.
			m_bProductTypeSectionVisible = m_oAppObject.AppConfig.UseSelectableProductTypes;

			this.Text = QuoteManagementResources.Strings.AdditionalLineInformation + Quote.QuotationName;

			// Manual (excluded) lines cannot be toggled discountable when configuration disallows
			// customer markup on manual lines.
			chkDiscountable.Enabled = !(
				m_oLineItem.ConfiguratorType == ConfiguratorTypes.ExcludedLine
				&& m_oAppObject.AppConfig.DisallowCustomerMarkupForManualLines);

			// Evaluated once, because several read-only decisions in InitializeControls and the
			// reorder dialog reuse the value.
			m_bLineIsPastLRD = m_oLineItem.IsPastLastRevisionDate();

			// Loaded before InitializeControls, which looks up the status codes used by the
			// pricing edit rule in this list.
			if (m_oPOCodeList == null && m_oAppObject.AppConfig.EnablePOFunctionality)
			{
				m_oPOCodeList = m_oAppObject.LocalDataAccess.GetPOLineItemStatusCodes();
			}

			// Adds every ProductionStatus value as an item so that LoadLineItemData can select the
			// line's status directly by value.
			foreach (ProductionStatus prodStatus in Enum.GetValues(typeof(ProductionStatus)))
			{
				this.cmbLocked.Items.Add(prodStatus);
			}

			// The line delivery date can be edited only when the quote has a customer delivery
			// date. In that case the picker allows today up to one year ahead, and the None button
			// can clear it.
			if (m_oQuote.CustomerDeliveryDate != DateTime.MinValue)
			{
				DorroTo.ZALDETIACalendarControl.ExcludedDates DeliveryExDays = new DorroTo.ZALDETIACalendarControl.ExcludedDates();
				DeliveryExDays.MinDate = DateTime.Today;
				DeliveryExDays.MaxDate = DateTime.Today.AddYears(1);
				datePickerDeliveryDate.ExcludedDays = DeliveryExDays;
				datePickerDeliveryDate.Enabled = true;
				datePickerDeliveryDate.EnableNoneButton(true);
			}
			else // no customer delivery date set on Quote
			{
				// Without a quote delivery date the picker stays disabled. LoadLineItemData still
				// shows the line's own date, or the quote's empty one.
				datePickerDeliveryDate.Enabled = false;
			}
			// Order matters here. InitializeControls sets m_bShowPOData and fills cbTaskID and the
			// product types, which LoadLineItemData reads. LoadCodes fills the code combos last.
			this.InitializeControls();
			this.LoadLineItemData();
			this.LoadCodes();
        }
		#endregion

		/// <summary>
		/// Applies security rights, configuration and line state to the controls. It decides which
		/// panels are visible and which are enabled, whether pricing can be edited, and how tall
		/// the form must be for the visible panels.
		/// </summary>
		private void InitializeControls()
		{
			// The user counts as a contractor either through the CPCUser right or through the
			// right named in configuration. Either one hides the pricing group later in this
			// method.
			bool bIsContractorUser = m_oAppObject.User.ValidateSecurity("CPCUser");
			if (m_oAppObject.AppConfig != null && m_oAppObject.User.ValidateSecurity(m_oAppObject.AppConfig.ContractorSecuritySetting))
				bIsContractorUser = true;

			// Locked lines cannot be saved. A non-manufacturer also cannot save once the order is
			// placed when special-order processing is unfinished and the quote's engineering date
			// is on or after the master's last engineering time.
			if (m_oLineItem.IsLocked)
				btnAccept.Enabled = false;
			if (!m_oAppObject.User.Manufacturer && m_oQuote.Status == QuoteStatus.OrderPlaced 
				&& !m_oLineItem.SpecialOrderProcessComplete && m_oQuote.EngineeringDate >= m_oLineItemMaster.LastEngineeringTime 
				&& m_oLineItemMaster.LastEngineeringTime != DateTime.MinValue)
				btnAccept.Enabled = false;

			// A line counts as booked once its PO line has a book date or the line has an order
			// date.
			bool bHasBeenBooked = (m_oLineItem.POLineItem != null && m_oLineItem.POLineItem.BookDate != DateTime.MinValue)
				|| m_oLineItem.OrderDate != DateTime.MinValue;

            // The line becomes read-only when it is past its last revision date or has been
            // booked. The next line adds manual lines that still have a zero customer list price.
            bool bReadOnly = m_bLineIsPastLRD | bHasBeenBooked;
            //cfg quote first save before AOES, line is readonly
            bReadOnly |= (m_oLineItem.ConfiguratorType == ConfiguratorTypes.ExcludedLine  && m_oLineItem.CustomerListPrice == 0);

            // PO users need one of the PO display rights or the manufacturer role, and they also
            // need line data to be shown.
            m_bIsPOUser = (m_oAppObject.User.ValidateSecurity("DisplayPOLineItems") || m_oAppObject.User.ValidateSecurity("DisplayPOLineItemsAdmin") || m_oAppObject.User.Manufacturer) && m_ShowLineData;

            // The value-add tooltips on the checkboxes activate only when this line or any line
            // below it is a value add.
            this.ttValueAdd.Active = this.ContainsValueAdds(m_oLineItem);
				
			// Fix for issue 1020947
			ShowLineItemInfoPOFieldsInfo POFieldsInfo = new ShowLineItemInfoPOFieldsInfo(m_oAppObject, m_oQuote);
			POFieldsInfo.AffectedLineItem = m_oLineItem;
			// Asks the ShowLineItemInfoPOFields programming point whether PO fields should be
			// shown even when the line is not booked and the quote did not start as a PO.
			bool bShowPOFields = m_oProgrammingPoints.ShowLineItemInfoPOFields(POFieldsInfo);

			// Assigns the visibility and m_bShowPOData together, so LoadLineItemData,
			// ValidateData, SaveData and the height calculation all follow the same decision.
			pnlPOData.Visible = m_bShowPOData = m_bIsPOUser && ( bHasBeenBooked || m_oQuote.StartedAsPO || 
                bShowPOFields);

			pnlProductType.Visible = m_bProductTypeSectionVisible;
			if (m_bProductTypeSectionVisible)
				LoadProductTypes();

			if (m_bShowPOData) // want Task ID and stuff too
			{
				// need to "refresh" the quote
				m_oAppObject.GetQuoteDirtyData(m_oQuote);

				// Fix for issue 1020947 (this is the dirty data version)
				GetEventDataInfo tmpGetEventDataInfo = new
					GetEventDataInfo(m_oAppObject, m_oQuote);
				// Filtering out inactive tasks keeps retired task IDs out of the task combo.
				tmpGetEventDataInfo.FilterOutInactiveTasks = true;

				// Fills cbTaskID before LoadLineItemData runs, because that method selects the
				// line's current task from these items by TaskID.
				foreach(FENMEROTask Task in m_oProgrammingPoints.GetEventData(tmpGetEventDataInfo).FENMEROTaskList)
					cbTaskID.Items.Add(Task);

				// Task ID cannot be changed by the manufacturer or once the order has been placed
				if(m_oAppObject.User.Manufacturer || m_oLineItem.OrderDate > DateTime.MinValue)
					cbTaskID.Enabled = false;
			}

			// order has been canceled, controls should be disabled
			bool bOrderCanceled = false;
			// The cancelled state is read from the quote header status codes. The line is treated
			// as cancelled when either PO status field holds the ID of the code found for "CN". If
			// that code is not found, the line is never treated as cancelled.
			if(m_oLineItem.POLineItem != null)
			{
				// Cancelled Code
				POLineItemStatusCode code = m_oAppObject.DataAccess.GetPOHeaderStatusCodes().FindStatusCode("CN");
				if(code != null)
				{
					if(m_oLineItem.POLineItem.StatusCode1 == code.ID || m_oLineItem.POLineItem.StatusCode2 == code.ID)
					{
						bOrderCanceled = true;
					}
				}
			}

			// The four line flags follow bReadOnly. Pre-finished can additionally be locked by
			// configuration.
			this.chkTaxable.Enabled = !bReadOnly;
			this.chkDiscountable.Enabled = !bReadOnly;
			this.chkCommissionable.Enabled = !bReadOnly;
			this.chkPreFinished.Enabled = !bReadOnly && !m_oAppObject.AppConfig.DisablePrefinishedEdit;
			// The production status combo is always shown for display only.
			this.cmbLocked.Enabled = false;

            POLineItemStatusCode lrdCode = null;
            POLineItemStatusCode enginCode = null;
            // When the PO code list is null, both codes stay null. The pricing rule below then
            // treats the codes as missing and allows editing for users with the right.
            if (m_oPOCodeList != null)
            {
                lrdCode = m_oPOCodeList.FindStatusCode("RV");
                enginCode = m_oPOCodeList.FindStatusCode("EN");
            }

			// Contractors and users with the hide right never see list and discount pricing. Every
			// other branch below only changes what can be edited.
			if (bIsContractorUser || m_oAppObject.User.ValidateSecurity("HideDiscountAndListPriceInformation"))
				this.gbPricing.Visible = false;
			else
			{
				//Enable pricing when a status code is missing, or the current status is LRD or Engineering
				if (bReadOnly && m_oAppObject.User.ValidateSecurity("CanEditPricingAfterBooking")
					&& (enginCode == null
						|| lrdCode == null
						|| (this.m_oLineItem.POLineItem != null
							&& (this.m_oLineItem.POLineItem.StatusCode1 == lrdCode.ID
								|| this.m_oLineItem.POLineItem.StatusCode1 == enginCode.ID))))
				{
					// Reached when the line is read-only and the user may edit pricing after
					// booking, and either code is missing or StatusCode1 matches one of them. The
					// null checks come first so that .ID is read only when both codes were found.
					this.gbPricing.Enabled = true;
				}
				else if(m_bIsPOUser & bReadOnly)
				{
					// A PO user looking at a read-only line without that right gets the whole
					// pricing group disabled.
					gbPricing.Enabled = false;
				}
				else
				{
					// In every other case only the two editable pricing boxes follow the read-only
					// state, and the rest of the group stays as designed.
					txtAppDiscount.Enabled = !bReadOnly;
					txtNetPrice.Enabled = !bReadOnly;	
							
				}
			}

			// The installation panel depends only on configuration. bInstallable is reused in the
			// height calculation below.
			bool bInstallable = m_oAppObject.AppConfig.ShowLineItemInstallationInfo;
			this.pnlInstallation.Visible = bInstallable;

			this.pnlProjectInfo.Visible = this.m_oAppObject.AppConfig.ShowLineItemProjectInfo;
			this.txtProjectName.Text = m_oLineItem.ProjectName;
			this.txtPONumber.Text = m_oLineItem.PONumber;
			this.txtCPRNumber.Text = m_oLineItem.CPRNumber;
			this.txtComment.Text = m_oLineItem.Comment;

			// If line item is locally not discountable we should start to zero that price modifier out.
			if (!m_oLineItem.Discountable)
			{
				// m_bLoading is raised so that writing "0" into the discount box does not fire
				// SomeInfoChanged and count as a user change.
				m_bLoading = true;
				this.txtAppDiscount.Text = (0.0d).ToString();
				this.txtAppDiscount.ReadOnly = true;
				this.txtAppDiscount.BackColor = SystemColors.Control;
				this.txtAppDiscount.TabStop = false;
				this.txtNetPrice.ReadOnly = true;
				this.txtNetPrice.BackColor = SystemColors.Control;
				this.txtNetPrice.TabStop = false;
				m_bLoading = false;

				// For a line that is not discountable, opening the dialog already zeroes the
				// discountable amount and markup on the real line item, before any Accept.
				this.m_oLineItem.CustomerDiscountableAmount = 0.0d;
				this.m_oLineItem.MarkupPct = 0.0d;
			}

			// The manufacturing date defaults to tomorrow and is limited to the range from
			// tomorrow to one year ahead. LoadLineItemData may replace it with the line's or the
			// quote's ship date.
			this.dpManuDate.Value = DateTime.Today.AddDays(1);
			this.dpManuDate.ExcludedDays.MinDate = DateTime.Today.AddDays(1);
			this.dpManuDate.ExcludedDays.MaxDate = DateTime.Today.AddYears(1);

			// PO fields are locked for computer-pricing and budget quotes. They are also locked
			// once the earliest last revision date has passed, unless the user may change orders
			// after that date.
			if (m_oQuote.Status == QuoteStatus.EditedForComputerPricing || m_oQuote.Status == QuoteStatus.Budget 
                || (m_oLineItem.EarliestLastRevisionDate > DateTime.MinValue 
                && m_oLineItem.EarliestLastRevisionDate < DateTime.Today && !m_oAppObject.User.ValidateSecurity("CanChangeOrderAfterLRD")))
				this.pnlPOData.Enabled = false;

			// These only hide panels. SaveData also checks m_ShowLineData and m_ShowCodeData, so
			// hidden sections are never saved.
			this.pnlLineData.Visible = m_ShowLineData;
			this.pnlCodes.Visible = m_ShowCodeData;

            //Manufacturing panel - if not manufacturer, it's invisible
            this.pnlManufacturing.Visible = m_oQuote.ChildType == ChildQuoteTypes.OrderEntry && m_oQuote.FirstOrderDate == DateTime.MinValue
                && m_oAppObject.User.Manufacturer && (m_oLineItem.ConfiguratorType== ConfiguratorTypes.CatalogWindow || m_oLineItem.ConfiguratorType== ConfiguratorTypes.ThirdPartyManaged);            

			// Configuration can rename the jamb depth label. An empty setting keeps the designer
			// text.
			if (m_oAppObject.AppConfig.LineItemInfoJambDepthLabel.Length > 0)
				this.lblJambDepth.Text = m_oAppObject.AppConfig.LineItemInfoJambDepthLabel;

			if (bOrderCanceled)
			{
				// Disables every top-level control except the bottom panel, so the Cancel button
				// still works.
				foreach(Control ctl in this.Controls)
				{
					if (ctl.Name != "pnlBottom")
					{
						ctl.Enabled = false;
					}
				}
				// Accept lives inside pnlBottom and so escapes the loop above. It is disabled on
				// its own here.
				btnAccept.Enabled = false;
			}

			// Reference library lines lose their commissionable, discountable and taxable
			// checkboxes when the user holds the right that disables branch catalog flags.
			if(m_oLineItem.ConfiguratorType == ConfiguratorTypes.ReferenceLibrary
				&& m_oAppObject.User.ValidateSecurity("DisableBranchCatalogFlags"))
			{
				this.chkCommissionable.Enabled = false;
				this.chkDiscountable.Enabled = false;
				this.chkTaxable.Enabled = false;
			}


            //Dealer Vendor lines
            if (m_oLineItemMaster.IsDealerVendorLine)
            {
                //draw panels only have read only relevant info
                this.pnlProjectInfo.Enabled = false;  //Proj Info, PO#, Project Name
                this.pnlCodes.Enabled = false; // Reason code dates
                this.pnlLineData.Enabled = false; //Description, and all line level items 
                this.pnlPOData.Enabled = false; // disable for dealer vendor lines
                this.pnlInstallation.Enabled = false; //Install, cannot be touched for vendor lines
                this.pnlManufacturing.Enabled = false; // messing with manufacturing
                this.txtAdjFactor.Enabled = false; //less pricing for vendor lines
            }

            // The reorder section is shown, counted in the height and saved only when
            // configuration enables the master reorder flag.
            this.pnlReorderFlag.Visible = m_oAppObject.AppConfig.UseLineItemMasterReorderFlag;
            if (m_oAppObject.AppConfig.UseLineItemMasterReorderFlag)
            {
                // The checkbox can be changed only before the last revision date and only by users
                // with the ReorderFlag right. The details button follows the master's current
                // flag.
                this.chkReorderFlag.Enabled = !this.m_bLineIsPastLRD && this.m_oAppObject.User.ValidateSecurity("ReorderFlag");
                ToolTip reorderFlagToolTip = new ToolTip();
                string reorderFlagText = QuoteManagementResources.Strings.ReorderFlagToolTipText;
                reorderFlagToolTip.SetToolTip(this.chkReorderFlag, reorderFlagText);
                this.btnReorderDetails.Enabled = this.m_oLineItemMaster.ReorderFlag;
            }
            
            // Applies to manual lines created by an internal user once they have a list price,
            // when viewed by a non-manufacturer. Every panel except the bottom one is disabled.
            if (!m_oAppObject.User.Manufacturer && m_oLineItem.ConfiguratorType == ConfiguratorTypes.ExcludedLine
                && this.m_oLineItem.CreatedByInternalUser && this.m_oLineItem.CustomerListPrice > 0)
            {
                foreach (Control pnls in this.Controls)
                {
                    if (pnls is Panel && pnls.Name != "pnlBottom")
                        pnls.Enabled = false;
                }

                //Minor Manual Item Adjustments
                this.lblAdjFactor.Enabled = false; 
                this.txtAdjFactor.Enabled = false; 

                //Users with CPC Permissions or any Employee should be able to edit customer order line's list price
                if (!bReadOnly)
                {
                    // When the line is not read-only, the line data panel is re-enabled but each
                    // of its direct children is disabled again.
                    this.pnlLineData.Enabled = true;
                    foreach (Control cr2 in this.pnlLineData.Controls)
                    {
                        try
                        {
                            cr2.Enabled = false;
                        }
                        catch { }
                    }

                    // gbPricing is a direct child of pnlLineData, so after the loop above it
                    // becomes the only editable group on the form.
                    this.gbPricing.Enabled = true;
                }
            }

            //Changing Height depending there panels visible
            int tmpHeight = SystemInformation.CaptionHeight + this.pnlDescription.Height + this.pnlBottom.Height;
            // The form height is rebuilt from the caption, the description and bottom panels, and
            // each section that is shown, including its top and bottom margins. For example, with
            // only the codes section shown, height = caption + description + bottom + codes height
            // + codes margins.
            if (m_oAppObject.AppConfig.ShowLineItemProjectInfo)
            {
                tmpHeight += this.pnlProjectInfo.Height;
                tmpHeight += this.pnlProjectInfo.Margin.Top + this.pnlProjectInfo.Margin.Bottom;
            }
            if (m_ShowCodeData)
            {
                tmpHeight += this.pnlCodes.Height;
                tmpHeight += this.pnlCodes.Margin.Top + this.pnlCodes.Margin.Bottom;
            }
            if (m_ShowLineData)
            {
                tmpHeight += this.pnlLineData.Height;
                tmpHeight += this.pnlLineData.Margin.Top + this.pnlLineData.Margin.Bottom;
            }
            if (m_bShowPOData)
            {
                tmpHeight += this.pnlPOData.Height;
                tmpHeight += this.pnlPOData.Margin.Top + this.pnlPOData.Margin.Bottom;
            }
            if (bInstallable)
            {
                tmpHeight += this.pnlInstallation.Height;
                tmpHeight += this.pnlInstallation.Margin.Top + this.pnlInstallation.Margin.Bottom;
            }
            if (m_bProductTypeSectionVisible)
            {
                tmpHeight += this.pnlProductType.Height;
                tmpHeight += this.pnlProductType.Margin.Top + this.pnlProductType.Margin.Bottom;
            }
            if (m_oAppObject.AppConfig.UseLineItemMasterReorderFlag)
            {
                tmpHeight += this.pnlReorderFlag.Height;
                tmpHeight += this.pnlReorderFlag.Margin.Top + this.pnlReorderFlag.Margin.Bottom;
            }
            // Setting Height last overrides the designer size, so adding a new optional panel
            // needs its own term here.
            this.Height = tmpHeight;
		}

		/// <summary>
		/// Calls the base scaling first, then keeps the factor in m_sFactor.
		/// </summary>
		protected override void ScaleControl(System.Drawing.SizeF factor, BoundsSpecified specified)
		{
			base.ScaleControl (factor, specified);

			m_sFactor = factor;
		}
		

		/// <summary>
		/// Read-only access to the master passed in. SaveData may have changed its ReorderFlag.
		/// </summary>
		public clsLineItemMaster LineItemMaster
		{
			get
			{
				return m_oLineItemMaster;
			}
		}

        /// <summary>
        /// Returns true when the line is a value add or any line beneath it is one. It walks the
        /// tree depth first and stops at the first match.
        /// </summary>
        private bool ContainsValueAdds(clsLineItem oLI)
        {
            bool retVal = false;

            if (oLI.ConfiguratorType == ConfiguratorTypes.ValueAdd)
            {
                retVal = true;
            }
            else
            {
                // The loop breaks on the first true result, so a later false child cannot
                // overwrite it.
                foreach (clsLineItem oLICmp in oLI.LineItems)
                {
                    retVal = ContainsValueAdds(oLICmp);

                    if (retVal)
                    {
                        break;
                    }
                }
            }

            return retVal;
        }

        #region PARENT CONTROL LOAD METHODS
        /// <summary>
        /// Copies the line's stored values into the controls. Everything runs with m_bLoading
        /// raised so that no change handler marks the form changed or dirty.
        /// </summary>
        private void LoadLineItemData()
		{
			// Suppress events while loading
			m_bLoading = true;

			// Measurements are shown rounded down to the nearest 1/64 inch.
			float roundPrecision = GeneralMath.ConvertFractionToDecimal("1/64");

			this.txtDescription.Text = m_oLineItem.Description;

			// A positive numeric jamb depth is formatted as feet, inches and fraction. Otherwise
			// the free text kept in JambDepthText is shown.
			if (m_oLineItem.JambDepth > 0)
				this.txtJambDepth.Text = GeneralMath.GetFeetInchesAndFraction(m_oLineItem.JambDepth,
					roundPrecision, GeneralMath.RoundDirection.Down);
			else
				this.txtJambDepth.Text = m_oLineItem.JambDepthText;

			// Needed to show the customer delivery date for lines at the line level
			if (m_oLineItem.CustomerDeliveryDate != DateTime.MinValue)
			{
				// The line's own delivery date wins. Only when it is unset does the quote's date
				// (possibly unset too) fill the picker.
				datePickerDeliveryDate.Value = m_oLineItem.CustomerDeliveryDate;
			}
			else // no customer delivery date set on line, look for date on the quote
			{
				datePickerDeliveryDate.Value = m_oQuote.CustomerDeliveryDate;
			}
			this.chkTaxable.Checked = m_oLineItem.CustomerIsTaxable;
			this.chkDiscountable.Checked = m_oLineItem.Discountable;
			// The background colour signals whether the discount and net price boxes are meant to
			// be edited.
			if(this.chkDiscountable.Checked)
			{
				this.txtAppDiscount.BackColor = SystemColors.Window;
				this.txtNetPrice.BackColor = SystemColors.Window;
			}
			else
			{
				this.txtAppDiscount.BackColor = SystemColors.Control;
				this.txtNetPrice.BackColor = SystemColors.Control;
			}

			// Cost-based quotes relabel the discount controls as markup. NotSet keeps whatever the
			// designer text holds.
			switch(m_oQuote.MarkupType)
			{
				case MarkupTypes.CostBasedMarkup:
					this.chkDiscountable.Text = "Markupable";
					this.lblAppDiscount.Text = "Applied Markup";
					this.lblEffDiscount.Text = "Effective Markup";
					break;
				case MarkupTypes.ListBasedMarkup:
					this.chkDiscountable.Text = "Discountable";
					this.lblAppDiscount.Text = "Applied Discount";
					this.lblEffDiscount.Text = "Effective Discount";
					break;
				case MarkupTypes.NotSet:
					break;
			}
			this.chkCommissionable.Checked = m_oLineItem.Commissionable;
			// The box shows pre-finished when either of the two pre-finished flags on the line is
			// set.
			this.chkPreFinished.Checked = m_oLineItem.PreFinished || m_oLineItem.PKPreFinished;

			if (m_oLineItem.RoughOpeningWidth > 0)
				this.txtRoughWidth.Text = GeneralMath.GetFeetInchesAndFraction(m_oLineItem.RoughOpeningWidth,
					roundPrecision, GeneralMath.RoundDirection.Down);

			if (m_oLineItem.RoughOpeningHeight > 0)
				this.txtRoughHeight.Text = GeneralMath.GetFeetInchesAndFraction(m_oLineItem.RoughOpeningHeight,
					roundPrecision, GeneralMath.RoundDirection.Down);

			m_fAdjustmentFactor = m_oLineItem.PriceAdjustmentFactor;
			// The "P" format multiplies by 100, so a stored 0.125 shows as 12.50 with the
			// culture's percent sign.
			this.txtAdjFactor.Text = m_fAdjustmentFactor.ToString("P");

			// LoadPricing reads chkDiscountable.Checked, so it must run after that checkbox has
			// been set above.
			this.LoadPricing(m_oLineItem);

			this.cmbLocked.SelectedItem = m_oLineItem.productionStatus;

			// show the extra PO fields
			if (m_bShowPOData)
			{
				// Only reached when PO data is shown, and this block reads POLineItem on the line
				// without a null check.
				this.txtPartNumber.Text = m_oLineItem.ProductCode;
				this.txtLocation.Text = m_oLineItem.Room;
				this.txtQuantity.Text = m_oLineItem.POLineItem.OrderQty.ToString();
				//Quantities on these lines cannot be changed by anyone!
				if((m_oLineItem.ConfiguratorType == ConfiguratorTypes.ExcludedLine && !m_oLineItem.CreatedByInternalUser)
					|| m_oLineItem.ConfiguratorType == ConfiguratorTypes.ReferenceLibrary)
				{
					// Quantity is fixed for reference library lines and for manual lines that were
					// not created by an internal user.
					this.txtQuantity.ReadOnly = true;
				}


				// The book date is shown in month/day/year form only when one is set.
				if(m_oLineItem.POLineItem.BookDate > DateTime.MinValue)
					this.txtBookDate.Text = m_oLineItem.POLineItem.BookDate.ToString("MM/dd/yyyy");

				// Selects the task whose TaskID matches the line's. If no item matches, the combo
				// keeps no selection.
				foreach(FENMEROTask Task in this.cbTaskID.Items)
					if(Task.TaskID == m_oLineItem.TaskID)
					{
						this.cbTaskID.SelectedItem = Task;
						break;
					}

				// The line's ship date takes precedence over the quote's. When neither is set, the
				// tomorrow default from InitializeControls stays.
				if (m_oLineItem.ShipDate > DateTime.MinValue)
					this.dpManuDate.Value = m_oLineItem.ShipDate;
				else if (m_oQuote.ShipDate > DateTime.MinValue)
					this.dpManuDate.Value = m_oQuote.ShipDate;

				// When the quote ships as a full order, the per-line manufacturing date cannot be
				// changed.
				if (m_oQuote.ShipFullOrder)
					this.dpManuDate.Enabled = false;

				// A stored shipping label note checks the branch-work box and fills the
				// instructions. Because m_bLoading is set, that check only enables the
				// instructions group.
				if (m_oLineItem.POLineItem.ShippingLabelNote.Length > 0)
				{
					this.chkBranchWork.Checked = true;
					this.txtSpecialInstructions.Text = m_oLineItem.POLineItem.ShippingLabelNote;
				}
			}
			
			bool bIsInstalledByManufacturerSelected = false;
			bool bIsInstalledByManufacturerEnabled = false;
			
			// only let user mess with it if Manufacturer has give them the ability
			if (m_oLineItem.Installable != Installable.Unavailable && m_oQuote.QuoteHeader.IsInstallable() )
			{
				// Installation is offered only when the line's Installable value is not
				// Unavailable and the quote header is installable. Any value other than No then
				// counts as selected.
				bIsInstalledByManufacturerSelected = m_oLineItem.Installable != Installable.No;
				bIsInstalledByManufacturerEnabled = m_oAppObject.UserCanChangeInstallableFlag(m_oQuote);
			}
			
			cmbInstalledByManufacturer.Enabled = bIsInstalledByManufacturerEnabled;
			// Index 0 of the combo means installed by the manufacturer and index 1 means not
			// installed. SaveData maps them back the same way.
			cmbInstalledByManufacturer.SelectedIndex = bIsInstalledByManufacturerSelected ? 0 : 1;

			this.chkNotManufactured.Checked = m_oLineItem.ManufacturingNotRequired;

			if (m_oAppObject.AppConfig.UseLineItemMasterReorderFlag)
				this.chkReorderFlag.Checked = this.m_oLineItemMaster.ReorderFlag;
            
			// Allow setting of events again
			m_bLoading = false;
		}

		/// <summary>
		/// Fills the pricing boxes from a line, which is the real line on load and the clone after
		/// the discountable checkbox changes. It also recomputes both markup fractions.
		/// </summary>
		private void LoadPricing(clsLineItem oLI)
		{
			double dDiscount = 0;
			double dListPrice = 0;
			double dNetPrice = 0;
			double dExtNetPrice = 0;

			// By position, the second output is used as the unit net price, the third as the value
			// shown in the extended net box, and the fourth as the extended total fed to
			// GetMarkupPctForNetTarget.
			ZALDETIA.CommonLibrary.Pricing.GetPricingForNetTarget(oLI, m_oQuote.QuoteType == QuoteTypes.CostBasedPricing, ref dListPrice, ref dDiscount, ref dNetPrice, ref dExtNetPrice);

			// When the extended total is zero, the markup calculation is skipped and both
			// percentages are set to zero.
			if (dExtNetPrice != 0)
				ZALDETIA.CommonLibrary.Pricing.GetMarkupPctForNetTarget(this.m_oQuote.MarkupType == MarkupTypes.CostBasedMarkup,
					this.m_oAppObject.AppConfig.PercentRoundingPrecision,
					dExtNetPrice, dDiscount, dListPrice,
					ref m_dEffectiveMarkupPct, ref m_dAppliedMarkupPct);
			else
				m_dEffectiveMarkupPct = m_dAppliedMarkupPct = 0;
			this.m_dNetPrice = dDiscount;
			this.txtListPrice.Text = dListPrice.ToString("C");
			// Raising m_bDollarChange around this write keeps txtNetPrice_Leave and
			// txtNetPrice_Validated from treating it as a typed price.
			this.m_bDollarChange = true;
			this.txtNetPrice.Text = dDiscount.ToString("C");
			this.m_bDollarChange = false;
			this.txtExtNetPrice.Text = dNetPrice.ToString("C");
			
			// A line that is not discountable always shows "0" for the applied percentage. The
			// effective percentage is still shown as computed.
			if(this.chkDiscountable.Checked)
			{
				this.txtAppDiscount.Text = (m_dAppliedMarkupPct * 100).ToString();
			}
			else
			{
				this.txtAppDiscount.Text = "0";
			}
			this.txtEffDiscount.Text = (m_dEffectiveMarkupPct * 100).ToString();
		}

		/// <summary>
		/// Adds every product type and selects the one whose ID matches the line. If none matches,
		/// the combo stays unselected and SaveData leaves ProductTypeID alone.
		/// </summary>
		private void LoadProductTypes()
		{
			foreach(ProductType productType in this.m_oAppObject.DataAccess.GetProductTypes())
			{
				this.cboProductType.Items.Add(productType);
				if (productType.ID == this.m_oLineItem.ProductTypeID)
					this.cboProductType.SelectedItem = productType;
			}
		}

        /// <summary>
        /// Fills the reason and responsibility combos and the reference fields from the line. Each
        /// combo starts with a blank placeholder.
        /// </summary>
        private void LoadCodes()
		{
			#region ReasonCodeCOmboBox
			ReasonCodeList rcl = this.m_oDataAccess.GetReasonCodes(false, false, false, false, false, true);
			// The placeholder has ID -1, so choosing it means no code. SaveData stores -1, and
			// ValidateData skips the reason-code checks for it.
			ReasonCode noReasonCode = new ReasonCode();
			noReasonCode.ID = -1;
			noReasonCode.Code = "";
			cboReasonCode.Items.Add(noReasonCode);
			foreach(ReasonCode rc in rcl)
			{
                // Only reason codes allowed on order entry are listed. A line holding any other
                // code shows no selection.
                if (rc.AllowOnOrderEntry)
                {
                    cboReasonCode.Items.Add(rc);
                    if (rc.ID == this.m_oLineItem.ReasonCode)
                        cboReasonCode.SelectedItem = rc;
                }
			}
            #endregion

            #region RespCode ComboBox
            ResponsibilityCodeList rpl = this.m_oDataAccess.GetResponsibilityCodes();
            ResponsibilityCode noResponsibilityCode = new ResponsibilityCode();
            noResponsibilityCode.ID = -1;
            noResponsibilityCode.Code = "";
            //fix for issue 1259093
            cboResponsibilityCode.Items.Add(noResponsibilityCode);
            foreach (ResponsibilityCode rc in rpl)
            {
                cboResponsibilityCode.Items.Add(rc);
                if (rc.ID == this.m_oLineItem.ResponsibilityCode)
                    cboResponsibilityCode.SelectedItem = rc;
            }
            #endregion


            txtRefSpacerNum.Text = this.m_oLineItem.RefSpacerNum;
            txtRefItemNum.Text = this.m_oLineItem.RefItemNum;
            txtRefOrderNum.Text = this.m_oLineItem.RefOrderNum;
            txtRefSequenceNum.Text = this.m_oLineItem.RefSequenceNum;
            // An unset reason date leaves the picker unchecked. SaveData stores MinValue for an
            // unchecked picker.
            if (this.m_oLineItem.ReasonCodeDate == DateTime.MinValue)
            {
                this.dtReason.Checked = false;
            }
            else
            {
                this.dtReason.Checked = true;
                this.dtReason.Value = this.m_oLineItem.ReasonCodeDate;
            }
		}
		#endregion

		/// <summary>
		/// Because btnAccept's DialogResult is OK, the form already holds OK when this runs.
		/// Setting Cancel closes without saving, and setting None keeps the dialog open after a
		/// failed check.
		/// </summary>
		private void btnAccept_Click(object sender, EventArgs e)
		{
			// Edits that only raise m_bIsDirty do not reach this check, so Accept saves nothing
			// unless a handler set m_bDataChanged.
			if(!m_bDataChanged)
			{
				this.DialogResult = DialogResult.Cancel;
				return;
			}

			if(LineItemInfoCanSave())
			{
				this.SaveData();
			}
			else
			{
				this.DialogResult = DialogResult.None;
			}
		}

		/// <summary>
		/// The button's own DialogResult is Cancel. Choosing Yes and passing the checks saves and
		/// switches to OK, while a failed check sets None so the user stays in the dialog.
		/// </summary>
		private void btnCancel_Click(object sender, EventArgs e)
		{
			if (m_bIsDirty && this.btnAccept.Enabled
				&& MessageBox.Show("Do you want to save changes?", "Line Information",
				MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
			{
				if(LineItemInfoCanSave())
				{
					this.SaveData();
					this.DialogResult = DialogResult.OK;
				}
				else
				{
					this.DialogResult = DialogResult.None;
				}
			}
		}
	
		/// <summary>
		/// Determines if the line item information may be saved.
		/// </summary>
		private bool LineItemInfoCanSave()
		{
			// ValidateData runs first and shows its own messages. The programming point is
			// consulted only when local validation passes.
			bool bCanSave = ValidateData();
			if(bCanSave)
			{
				// The four trimmed reference fields are handed to the programming point under
				// fixed keys, so a custom rule can inspect them before anything is written.
				System.Collections.Generic.Dictionary<string, object> refValues = 
					new Dictionary<string,object>(4);
				
				refValues.Add("ReferenceOrder#", txtRefOrderNum.Text.Trim());
				refValues.Add("ReferenceItem#", txtRefItemNum.Text.Trim());
				refValues.Add("ReferenceSequence#", txtRefSequenceNum.Text.Trim());
				refValues.Add("ReferenceSpacer#", txtRefSpacerNum.Text.Trim());
				

				bCanSave = this.m_oProgrammingPoints.LineItemInfoCanSave(m_oQuote, this.m_oLineItemMaster, m_oLineItem, this.m_oAppObject, refValues);
			}
			return bCanSave;
		}

		/// <summary>
		/// Copies each section onto m_oLineItem only when that section is shown and enabled, so
		/// disabled sections leave the line untouched. Pricing sections also run repricing and the
		/// programming point hooks.
		/// </summary>
		private void SaveData()
		{
            // The project fields are trimmed before storing. The comment field is saved with the
            // codes section below.
            if (pnlProjectInfo.Enabled)
            {
                m_oLineItem.PONumber = txtPONumber.Text.Trim();
                m_oLineItem.ProjectName = txtProjectName.Text.Trim();
                m_oLineItem.CPRNumber = txtCPRNumber.Text.Trim();
            }

            if (m_ShowCodeData && pnlCodes.Enabled)
            {
                if (this.cboReasonCode.SelectedItem != null)
			    {
				    ReasonCode rc = (ReasonCode)this.cboReasonCode.SelectedItem;
				    // Only an ID above zero is stored. The placeholder and any other non-positive
				    // ID store -1 instead.
				    if (rc.ID > 0)
				    {
                        this.m_oLineItem.ReasonCode = rc.ID;

                        // Dealer markup is cleared unless the dealer price is overridden without
                        // applying discounts to the overridden price.
                        if (!m_oLineItem.OverrideDealerPrice
                            || (m_oLineItem.ApplyDiscToOverriddenDealerPrice && m_oLineItem.OverrideDealerPrice)
                            )
                        {
                            m_oLineItem.DealerMarkupAmt = 0;
                            m_oLineItem.DealerMarkupPct = 0;
                        }

                        // The reason code's DiscountPct is converted to a fraction (25 becomes
                        // 0.25). The dealer price is repriced only when this call returns true.
                        if (ZALDETIA.CommonLibrary.Pricing.OverrideDealerDiscounts(m_oLineItem, rc.DiscountPct / 100, true, PriceModOverrideType.Discuda, true))
						{
							bool bUseCustomerListPriceCodes = this.m_oAppObject.UseCustomerListPriceCodes(this.m_oQuote.ClientID);
							// Discounts cascade to children only when a quote discount was
							// supplied (not -1) and the quote is in engineering, completed with
							// reorder rights, or certified with certified-pricing updates enabled.
							bool bCascadeDiscountsToChildren = (m_fQuoteDiscount != -1) && 
                                (m_oQuote.Status == QuoteStatus.Engineering
                                || (m_oQuote.Status == QuoteStatus.Completed && m_oAppObject.User.ValidateSecurity("ReOrderQuote"))
                                || (m_oQuote.Status == QuoteStatus.Certified && m_oAppObject.AppConfig.UpdateCertifedPricing));
                            
							if (ZALDETIA.CommonLibrary.Pricing.UpdateDealerPrice(m_oLineItem, m_fQuoteDiscount, bCascadeDiscountsToChildren, m_oAppObject.AppConfig.DiscountUserEnteredParts))
							{
								DoesTieredPricingExistForBrandParameters parameters = new DoesTieredPricingExistForBrandParameters(m_oQuote, this.m_oLineItemMaster.BrandID);
								// If the brand or this line has tiered pricing, every line master
								// of the brand is repriced. Otherwise only this line is repriced,
								// between the Before and After margin hooks.
								if (this.m_oProgrammingPoints.DoesTieredPricingExistForBrand(parameters) || this.m_oLineItem.DoesTieredPricingExist())
								{
                                    LineItemMasterList lineItemMasters = m_oQuote.GetLineItemMastersToReprice(this.m_oLineItemMaster.BrandID);
									UpdateMarginWithTieredPromotion(this.m_oProgrammingPoints, this.m_oQuote, 
                                        m_oAppObject, bUseCustomerListPriceCodes, 
                                        lineItemMasters, this.m_oLineItemMaster.BrandID, true);
								}
								else
								{
									BeforeUpdateMarginParameters beforeUpdateMarginParameters = 
										new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItem,
										m_oQuote, this.m_oLineItemMaster, this.m_oLineItem, m_oAppObject);
									this.m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);

									this.m_oAppObject.UpdateMarginFromQuote(this.m_oLineItemMaster, this.m_oLineItem, m_oQuote, true, false, bUseCustomerListPriceCodes);

									AfterUpdateMarginParameters afterUpdateMarginParameters = 
										new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItem,
										m_oQuote, this.m_oLineItemMaster, this.m_oLineItem, m_oAppObject);
									this.m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParameters);
								}
							}
						}
				    }
                    else
                    {
                        this.m_oLineItem.ReasonCode = -1;
                    }
			    }
                else
                {
                    this.m_oLineItem.ReasonCode = -1;
                }
                if (this.cboResponsibilityCode.SelectedItem != null)
                {
                    ResponsibilityCode rc = (ResponsibilityCode)this.cboResponsibilityCode.SelectedItem;
                    if (rc.ID > 0)
                    {
                        this.m_oLineItem.ResponsibilityCode = rc.ID;
                    }
                    else
                    {
                        this.m_oLineItem.ResponsibilityCode = -1;
                    }
                }
                else
                {
                    this.m_oLineItem.ResponsibilityCode = -1;
                }
                // The picker's value is written first and then replaced by MinValue when the
                // checkbox is cleared. The checked state therefore decides what is stored.
                this.m_oLineItem.ReasonCodeDate = this.dtReason.Value;
                this.m_oLineItem.RefItemNum = txtRefItemNum.Text;
                this.m_oLineItem.RefOrderNum = txtRefOrderNum.Text;
                this.m_oLineItem.RefSequenceNum = txtRefSequenceNum.Text;
                this.m_oLineItem.RefSpacerNum = txtRefSpacerNum.Text;
                if (dtReason.Checked)
                {
                    this.m_oLineItem.ReasonCodeDate = this.dtReason.Value;
                }
                else
                {
                    this.m_oLineItem.ReasonCodeDate = DateTime.MinValue;
                }
                // The comment is saved only when the codes section is shown and enabled, even
                // though it is edited beside the project fields.
                m_oLineItem.Comment = txtComment.Text.Trim();                
            }

            if (m_ShowLineData && pnlLineData.Enabled)
            {
                // Text that parses as a plain float is converted to inches and clears the stored
                // text. Anything else, such as "4 1/2", is kept as text with a zero numeric depth.
                NumberParser jambDepthNumberParser = new NumberParser();
                float jambDepth = 0;
                if (float.TryParse(this.txtJambDepth.Text, out jambDepth))
                {
                    m_oLineItem.JambDepth = jambDepthNumberParser.ParseToInches(this.txtJambDepth.Text);
                    this.m_oLineItem.JambDepthText = string.Empty;
                }
                else
                {
                    this.m_oLineItem.JambDepth = 0;
                    this.m_oLineItem.JambDepthText = this.txtJambDepth.Text;
                }
                // The cleared picker value is stored as-is, so clearing the date clears the line's
                // customer delivery date.
                m_oLineItem.CustomerDeliveryDate = datePickerDeliveryDate.Value;
                // Pushes the four checkbox values onto every non-value-add line in the tree before
                // repricing, so the discount pass below sees the new Discountable flags.
                SetCheckboxInfoToLine(m_oLineItem);

                DoesTieredPricingExistForBrandParameters parameters = new DoesTieredPricingExistForBrandParameters(this.m_oQuote, this.m_oLineItemMaster.BrandID);
                // In the tiered case the brand's masters are repriced first and the applied
                // discount is laid over the result. In the standard case the discount is applied
                // first and the margin update follows, between the Before and After hooks.
                if (this.m_oProgrammingPoints.DoesTieredPricingExistForBrand(parameters) || this.m_oLineItem.DoesTieredPricingExist())
                {
                    LineItemMasterList lineItemMasters = m_oQuote.GetLineItemMastersToReprice(this.m_oLineItemMaster.BrandID);
                    UpdateMarginWithTieredPromotion(this.m_oProgrammingPoints, this.m_oQuote, 
                        this.m_oAppObject, this.m_oAppObject.UseCustomerListPriceCodes(this.m_oQuote.ClientID), 
                        lineItemMasters, this.m_oLineItemMaster.BrandID, true);

					// Now apply the discount to what is left over.
					ZALDETIA.CommonLibrary.Pricing.ApplyDiscountRecursively(
						this.m_oQuote, this.m_oLineItem, this.m_dAppliedMarkupPct);
                }
                else
                {
                    BeforeUpdateMarginParameters beforeUpdateMarginParameters = 
                        new BeforeUpdateMarginParameters(
						BeforeUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItem,
                        this.m_oQuote, this.m_oLineItemMaster, this.m_oLineItem, m_oAppObject);
                    this.m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);

					// m_dAppliedMarkupPct is the fraction last computed by the price handlers, or
					// the one loaded from the line when the box was never touched.
					ZALDETIA.CommonLibrary.Pricing.ApplyDiscountRecursively(
						this.m_oQuote, this.m_oLineItem, this.m_dAppliedMarkupPct);

                    this.m_oAppObject.UpdateMarginFromQuote(this.m_oLineItemMaster, this.m_oLineItem, 
                        this.m_oQuote, true, true, this.m_oAppObject.UseCustomerListPriceCodes(this.m_oQuote.ClientID));

                    AfterUpdateMarginParameters afterUpdateMarginParameters = 
                        new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItem,
                        this.m_oQuote, this.m_oLineItemMaster, this.m_oLineItem, m_oAppObject);
                    this.m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParameters);                    
                }
            }

			// want to check box active, and selection made because it doesn't default
			// Issue 711915 / 724555
			if (pnlInstallation.Enabled &&
				cmbInstalledByManufacturer.Enabled &&
				cmbInstalledByManufacturer.SelectedIndex >= 0 &&
				m_oLineItem.Installable != Installable.Unavailable)
			{
				// The selection is applied only when the combo is enabled, has a selection and the
				// line is installable at all.
				if (cmbInstalledByManufacturer.SelectedIndex == 1)
					m_oLineItem.Installable = Installable.No;
				else
				{
					// Look. Don't change the unknown version once it's set! If we do that, when users hit Edit Quote for
					// older quotes, the quote will always save their default back out to the system and we'll lose all 
					// of the unknowns.
					if (m_oLineItem.Installable != Installable.Unknown)
						m_oLineItem.Installable = Installable.Yes;
				}
			}

			// The factor is stored only while its box is enabled. Read-only states such as dealer
			// vendor lines keep the old value.
			if (txtAdjFactor.Enabled)
				m_oLineItem.PriceAdjustmentFactor = m_fAdjustmentFactor;

			if (pnlManufacturing.Enabled)
				m_oLineItem.ManufacturingNotRequired = this.chkNotManufactured.Checked;
			
			// The product type is written only when the section is shown and something is
			// selected.
			if (this.m_bProductTypeSectionVisible && pnlProductType.Enabled)
				if (this.cboProductType.SelectedItem != null)
					m_oLineItem.ProductTypeID = ((ProductType)this.cboProductType.SelectedItem).ID;

			// The reorder flag is written to the master whenever the feature is configured,
			// regardless of which panels are enabled.
			if (m_oAppObject.AppConfig.UseLineItemMasterReorderFlag)
				this.m_oLineItemMaster.ReorderFlag = this.chkReorderFlag.Checked;

			if (m_bShowPOData && pnlPOData.Enabled)
			{
				// store PO line item info
				m_oLineItem.SetAllRoom(this.txtLocation.Text);
				// ValidateData ran ValidateQuantity under the same condition, which lets text that
				// does not parse through as 0, so it is read as 0 here too.
				float orderQty = 0;
				// Text that does not parse leaves orderQty at 0. ValidateData has already run
				// ValidateQuantity under the same condition.
				float.TryParse(this.txtQuantity.Text, out orderQty);
				if (this.cbTaskID.SelectedItem != null)
					m_oLineItem.TaskID = ((FENMEROTask)this.cbTaskID.SelectedItem).TaskID;

                // Walks the whole line tree with a stack. Every line gets the manufacturing date
                // as its ship date, and every line except value adds gets the new order quantity
                // on its PO line.
                System.Collections.Generic.Stack<clsLineItem> allLineItems = new System.Collections.Generic.Stack<clsLineItem>();
				allLineItems.Push(m_oLineItem);
				while(allLineItems.Count > 0)
				{
					clsLineItem lineItem = allLineItems.Pop();
					lineItem.ShipDate = this.dpManuDate.Value;
					// value add lines keep their own quantity
					if (lineItem.ConfiguratorType != ConfiguratorTypes.ValueAdd)
						lineItem.POLineItem.OrderQty = orderQty;

					foreach(clsLineItem li in lineItem.LineItems)
					{
						allLineItems.Push(li);
					}
				}

                // The special instructions are copied to the PO line of every line in the tree. An
                // unchecked branch-work box has already emptied the text.
                ApplySpecialInstuctionsToPOLineItems(m_oLineItem, txtSpecialInstructions.Text);
			}
			else if (pnlLineData.Enabled && m_bDeliveryDateChangedManfDate)
			{
                // Without saved PO data, a manufacturing date derived from a delivery date change
                // is still pushed onto every line in the tree.
                System.Collections.Generic.Stack<clsLineItem> allLineItems = new System.Collections.Generic.Stack<clsLineItem>();
				allLineItems.Push(m_oLineItem);
				while (allLineItems.Count > 0)
				{
					clsLineItem lineItem = allLineItems.Pop();
					lineItem.ShipDate = this.dpManuDate.Value;
					foreach (clsLineItem li in lineItem.LineItems)
					{
						allLineItems.Push(li);
					}
				}
			}
		}

		/// <summary>
		/// Reprices every given master, optionally once without any promotion, and then again with
		/// the brand's best tiered promotion when one exists. It returns true only when at least
		/// one master was repriced with a promotion. With an empty list or no promotion it returns
		/// false.
		/// </summary>
		bool UpdateMarginWithTieredPromotion(AProgrammingPoints oProgrammingPoints, clsQuotation oQuote, 
            clsApplicationObject AppObject, bool bUseCustomerListPriceCodes, LineItemMasterList oLineItemMasters, int iBrandID, bool bNeedToUpdateMarginWithoutTieredPromotion)
        {
            bool isTPItemUpdated = false;

            // Every caller in this class passes true, so the plain margin update for each master
            // always runs before any promotion is looked up.
            if (bNeedToUpdateMarginWithoutTieredPromotion)
            {
                foreach (clsLineItemMaster oLineItemMaster in oLineItemMasters)
                {
                    BeforeUpdateMarginParameters beforeUpdateMarginParameters = 
                        new BeforeUpdateMarginParameters(
						BeforeUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItemMaster, 
                        oQuote, oLineItemMaster, null, AppObject);
                    oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);

                    AppObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, true, bUseCustomerListPriceCodes);

                    AfterUpdateMarginParameters afterUpdateMarginParameters = 
                        new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItemMaster, 
                        oQuote, oLineItemMaster, null, AppObject);
                    oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParameters);
                }
            }

            DoesTieredPricingExistForBrandParameters parameters = new DoesTieredPricingExistForBrandParameters(oQuote, iBrandID);
            // The brand total is what GetBestTieredPromotion uses to choose the tier, and
            // BuildCustomerPriceItemsForLines uses it to build the per-line items.
            if (oProgrammingPoints.DoesTieredPricingExistForBrand(parameters))
            {
                BrandTotal oBrandTotal = oQuote.GetBrandTotal(iBrandID);
                GetBestTieredPromotionParameters getBestTieredPromotionParameters = new GetBestTieredPromotionParameters(AppObject, oQuote, iBrandID, oBrandTotal);
                if (oProgrammingPoints.GetBestTieredPromotion(getBestTieredPromotionParameters))
                {
                    CustomerPriceItem customerPriceItemA = getBestTieredPromotionParameters.Results.BestTieredPromotion;

                    CustomerPriceItemDictionary lineItemsWithTieredPromotion = customerPriceItemA.BuildCustomerPriceItemsForLines(iBrandID, oBrandTotal, oQuote.LineItemMasters);

                    foreach (clsLineItemMaster oLineItemMaster in oLineItemMasters)
                    {
                        CustomerPriceItem tieredPromotionLineItem;

                        // A master with its own entry in the dictionary uses that price item. Any
                        // other master falls back to the best promotion item itself.
                        if (lineItemsWithTieredPromotion.ContainsKey(oLineItemMaster.LineItemMasterID))
                        {
                            tieredPromotionLineItem = lineItemsWithTieredPromotion[oLineItemMaster.LineItemMasterID];
                        }
                        else
                        {
                            tieredPromotionLineItem = customerPriceItemA;
                        }

                        // The two trailing flags in these hook parameters distinguish the
                        // promotion pass from the plain pass above.
                        BeforeUpdateMarginParameters beforeUpdateMarginParameters = 
                            new BeforeUpdateMarginParameters(
						    BeforeUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItemMaster, 
						    oQuote, 
						    oLineItemMaster,
						    null,
						    AppObject,
						    false,
						    true);
                        oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);

                        AppObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, true, bUseCustomerListPriceCodes, tieredPromotionLineItem);

                        AfterUpdateMarginParameters afterUpdateMarginParameters = 
                            new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItemMaster, 
                            oQuote, oLineItemMaster, null, AppObject, true);
                        oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParameters);

                        isTPItemUpdated = true;
                    }
                }
            }
            return isTPItemUpdated;
        }

        /// <summary>
        /// Writes the note to this line's PO line and recurses through every child. A null note is
        /// stored as an empty string, and each line is assumed to have a PO line.
        /// </summary>
        private void ApplySpecialInstuctionsToPOLineItems(clsLineItem LI, string SpecialInst)
        {
            if (SpecialInst != null)
            { // branch entered a valid string
                LI.POLineItem.ShippingLabelNote = SpecialInst;
            }
            else
            { // user checked box or changed branches to branch that won't allow flag
                LI.POLineItem.ShippingLabelNote = string.Empty;
            }

            foreach (clsLineItem tmpLI in LI.LineItems)
            {
                ApplySpecialInstuctionsToPOLineItems(tmpLI, SpecialInst);
            }
        }
        
		/// <summary>
		/// For a discountable line, sets price = list × (1 − MarkupPct) and extended = price ×
		/// quantity. For example, list 200 at 0.10 gives 180, and 3 units give 540. Other lines get
		/// zero discountable amount and markup. Children are always processed with the same
		/// fraction.
		/// </summary>
		private void ApplyDiscountToLI(clsLineItem LI, double MarkupPct)
		{
			if (LI.Discountable)
			{
				LI.CustomerDiscountableAmount = LI.CustomerListPrice;
				LI.MarkupPct = MarkupPct;
				LI.CustomerPrice = LI.CustomerListPrice * (1 - LI.MarkupPct);
				LI.CustomerExtendedPrice = LI.CustomerPrice * LI.Quantity;

			}
			else
			{
				LI.CustomerDiscountableAmount = 0.0d;
				LI.MarkupPct = 0.0d;
			}
            

			foreach (clsLineItem child in LI.LineItems)
			{
				ApplyDiscountToLI(child, MarkupPct);
			}
		}
		/// <summary>
		/// Returns false on the first failed check in each section, after showing a message.
		/// Quantity is checked only when PO data is shown and enabled. The code rules apply only
		/// when the codes section is shown and enabled and a real reason code is chosen.
		/// </summary>
		private bool ValidateData()
		{
			bool bValid = true;
			if (m_bShowPOData && pnlPOData.Enabled)
			{
				// Is quantity valid?
				if (!ValidateQuantity())
					bValid = false;
			}

			if (m_ShowCodeData && pnlCodes.Enabled)
			{
				ReasonCode rc = (ReasonCode)this.cboReasonCode.SelectedItem;
				// The cast above yields null when nothing is selected, so the null test here
				// protects the rc.ID read. The placeholder's -1 skips every rule below.
				if ((this.cboReasonCode.SelectedItem != null) && (rc.ID >= 0))
				{
					ResponsibilityCode rsc = (ResponsibilityCode)this.cboResponsibilityCode.SelectedItem;
					if ((rsc == null) || (rsc.ID < 0))
                    {
                        ZALDETIABox.Show("You must enter a responsibility code before continuing.", "Validation Failure");
						bValid = false;
					}

					// Each later rule runs only while bValid is still true, so the user sees at
					// most one message per save attempt.
					if (bValid && rc.ReferenceRequired)
					{
						if (txtRefOrderNum.Text.Trim().Length == 0 && txtRefSpacerNum.Text.Trim().Length == 0)
						{
							// A missing reference is only a warning. Answering Yes lets the save
							// continue.
							if (MessageBox.Show("A reference order number or reference spacer code should be entered before submitting.  Would you like to continue anyway?", "Validation Failure",
								MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
							{
								bValid = false;
							}
						}
					}

					if (bValid && rc.MfgDateRequired)
					{
						// A reason date counts only when the picker's checkbox is ticked.
						if (this.dtReason.Checked && this.dtReason.Value != DateTime.MinValue)
						{
							// a reason code date has been selected
						}
						else
						{
                            ZALDETIABox.Show("You must select a reason code date before continuing.", "Validation Failure");
							bValid = false;
						}
					}

					if (bValid && rc.CommentRequired)
					{
						if (this.txtComment.Text == null || this.txtComment.Text.Length == 0)
						{
                            ZALDETIABox.Show("A comment is required for this reason code.", "Validation Failure");
							bValid = false;
						}
					}
				}
			}

			return bValid;
		}

		#region measurement events
		/// <summary>
		/// Wired to Leave in the designer. Only a plain number is reformatted as a measurement, so
		/// free text such as a description survives.
		/// </summary>
		private void txtJambDepth_Validated(object sender, EventArgs e)
		{
            float fJambDepth = 0;
            if (float.TryParse(txtJambDepth.Text, out fJambDepth))
            {
                ValidateMeasurement(this.txtJambDepth);
            }            
		}

		private void txtRoughWidth_Validated(object sender, EventArgs e)
		{
			ValidateMeasurement(this.txtRoughWidth);
		}

		private void txtRoughHeight_Validated(object sender, EventArgs e)
		{
			ValidateMeasurement(this.txtRoughHeight);
		}

		/// <summary>
		/// Parses feet, inches and fraction text into inches. Unparseable, zero or negative input
		/// blanks the box, and any positive value is rewritten rounded down to 1/64 inch.
		/// </summary>
		private void ValidateMeasurement(TextBox txtMeasurementTextBox)
		{
			float fMeasurement = 0;
			ZALDETIA.CommonLibrary.NumberParser parser = new ZALDETIA.CommonLibrary.NumberParser();
			try
			{
				// The catch keeps fMeasurement at 0, so input that fails to parse is treated like
				// a zero measurement.
				fMeasurement = parser.ParseToInches(txtMeasurementTextBox.Text);
			}
			catch
			{
			}
			if (fMeasurement <= 0)
			{
				txtMeasurementTextBox.Text = "";
			}
			else
			{
				float roundPrecision = GeneralMath.ConvertFractionToDecimal("1/64");
				txtMeasurementTextBox.Text = GeneralMath.GetFeetInchesAndFraction(fMeasurement,
					roundPrecision, GeneralMath.RoundDirection.Down);
			}
		}
		#endregion

		#region NotifyIsDirty
		/// <summary>
		/// Marks the form dirty for the Cancel prompt only. It does not set m_bDataChanged.
		/// </summary>
		private void chkCheckedChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
				m_bIsDirty = true;
		}
		
		/// <summary>
		/// Besides marking the change, offers to apply or remove pre-finish for the whole quote.
		/// PrefinishSelected records that this question was answered, so it is asked only when the
		/// box moves against the quote's current state.
		/// </summary>
		private void chkPrefinished_CheckChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
			{
				m_bDataChanged = true;
				if (chkPreFinished.Checked) //If this LineItem is set to prefinished, prompt user to apply to all
				{ //need to "turn on" Prefinish Dialog - only set once, defaulting answer to yes.
					// After the first check the flag is set regardless of the answer, so later
					// checks on other lines do not ask again until someone unchecks.
					if (!m_oQuote.PrefinishSelected)
					{
						if (ZALDETIA.CommonLibrary.ZALDETIABox.Show("Mark entire quote as pre-finished?",
							"Pre-Finish", MessageBoxButtons.YesNo) == DialogResult.Yes)
						{
							m_oQuote.PrefinishDefaulted = true;
							m_oQuote.SetPrefinishFlag(true);
						}
						m_oQuote.PrefinishSelected = true;
					}
				}
				else
				{ // LineItem is not prefinish flagged, check to see if Quote has Line Items set to prefinish
					if (m_oQuote.PrefinishSelected)
					{
						if (ZALDETIA.CommonLibrary.ZALDETIABox.Show("Remove pre-finished status from entire quote?",
							"Pre-Finish", MessageBoxButtons.YesNo) == DialogResult.Yes)
						{
							m_oQuote.PrefinishDefaulted = false;
							m_oQuote.SetPrefinishFlag(false);
						}
						m_oQuote.PrefinishSelected = false;
					}
				}
				m_bIsDirty = true;
			}
		}

		#region CheckboxInfoChangedEvent

		/// <summary>
		/// Applies the four checkbox values to the line and every descendant, using a stack instead
		/// of recursion. Value-add lines keep their own flags but their children are still visited.
		/// </summary>
		private void SetCheckboxInfoToLine(clsLineItem oLI)
		{
            System.Collections.Generic.Stack<clsLineItem> allLineItems = new System.Collections.Generic.Stack<clsLineItem>();
			allLineItems.Push(oLI);
			while(allLineItems.Count > 0)
			{
				clsLineItem lineItem = allLineItems.Pop();
				if (lineItem.ConfiguratorType != ConfiguratorTypes.ValueAdd)
				{
					lineItem.Discountable = this.chkDiscountable.Checked;
					lineItem.CustomerIsTaxable = this.chkTaxable.Checked;
					lineItem.Commissionable = this.chkCommissionable.Checked;
					lineItem.PreFinished = this.chkPreFinished.Checked;
				}
				foreach(clsLineItem li in lineItem.LineItems)
				{
					allLineItems.Push(li);
				}
			}
		}

		/// <summary>
		/// Previews the effect of toggling discountable. It sets the flags on the clone, applies
		/// the current applied discount, reprices, reloads the pricing boxes from the clone and
		/// then unlocks or locks the discount and net price boxes.
		/// </summary>
		private void chkDiscountable_CheckedChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
			{
				m_bDataChanged = true;
				// Only the clone receives the new flags here. m_oLineItem gets them in SaveData
				// through the same method.
				SetCheckboxInfoToLine(m_oLineItemClone);
				ZALDETIA.CommonLibrary.Pricing.ApplyDiscountRecursively(
					this.m_oQuote, this.m_oLineItemClone, this.m_dAppliedMarkupPct);

				DoesTieredPricingExistForBrandParameters parameters = 
					new DoesTieredPricingExistForBrandParameters(this.m_oQuote, this.m_oLineItemMaster.BrandID);
				// In the tiered case the quote's line item masters are repriced directly rather
				// than the clone alone.
				if (this.m_oProgrammingPoints.DoesTieredPricingExistForBrand(parameters) || this.m_oLineItem.DoesTieredPricingExist())
				{
					LineItemMasterList oLineItemMasters = m_oQuote.GetLineItemMastersToReprice(this.m_oLineItemMaster.BrandID);
					UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, m_oAppObject, m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID), oLineItemMasters, this.m_oLineItemMaster.BrandID, true);
				}
				else
				{
					BeforeUpdateMarginParameters beforeUpdateMarginParameters = 
						new BeforeUpdateMarginParameters(
						BeforeUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItem, 
						m_oQuote, m_oLineItemMaster, this.m_oLineItemClone, m_oAppObject);
					this.m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);

					m_oAppObject.UpdateMarginFromQuote(m_oLineItemMaster, m_oLineItemClone, m_oQuote, true, true, m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID));

					AfterUpdateMarginParameters afterUpdateMarginParameters = 
						new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.UpdateMarginFromQuote_LineItem, 
						m_oQuote, m_oLineItemMaster, this.m_oLineItemClone, m_oAppObject);
					this.m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParameters);
				}
				
				// Reloading from the clone also recomputes m_dAppliedMarkupPct and
				// m_dEffectiveMarkupPct, which SaveData later applies to the real line.
				LoadPricing(m_oLineItemClone);

				if (chkDiscountable.Checked == false)
				{
					this.txtAppDiscount.ReadOnly = true;
					this.txtAppDiscount.BackColor = SystemColors.Control;
					this.txtAppDiscount.TabStop = false;
					this.txtNetPrice.ReadOnly = true;
					this.txtNetPrice.BackColor = SystemColors.Control;
					this.txtNetPrice.TabStop = false;
				}
				else
				{
					this.txtAppDiscount.ReadOnly = false;
					this.txtAppDiscount.BackColor = SystemColors.Window;
					this.txtAppDiscount.TabStop = true;
					this.txtNetPrice.ReadOnly = false;
					this.txtNetPrice.BackColor = SystemColors.Window;
					this.txtNetPrice.TabStop = true;
				}

				m_bIsDirty = true;
			}
		}
		#endregion

		/// <summary>
		/// Another handler that marks only m_bIsDirty, outside loading.
		/// </summary>
		private void txtTextChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
				m_bIsDirty = true;
		}
		#endregion NotifyIsDirty	

		#region PriceEvents

		/// <summary>
		/// Turns a typed applied percentage into a net price. It parses the text, accepts fractions
		/// with magnitude up to 1.0, derives and rounds the net price, then recomputes both
		/// percentages from that rounded price so the boxes agree.
		/// </summary>
		private void txtDiscount_Leave(object sender, EventArgs e)
		{
			if (chkDiscountable.Checked == false)
				return;
			
			try
			{
				// m_bPercentChange is raised when txtNetPrice_Leave writes this box, which keeps
				// the two Leave handlers from triggering each other.
				if (m_bPercentChange || m_bLoading) // to prevent firing context twice
					return;

				string strAppMarkupPct = this.txtAppDiscount.Text;

				double dTmpDiscount = 0;
				double dTmpNetPrice = 0;
				double dTmpListPrice = 0;
				double dTmpExtNetTotal = 0;
				// Base pricing comes from the clone, so a discountable toggle made earlier in the
				// dialog is already reflected.
				ZALDETIA.CommonLibrary.Pricing.GetPricingForNetTarget(m_oLineItemClone, m_oQuote.QuoteType == QuoteTypes.CostBasedPricing,
					ref dTmpListPrice, ref dTmpDiscount, ref dTmpNetPrice, ref dTmpExtNetTotal);

				// A trailing "%" or " %" is removed before parsing. For example, "15 %" becomes
				// "15", which gives the fraction 0.15.
				if (strAppMarkupPct.EndsWith(" %"))
					strAppMarkupPct = strAppMarkupPct.Substring(0,strAppMarkupPct.Length-2);
				else if (strAppMarkupPct.EndsWith("%"))
					strAppMarkupPct = strAppMarkupPct.Substring(0,strAppMarkupPct.Length-1);
                				
				this.m_dAppliedMarkupPct = double.Parse(strAppMarkupPct)/100;
				
				// A value such as 150 gives 1.5, which fails this test and turns both boxes red.
				// txtDiscount_Validating then refuses to let focus leave.
				if(Math.Abs(this.m_dAppliedMarkupPct) <= 1.0)
				{
					ZALDETIA.CommonLibrary.Pricing.GetNetTargetFromAppliedDisc(this.m_oQuote.MarkupType == MarkupTypes.CostBasedMarkup,
						m_oAppObject.AppConfig.PercentRoundingPrecision, dTmpExtNetTotal, dTmpListPrice, m_dAppliedMarkupPct,
						ref m_dEffectiveMarkupPct, ref m_dNetPrice);

					// Rounding the net price to cents away from zero, then recomputing the
					// percentages from it, keeps the shown price and percentage consistent.
					m_dNetPrice = System.Math.Round(this.m_dNetPrice, 2, MidpointRounding.AwayFromZero);

					ZALDETIA.CommonLibrary.Pricing.GetMarkupPctForNetTarget(this.m_oQuote.MarkupType == MarkupTypes.CostBasedMarkup,
						m_oAppObject.AppConfig.PercentRoundingPrecision,
						dTmpExtNetTotal, m_dNetPrice, dTmpListPrice,
						ref m_dEffectiveMarkupPct, ref m_dAppliedMarkupPct);

					// A precision of -1 leaves the percentages unrounded.
					if (this.m_oAppObject.AppConfig.PercentRoundingPrecision != -1)
					{
						this.m_dAppliedMarkupPct = System.Math.Round(this.m_dAppliedMarkupPct, m_oAppObject.AppConfig.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
						this.m_dEffectiveMarkupPct = System.Math.Round(this.m_dEffectiveMarkupPct, m_oAppObject.AppConfig.PercentRoundingPrecision, MidpointRounding.AwayFromZero);
					}
					this.txtNetPrice.BackColor = SystemColors.Window;
					this.txtAppDiscount.BackColor = SystemColors.Window;
					this.m_bDollarChange = true;
					this.txtNetPrice.Text = m_dNetPrice.ToString("C");
					this.txtExtNetPrice.Text = (this.m_dNetPrice * this.m_oLineItemClone.Quantity).ToString("C");
					this.m_bDollarChange = false;
				}
				else
				{
					// Red is the only error signal. The Validating handlers test the colour to
					// block leaving the field.
					this.txtAppDiscount.BackColor = Color.Red;
					this.txtNetPrice.BackColor = Color.Red;
				}
			}
			catch
			{
				// Parse failures such as letters land here and mark both boxes invalid. The stored
				// fractions keep their previous values.
				this.txtAppDiscount.BackColor = Color.Red;
				this.txtNetPrice.BackColor = Color.Red;
			}

			m_bIsDirty = true;
		}

		/// <summary>
		/// Cancelling the event keeps focus in the discount box until a valid percentage is
		/// entered.
		/// </summary>
		private void txtDiscount_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(this.txtAppDiscount.BackColor == Color.Red)
			{
                MessageBox.Show("Please enter a valid Discount percentage.", "Line Information",
					MessageBoxButtons.OK, MessageBoxIcon.Stop);
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Rewrites both percentage boxes from the stored fractions. For example, 0.15 shows as 15.
		/// The guard stops this write from re-entering the percent handlers.
		/// </summary>
		private void txtDiscount_Validated(object sender, System.EventArgs e)
		{
			if(!m_bPercentChange)
			{
				this.m_bPercentChange = true;

				this.txtAppDiscount.Text = (m_dAppliedMarkupPct * 100).ToString();
				this.txtEffDiscount.Text = (m_dEffectiveMarkupPct * 100).ToString();

				this.m_bPercentChange = false;
			}
		}

		/// <summary>
		/// Blocks leaving the net price box while txtNetPrice_Leave has flagged it red.
		/// </summary>
		private void txtNetPrice_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(this.txtNetPrice.BackColor == Color.Red)
			{
                MessageBox.Show("Please enter a valid Net Price.", "Line Information",
					MessageBoxButtons.OK, MessageBoxIcon.Stop);
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Redisplays the stored net price in currency format unless the value was just written by
		/// code.
		/// </summary>
		private void txtNetPrice_Validated(object sender, System.EventArgs e)
		{
			if(!m_bDollarChange)
			{
				this.m_bDollarChange = true;
				this.txtNetPrice.Text = this.m_dNetPrice.ToString("C");
				this.m_bDollarChange = false;
			}
		}
		#endregion PriceEvents

		#region ReorerdFlagEvents
		/// <summary>
		/// Checking the box opens the reorder details dialog. Cancelling that dialog unchecks the
		/// box again, which re-enters this handler and disables the details button.
		/// </summary>
		private void chkReorderFlag_CheckedChanged(object sender, EventArgs e)
		{
			if (!this.m_bLoading)
			{
				this.m_bDataChanged = true;
				this.btnReorderDetails.Enabled = this.chkReorderFlag.Checked;
				if (this.chkReorderFlag.Checked)
				{
					FormReorderFlagDetails dlg = new FormReorderFlagDetails();
					dlg.Initialize(this.m_bLineIsPastLRD, this.m_oQuote, this.m_oLineItemMaster, this.m_oAppObject, this.m_oProgrammingPoints);
					DialogResult result = dlg.ShowDialog(this);
					if (result == DialogResult.OK)
						this.m_bDataChanged = true;
					else
						this.chkReorderFlag.Checked = false;
				}
			}
		}
		/// <summary>
		/// The details can be reopened while the flag is set. Only an OK result counts as a change
		/// to save.
		/// </summary>
		private void btnReorderDetails_Click(object sender, EventArgs e)
		{
			FormReorderFlagDetails dlg = new FormReorderFlagDetails();
			dlg.Initialize(this.m_bLineIsPastLRD, this.m_oQuote, this.m_oLineItemMaster, this.m_oAppObject, this.m_oProgrammingPoints);
			DialogResult result = dlg.ShowDialog(this);
			if (result == DialogResult.OK)
				this.m_bDataChanged = true;
		}
		#endregion

		#region Event Handlers
		/// <summary>
		/// On failure, restores the stored order quantity and keeps focus in the box.
		/// </summary>
		private void txtQuantity_Validating(object sender, CancelEventArgs e)
		{
			if(!this.ValidateQuantity())
			{
				this.txtQuantity.Text = this.m_oLineItem.POLineItem.OrderQty.ToString();
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Returns true when the quantity is unchanged, not applicable, or acceptable. A new value
		/// must be at least 0 for branch catalog and catalog window lines and above 0 otherwise,
		/// and must not exceed the line's quote quantity when that quantity is positive.
		/// </summary>
		private bool ValidateQuantity()
		{
			// Read-only reference library and manual lines skip validation, because their quantity
			// cannot be edited.
			if(txtQuantity.ReadOnly)
			{
				if(m_oLineItem.ConfiguratorType == ConfiguratorTypes.ReferenceLibrary || m_oLineItem.ConfiguratorType == ConfiguratorTypes.ExcludedLine)
					return true;
			}

			float fQuantity = 0;
			try
			{
				// Unparseable text leaves the quantity at 0, which only line types that allow zero
				// will accept.
				fQuantity = float.Parse(this.txtQuantity.Text);
			}
			catch{}

			// All checks apply only when the entered value differs from the current PO order
			// quantity, so revalidating an unchanged value always succeeds.
			if (m_oLineItem.POLineItem != null && fQuantity != m_oLineItem.POLineItem.OrderQty)
			{
				//CPC - Order Entry only allows forms to have zero qty - not mulls, tghp, or subcomponents
				if (m_oLineItem.ConfiguratorType == ConfiguratorTypes.BranchCatalog
						|| m_oLineItem.ConfiguratorType == ConfiguratorTypes.CatalogWindow)
				{
					if (fQuantity < 0)
					{
                        MessageBox.Show("Quantity value is invalid, please enter a number equal to or greater than 0.", "Line Information",
							MessageBoxButtons.OK, MessageBoxIcon.Stop);
						return false;
					}
				}
				else
				{
                    if (fQuantity <= 0)
                    {
                        MessageBox.Show("Quantity value is invalid, please enter a number greater than 0.", "Line Information",
                            MessageBoxButtons.OK, MessageBoxIcon.Stop);
                        return false;
                    }

				}

				// For example, with a quote quantity of 3, entering 4 is refused. A quote quantity
				// of 0 disables this upper bound.
				if (m_oLineItem.Quantity > 0 && fQuantity > m_oLineItem.Quantity)
				{
					MessageBox.Show("Quantity is invalid, please enter a value equal to or less than the quote quantity of " + m_oLineItem.Quantity.ToString() + ".", 
                        "Line Information",
						MessageBoxButtons.OK, MessageBoxIcon.Stop);
					return false;
				}

				// Only direct child lines are inspected. An ordered special-order child forbids
				// any quantity change, and an approved and completed one requires the user to
				// accept re-approval.
				foreach(clsLineItem oTmpLineItem in m_oLineItem.LineItems)
				{
					if ( oTmpLineItem.SpecialOrderQuantityReapproval && oTmpLineItem.OrderDate > DateTime.MinValue )
					{
						MessageBox.Show("You are not permitted to change the quantity on this unit, as the quote has been ordered.", "Line Information",
							MessageBoxButtons.OK, MessageBoxIcon.Stop);
						return false;
					}
					else if ( oTmpLineItem.SpecialOrderQuantityReapproval && oTmpLineItem.SpecialOrderApproval && oTmpLineItem.SpecialOrderProcessComplete && !m_bReapprovalAccepted )
					{
						if ( MessageBox.Show("Changing the quantity will require you to go through approval again, would you like to continue?", "Line Information",
							MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes )
						{
							this.ResetSpecialOrder(m_oLineItem);
							m_bReapprovalAccepted = true;
						}
						else
						{
							return false;
						}
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Resets a special-order line only when it is a special-order unit needing quantity
		/// re-approval that was approved and completed. The line and its direct children go back to
		/// not started, unapproved and incomplete.
		/// </summary>
		private void ResetSpecialOrder( clsLineItem lineItem )
		{
			if ( lineItem.SpecialOrderUnit )
			{
				if ( lineItem.SpecialOrderQuantityReapproval )
				{
					if ( lineItem.SpecialOrderApproval )
					{
						if ( lineItem.SpecialOrderProcessComplete )
						{
							lineItem.SpecialOrderProcessComplete = false;
							lineItem.SpecialOrderApproval = false;
							lineItem.SpecialOrderWorkStatus = SpecialOrderWorkStatuses.NotStarted;

                            // Both the line and its children receive the line's original status
                            // ID, not their own.
                            lineItem.SpecialOrderStatusID = lineItem.SpecialOrderStatusIDOriginal;

							foreach(clsLineItem oTmpLineItem in lineItem.LineItems)
							{
								oTmpLineItem.SpecialOrderProcessComplete = false;
								oTmpLineItem.SpecialOrderApproval = false;
								oTmpLineItem.SpecialOrderWorkStatus = SpecialOrderWorkStatuses.NotStarted;

                                oTmpLineItem.SpecialOrderStatusID = lineItem.SpecialOrderStatusIDOriginal;
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Unchecking clears the instructions. The group's enabled state follows the box even while
		/// loading.
		/// </summary>
		private void chkBranchWork_CheckedChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
				m_bDataChanged = true;

			if(!chkBranchWork.Checked)
			{
				txtSpecialInstructions.Text = "";
			}

			gbSpecialInstructions.Enabled = chkBranchWork.Checked;
		}

		private void cbSelectedIndexChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
				m_bIsDirty = true;
		}

		/// <summary>
		/// Parses the percentage as it is typed into m_fAdjustmentFactor. A negative or unparseable
		/// value turns the box red, which txtAdjFactor_Validating turns into a blocking message.
		/// </summary>
		private void txtAdjFactor_TextChanged(object sender, EventArgs e)
		{
			try
			{
				if (m_bAdjFactorChange || m_bLoading)
					return;

				m_bDataChanged = true;

				string strAdjFactor = this.txtAdjFactor.Text;

				if (strAdjFactor.EndsWith(" %"))
					strAdjFactor = strAdjFactor.Substring(0,strAdjFactor.Length-2);
				else if (strAdjFactor.EndsWith("%"))
					strAdjFactor = strAdjFactor.Substring(0,strAdjFactor.Length-1);

				// Dividing by 100 stores a fraction, so "12.5%" becomes 0.125.
				m_fAdjustmentFactor = float.Parse(strAdjFactor)/100.0f;

				if( m_fAdjustmentFactor < 0 )
				{
					this.txtAdjFactor.BackColor = Color.Red;
				}
				else
				{
					this.txtAdjFactor.BackColor = SystemColors.Window;
				}
			}
			catch
			{
				this.txtAdjFactor.BackColor = Color.Red;
			}

			m_bIsDirty = true;
		}

		private void txtAdjFactor_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(this.txtAdjFactor.BackColor == Color.Red)
			{
                MessageBox.Show("Please enter a valid adjustment factor percentage.", "Line Information",
					MessageBoxButtons.OK, MessageBoxIcon.Stop);
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Reformats the box with the "P" format from the stored fraction. The guard keeps this
		/// write from re-parsing the text.
		/// </summary>
		private void txtAdjFactor_Validated(object sender, System.EventArgs e)
		{
			if(!this.m_bAdjFactorChange)
			{
				this.m_bAdjFactorChange = true;

				this.txtAdjFactor.Text = m_fAdjustmentFactor.ToString("P");

				this.m_bAdjFactorChange = false;
			}
		}

		/// <summary>
		/// Shows the installation charge multiplied by quantity when index 0 is selected. For
		/// example, 50 × 3 shows 150 in currency format. Any other choice blanks it, and the text
		/// updates even while loading.
		/// </summary>
		private void cmbInstalledByManufacturer_SelectedIndexChanged(object sender, EventArgs e)
		{
			this.txtInstallationCharge.Text = (cmbInstalledByManufacturer.SelectedIndex == 0) ?
				((m_oLineItem.InstallationCharge * m_oLineItem.Quantity).ToString("C")) : "";
			if (!m_bLoading)
			{
				m_bDataChanged = true;
				m_bIsDirty = true;
			}
		}

		/// <summary>
		/// Task, production status and the many fields wired to SomeInfoChanged set only
		/// m_bDataChanged, so by themselves they never trigger the save prompt on Cancel.
		/// </summary>
		private void cbTaskIDSelIndexChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
				m_bDataChanged = true;
		}

		private void cmbLockedSelIndexChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
				m_bDataChanged = true;
		}

		private void SomeInfoChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
				m_bDataChanged = true;
		}

		/// <summary>
		/// Unless the line is past its last revision date, a new delivery date moves the
		/// manufacturing date to seven days earlier, so a delivery on day 20 gives day 13. A
		/// cleared date, MinValue or 1900-01-01, is copied unchanged.
		/// </summary>
		private void datePickerDeliveryDate_DateChanged(object sender, EventArgs e)
		{
			if (!m_bLoading)
			{
				m_bDataChanged = true;

				// Manufacturing due date must be xx days before delivery date
				// If month, day, year has passed LRD, do not change the Mfg Date
				if (m_oLineItem.LastRevisionDate == DateTime.MinValue || DateTime.Today <= m_oLineItem.LastRevisionDate)
				{
					// The flag set below is what lets SaveData apply this date when the PO panel
					// is not saved.
					DateTime tmpManuDate = DateTime.MinValue;
					if (datePickerDeliveryDate.Value != DateTime.MinValue &&
						datePickerDeliveryDate.Value != new DateTime(1900, 1, 1))
					{
						// need to set a date xx days before delivery date
						tmpManuDate = datePickerDeliveryDate.Value.Subtract(new TimeSpan(7, 0, 0, 0));
					}
					else
					{
						// Date was cleared - needs to use blank version as well
						tmpManuDate = datePickerDeliveryDate.Value;
					}
					this.dpManuDate.Value = tmpManuDate;
					m_bDeliveryDateChangedManfDate = true;
				}
			}
		}
		#endregion

		/// <summary>
		/// Turns a typed net price into percentages. It parses the price as currency in the current
		/// culture, derives the applied and effective fractions, and updates the percentage and
		/// extended price boxes. An applied fraction whose magnitude exceeds 1.0 turns both boxes
		/// red.
		/// </summary>
		private void txtNetPrice_Leave(object sender, EventArgs e)
		{
			if (chkDiscountable.Checked == false)
				return;

			try
			{
				if (m_bDollarChange || m_bLoading) // to prevent firing context twice
					return;

				m_bDataChanged = true;

				string strNetPrice = this.txtNetPrice.Text;

				double dTmpDiscount = 0;
				double dTmpNetPrice = 0;
				double dTmpListPrice = 0;
				double dTmpExtNetPrice = 0;
				// The outputs are read by position as in LoadPricing: the first is the list price
				// and the fourth is the extended total used below.
				ZALDETIA.CommonLibrary.Pricing.GetPricingForNetTarget(m_oLineItemClone, m_oQuote.QuoteType == QuoteTypes.CostBasedPricing,
					ref dTmpListPrice, ref dTmpNetPrice, ref dTmpDiscount, ref dTmpExtNetPrice);

                // NumberStyles.Currency accepts the symbol and group separators produced by the
                // "C" format, so a redisplayed price parses back.
                this.m_dNetPrice = double.Parse(strNetPrice, System.Globalization.NumberStyles.Currency);

                ZALDETIA.CommonLibrary.Pricing.GetMarkupPctForNetTarget(this.m_oQuote.MarkupType == MarkupTypes.CostBasedMarkup,
                    m_oAppObject.AppConfig.PercentRoundingPrecision,
                    dTmpExtNetPrice, this.m_dNetPrice, dTmpListPrice,
                    ref this.m_dEffectiveMarkupPct, ref this.m_dAppliedMarkupPct);

				this.txtNetPrice.BackColor = SystemColors.Window;
				this.txtAppDiscount.BackColor = SystemColors.Window;

				// m_bPercentChange stops txtDiscount_Leave and txtDiscount_Validated from reacting
				// to these code writes.
				this.m_bPercentChange = true;
				this.txtAppDiscount.Text = (m_dAppliedMarkupPct * 100).ToString();
                this.txtEffDiscount.Text = (m_dEffectiveMarkupPct * 100).ToString(); 
                // The extended price is unit net × the clone's quantity. For example, 180 × 3
                // shows 540.
                double tmpExtNetTotal = (this.m_dNetPrice * m_oLineItemClone.Quantity);
				this.txtExtNetPrice.Text = tmpExtNetTotal.ToString("C");
				this.m_bPercentChange = false;

				// Also marks the entry invalid when the applied percentage computed from the net
				// is over 100 percent in size (a fraction above 1.0).
				if(Math.Abs(this.m_dAppliedMarkupPct) > 1.0)
				{
					this.txtAppDiscount.BackColor = Color.Red;
					this.txtNetPrice.BackColor = Color.Red;
				}
			}
			catch
			{
				// A price that cannot be parsed resets the net price and both fractions to zero
				// and marks the boxes red.
				this.m_dNetPrice = 0;
				this.m_dAppliedMarkupPct = this.m_dEffectiveMarkupPct = 0;
				this.txtAppDiscount.BackColor = Color.Red;
				this.txtNetPrice.BackColor = Color.Red;
			}

			m_bIsDirty = true;
		}

        #region LOAD AND CLOSE METHODS
        /// <summary>
        /// Setting the horizontal maximum to zero before turning on AutoScroll keeps any scrolling
        /// vertical.
        /// </summary>
        private void LineItemInfo_Load(object sender, EventArgs e)
        {
            HorizontalScroll.Maximum = 0;
            AutoScroll = true;
        }
        #endregion

		/// <summary>
		/// Disposes the designer's component container, which holds the tooltip, then lets the base
		/// form dispose the controls.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Creates the controls, applies their resources and wires the handlers that the code above
		/// depends on. The Leave, Validating and Validated pairs drive the price and adjustment
		/// validation, and most text boxes feed SomeInfoChanged.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LineItemInfo));
			this.btnAccept = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.lblAdjFactor = new System.Windows.Forms.Label();
			this.txtAdjFactor = new System.Windows.Forms.TextBox();
			this.pnlDescription = new System.Windows.Forms.Panel();
			this.txtDescription = new System.Windows.Forms.TextBox();
			this.lblDescription = new System.Windows.Forms.Label();
			this.pnlProjectInfo = new System.Windows.Forms.Panel();
			this.txtCPRNumber = new System.Windows.Forms.TextBox();
			this.lblCPRNumber = new System.Windows.Forms.Label();
			this.cmbLocked = new System.Windows.Forms.ComboBox();
			this.lblLocked = new System.Windows.Forms.Label();
			this.txtPONumber = new System.Windows.Forms.TextBox();
			this.txtProjectName = new System.Windows.Forms.TextBox();
			this.lblPONumber = new System.Windows.Forms.Label();
			this.lblProjectName = new System.Windows.Forms.Label();
			this.pnlCodes = new System.Windows.Forms.Panel();
			this.gbCodes = new System.Windows.Forms.GroupBox();
			this.txtComment = new System.Windows.Forms.TextBox();
			this.lblComment = new System.Windows.Forms.Label();
			this.lblReasonDate = new System.Windows.Forms.Label();
			this.dtReason = new System.Windows.Forms.DateTimePicker();
			this.cboReasonCode = new System.Windows.Forms.ComboBox();
			this.cboResponsibilityCode = new System.Windows.Forms.ComboBox();
			this.txtRefSequenceNum = new System.Windows.Forms.TextBox();
			this.lblRefSeqNum = new System.Windows.Forms.Label();
			this.txtRefItemNum = new System.Windows.Forms.TextBox();
			this.lblRefItemNum = new System.Windows.Forms.Label();
			this.txtRefSpacerNum = new System.Windows.Forms.TextBox();
			this.lblRefSpacerNum = new System.Windows.Forms.Label();
			this.lblRefOrderNum = new System.Windows.Forms.Label();
			this.lblResponsibilityCode = new System.Windows.Forms.Label();
			this.txtRefOrderNum = new System.Windows.Forms.TextBox();
			this.lblReasonCode = new System.Windows.Forms.Label();
			this.pnlPOData = new System.Windows.Forms.Panel();
			this.gbPOFields = new System.Windows.Forms.GroupBox();
			this.txtLocation = new System.Windows.Forms.TextBox();
			this.dpManuDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
			this.chkBranchWork = new System.Windows.Forms.CheckBox();
			this.lblManufDate = new System.Windows.Forms.Label();
			this.cbTaskID = new System.Windows.Forms.ComboBox();
			this.lblTaskID = new System.Windows.Forms.Label();
			this.txtQuantity = new System.Windows.Forms.TextBox();
			this.lblQuantity = new System.Windows.Forms.Label();
			this.lblLocation = new System.Windows.Forms.Label();
			this.txtPartNumber = new System.Windows.Forms.TextBox();
			this.lblPartNumber = new System.Windows.Forms.Label();
			this.gbSpecialInstructions = new System.Windows.Forms.GroupBox();
			this.lblSpecialInstructions = new System.Windows.Forms.Label();
			this.txtSpecialInstructions = new System.Windows.Forms.TextBox();
			this.pnlLineData = new System.Windows.Forms.Panel();
			this.flpType = new System.Windows.Forms.FlowLayoutPanel();
			this.chkTaxable = new System.Windows.Forms.CheckBox();
			this.chkDiscountable = new System.Windows.Forms.CheckBox();
			this.chkCommissionable = new System.Windows.Forms.CheckBox();
			this.chkPreFinished = new System.Windows.Forms.CheckBox();
			this.datePickerDeliveryDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
			this.lblDeliveryDate = new System.Windows.Forms.Label();
			this.gbRoughOpening = new System.Windows.Forms.GroupBox();
			this.txtRoughHeight = new System.Windows.Forms.TextBox();
			this.lblRoughHeight = new System.Windows.Forms.Label();
			this.txtRoughWidth = new System.Windows.Forms.TextBox();
			this.lblRoughWidth = new System.Windows.Forms.Label();
			this.gbPricing = new System.Windows.Forms.GroupBox();
			this.label2 = new System.Windows.Forms.Label();
			this.lblAppDiscountPercent = new System.Windows.Forms.Label();
			this.txtExtNetPrice = new System.Windows.Forms.TextBox();
			this.txtNetPrice = new System.Windows.Forms.TextBox();
			this.txtAppDiscount = new System.Windows.Forms.TextBox();
			this.lblExtNetPrice = new System.Windows.Forms.Label();
			this.txtEffDiscount = new System.Windows.Forms.TextBox();
			this.lblEffDiscount = new System.Windows.Forms.Label();
			this.lblNetPrice = new System.Windows.Forms.Label();
			this.lblAppDiscount = new System.Windows.Forms.Label();
			this.txtListPrice = new System.Windows.Forms.TextBox();
			this.lblListPrice = new System.Windows.Forms.Label();
			this.txtBookDate = new System.Windows.Forms.TextBox();
			this.lblBookDate = new System.Windows.Forms.Label();
			this.txtJambDepth = new System.Windows.Forms.TextBox();
			this.lblJambDepth = new System.Windows.Forms.Label();
			this.pnlBottom = new System.Windows.Forms.Panel();
			this.pnlInstallation = new System.Windows.Forms.Panel();
			this.grpInstallation = new System.Windows.Forms.GroupBox();
			this.txtInstallationCharge = new System.Windows.Forms.TextBox();
			this.lblInstallationCharge = new System.Windows.Forms.Label();
			this.cmbInstalledByManufacturer = new System.Windows.Forms.ComboBox();
			this.lblInstalledByManufacturer = new System.Windows.Forms.Label();
			this.ttValueAdd = new System.Windows.Forms.ToolTip(this.components);
			this.chkNotManufactured = new System.Windows.Forms.CheckBox();
			this.pnlManufacturing = new System.Windows.Forms.Panel();
			this.gbxManufacturing = new System.Windows.Forms.GroupBox();
			this.pnlProductType = new System.Windows.Forms.Panel();
			this.lblProductType = new System.Windows.Forms.Label();
			this.cboProductType = new System.Windows.Forms.ComboBox();
			this.pnlReorderFlag = new System.Windows.Forms.Panel();
			this.gbxReorder = new System.Windows.Forms.GroupBox();
			this.flpReorderFlag = new System.Windows.Forms.FlowLayoutPanel();
			this.chkReorderFlag = new System.Windows.Forms.CheckBox();
			this.btnReorderDetails = new System.Windows.Forms.Button();
			this.pnlDescription.SuspendLayout();
			this.pnlProjectInfo.SuspendLayout();
			this.pnlCodes.SuspendLayout();
			this.gbCodes.SuspendLayout();
			this.pnlPOData.SuspendLayout();
			this.gbPOFields.SuspendLayout();
			this.gbSpecialInstructions.SuspendLayout();
			this.pnlLineData.SuspendLayout();
			this.flpType.SuspendLayout();
			this.gbRoughOpening.SuspendLayout();
			this.gbPricing.SuspendLayout();
			this.pnlBottom.SuspendLayout();
			this.pnlInstallation.SuspendLayout();
			this.grpInstallation.SuspendLayout();
			this.pnlManufacturing.SuspendLayout();
			this.gbxManufacturing.SuspendLayout();
			this.pnlProductType.SuspendLayout();
			this.pnlReorderFlag.SuspendLayout();
			this.gbxReorder.SuspendLayout();
			this.flpReorderFlag.SuspendLayout();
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
			// lblAdjFactor
			// 
			resources.ApplyResources(this.lblAdjFactor, "lblAdjFactor");
			this.lblAdjFactor.Name = "lblAdjFactor";
			// 
			// txtAdjFactor
			// 
			resources.ApplyResources(this.txtAdjFactor, "txtAdjFactor");
			this.txtAdjFactor.Name = "txtAdjFactor";
			this.txtAdjFactor.TextChanged += new System.EventHandler(this.txtAdjFactor_TextChanged);
			this.txtAdjFactor.Validating += new System.ComponentModel.CancelEventHandler(this.txtAdjFactor_Validating);
			this.txtAdjFactor.Validated += new System.EventHandler(this.txtAdjFactor_Validated);
			// 
			// pnlDescription
			// 
			resources.ApplyResources(this.pnlDescription, "pnlDescription");
			this.pnlDescription.Controls.Add(this.txtDescription);
			this.pnlDescription.Controls.Add(this.lblDescription);
			this.pnlDescription.Name = "pnlDescription";
			// 
			// txtDescription
			// 
			resources.ApplyResources(this.txtDescription, "txtDescription");
			this.txtDescription.Name = "txtDescription";
			this.txtDescription.ReadOnly = true;
			this.txtDescription.TabStop = false;
			this.txtDescription.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblDescription
			// 
			resources.ApplyResources(this.lblDescription, "lblDescription");
			this.lblDescription.Name = "lblDescription";
			// 
			// pnlProjectInfo
			// 
			this.pnlProjectInfo.Controls.Add(this.txtCPRNumber);
			this.pnlProjectInfo.Controls.Add(this.lblCPRNumber);
			this.pnlProjectInfo.Controls.Add(this.cmbLocked);
			this.pnlProjectInfo.Controls.Add(this.lblLocked);
			this.pnlProjectInfo.Controls.Add(this.txtPONumber);
			this.pnlProjectInfo.Controls.Add(this.txtProjectName);
			this.pnlProjectInfo.Controls.Add(this.lblPONumber);
			this.pnlProjectInfo.Controls.Add(this.lblProjectName);
			resources.ApplyResources(this.pnlProjectInfo, "pnlProjectInfo");
			this.pnlProjectInfo.Name = "pnlProjectInfo";
			// 
			// txtCPRNumber
			// 
			resources.ApplyResources(this.txtCPRNumber, "txtCPRNumber");
			this.txtCPRNumber.Name = "txtCPRNumber";
			this.txtCPRNumber.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblCPRNumber
			// 
			resources.ApplyResources(this.lblCPRNumber, "lblCPRNumber");
			this.lblCPRNumber.Name = "lblCPRNumber";
			// 
			// cmbLocked
			// 
			this.cmbLocked.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbLocked.FormattingEnabled = true;
			resources.ApplyResources(this.cmbLocked, "cmbLocked");
			this.cmbLocked.Name = "cmbLocked";
			this.cmbLocked.SelectedIndexChanged += new System.EventHandler(this.cmbLockedSelIndexChanged);
			// 
			// lblLocked
			// 
			resources.ApplyResources(this.lblLocked, "lblLocked");
			this.lblLocked.Name = "lblLocked";
			// 
			// txtPONumber
			// 
			resources.ApplyResources(this.txtPONumber, "txtPONumber");
			this.txtPONumber.Name = "txtPONumber";
			this.txtPONumber.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// txtProjectName
			// 
			resources.ApplyResources(this.txtProjectName, "txtProjectName");
			this.txtProjectName.Name = "txtProjectName";
			this.txtProjectName.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblPONumber
			// 
			resources.ApplyResources(this.lblPONumber, "lblPONumber");
			this.lblPONumber.Name = "lblPONumber";
			// 
			// lblProjectName
			// 
			resources.ApplyResources(this.lblProjectName, "lblProjectName");
			this.lblProjectName.Name = "lblProjectName";
			// 
			// pnlCodes
			// 
			this.pnlCodes.Controls.Add(this.gbCodes);
			resources.ApplyResources(this.pnlCodes, "pnlCodes");
			this.pnlCodes.Name = "pnlCodes";
			// 
			// gbCodes
			// 
			this.gbCodes.Controls.Add(this.txtComment);
			this.gbCodes.Controls.Add(this.lblComment);
			this.gbCodes.Controls.Add(this.lblReasonDate);
			this.gbCodes.Controls.Add(this.dtReason);
			this.gbCodes.Controls.Add(this.cboReasonCode);
			this.gbCodes.Controls.Add(this.cboResponsibilityCode);
			this.gbCodes.Controls.Add(this.txtRefSequenceNum);
			this.gbCodes.Controls.Add(this.lblRefSeqNum);
			this.gbCodes.Controls.Add(this.txtRefItemNum);
			this.gbCodes.Controls.Add(this.lblRefItemNum);
			this.gbCodes.Controls.Add(this.txtRefSpacerNum);
			this.gbCodes.Controls.Add(this.lblRefSpacerNum);
			this.gbCodes.Controls.Add(this.lblRefOrderNum);
			this.gbCodes.Controls.Add(this.lblResponsibilityCode);
			this.gbCodes.Controls.Add(this.txtRefOrderNum);
			this.gbCodes.Controls.Add(this.lblReasonCode);
			resources.ApplyResources(this.gbCodes, "gbCodes");
			this.gbCodes.Name = "gbCodes";
			this.gbCodes.TabStop = false;
			// 
			// txtComment
			// 
			resources.ApplyResources(this.txtComment, "txtComment");
			this.txtComment.Name = "txtComment";
			this.txtComment.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblComment
			// 
			resources.ApplyResources(this.lblComment, "lblComment");
			this.lblComment.Name = "lblComment";
			// 
			// lblReasonDate
			// 
			resources.ApplyResources(this.lblReasonDate, "lblReasonDate");
			this.lblReasonDate.Name = "lblReasonDate";
			// 
			// dtReason
			// 
			this.dtReason.Format = System.Windows.Forms.DateTimePickerFormat.Short;
			resources.ApplyResources(this.dtReason, "dtReason");
			this.dtReason.Name = "dtReason";
			this.dtReason.ShowCheckBox = true;
			this.dtReason.ValueChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// cboReasonCode
			// 
			this.cboReasonCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboReasonCode.DropDownWidth = 365;
			this.cboReasonCode.FormattingEnabled = true;
			resources.ApplyResources(this.cboReasonCode, "cboReasonCode");
			this.cboReasonCode.Name = "cboReasonCode";
			this.cboReasonCode.SelectedIndexChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// cboResponsibilityCode
			// 
			this.cboResponsibilityCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboResponsibilityCode.FormattingEnabled = true;
			resources.ApplyResources(this.cboResponsibilityCode, "cboResponsibilityCode");
			this.cboResponsibilityCode.Name = "cboResponsibilityCode";
			this.cboResponsibilityCode.SelectedIndexChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// txtRefSequenceNum
			// 
			resources.ApplyResources(this.txtRefSequenceNum, "txtRefSequenceNum");
			this.txtRefSequenceNum.Name = "txtRefSequenceNum";
			this.txtRefSequenceNum.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblRefSeqNum
			// 
			resources.ApplyResources(this.lblRefSeqNum, "lblRefSeqNum");
			this.lblRefSeqNum.Name = "lblRefSeqNum";
			// 
			// txtRefItemNum
			// 
			resources.ApplyResources(this.txtRefItemNum, "txtRefItemNum");
			this.txtRefItemNum.Name = "txtRefItemNum";
			this.txtRefItemNum.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblRefItemNum
			// 
			resources.ApplyResources(this.lblRefItemNum, "lblRefItemNum");
			this.lblRefItemNum.Name = "lblRefItemNum";
			// 
			// txtRefSpacerNum
			// 
			resources.ApplyResources(this.txtRefSpacerNum, "txtRefSpacerNum");
			this.txtRefSpacerNum.Name = "txtRefSpacerNum";
			this.txtRefSpacerNum.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblRefSpacerNum
			// 
			resources.ApplyResources(this.lblRefSpacerNum, "lblRefSpacerNum");
			this.lblRefSpacerNum.Name = "lblRefSpacerNum";
			// 
			// lblRefOrderNum
			// 
			resources.ApplyResources(this.lblRefOrderNum, "lblRefOrderNum");
			this.lblRefOrderNum.Name = "lblRefOrderNum";
			// 
			// lblResponsibilityCode
			// 
			resources.ApplyResources(this.lblResponsibilityCode, "lblResponsibilityCode");
			this.lblResponsibilityCode.Name = "lblResponsibilityCode";
			// 
			// txtRefOrderNum
			// 
			resources.ApplyResources(this.txtRefOrderNum, "txtRefOrderNum");
			this.txtRefOrderNum.Name = "txtRefOrderNum";
			this.txtRefOrderNum.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblReasonCode
			// 
			resources.ApplyResources(this.lblReasonCode, "lblReasonCode");
			this.lblReasonCode.Name = "lblReasonCode";
			// 
			// pnlPOData
			// 
			this.pnlPOData.BackColor = System.Drawing.SystemColors.Control;
			this.pnlPOData.Controls.Add(this.gbPOFields);
			resources.ApplyResources(this.pnlPOData, "pnlPOData");
			this.pnlPOData.Name = "pnlPOData";
			// 
			// gbPOFields
			// 
			this.gbPOFields.Controls.Add(this.txtLocation);
			this.gbPOFields.Controls.Add(this.dpManuDate);
			this.gbPOFields.Controls.Add(this.chkBranchWork);
			this.gbPOFields.Controls.Add(this.lblManufDate);
			this.gbPOFields.Controls.Add(this.cbTaskID);
			this.gbPOFields.Controls.Add(this.lblTaskID);
			this.gbPOFields.Controls.Add(this.txtQuantity);
			this.gbPOFields.Controls.Add(this.lblQuantity);
			this.gbPOFields.Controls.Add(this.lblLocation);
			this.gbPOFields.Controls.Add(this.txtPartNumber);
			this.gbPOFields.Controls.Add(this.lblPartNumber);
			this.gbPOFields.Controls.Add(this.gbSpecialInstructions);
			resources.ApplyResources(this.gbPOFields, "gbPOFields");
			this.gbPOFields.Name = "gbPOFields";
			this.gbPOFields.TabStop = false;
			// 
			// txtLocation
			// 
			resources.ApplyResources(this.txtLocation, "txtLocation");
			this.txtLocation.Name = "txtLocation";
			this.txtLocation.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// dpManuDate
			// 
			resources.ApplyResources(this.dpManuDate, "dpManuDate");
			this.dpManuDate.LockExcludedDays = true;
			this.dpManuDate.Name = "dpManuDate";
			this.dpManuDate.Value = new System.DateTime(0L);
			this.dpManuDate.DateChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// chkBranchWork
			// 
			resources.ApplyResources(this.chkBranchWork, "chkBranchWork");
			this.chkBranchWork.Name = "chkBranchWork";
			this.chkBranchWork.UseVisualStyleBackColor = true;
			this.chkBranchWork.CheckedChanged += new System.EventHandler(this.chkBranchWork_CheckedChanged);
			// 
			// lblManufDate
			// 
			resources.ApplyResources(this.lblManufDate, "lblManufDate");
			this.lblManufDate.Name = "lblManufDate";
			// 
			// cbTaskID
			// 
			this.cbTaskID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbTaskID.FormattingEnabled = true;
			resources.ApplyResources(this.cbTaskID, "cbTaskID");
			this.cbTaskID.Name = "cbTaskID";
			this.cbTaskID.SelectedIndexChanged += new System.EventHandler(this.cbTaskIDSelIndexChanged);
			// 
			// lblTaskID
			// 
			resources.ApplyResources(this.lblTaskID, "lblTaskID");
			this.lblTaskID.Name = "lblTaskID";
			// 
			// txtQuantity
			// 
			resources.ApplyResources(this.txtQuantity, "txtQuantity");
			this.txtQuantity.Name = "txtQuantity";
			this.txtQuantity.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			this.txtQuantity.Validating += new System.ComponentModel.CancelEventHandler(this.txtQuantity_Validating);
			// 
			// lblQuantity
			// 
			resources.ApplyResources(this.lblQuantity, "lblQuantity");
			this.lblQuantity.Name = "lblQuantity";
			// 
			// lblLocation
			// 
			resources.ApplyResources(this.lblLocation, "lblLocation");
			this.lblLocation.Name = "lblLocation";
			// 
			// txtPartNumber
			// 
			resources.ApplyResources(this.txtPartNumber, "txtPartNumber");
			this.txtPartNumber.Name = "txtPartNumber";
			this.txtPartNumber.ReadOnly = true;
			this.txtPartNumber.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblPartNumber
			// 
			resources.ApplyResources(this.lblPartNumber, "lblPartNumber");
			this.lblPartNumber.Name = "lblPartNumber";
			// 
			// gbSpecialInstructions
			// 
			this.gbSpecialInstructions.Controls.Add(this.lblSpecialInstructions);
			this.gbSpecialInstructions.Controls.Add(this.txtSpecialInstructions);
			resources.ApplyResources(this.gbSpecialInstructions, "gbSpecialInstructions");
			this.gbSpecialInstructions.Name = "gbSpecialInstructions";
			this.gbSpecialInstructions.TabStop = false;
			// 
			// lblSpecialInstructions
			// 
			resources.ApplyResources(this.lblSpecialInstructions, "lblSpecialInstructions");
			this.lblSpecialInstructions.Name = "lblSpecialInstructions";
			// 
			// txtSpecialInstructions
			// 
			resources.ApplyResources(this.txtSpecialInstructions, "txtSpecialInstructions");
			this.txtSpecialInstructions.Name = "txtSpecialInstructions";
			this.txtSpecialInstructions.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// pnlLineData
			// 
			this.pnlLineData.BackColor = System.Drawing.SystemColors.Control;
			this.pnlLineData.Controls.Add(this.flpType);
			this.pnlLineData.Controls.Add(this.datePickerDeliveryDate);
			this.pnlLineData.Controls.Add(this.lblDeliveryDate);
			this.pnlLineData.Controls.Add(this.gbRoughOpening);
			this.pnlLineData.Controls.Add(this.gbPricing);
			this.pnlLineData.Controls.Add(this.txtBookDate);
			this.pnlLineData.Controls.Add(this.lblBookDate);
			this.pnlLineData.Controls.Add(this.txtJambDepth);
			this.pnlLineData.Controls.Add(this.lblJambDepth);
			resources.ApplyResources(this.pnlLineData, "pnlLineData");
			this.pnlLineData.Name = "pnlLineData";
			// 
			// flpType
			// 
			this.flpType.Controls.Add(this.chkTaxable);
			this.flpType.Controls.Add(this.chkDiscountable);
			this.flpType.Controls.Add(this.chkCommissionable);
			this.flpType.Controls.Add(this.chkPreFinished);
			resources.ApplyResources(this.flpType, "flpType");
			this.flpType.Name = "flpType";
			// 
			// chkTaxable
			// 
			resources.ApplyResources(this.chkTaxable, "chkTaxable");
			this.chkTaxable.Name = "chkTaxable";
			this.ttValueAdd.SetToolTip(this.chkTaxable, resources.GetString("chkTaxable.ToolTip"));
			this.chkTaxable.UseVisualStyleBackColor = true;
			this.chkTaxable.CheckStateChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// chkDiscountable
			// 
			resources.ApplyResources(this.chkDiscountable, "chkDiscountable");
			this.chkDiscountable.Name = "chkDiscountable";
			this.ttValueAdd.SetToolTip(this.chkDiscountable, resources.GetString("chkDiscountable.ToolTip"));
			this.chkDiscountable.UseVisualStyleBackColor = true;
			this.chkDiscountable.CheckedChanged += new System.EventHandler(this.chkDiscountable_CheckedChanged);
			// 
			// chkCommissionable
			// 
			resources.ApplyResources(this.chkCommissionable, "chkCommissionable");
			this.chkCommissionable.Name = "chkCommissionable";
			this.ttValueAdd.SetToolTip(this.chkCommissionable, resources.GetString("chkCommissionable.ToolTip"));
			this.chkCommissionable.UseVisualStyleBackColor = true;
			this.chkCommissionable.CheckedChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// chkPreFinished
			// 
			resources.ApplyResources(this.chkPreFinished, "chkPreFinished");
			this.chkPreFinished.Name = "chkPreFinished";
			this.ttValueAdd.SetToolTip(this.chkPreFinished, resources.GetString("chkPreFinished.ToolTip"));
			this.chkPreFinished.UseVisualStyleBackColor = true;
			this.chkPreFinished.CheckedChanged += new System.EventHandler(this.chkPrefinished_CheckChanged);
			// 
			// datePickerDeliveryDate
			// 
			resources.ApplyResources(this.datePickerDeliveryDate, "datePickerDeliveryDate");
			this.datePickerDeliveryDate.LockExcludedDays = true;
			this.datePickerDeliveryDate.Name = "datePickerDeliveryDate";
			this.datePickerDeliveryDate.Value = new System.DateTime(2007, 1, 2, 0, 0, 0, 0);
			this.datePickerDeliveryDate.DateChanged += new System.EventHandler(this.datePickerDeliveryDate_DateChanged);
			// 
			// lblDeliveryDate
			// 
			resources.ApplyResources(this.lblDeliveryDate, "lblDeliveryDate");
			this.lblDeliveryDate.Name = "lblDeliveryDate";
			// 
			// gbRoughOpening
			// 
			this.gbRoughOpening.Controls.Add(this.txtRoughHeight);
			this.gbRoughOpening.Controls.Add(this.lblRoughHeight);
			this.gbRoughOpening.Controls.Add(this.txtRoughWidth);
			this.gbRoughOpening.Controls.Add(this.lblRoughWidth);
			resources.ApplyResources(this.gbRoughOpening, "gbRoughOpening");
			this.gbRoughOpening.Name = "gbRoughOpening";
			this.gbRoughOpening.TabStop = false;
			// 
			// txtRoughHeight
			// 
			resources.ApplyResources(this.txtRoughHeight, "txtRoughHeight");
			this.txtRoughHeight.Name = "txtRoughHeight";
			this.txtRoughHeight.ReadOnly = true;
			this.txtRoughHeight.TabStop = false;
			this.txtRoughHeight.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblRoughHeight
			// 
			resources.ApplyResources(this.lblRoughHeight, "lblRoughHeight");
			this.lblRoughHeight.Name = "lblRoughHeight";
			// 
			// txtRoughWidth
			// 
			resources.ApplyResources(this.txtRoughWidth, "txtRoughWidth");
			this.txtRoughWidth.Name = "txtRoughWidth";
			this.txtRoughWidth.ReadOnly = true;
			this.txtRoughWidth.TabStop = false;
			this.txtRoughWidth.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblRoughWidth
			// 
			resources.ApplyResources(this.lblRoughWidth, "lblRoughWidth");
			this.lblRoughWidth.Name = "lblRoughWidth";
			// 
			// gbPricing
			// 
			this.gbPricing.Controls.Add(this.label2);
			this.gbPricing.Controls.Add(this.lblAppDiscountPercent);
			this.gbPricing.Controls.Add(this.txtExtNetPrice);
			this.gbPricing.Controls.Add(this.txtNetPrice);
			this.gbPricing.Controls.Add(this.txtAppDiscount);
			this.gbPricing.Controls.Add(this.lblExtNetPrice);
			this.gbPricing.Controls.Add(this.txtEffDiscount);
			this.gbPricing.Controls.Add(this.lblEffDiscount);
			this.gbPricing.Controls.Add(this.lblNetPrice);
			this.gbPricing.Controls.Add(this.lblAppDiscount);
			this.gbPricing.Controls.Add(this.txtListPrice);
			this.gbPricing.Controls.Add(this.lblListPrice);
			resources.ApplyResources(this.gbPricing, "gbPricing");
			this.gbPricing.Name = "gbPricing";
			this.gbPricing.TabStop = false;
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// lblAppDiscountPercent
			// 
			resources.ApplyResources(this.lblAppDiscountPercent, "lblAppDiscountPercent");
			this.lblAppDiscountPercent.Name = "lblAppDiscountPercent";
			// 
			// txtExtNetPrice
			// 
			resources.ApplyResources(this.txtExtNetPrice, "txtExtNetPrice");
			this.txtExtNetPrice.Name = "txtExtNetPrice";
			this.txtExtNetPrice.ReadOnly = true;
			this.txtExtNetPrice.TabStop = false;
			this.txtExtNetPrice.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// txtNetPrice
			// 
			resources.ApplyResources(this.txtNetPrice, "txtNetPrice");
			this.txtNetPrice.Name = "txtNetPrice";
			this.txtNetPrice.Leave += new System.EventHandler(this.txtNetPrice_Leave);
			this.txtNetPrice.Validating += new System.ComponentModel.CancelEventHandler(this.txtNetPrice_Validating);
			this.txtNetPrice.Validated += new System.EventHandler(this.txtNetPrice_Validated);
			// 
			// txtAppDiscount
			// 
			resources.ApplyResources(this.txtAppDiscount, "txtAppDiscount");
			this.txtAppDiscount.Name = "txtAppDiscount";
			this.txtAppDiscount.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			this.txtAppDiscount.Leave += new System.EventHandler(this.txtDiscount_Leave);
			this.txtAppDiscount.Validated += new System.EventHandler(this.txtDiscount_Validated);
			// 
			// lblExtNetPrice
			// 
			resources.ApplyResources(this.lblExtNetPrice, "lblExtNetPrice");
			this.lblExtNetPrice.Name = "lblExtNetPrice";
			// 
			// txtEffDiscount
			// 
			this.txtEffDiscount.BackColor = System.Drawing.SystemColors.Control;
			resources.ApplyResources(this.txtEffDiscount, "txtEffDiscount");
			this.txtEffDiscount.Name = "txtEffDiscount";
			this.txtEffDiscount.ReadOnly = true;
			this.txtEffDiscount.TabStop = false;
			this.txtEffDiscount.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			this.txtEffDiscount.Leave += new System.EventHandler(this.txtDiscount_Leave);
			this.txtEffDiscount.Validated += new System.EventHandler(this.txtDiscount_Validated);
			// 
			// lblEffDiscount
			// 
			resources.ApplyResources(this.lblEffDiscount, "lblEffDiscount");
			this.lblEffDiscount.Name = "lblEffDiscount";
			// 
			// lblNetPrice
			// 
			resources.ApplyResources(this.lblNetPrice, "lblNetPrice");
			this.lblNetPrice.Name = "lblNetPrice";
			// 
			// lblAppDiscount
			// 
			resources.ApplyResources(this.lblAppDiscount, "lblAppDiscount");
			this.lblAppDiscount.Name = "lblAppDiscount";
			// 
			// txtListPrice
			// 
			resources.ApplyResources(this.txtListPrice, "txtListPrice");
			this.txtListPrice.Name = "txtListPrice";
			this.txtListPrice.ReadOnly = true;
			this.txtListPrice.TabStop = false;
			this.txtListPrice.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblListPrice
			// 
			resources.ApplyResources(this.lblListPrice, "lblListPrice");
			this.lblListPrice.Name = "lblListPrice";
			// 
			// txtBookDate
			// 
			resources.ApplyResources(this.txtBookDate, "txtBookDate");
			this.txtBookDate.Name = "txtBookDate";
			this.txtBookDate.ReadOnly = true;
			this.txtBookDate.TabStop = false;
			this.txtBookDate.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// lblBookDate
			// 
			resources.ApplyResources(this.lblBookDate, "lblBookDate");
			this.lblBookDate.Name = "lblBookDate";
			// 
			// txtJambDepth
			// 
			resources.ApplyResources(this.txtJambDepth, "txtJambDepth");
			this.txtJambDepth.Name = "txtJambDepth";
			this.txtJambDepth.TextChanged += new System.EventHandler(this.SomeInfoChanged);
			this.txtJambDepth.Leave += new System.EventHandler(this.txtJambDepth_Validated);
			// 
			// lblJambDepth
			// 
			resources.ApplyResources(this.lblJambDepth, "lblJambDepth");
			this.lblJambDepth.Name = "lblJambDepth";
			// 
			// pnlBottom
			// 
			this.pnlBottom.Controls.Add(this.lblAdjFactor);
			this.pnlBottom.Controls.Add(this.txtAdjFactor);
			this.pnlBottom.Controls.Add(this.btnCancel);
			this.pnlBottom.Controls.Add(this.btnAccept);
			resources.ApplyResources(this.pnlBottom, "pnlBottom");
			this.pnlBottom.Name = "pnlBottom";
			// 
			// pnlInstallation
			// 
			this.pnlInstallation.Controls.Add(this.grpInstallation);
			resources.ApplyResources(this.pnlInstallation, "pnlInstallation");
			this.pnlInstallation.Name = "pnlInstallation";
			// 
			// grpInstallation
			// 
			this.grpInstallation.Controls.Add(this.txtInstallationCharge);
			this.grpInstallation.Controls.Add(this.lblInstallationCharge);
			this.grpInstallation.Controls.Add(this.cmbInstalledByManufacturer);
			this.grpInstallation.Controls.Add(this.lblInstalledByManufacturer);
			resources.ApplyResources(this.grpInstallation, "grpInstallation");
			this.grpInstallation.Name = "grpInstallation";
			this.grpInstallation.TabStop = false;
			// 
			// txtInstallationCharge
			// 
			resources.ApplyResources(this.txtInstallationCharge, "txtInstallationCharge");
			this.txtInstallationCharge.Name = "txtInstallationCharge";
			this.txtInstallationCharge.ReadOnly = true;
			// 
			// lblInstallationCharge
			// 
			resources.ApplyResources(this.lblInstallationCharge, "lblInstallationCharge");
			this.lblInstallationCharge.Name = "lblInstallationCharge";
			// 
			// cmbInstalledByManufacturer
			// 
			this.cmbInstalledByManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbInstalledByManufacturer.FormattingEnabled = true;
			this.cmbInstalledByManufacturer.Items.AddRange(new object[] {
			resources.GetString("cmbInstalledByManufacturer.Items"),
			resources.GetString("cmbInstalledByManufacturer.Items1")});
			resources.ApplyResources(this.cmbInstalledByManufacturer, "cmbInstalledByManufacturer");
			this.cmbInstalledByManufacturer.Name = "cmbInstalledByManufacturer";
			this.cmbInstalledByManufacturer.SelectedIndexChanged += new System.EventHandler(this.cmbInstalledByManufacturer_SelectedIndexChanged);
			// 
			// lblInstalledByManufacturer
			// 
			resources.ApplyResources(this.lblInstalledByManufacturer, "lblInstalledByManufacturer");
			this.lblInstalledByManufacturer.Name = "lblInstalledByManufacturer";
			// 
			// ttValueAdd
			// 
			this.ttValueAdd.Active = false;
			// 
			// chkNotManufactured
			// 
			resources.ApplyResources(this.chkNotManufactured, "chkNotManufactured");
			this.chkNotManufactured.Name = "chkNotManufactured";
			this.ttValueAdd.SetToolTip(this.chkNotManufactured, resources.GetString("chkNotManufactured.ToolTip"));
			this.chkNotManufactured.UseVisualStyleBackColor = true;
			this.chkNotManufactured.CheckedChanged += new System.EventHandler(this.SomeInfoChanged);
			// 
			// pnlManufacturing
			// 
			this.pnlManufacturing.Controls.Add(this.gbxManufacturing);
			resources.ApplyResources(this.pnlManufacturing, "pnlManufacturing");
			this.pnlManufacturing.Name = "pnlManufacturing";
			// 
			// gbxManufacturing
			// 
			resources.ApplyResources(this.gbxManufacturing, "gbxManufacturing");
			this.gbxManufacturing.Controls.Add(this.chkNotManufactured);
			this.gbxManufacturing.Name = "gbxManufacturing";
			this.gbxManufacturing.TabStop = false;
			// 
			// pnlProductType
			// 
			this.pnlProductType.Controls.Add(this.lblProductType);
			this.pnlProductType.Controls.Add(this.cboProductType);
			resources.ApplyResources(this.pnlProductType, "pnlProductType");
			this.pnlProductType.Name = "pnlProductType";
			// 
			// lblProductType
			// 
			resources.ApplyResources(this.lblProductType, "lblProductType");
			this.lblProductType.Name = "lblProductType";
			// 
			// cboProductType
			// 
			this.cboProductType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboProductType.FormattingEnabled = true;
			resources.ApplyResources(this.cboProductType, "cboProductType");
			this.cboProductType.Name = "cboProductType";
			this.cboProductType.SelectionChangeCommitted += new System.EventHandler(this.SomeInfoChanged);
			// 
			// pnlReorderFlag
			// 
			this.pnlReorderFlag.Controls.Add(this.gbxReorder);
			resources.ApplyResources(this.pnlReorderFlag, "pnlReorderFlag");
			this.pnlReorderFlag.Name = "pnlReorderFlag";
			// 
			// gbxReorder
			// 
			this.gbxReorder.Controls.Add(this.flpReorderFlag);
			resources.ApplyResources(this.gbxReorder, "gbxReorder");
			this.gbxReorder.Name = "gbxReorder";
			this.gbxReorder.TabStop = false;
			// 
			// flpReorderFlag
			// 
			this.flpReorderFlag.Controls.Add(this.chkReorderFlag);
			this.flpReorderFlag.Controls.Add(this.btnReorderDetails);
			resources.ApplyResources(this.flpReorderFlag, "flpReorderFlag");
			this.flpReorderFlag.Name = "flpReorderFlag";
			// 
			// chkReorderFlag
			// 
			resources.ApplyResources(this.chkReorderFlag, "chkReorderFlag");
			this.chkReorderFlag.Name = "chkReorderFlag";
			this.chkReorderFlag.UseVisualStyleBackColor = true;
			this.chkReorderFlag.CheckedChanged += new System.EventHandler(this.chkReorderFlag_CheckedChanged);
			// 
			// btnReorderDetails
			// 
			resources.ApplyResources(this.btnReorderDetails, "btnReorderDetails");
			this.btnReorderDetails.Name = "btnReorderDetails";
			this.btnReorderDetails.UseVisualStyleBackColor = true;
			this.btnReorderDetails.Click += new System.EventHandler(this.btnReorderDetails_Click);
			// 
			// LineItemInfo
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.SystemColors.Control;
			this.Controls.Add(this.pnlPOData);
			this.Controls.Add(this.pnlInstallation);
			this.Controls.Add(this.pnlManufacturing);
			this.Controls.Add(this.pnlReorderFlag);
			this.Controls.Add(this.pnlBottom);
			this.Controls.Add(this.pnlLineData);
			this.Controls.Add(this.pnlCodes);
			this.Controls.Add(this.pnlProductType);
			this.Controls.Add(this.pnlProjectInfo);
			this.Controls.Add(this.pnlDescription);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LineItemInfo";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.LineItemInfo_Load);
			this.pnlDescription.ResumeLayout(false);
			this.pnlDescription.PerformLayout();
			this.pnlProjectInfo.ResumeLayout(false);
			this.pnlProjectInfo.PerformLayout();
			this.pnlCodes.ResumeLayout(false);
			this.gbCodes.ResumeLayout(false);
			this.gbCodes.PerformLayout();
			this.pnlPOData.ResumeLayout(false);
			this.gbPOFields.ResumeLayout(false);
			this.gbPOFields.PerformLayout();
			this.gbSpecialInstructions.ResumeLayout(false);
			this.gbSpecialInstructions.PerformLayout();
			this.pnlLineData.ResumeLayout(false);
			this.pnlLineData.PerformLayout();
			this.flpType.ResumeLayout(false);
			this.flpType.PerformLayout();
			this.gbRoughOpening.ResumeLayout(false);
			this.gbRoughOpening.PerformLayout();
			this.gbPricing.ResumeLayout(false);
			this.gbPricing.PerformLayout();
			this.pnlBottom.ResumeLayout(false);
			this.pnlBottom.PerformLayout();
			this.pnlInstallation.ResumeLayout(false);
			this.grpInstallation.ResumeLayout(false);
			this.grpInstallation.PerformLayout();
			this.pnlManufacturing.ResumeLayout(false);
			this.gbxManufacturing.ResumeLayout(false);
			this.gbxManufacturing.PerformLayout();
			this.pnlProductType.ResumeLayout(false);
			this.pnlProductType.PerformLayout();
			this.pnlReorderFlag.ResumeLayout(false);
			this.gbxReorder.ResumeLayout(false);
			this.flpReorderFlag.ResumeLayout(false);
			this.flpReorderFlag.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

    }
}
