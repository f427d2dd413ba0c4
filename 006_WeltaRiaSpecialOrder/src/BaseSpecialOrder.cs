#region Namespace Imports
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Linq;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;
using System.Diagnostics;
using System.IO;
using System.Reflection;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl.Primes;
using ZALDETIA.PriceMods;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.User;
using ZALDETIA.InventoryManager;
using ZALDETIA.InventoryManager.CommonLibrary;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using ZALDETIA.SchedulerNET;
using ZALDETIA.GeneralUI;
using ConfiguratorStruct = ZALDETIA.CommonLibrary.ConfiguratorStruct;
#endregion

namespace WeltaRia.SpecialOrder
{
    /// <summary>
    /// Special Order Form (displays to a user when they are doing a special order)
    /// </summary>
    public partial class BaseSpecialOrder : System.Windows.Forms.Form, ICustomProcess, ICustomProcessForOrdering
    {
        /// <summary>
        /// The line item being edited. EditUnit may swap it for the matching object from the
        /// reconfigured master, and UpdateLineItemMaster writes it back into the master's tree by
        /// LineItemID, so other code should read it through the LineItem property after the form
        /// closes.
        /// </summary>
        private clsLineItem m_oLI;
        /// <summary>
        /// Master that owns the line; it is passed by ref into the configurator in EditUnit, so
        /// after an edit this field can point at the object the configurator returned.
        /// </summary>
        private clsLineItemMaster m_oLIM;
        /// <summary>
        /// Quote of the line; Initialize reads its ClientID, QuotationID, number and workflow
        /// tasks, and later code reads its status, attachments and assignment fields.
        /// </summary>
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Other lines of the same master that have silent-process tasks; their special-order
        /// fields are overwritten from m_oLI on each save and new workflow tasks are created for
        /// them in ProcessEditedLineItems.
        /// </summary>
        List<clsLineItem> m_oSilentlyProcessingLIs;
        /// <summary>
        /// Copy of the quote's attachments taken the first time the attachments dialog is opened
        /// from a quote; OnFormClosing restores it when the form is cancelled, and it stays null if
        /// the dialog was never opened.
        /// </summary>
        QuoteAttachmentList m_oOriginalQuoteAttachments;
        /// <summary>
        /// Dynamic step for the selected status; Initialize sets it from the caller and
        /// comboStatusChanged replaces it whenever the dynamic status selection changes.
        /// GetDataDynamic reads its TargetStatus and FinalStep.
        /// </summary>
        private CustomProcessStepDynamic m_oCurrentStepDynamic;
        /// <summary>
        /// Fixed custom process step; GetData reads its TargetStatus and FinalStep in the
        /// non-dynamic path, and Initialize disables saving when it is null outside the workflow
        /// and dynamic modes.
        /// </summary>
        private CustomProcessStep m_oCurrentStep;
        /// <summary>
        /// Configuration whose Steps fill the status combo in fixed-step mode and whose
        /// DynamicSteps are searched by GetCustomProcessStepDynamic.
        /// </summary>
        private CustomProcessConfiguration m_oCPC;
        /// <summary>
        /// Form state flags. m_bLoading suppresses the status-combo handler while the list is
        /// rebuilt or preselected; m_bUpdateQuoteStatus is raised when no line still needs
        /// engineering and is read by the caller; m_bEngineeringStarted and m_bEngineeringComplete
        /// are derived from workflow tasks in LoadStatusList.
        /// </summary>
        bool m_bEditUnitOnly,
            m_bLoading,
            m_bUpdateQuoteStatus,
            m_bUseDynamicSpecialOrderStatus,
            m_UseDynamicDirectEntry = true,
            m_bFromQuote = true,
            m_bQuoteOrdered = false,
            m_bEnableCustomProcessWF,
            m_bEngineeringStarted = false,
            m_bEngineeringComplete = false;

        /// <summary>
        /// The quote's workflow task list; LoadStatusList scans it for this line's re-special-order
        /// tasks.
        /// </summary>
        private QuoteTaskList m_alWFProcessTasks;
        /// <summary>
        /// Workflow task the user is working on; LoadData picks the first pending or ready task,
        /// Advance completes it, and RunCancelEngineering falls back to the first task of this line
        /// when it is still null.
        /// </summary>
        private QuoteTask m_oCurrentTask;

        /// <summary>
        /// Identifiers cached in Initialize; m_gQuoteID is what GetData uses to update the quote
        /// status on the server when no quote object is held.
        /// </summary>
        private Guid m_gLineItemMasterID,
            m_gClientID,
            m_gQuoteID,
            m_gQuoteUserID;

        private string m_sQuoteNumber;
        /// <summary>
        /// Zipped bytes of the current attachment, or null for none; it is only written onto the
        /// line item when GetData or GetDataDynamic runs for a special-order unit.
        /// </summary>
        private byte[] m_btAttachment;
        /// <summary>
        /// Multicast callback given the quotation ID when the quote becomes ready to order; built
        /// up through AddEventOnQuoteReadyForOrder.
        /// </summary>
        private OnQuoteReadyForOrder m_oOrderDelegate;
        /// <summary>
        /// Position of the Advance button captured at the end of the layout work in Initialize.
        /// </summary>
        private int m_iXForSaveButton;
        /// <summary>
        /// Width of the Advance button captured in Initialize; comboApproval_SelectedIndexChanged
        /// restores it before possibly widening the button for a longer caption.
        /// </summary>
        private int m_iWidthForSaveButton;
        /// <summary>
        /// Icon shown in the picture box when the line has a special drawing; loaded once from the
        /// Images folder next to the assembly.
        /// </summary>
        private Image m_imgHaveSpecialDrawing;
        /// <summary>
        /// Held in a field while the BOM viewer is open so the part-search handler can push its
        /// result into it; cleared after the viewer is disposed.
        /// </summary>
        private ZALDETIA.CommonLibrary.MultilevelBomViewer m_oViewer;
        /// <summary>
        /// True when the line item is not found among the master's lines; the form then only lets
        /// the unit be viewed and disables saving.
        /// </summary>
        private bool m_bReadOnly;
        /// <summary>
        /// Set by the text-change handlers and by an accepted attachments dialog, cleared at the
        /// end of LoadData; butEdit_Click uses it to offer saving before the configurator opens.
        /// </summary>
        private bool m_bQuoteDirty;
        /// <summary>
        /// All workflow groups, indexed by GroupID in LoadData to check whether the user may
        /// advance the current task.
        /// </summary>
        private ZALDETIA.CommonLibrary.WorkflowGroupList m_alGroups;

        /// <summary>
        /// Raised by RunCancelEngineering once for the current task and once for each parallel
        /// silent task of the same master.
        /// </summary>
        public event WorkflowEventHandler CancelEngineering;

        /// <summary>
        /// Raised by Advance in workflow mode; the handler reports back through TaskCompleted and
        /// EngineeringCompleted on the event arguments.
        /// </summary>
        public event ZALDETIA.CommonLibrary.WorkflowEventHandler CompleteCustomTask;

        #region Property Implementation - ICustomProcessForOrdering
        /// <summary>
        /// Handlers are combined with +=, so several callers can subscribe; btnAdvance_Click
        /// invokes the combined delegate directly, so one must be registered before the ordering
        /// path can run.
        /// </summary>
        void ICustomProcessForOrdering.AddEventOnQuoteReadyForOrder(OnQuoteReadyForOrder oOrderDelegate)
        {
            m_oOrderDelegate += oOrderDelegate;
        }
        #endregion

        /// <summary>
        /// Constructor
        /// </summary>
        public BaseSpecialOrder()
        {
            // InitializeComponent creates every control, so it must run before Initialize, which
            // sets their text, visibility and enabled state.
            InitializeComponent();
            m_bQuoteOrdered = false;
        }
        /// <summary>
        /// Hook object supplied to Initialize; its methods are called after load, before and after
        /// unit edits, before pricing updates, around margin updates and for the first external
        /// program button.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Initialize the Special Order form
        /// </summary>
        /// <param name="appObject">Paradigm Application Object</param>
        /// <param name="LI">Line Item that's special</param>
        /// <param name="LineItemMasterID">GUID of the Line Item Master</param>
        /// <param name="LineItemNumber">Proper Line Item Number</param>
        /// <param name="QuoteNumber">Quote Number</param>
        /// <param name="ClientID">GUID of the Client ID</param>
        /// <param name="QuoteID">GUID of the Quote ID</param>
        /// <param name="QuoteUserID">GUID of the user on the Quote</param>
        /// <param name="CurrentStep">Current Process Step in the custom process</param>
        /// <param name="EditUnitOnly">Bolean value if just editing</param>
        public void Initialize(clsApplicationObject appObject, clsLineItem LI, Guid LineItemMasterID, string LineItemNumber, string QuoteNumber, Guid ClientID, Guid QuoteID, Guid QuoteUserID, CustomProcessStep CurrentStep, CustomProcessConfiguration cpc, bool EditUnitOnly, ref clsLineItemMaster LineItemMaster, clsQuotation Quote, CustomProcessStepDynamic CurrentStepDynamic, WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints)
        {
            // This overload stores the step objects and configuration that the shorter overload
            // does not take, then hands off to it.
            m_oCurrentStepDynamic = CurrentStepDynamic;
            m_oCurrentStep = CurrentStep;
            m_oCPC = cpc;

            // Without a quote the form is treated as not opened from a quote; that flag is passed
            // on as fromQuote and later chooses whether workflow info is saved directly.
            if (Quote == null) m_bFromQuote = false;

            Initialize(appObject, Quote, ref LineItemMaster, LI, EditUnitOnly, ProgrammingPoints, m_bFromQuote);
        }

        /// <summary>
        /// Main setup. When called directly, m_oCurrentStep, m_oCurrentStepDynamic and m_oCPC keep
        /// whatever they already hold (null on a new form), and the fixed-step status list and
        /// save-button check depend on them.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, clsQuotation oQuote, ref clsLineItemMaster oLineItemMaster, clsLineItem oLineItem, bool EditUnitOnly, WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints, bool fromQuote)
        {
            m_oProgrammingPoints = ProgrammingPoints;
            m_oAppObject = appObject;
            this.Icon = appObject.AppConfig.ApplicationIconActual;
            m_oQuote = oQuote;
            m_oLIM = oLineItemMaster;
            m_oLI = oLineItem;
            // Rebuilt on every Initialize: each line of the master that already has a
            // silent-process task in the quote's workflow is collected, including the edited line
            // itself if it has one.
            m_oSilentlyProcessingLIs = new List<clsLineItem>();  // LineItems that are silently processing ex: engineering requirment

            foreach (clsLineItem oLI in m_oLIM.LineItems)
            {
                if (m_oQuote.QuoteWFInfo.Tasks.Cast<QuoteTask>().FirstOrDefault(x => x.LineItemID == oLI.LineItemID && x.IsSilentProcess) != null)
                {
                    m_oSilentlyProcessingLIs.Add(oLI);
                }
            }

            m_gLineItemMasterID = oLineItemMaster.LineItemMasterID;
            m_gClientID = oQuote.ClientID;
            m_gQuoteID = oQuote.QuotationID;
            m_sQuoteNumber = oQuote.QuoteNumber;
            // The quote user ID comes from the logged-in user, not from the quote.
            m_gQuoteUserID = appObject.User.UserID;
            m_bEditUnitOnly = EditUnitOnly;
            m_bFromQuote = fromQuote;
            // Cleared here and reloaded from the line item by LoadData when the form loads.
            m_btAttachment = null;
            // Holds the quote's own task list object, so tasks added or removed elsewhere on the
            // quote are seen here.
            m_alWFProcessTasks = oQuote.QuoteWFInfo.Tasks;
            m_bEnableCustomProcessWF = appObject.AppConfig.EnableCustomProcessWF;
            m_bEngineeringStarted = false;
            m_UseDynamicDirectEntry = appObject.AppConfig.SpecialOrderDynamicDirectStatusEntry;
            m_bUseDynamicSpecialOrderStatus = appObject.AppConfig.UseDynamicSpecialOrderStatus;
            butCancelEng.Text = appObject.AppConfig.CancelEngineeringButtonLabel;
            gbCustomInstructions.Text = appObject.AppConfig.SpecialOrderCustomInstructionsText;
            lblLineItem.Text = oLineItemMaster.Number + "-" + oLineItem.Number;
            lblQuantityValue.Text = oLineItem.Quantity.ToString();
            lblQuoteNumber.Text = oQuote.QuoteNumber;

            // The approval caption is only replaced when the configured text is non-empty;
            // otherwise the designer text stays.
            if (appObject.AppConfig.SpecialOrderApprovalLabelText.Length > 0)
            {
                lblApproval.Text = appObject.AppConfig.SpecialOrderApprovalLabelText;
            }

            // Must run after the workflow tasks and mode flags above are set and before LoadData,
            // which selects among the items this fills; it can also disable the cancel-engineering
            // button.
            LoadStatusList();

            //Get the client information from the server security
            lblCustomerNumber.Text = m_oAppObject.RemoteDataAccessSQL.GetClientIntegrationID(m_gClientID);
            // Customer number and name are fetched from the server by client ID rather than taken
            // from the quote.
            Clients oClient = m_oAppObject.RemoteDataAccessSQL.GetClientBilling(m_gClientID);
            lblCustomerName.Text = oClient.ClientName;

            // Reassigned further down from the dynamic-status flag and a security right, which
            // decides whether the markup field is shown; the assignment inside the price-mod block
            // does not survive that.
            bool bPriceModsInUse = false;

            // Fetched once here; LoadData looks up the current task's group in this list.
            m_alGroups = m_oAppObject.DataAccess.GetAllWorkflowGroups();

            #region Manufacturing Controls

            // Manufacturer users get the save button; everyone else loses the internal notes box,
            // and collapsing Panel2 lets the instructions box take the whole split area.
            if (m_oAppObject.User.Manufacturer)
            {
                pnlSaveBtn.Visible = true;

            }
            else
            {
                gbInternalNotes.Visible = false;
                splitContainer1.Panel2Collapsed = true;
            }

            // The attachments button needs both the configuration switch and a quote object.
            btnQuoteAttachments.Visible = appObject.AppConfig.AllowQuoteAttachments && m_oQuote != null;
            #endregion

            #region Additional Labels
            butEdit.Text = SpecialOrderResources.Strings.EditUnit;
            #endregion

            #region Additional Layout

            // Edit-unit-only mode: only the configurator edit is offered, so prices, markup,
            // description and price mods are locked. With the custom process workflow the Advance
            // button is hidden and Save is moved into its place.
            if (m_bEditUnitOnly)
            {
                butEdit.Enabled = true;

                if (m_bEnableCustomProcessWF)
                {
                    btnAdvance.Visible = false;
                    btnSave.Left = btnAdvance.Left;
                    btnSave.Top = btnAdvance.Top;
                }


                btnAdvance.Text = SpecialOrderResources.Strings.Advance;
                textPrice.Enabled = false;
                textDealerPrice.Enabled = false;
                textDescription.Enabled = false;
                txtMarkupPercent.Enabled = false;
                btnPriceMod.Enabled = false;
            }
            else if (m_oAppObject.AppConfig.SpecialOrderShowPriceMods)
            {
                // When price mods are shown, prices are set through the price-mod dialog and
                // copied into these boxes by ShowPriceMods, so the boxes are read-only.
                textPrice.Enabled = false;
                textDealerPrice.Enabled = false;
            }
            else
            {
                // The list price box is only editable when it is shown and the user lacks the
                // right that forbids editing it; the dealer price follows the same rule with its
                // own right.
                if (m_oAppObject.AppConfig.ShowListPriceOnSpecialOrderForm)
                    textPrice.Enabled = !m_oAppObject.User.ValidateSecurity("MayNotEditSpecialOrderListPrice");

                textDealerPrice.Enabled = !m_oAppObject.User.ValidateSecurity("MayNotEditSpecialOrderDealerPrice");
                txtMarkupPercent.Enabled = true;
            }

            // The price-mod button is only shown outside edit-unit-only mode and when price mods
            // are enabled in configuration.
            if (m_bEditUnitOnly == false
                && m_oAppObject.AppConfig.SpecialOrderShowPriceMods)
            {
                this.btnPriceMod.Visible = true;
                bPriceModsInUse = false;
            }
            else
            {
                this.btnPriceMod.Visible = false;
            }

            // Each hidden price row shrinks pnlPrices by 26 pixels; with list price, dealer price
            // and markup all hidden the panel loses 78 pixels.
            if (m_oAppObject.AppConfig.ShowListPriceOnSpecialOrderForm)
            {
                this.lblListPrice.Visible = true;
                this.textPrice.Visible = true;
            }
            else
            {
                this.lblListPrice.Visible = false;
                this.textPrice.Visible = false;
                //Adjust height of price panel
                pnlPrices.Height -= 26;                
            }

            if (m_oAppObject.AppConfig.ShowDealerPriceOnSpecialOrderForm)
            {
                this.lblDealerPrice.Visible = true;
                this.textDealerPrice.Visible = true;
            }
            else
            {
                this.lblDealerPrice.Visible = false;
                this.textDealerPrice.Visible = false;
                //Adjust height of price panel
                pnlPrices.Height -= 26;
            }

            // The BOM edit button needs both the configuration switch and the user right;
            // otherwise it keeps its designer visibility.
            if (m_oAppObject.AppConfig.AllowSpecialOrderLineBOMEdit)
            {
                btnEditBOM.Visible = m_oAppObject.User.ValidateSecurity("CanEditBOMForSpecialOrder");
            }

            // The markup field is only offered in dynamic-status mode to users with the markup
            // right.
            if (m_bUseDynamicSpecialOrderStatus && m_oAppObject.User.ValidateSecurity("CanEditSpecialOrderMarkupPercent"))
            {
                bPriceModsInUse = true;
            }
            else
            {
                bPriceModsInUse = false;
            }

            if (bPriceModsInUse)
            {
                txtMarkupPercent.Visible = true;
                lblMarkup.Visible = true;
            }
            else
            {
                txtMarkupPercent.Visible = false;
                lblMarkup.Visible = false;
                //Adjust height of price panel
                pnlPrices.Height -= 26;
            }


            // In workflow mode the status combo only displays tasks and approval comes from
            // completing tasks, so approval is hidden. Otherwise the approval combo gets No at
            // index 0 and Yes at index 1, and the rest of the class reads SelectedIndex as a
            // boolean (0 false, 1 true).
            if (m_bEnableCustomProcessWF)
            {
                comboStatus.Enabled = false;
                lblApproval.Visible = false;
                comboApproval.Visible = false;
            }
            else
            {
                comboApproval.Items.Add(SpecialOrderResources.Strings.Approval_No);
                comboApproval.Items.Add(SpecialOrderResources.Strings.Approval_Yes);


                // With direct status entry the status and approval combos are editable only while
                // the quote is in EngineeringOnOrder status.
                if (m_UseDynamicDirectEntry)
                {
                    comboStatus.Enabled = m_oQuote.Status == QuoteStatus.EngineeringOnOrder;
                    comboApproval.Enabled = comboStatus.Enabled;

                }
                else
                {
                    // Without direct entry the status cannot be chosen by hand; an already
                    // approved line keeps its approval combo locked so saving only updates the
                    // document and drawings.
                    comboStatus.Enabled = false;

                    //if this line is already approved, process allow editing of the unit, but not to approval, 
                    //just allow the save button to update the document and charts
                    if (m_oLI.SpecialOrderApproval)
                    {
                        comboApproval.Enabled = false;
                    }
                }

            }
            if (m_oAppObject.AppConfig.SpecialOrderCustomComboBoxLabel.Length > 0)
            {
                lblCustom.Text = m_oAppObject.AppConfig.SpecialOrderCustomComboBoxLabel;
            }
            // The && short-circuits, so LoadCustomComboBox only runs and fills items when the
            // schema switch is on; the panel shows only if that produced at least one option.
            pnlCustomComboBox.Visible = m_oAppObject.AppConfig.SwitchToLatestDBSchemaVersion && LoadCustomComboBox(m_oAppObject.AppConfig.SpecialOrderCustomComboBoxOptions);
            if (m_oAppObject.AppConfig.SpecialOrderCustomTextFieldLabel.Length > 0)
            {
                lblCustomTextBox.Text = m_oAppObject.AppConfig.SpecialOrderCustomTextFieldLabel;
            }
            pnlCustomTextBox.Visible = m_oAppObject.AppConfig.SpecialOrderCustomTextFieldVisible;

            // The assigned-user and owner combos are only filled when the quote list view option
            // is on; GetData checks the same option before reading them.
            if (m_oAppObject.AppConfig.SpecialOrderShowQuoteListView)
            {
                pnlUserAssigned.Visible = true;
                LoadUsers();
            }
            else
            {
                pnlUserAssigned.Visible = false;
            }

            // The list price caption is only replaced by a non-null, non-empty configured name.
            if (m_oAppObject.AppConfig.SpecialOrderListPriceLabelName != null && m_oAppObject.AppConfig.SpecialOrderListPriceLabelName.Length > 0)
            {
                lblListPrice.Text = m_oAppObject.AppConfig.SpecialOrderListPriceLabelName;
            }

            // Captured before any later handler changes the Advance button's width or caption.
            m_iXForSaveButton = btnAdvance.Location.X;
            m_iWidthForSaveButton = btnAdvance.Width;

            #region External App Launcher Buttons
            // Each external program panel is shown only when IsExternalApp1Available or
            // IsExternalApp2Available passes; a configured caption replaces the default only if
            // non-empty.
            if (IsExternalApp1Available())
            {
                pnlExternalApp1.Visible = true;

                if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchButtonCaption1.Length > 0)
                {
                    btnExtApp1.Text = m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchButtonCaption1;
                }
            }

            if (IsExternalApp2Available())
            {
                pnlExternalApp2.Visible = true;

                if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchButtonCaption2.Length > 0)
                {
                    btnExtApp2.Text = m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchButtonCaption2;
                }
            }
            #endregion

            #region LIM Drawing Button
            // Importing a drawing for the whole master is only offered when the master has more
            // than one line.
            if (m_oAppObject.AppConfig.AllowLIMDrawingImportForSpecialOrder &&
                m_oLIM.LineItems.Count > 1)
            {
                btnLIMDrawing.Visible = true;
                btnLIMDrawing.Text = m_oAppObject.AppConfig.SpecialOrderLIMDrawingButtonName;
            }
            #endregion

            #region Picture box and its image
            // The icon is read from an Images folder beside the executing assembly; Image.FromFile
            // throws if that file is missing, which stops Initialize here.
            string file_dir = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "Images\\");
            m_imgHaveSpecialDrawing = Image.FromFile(file_dir + "XPOverride.ico");
            #endregion 

            // A line whose ID is not among the master's lines is shown read-only: pricing and
            // description are locked and the edit button opens the unit for viewing only.
            if (!oLineItemMaster.LineItems.OfType<clsLineItem>().Any(li => li.LineItemID == oLineItem.LineItemID))
            {
                textPrice.Enabled = false;
                textDealerPrice.Enabled = false;
                txtMarkupPercent.Enabled = false;
                textDescription.Enabled = false;
                btnPriceMod.Enabled = false;
                butEdit.Text = SpecialOrderResources.Strings.ViewUnit;
                m_bReadOnly = true;
            }

            // Saving, advancing and cancelling engineering are disabled when read-only, or in
            // fixed-step mode without a current step, because that save path reads m_oCurrentStep.
            if (m_bReadOnly ||
                (   !m_bEnableCustomProcessWF
                    && !m_bUseDynamicSpecialOrderStatus
                    && m_oCurrentStep == null  // intory only land
                )
            )
            {
                btnSave.Enabled = false;
                btnAdvance.Enabled = false;
                butCancelEng.Enabled = false;
            }

            #endregion

            // Adds the programming-point configurator folder under the application base directory
            // to the private bin path so assemblies there can be loaded.
            ZALDETIA.CommonLibrary.PrivateBinPathManager.AddPrivateBinPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, @"Configurators\PP\PP1\"));

            #region Programming Point For SO
            // After-load hook; its results can override the first external program button's
            // caption and visibility.
            var param = new WeltaRia.ProgrammingPoints.AfterBaseSpecialOrderLoadParameters(m_oAppObject);
            WeltaRia.ProgrammingPoints.AfterBaseSpecialOrderLoadResults oResults = ProgrammingPoints.AfterBaseSpecialOrderLoad(param);
            #endregion
            // An empty caption leaves the earlier caption, and a null ShowExternalApp1 leaves the
            // availability decision made above.
            if (!String.IsNullOrEmpty(oResults.ExternalApp1Caption))
            {
                btnExtApp1.Text = oResults.ExternalApp1Caption;
            }
            if (oResults.ShowExternalApp1.HasValue)
            {
                pnlExternalApp1.Visible = oResults.ShowExternalApp1.Value;
            }

            #region fill security information for configurator
            //this is for load BOM in details
            if (String.IsNullOrEmpty(m_oAppObject.User.ConfiguratorSecurityXML))
            {
                //fill security information by using user id and company id
                string tempXML = m_oAppObject.DataAccess.GetUserClientSecurity(oQuote.ClientID);
                // Security XML is fetched once by client when the user has none yet; BOM loading
                // in detail views needs it.
                m_oAppObject.User.ConfiguratorSecurityXML = tempXML;
            }
            #endregion
        }

        /// <summary>
        /// Returns the current line object, which may differ from the one passed to Initialize
        /// after a configurator edit.
        /// </summary>
        public clsLineItem LineItem
        {
            get { return m_oLI; }
        }

        /// <summary>
        /// Allows access to the line item master
        /// </summary>
        public clsLineItemMaster LineItemMaster
        {
            get { return m_oLIM; }
        }

        /// <summary>
        /// Allows access to the bollean value to update the quote status
        /// </summary>
        public bool UpdateQuoteStatus
        {
            // True when this line was approved, cancelled or left special-order status and no line
            // of the master still needs engineering.
            get { return m_bUpdateQuoteStatus; }
        }

        /// <summary>
        /// Allows access to the bolean value to update the quote status
        /// </summary>
        public bool QuoteOrdered
        {
            // Only becomes true on the Advance path that saves the master on the server and calls
            // the order callback.
            get { return m_bQuoteOrdered; }
        }

        /// <summary>
        /// Options are split on commas without trimming, so "Red,Blue" gives two items and "Red,
        /// Blue" gives "Red" and " Blue". An empty string adds nothing and returns false, which
        /// hides the panel.
        /// </summary>
        private bool LoadCustomComboBox(string Options)
        {
            if (Options.Length > 0)
            {
                cboCustom.Items.AddRange(Options.Split(new char[] { ',' }));

                if (cboCustom.Items.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Each combo gets every engineer plus the user currently assigned or owning, even if that
        /// user is not an engineer, so the current choice can always be selected. BeginUpdate and
        /// EndUpdate stop repainting while items are added.
        /// </summary>
        private void LoadUsers()
        {
            clsUserList oUL = m_oAppObject.RemoteDataAccessSQL.GetAllUsers();
            cboUserAssigned.BeginUpdate();
            cboUserAssigned.Items.Clear();

            cboOwner.BeginUpdate();
            cboOwner.Items.Clear();

            foreach (clsUser oU in oUL)
            {
                if (oU.Engineer || oU.UserID == m_oQuote.SpecialOrderAssignedToUserID)
                {
                    cboUserAssigned.Items.Add(oU);
                    if (oU.UserID == m_oQuote.SpecialOrderAssignedToUserID)
                    {
                        cboUserAssigned.SelectedItem = oU;
                    }
                }

                if (oU.Engineer || oU.UserID == m_oQuote.SpecialOrderOwnerUserID)
                {
                    cboOwner.Items.Add(oU);
                    if (oU.UserID == m_oQuote.SpecialOrderOwnerUserID)
                    {
                        cboOwner.SelectedItem = oU;
                    }
                }
            }

            cboUserAssigned.EndUpdate();
            cboOwner.EndUpdate();

            // Only the assigned-user right is checked; the owner combo follows the same enabled
            // state.
            cboUserAssigned.Enabled = m_oAppObject.User.ValidateSecurity("CanChangeAssignedToSpecialOrderUser");
            cboOwner.Enabled = cboUserAssigned.Enabled;
        }

        /// <summary>
        /// Edit the current Line Item
        /// </summary>
        private void butEdit_Click(object sender, System.EventArgs e)
        {
            // Unsaved text or price changes would be lost when the configurator rebuilds the form:
            // Yes validates and saves, No continues without saving, Cancel aborts. Invalid data
            // also aborts.
            if (m_bQuoteDirty)
            {
                DialogResult oDR = MessageBox.Show(
                    this,
                    SpecialOrderResources.Strings.YouHaveMadeChangesToThisUnitIfYouContinueWithoutSavingTheseChangesWillBeLostWouldYouLikeToSaveNow,
                    SpecialOrderResources.Strings.Warning,
                    MessageBoxButtons.YesNoCancel);

                if (oDR == DialogResult.Yes)
                {
                    if (!ValidData())
                    {
                        return;
                    }
                    GetData(false, false, false);
                }

                if (oDR == DialogResult.Cancel)
                {
                    return;
                }
            }

            // Only set when the approved-unit prompt lets the user remove approval; EditUnit then
            // resets approval when the configuration changes.
            bool bRemoveApproval = false;

            // Read-only views skip both prompts because nothing will be saved.
            if (!m_bReadOnly)
            {
                if (m_oLIM.SpecialOrderApproval)
                {
                    // The prompt is told whether the user has the Engineer right; its choice is
                    // read before the dialog is disposed.
                    FormPromptEditApprovedUnit oFBRAAU = new FormPromptEditApprovedUnit(m_oAppObject.User.ValidateSecurity("Engineer"));
                    DialogResult oDR = oFBRAAU.ShowDialog();
                    bRemoveApproval = oFBRAAU.AllowToggleRemoveApproval;
                    oFBRAAU.Dispose();

                    if (oDR != DialogResult.OK)
                    {
                        return;
                    }
                }

                // A configurator edit clears the special-order BOM when the configuration changes,
                // so the user confirms before any BOM edits are lost.
                if (m_oAppObject.AppConfig.AllowSpecialOrderLineBOMEdit && m_oLIM.HasSpecialOrderBom)
                {
                    //we must confirm the changes were going to overwrite changes

                    if (MessageBox.Show(this, SpecialOrderResources.Strings.MakingChangesToThisLineWillOverwriteAnyBOMModificationsDoYouWantToProceed, SpecialOrderResources.Strings.Warning, MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        return;
                    }
                }
            }

            // Runs the edit through the before and after hooks and the cancel-or-edit prompt.
            EditUnitWrapped(bRemoveApproval, m_bReadOnly, false);

            // If approval was removed by the edit and the workflow is off, the approval combo is
            // unlocked so the line can be approved again.
            if (bRemoveApproval && !m_oLI.SpecialOrderApproval && !m_bEnableCustomProcessWF)
            {
                comboApproval.Enabled = true;
            }

        }

        /// <summary>
        /// The before-edit hook can veto the whole action. With showCancelEditDialogOnly true the
        /// configurator is skipped and only the cancel-or-edit question is asked again.
        /// </summary>
        private void EditUnitWrapped(bool removeApproval, bool readOnlyMode, bool showCancelEditDialogOnly)
        {
            var oParams = new SpecialOrderUnitEditParams(m_oAppObject, m_oQuote, m_oLIM, m_oLI);
            if (!m_oProgrammingPoints.BeforeSpecialOrderUnitEdit(oParams))
            {
                return;
            }

            if (!showCancelEditDialogOnly)
            {
                EditUnit(removeApproval, readOnlyMode);
            }

            // if the unit had been SO approved but the approval got removed in the edit and we're in a Custom Process env, ask the user if they want to cancel engineering
            if (!m_oLI.SpecialOrderUnit && m_bEnableCustomProcessWF && m_bEngineeringStarted && butCancelEng.Enabled)
            {
                // The question is only asked when the edit left the line non-special while
                // workflow engineering was running and cancelling is still allowed. OK here means
                // cancel engineering; any other result reopens the configurator through recursion.
                using (var frmCancelOrEdit = new FormCancelOrEditRequired(this.Icon, m_oAppObject))
                {
                    if (frmCancelOrEdit.ShowDialog(this) == DialogResult.OK)
                    {
                        //we are going to say that:  true = cancel, false  = edit -
                        //For example:  Cancel was pressed on the Edit unit form.
                        //You were in the edit unit form but cancelled the changes. 
                        //This will ask if you to continue to cancel engineering or take you back to the edit unit form.
                        //yes these are labeled backwards but say that these work closer to true = cancel, false = edit

                        m_oLI.SpecialOrderUnit = true;
                        // SpecialOrderUnit is set true just before this call so GetData treats the
                        // line as a special unit while cancelling, and it is set false again
                        // whatever the outcome.
                        bool result = RunCancelEngineering();
                        if (!result)
                        {
                            m_oLI.SpecialOrderUnit = false;
                            // Dismissing the cancel dialog loops back to the same question without
                            // reopening the configurator; the loop ends only when engineering is
                            // cancelled or the user chooses to edit.
                            EditUnitWrapped(removeApproval, readOnlyMode, true);
                        }
                        else
                        {
                            m_oLI.SpecialOrderUnit = false;
                        }
                    }
                    else
                    {
                        this.EditUnitWrapped(removeApproval, readOnlyMode, false);
                    }
                }
            }

            // Runs once for each level of recursion, after that level's edit and prompts.
            m_oProgrammingPoints.AfterSpecialOrderUnitEdit(oParams);
        }

        /// <summary>
        /// Finds the master's configurator and opens it on the master, then works out which lines
        /// are still this one, which are new and need silent engineering, and whether the
        /// configuration or change documents changed. Nothing happens if no configurators are
        /// installed.
        /// </summary>
        private void EditUnit(bool RemoveApproval, bool bReadOnlyMode)
        {
            ConfiguratorStructList oConfiguratorStructList;
            ConfiguratorStruct oConfStruct;
            oConfiguratorStructList = m_oAppObject.LocalDataAccess.GetAllConfigurators(false, false);

            Hashtable oConfiguratorTypes = new Hashtable();

            foreach (ConfiguratorStruct iCFu in oConfiguratorStructList)
            {
                // Hashtable.Add throws on a repeated configurator ID, so the list must have unique
                // IDs.
                oConfiguratorTypes.Add(iCFu.ConfiguratorID, iCFu);
            }

            // Stays a default struct if no configurator ID matches the master's.
            oConfStruct = new ConfiguratorStruct();

            if (oConfiguratorStructList.Count > 0)
            {
                foreach (ConfiguratorStruct oConf in oConfiguratorStructList)
                {
                    if (oConf.ConfiguratorID == m_oLIM.ConfiguratorID)
                    {
                        oConfStruct = oConf;
                        break;
                    }
                }

                var oCC = new CallConfigurator(oConfStruct, m_oAppObject, m_oProgrammingPoints, m_oQuote, oConfiguratorTypes);
                oCC.ParentWindowHandle = this.Handle;

                // The configurator may renumber the master, so the number is restored after the
                // edit.
                int iPrevLineNumber = m_oLIM.Number;
                // The unit opens read-only if the quote is read-only and the user cannot modify
                // such quotes, if read-only mode was requested, or, through the loop below, if any
                // line is cancelled.
                bool bReadOnly = (m_oQuote.ReadOnly && !m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes")) | bReadOnlyMode;
                string sHashCode = m_oLIM.UnitConfigurationHashCode;
                // Change documents of all lines are joined with "|||" before and after the edit,
                // so a change in any line's document is detected; for example lines "A" and ""
                // give "A||||||".
                string sDocuments = "";
                // Maps each pre-edit line number to its ID so lines the configurator added can be
                // recognised; a repeated number would make Add throw.
                Hashtable lineNumHT = new Hashtable();

                foreach (clsLineItem li in m_oLIM.LineItems)
                {
                    sDocuments += li.SpecialOrderChangesDocument + "|||";
                    bReadOnly |= li.Canceled == ZALDETIA.CommonLibrary.Quotation.CanceledStatus.True;
                    lineNumHT.Add(li.Number, li.LineItemID);
                }

                if (bReadOnly)
                {
                    ZALDETIABox.Show(SpecialOrderResources.Strings.ThisLineIsLockedNoChangesWillBeSaved, SpecialOrderResources.Strings.Warning);
                }


                // The master is passed by ref and may come back as a different object, which is
                // why the line is looked up again below.
                bool bRes = oCC.CallConfiguratorEditLineItemMaster(ref m_oLIM, true, bReadOnly, true, false);
                string sNewHashCode = m_oLIM.UnitConfigurationHashCode;

                string sNewDocuments = "";
                foreach (clsLineItem li in m_oLIM.LineItems)
                {
                    sNewDocuments += li.SpecialOrderChangesDocument + "|||";
                }

                m_oLIM.Number = iPrevLineNumber;

                // Only an accepted edit updates the form; a cancelled configurator leaves
                // everything except the restored number untouched.
                if (bRes == true)
                {
                    lblQuantityValue.Text = m_oLIM.Quantity.ToString();

                    bool bLineItemFound = false;

                    // find the line and get it from the LIM so we can update the LineItem reference for this class
                    // for example: if a silent reengineering process is triggered, then we need to make
                    // sure the the linitem changes the task is referring to are being saved for the silent process

                    m_oSilentlyProcessingLIs.Clear();
                    // Lines of the new master that the shared workflow helper says need
                    // engineering; only those can join the silent list.
                    List<clsLineItem> lisThatNeedEngineering = WorkflowHelperShared.FindSpecialOrderLinesThatNeedEngineeringForLIM(m_oAppObject, m_oLIM);

                    // First match the edited line by ID; any other line whose ID was not in the
                    // master before and that needs engineering is treated as silently processing.
                    foreach (clsLineItem oLI in m_oLIM.LineItems)
                    {
                        if (oLI.LineItemID == m_oLI.LineItemID)
                        {
                            m_oLI = oLI;
                            bLineItemFound = true;
                        }
                        else if (!lineNumHT.ContainsValue(oLI.LineItemID)
                            && !m_oSilentlyProcessingLIs.Contains(oLI)
                            && lisThatNeedEngineering.Contains(oLI))
                        {
                            m_oSilentlyProcessingLIs.Add(oLI);
                        }
                    }

                    // If the configurator gave the lines new IDs, fall back to matching by line
                    // number and detect new lines by numbers that did not exist before.
                    if (!bLineItemFound)
                    {
                        foreach (clsLineItem oLI in m_oLIM.LineItems)
                        {
                            if (oLI.Number == m_oLI.Number)
                            {
                                m_oLI = oLI;
                                bLineItemFound = true;
                            }
                            else if (!lineNumHT.ContainsKey(oLI.Number)
                                && !m_oSilentlyProcessingLIs.Contains(oLI)
                                && lisThatNeedEngineering.Contains(oLI))
                            {
                                m_oSilentlyProcessingLIs.Add(oLI);
                            }
                        }
                    }

                    // Drops tasks that no longer belong to a line in the master or the silent
                    // list.
                    WorkflowHelperShared.CleanUpOrphanedTasks(m_oQuote, m_oSilentlyProcessingLIs, m_oLIM);

                    if (bLineItemFound)
                    {
                        // Only a changed configuration hash or change document invalidates the
                        // special-order BOM and possibly the approval.
                        if (sHashCode != sNewHashCode || sDocuments != sNewDocuments)
                        {
                            m_oLIM.ClearSpecialOrderBom();
                            if (!bReadOnlyMode)
                            {
                                // Approval is reset when the user chose to remove it, or when the
                                // line was approved but the edit left it no longer a special unit;
                                // read-only edits never reset it.
                                if (RemoveApproval
                                    || (m_oLI.SpecialOrderApproval && !m_oLI.SpecialOrderUnit))
                                {
                                    //Cancel engineering
                                    WorkflowHelperShared.CancelLineItemMasterEngineering(m_oQuote.QuoteWFInfo, m_oLIM, m_oQuote, m_oAppObject);

                                    //disable the final approval button on this form (in case it is currently showing)
                                    m_oLI.SpecialOrderApproval = false;
                                    //set status for the customer view
                                    m_oLI.specialOrderStatus = SpecialOrderStatus.None;
                                    // Clearing the status, opened flag and email-sent date makes
                                    // the line start the special-order process again.
                                    m_oLI.SpecialOrderStatusID = 0;
                                    m_oLI.SpecialOrderOpened = false;
                                    m_oLI.SpecialOrderEmailSent = DateTime.MinValue;
                                    m_oLI.SpecialUnitPricingSet = false;
                                    m_oLI.SpecialOrderProcessComplete = false;
                                    if (m_bEnableCustomProcessWF)
                                    {
                                        // In workflow mode the line's tasks are removed and the
                                        // status combo rebuilt so it no longer shows the removed
                                        // tasks.
                                        QuoteWFInfo.RemoveAllCustomProcessTasksForLine(m_oQuote.QuoteWFInfo, m_oLI.LineItemID);
                                        LoadStatusList();
                                    }

                                    RemoveApprovalForOtherLinesInLIM();
                                }
                            }

                            // LoadData refreshes the controls from the edited line; silent lines
                            // are then given the same special-order fields when there are silent
                            // lines or tasks queued for deletion.
                            if (m_oLI.SpecialOrderUnit)
                            {
                                LoadData();

                                if ((m_oSilentlyProcessingLIs != null && m_oSilentlyProcessingLIs.Count > 0)
                                    || m_oQuote.QuoteWFInfo.TasksToDelete != null && m_oQuote.QuoteWFInfo.TasksToDelete.Count > 0)
                                {
                                    CopySpecialOrderInfoToSilentProcessLineItems();
                                }
                            }
                            else
                            {
                                // LoadData runs first, and because the line is no longer a special
                                // unit it puts back OriginalListPrice and OriginalDealerPrice and
                                // drops custom price modifiers and discounts.
                                LoadData();

                                //we'll also mark the unit drawing change flags to false
                                foreach (clsLineItem oLineItem in m_oLIM.LineItems)
                                {
                                    //26886 - instead of calling clsQuote.cancelSpecialOrderLIM, I need to call this
                                    //This code is not being shared anywhere else so I'm not going to put it   in a framework call
                                    oLineItem.SpecialOrderUnit = false;
                                    // Drawing flags on every line and on the master are cleared so
                                    // no special drawing is used for a unit that is no longer
                                    // special.
                                    oLineItem.SpecialUnitDrawingSet = false;

                                }
                                m_oLIM.SpecialUnitDrawingSet = false;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Lets a user attach a special drawing to the unit
        /// </summary>
        private void butDrawing_Click(object sender, System.EventArgs e)
        {
            // The chosen DXF file is parsed into drawing primitives, converted to a stream and
            // stored on the line item. If the dialog is cancelled the name stays empty, new
            // FileInfo throws on it, and the empty catch leaves the line unchanged; parse failures
            // end the same way.
            String sFile = "";

            OpenFileDialog ofd = new OpenFileDialog();
            ofd.CheckFileExists = false;
            ofd.InitialDirectory = "C:\\";
            ofd.Filter = "DXF files (*.dxf)|*.dxf";
            ofd.FilterIndex = 0;
            ofd.RestoreDirectory = true;

            if (ofd.ShowDialog() == DialogResult.OK)
            {
                sFile = ofd.FileName;
            }

            try
            {
                FileInfo oFI = new FileInfo(sFile);
                if (oFI.Exists)
                {
                    StreamReader stREAD = File.OpenText(sFile);


                    RenderDXF oRDXF = new RenderDXF();
                    ArrayList oAL = oRDXF.RenderDXFDrawing(stREAD);
                    // The drawing is only replaced when parsing produced at least one primitive.
                    if (oAL != null && oAL.Count > 0)
                    {
                        PrimeConverter oPC = new PrimeConverter();
                        m_oLI.SpecialUnitDrawing = oPC.ConvertPrimeToStream(oAL);
                        m_oLI.SpecialUnitDrawingSet = true;
                    }

                    stREAD.Close();
                    stREAD = null;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Only on load, this loads the data for the form
        /// </summary>
        private void BaseSpecialOrder_Load(object sender, System.EventArgs e)
        {
            // The first LoadData runs here, after Initialize has prepared the controls and status
            // list.
            LoadData();
        }

        /// <summary>
        /// Loads the data for the form
        /// </summary>
        private void LoadData()
        {
            // Copies the line's special-order fields into the controls. It is called again after
            // configurator edits, so it also resets pricing for lines that are no longer special
            // units.
            textDocument.Text = m_oLI.SpecialOrderChangesDocument;
            rtfInternalNotes.Text = m_oLI.SpecialOrderChangesInternalNotes;
            m_btAttachment = m_oLI.SpecialOrderAttachmentData;
            textBoxAttachmentName.Text = m_oLI.SpecialOrderAttachementFileName;
            lblQuantityValue.Text = m_oLIM.Quantity.ToString();

            //when we are not on a Special order unit fetch the original price
            if (m_oLI.SpecialOrderUnit == false)
            {
                // Non-special lines go back to their stored original prices, and every custom
                // price modifier and discount is removed from the line.
                m_oLI.ListPrice = m_oLI.OriginalListPrice;
                m_oLI.DealerPrice = m_oLI.OriginalDealerPrice;

                foreach (clsNameValueVisible oNV in m_oLI.PricingModifiers.GetAllCustomValues())
                {
                    if (oNV.Custom)
                    {
                        m_oLI.PricingModifiers.Remove(oNV);
                    }
                }
                foreach (clsNameValueVisible oNV in m_oLI.Discounts.GetAllCustomValues())
                {
                    if (oNV.Custom)
                    {
                        m_oLI.Discounts.Remove(oNV);
                    }
                }
            }

            // Real prices are shown only when special pricing is set or prices come from
            // configuration or price mods; otherwise both boxes show 0, which ValidData accepts
            // and which the later "> 0" checks in GetData and GetDataDynamic skip, so no price is
            // forced.
            if (m_oLI.SpecialUnitPricingSet || m_oAppObject.AppConfig.PKSetsSpecialOrderPrice || m_oAppObject.AppConfig.SpecialOrderShowPriceMods)
            {
                textPrice.Text = m_oLI.ListPrice.ToString();
                textDealerPrice.Text = m_oLI.DealerPrice.ToString();
            }
            else
            {
                textPrice.Text = "0";
                textDealerPrice.Text = "0";
            }
            // Markup always starts at 0 on load, so a markup only applies to the save it was typed
            // for.
            txtMarkupPercent.Text = "0";

            // The rejection reason box becomes editable only when the line already carries a
            // reason; GetData writes the box back under the same condition.
            if (m_oLI.SpecialOrderChangesNotApproved != null && m_oLI.SpecialOrderChangesNotApproved.Trim().Length > 0)
            {
                textOrderFailed.Text = m_oLI.SpecialOrderChangesNotApproved;
                textOrderFailed.ReadOnly = false;
            }

            // In workflow mode only the task selection is made; approval and status come from
            // completed tasks.
            if (m_bEnableCustomProcessWF)
            {

                #region code to find status of configuration
                //this code will be looking for a line item that is specific to opening the
                //specialized configuration window 
                if (m_bEngineeringStarted && !m_bEngineeringComplete)
                {
                    // In this state LoadStatusList added only QuoteTask items, because the
                    // placeholder strings are added only when no task is pending. The first
                    // pending or ready task becomes current.
                    foreach (QuoteTask oQT in comboStatus.Items)
                    {
                        if (oQT.Status == QuoteTaskStatuses.Pending || oQT.Status == QuoteTaskStatuses.ReadyToStart)
                        {

                            comboStatus.SelectedItem = oQT;
                            m_oCurrentTask = oQT;
                            // A missing group places no restriction; otherwise the user needs the
                            // group's security setting or the WorkflowAdmin right, else Advance is
                            // disabled.
                            WorkflowGroup oGroup = m_alGroups[oQT.GroupID];

                            if (oGroup == null || m_oAppObject.User.ValidateSecurity(oGroup.SecuritySetting) || m_oAppObject.User.ValidateSecurity("WorkflowAdmin"))
                                break;
                            else
                            {
                                btnAdvance.Enabled = false;
                                break;
                            }
                        }
                    }
                }
                #endregion

            }
            else
            {
                #region Set Approval and Status Combo
                // m_bLoading stops the selection handler from reassigning users while the line's
                // status is preselected; comboStatusChanged is then called once by hand to set the
                // current dynamic step and approval state.
                if (m_bUseDynamicSpecialOrderStatus)
                {

                    m_bLoading = true;
                    SpecialOrderStatusDynamic oSOSD = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderStatus(m_oLI.SpecialOrderStatusID);

                    if (oSOSD != null )
                    {
                        // A status filtered out by LoadStatusList (such as Error in direct-entry
                        // mode) is added back when it is the line's current status so it can be
                        // shown.
                        if (!comboStatus.Items.Contains(oSOSD))
                            comboStatus.Items.Add(oSOSD);

                        comboStatus.SelectedItem = oSOSD;

                    }

                    m_bLoading = false;
                    comboStatusChanged();

                }
                else
                {

                    // Fixed-step mode selects the step whose waiting status equals the line's
                    // current status; with no match the first step chosen by LoadStatusList stays
                    // selected.
                    foreach (DictionaryEntry oDE in m_oCPC.Steps)
                    {

                        if (((CustomProcessStep)oDE.Value).WaitingStatus == m_oLI.specialOrderStatus)
                        {
                            comboStatus.SelectedItem = oDE.Value;
                            break;
                        }
                    }

                }

                // The approval flag maps to index 0 (No) or 1 (Yes); setting it fires
                // comboApproval_SelectedIndexChanged, which updates the Advance caption.
                comboApproval.SelectedIndex = Convert.ToInt32(m_oLI.SpecialOrderApproval);

                #endregion
            }


            textDescription.Text = m_oLI.Description;

            if (pnlCustomComboBox.Visible)
            {
                // The stored value is selected only if it is non-empty; it has to equal one of the
                // comma-split option strings to show as selected.
                if (m_oLI.SpecialOrderCustomField1.Length > 0)
                {
                    cboCustom.SelectedItem = m_oLI.SpecialOrderCustomField1;
                }
            }

            if (m_oLI.CustomTextField1 != null && m_oLI.CustomTextField1.Trim().Length > 0)
            {
                txtCustom.Text = m_oLI.CustomTextField1;
            }

            // Only sets the indicator; the picture box is not cleared here when no drawing is set.
            if (m_oLI.SpecialUnitDrawingSet)
            {
                pbSpecialDrawing.Image = m_imgHaveSpecialDrawing;
                //Add tooltip for special image
                this.tooltipSpecialImage.SetToolTip(this.pbSpecialDrawing, "A special image is loaded.");
            }

            // Cleared last because assigning the text boxes above fires their TextChanged
            // handlers, which set the flag.
            m_bQuoteDirty = false;

        }

        /// <summary>
        /// If there are steps to do for this approval status then fill the combo box with an editing status
        /// </summary>
        private void LoadStatusList()
        {
            // m_bLoading is held while items are cleared, added and index 0 is selected, so the
            // status handler does not treat these as user changes.
            m_bLoading = true;


            // ID of the status named Error, used to hide that status from manual selection in
            // direct-entry mode.
            int iError = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("Error");
            comboStatus.BeginUpdate();
            comboStatus.Items.Clear();

            if (m_bEnableCustomProcessWF)
            {
                // Completion is assumed and then disproved by any pending or ready
                // re-special-order task for this line; engineering counts as started once any such
                // task exists in any state. For example tasks Completed and Pending give started
                // true, complete false, and only the pending task in the list.
                m_bEngineeringComplete = true;  //assume so

                foreach (QuoteTask oQT in m_alWFProcessTasks)
                {
                    if (oQT.Type == TaskTypes.RESPECIAL_ORDER && oQT.LineItemID == m_oLI.LineItemID)
                    {
                        if ((oQT.Status == QuoteTaskStatuses.Pending) || (oQT.Status == QuoteTaskStatuses.ReadyToStart))
                        {
                            m_bEngineeringComplete = false;
                            comboStatus.Items.Add(oQT);
                        }

                        m_bEngineeringStarted = true;
                    }
                }




                // With no pending task a placeholder string is shown; the combo is disabled in
                // workflow mode, so it is display only.
                if (comboStatus.Items.Count == 0)
                {

                    // Not started also covers engineering that finished without approval, and
                    // cancelling is then disabled because there is nothing to cancel.
                    if (!m_bEngineeringStarted || (m_bEngineeringComplete && !m_oLI.SpecialOrderApproval))
                    {
                        comboStatus.Items.Add("Engineering not started");
                        butCancelEng.Enabled = false;
                    }
                    else
                    {
                        comboStatus.Items.Add("Engineering Complete");
                    }

                }
            }
            else if (m_bUseDynamicSpecialOrderStatus)
            {
                // In direct-entry mode the Error status is listed only when the line is already in
                // it; without direct entry every status is listed.
                foreach (SpecialOrderStatusDynamic status in m_oAppObject.SpecialOrderStatuses)
                {
                    //can only select error in manual entry mode
                    if (!m_UseDynamicDirectEntry || status.ID != iError || (int)m_oLI.specialOrderStatus == iError)
                    {
                        comboStatus.Items.Add(status);
                    }
                }
            }
            else
            {
                // Fixed-step mode lists every configured step object.
                foreach (DictionaryEntry oDE in m_oCPC.Steps)
                {
                    comboStatus.Items.Add(oDE.Value);
                }

            }

            // A master that was never engineered (no last engineering time) cannot have
            // engineering cancelled.
            if (m_oLIM.LastEngineeringTime == DateTime.MinValue)
            {
                this.butCancelEng.Enabled = false;
            }

            // Each branch must leave at least one item; selecting index 0 of an empty combo throws
            // ArgumentOutOfRangeException.
            comboStatus.SelectedIndex = 0;


            comboStatus.EndUpdate();
            m_bLoading = false;
        }

        private void btnSave_Click(object sender, System.EventArgs e)
        {
            // The designer sets DialogResult.OK on btnSave, so the dialog closes after this
            // handler returns unless the entered data is invalid.
            if (!ValidData())
            {
                this.DialogResult = DialogResult.None;
                return;
            }
            // All flags false: a normal save, not a cancellation.
            GetData(false, false, false);
        }

        /// <summary>
        /// If the status selected is "XP Complete", the unit go through the approval process.
        /// To be able to do this the System Administrator have to set up "SA Branch"
        /// If the status is anything but "XP Complete" the user will only be able to 
        /// cancel their entry (store it) until someone advances their order
        /// </summary>
        private void btnAdvance_Click(object sender, EventArgs e)
        {
            // Outside edit-unit-only mode Advance validates, completes workflow tasks or confirms
            // a dynamic status move, saves through GetData and may order the quote; in
            // edit-unit-only mode it just closes, possibly ordering.
            if (!m_bEditUnitOnly)
            {
                //ask for confirmations
                if (ValidData())
                {
                    if (m_bEnableCustomProcessWF)
                    {
                        //if this is a special designated event - update isspecialorderapproved to true
                        if (CompleteCustomTask != null && m_bEngineeringStarted && !m_bEngineeringComplete)
                        {
                            // Task completion only runs when a handler is subscribed and a pending
                            // task was found; otherwise the flow goes straight to GetData.
                            WorkflowEventArgs oWEA = new WorkflowEventArgs();
                            oWEA.QuoteTask = m_oCurrentTask;
                            oWEA.QuoteInfo = m_oQuote.QuoteWFInfo;
                            oWEA.FromQuote = m_bFromQuote;

                            //here we need to check the current task for the number of child links and if there are
                            //no child links,  then the price needs to be non-zero to be valid.
                            if (m_oAppObject.AppConfig.SpecialOrderShowPriceMods
                                && m_oCurrentTask.Type == TaskTypes.RESPECIAL_ORDER
                                && m_oCurrentTask.ChildLinks.Count == 0
                                && m_oLI.ListPrice == 0 && m_oLI.DealerPrice == 0)
                            {
                                //this is no change from PP1
                                DialogResult oDResult = ZALDETIABox.Show(string.Format(SpecialOrderResources.Strings.NoConfigurationEditsOrCustomPricemodsEnteredForThisLineAdvancingApprovalWillResultInZeroPriceDoYouWantToContinue, (0).ToString("c")), SpecialOrderResources.Strings.SpecialOrder, MessageBoxButtons.YesNo);

                                // The warning appears when price mods are on, the task is the last
                                // re-special-order task (no child links) and both prices are 0;
                                // the message shows zero formatted as currency. Answering No
                                // leaves the task and line untouched.
                                if (oDResult == DialogResult.No)
                                {
                                    return; //DO NOT ADVANCE THE TASK
                                }
                            }

                            //We need to mark this task as complete
                            CompleteCustomTask(this, oWEA);


                            // The handler must set TaskCompleted; if it does not, nothing is saved
                            // and the form stays open.
                            if (!oWEA.TaskCompleted)
                                return;

                            //setting this preventively is good enough
                            if (m_oCurrentTask.ChildLinks.Count == 0)
                            {
                                // A task with no child links is the last step, so the line is
                                // marked approved before saving.
                                m_oLI.SpecialOrderApproval = true;
                            }

                            //Update QuoteStatus to valid
                            if (oWEA.EngineeringCompleted)
                            {
                                // The caller reads this through UpdateQuoteStatus; it also decides
                                // below whether the quote is ordered.
                                m_bUpdateQuoteStatus = true;
                            }

                            //Find all parallel tasks that were created for the same event
                            QuoteTask[] oAllRelatedTasks = m_oQuote.QuoteWFInfo.Tasks.Cast<QuoteTask>().Where(x =>
                                    x.IsSilentProcess
                                    && x.LineItemID != m_oCurrentTask.LineItemID
                                    && x.TaskID == m_oCurrentTask.TaskID
                                    && (x.Status == QuoteTaskStatuses.Pending || x.Status == QuoteTaskStatuses.ReadyToStart)
                                    && x.GroupID == m_oCurrentTask.GroupID
                                    && m_oLIM.LineItems.Cast<clsLineItem>().FirstOrDefault(li => li.LineItemID == x.LineItemID) != null
                            ).ToArray();

                            // Parallel tasks are silent tasks of other lines in this master with
                            // the same task and group that are still pending or ready. Each is
                            // completed too, and the status flag is ANDed with each result, so one
                            // false EngineeringCompleted turns it off. A failure returns early,
                            // leaving earlier tasks completed.
                            for (int iCTI = 0; iCTI < oAllRelatedTasks.Count(); iCTI++)
                            {
                                oWEA = new WorkflowEventArgs();
                                oWEA.QuoteTask = oAllRelatedTasks[iCTI];
                                oWEA.QuoteInfo = m_oQuote.QuoteWFInfo;
                                oWEA.FromQuote = m_bFromQuote;

                                CompleteCustomTask(this, oWEA);

                                if (!oWEA.TaskCompleted)
                                    return;


                                m_bUpdateQuoteStatus &= oWEA.EngineeringCompleted;
                            }
                        }
                    }
                    else if (m_bUseDynamicSpecialOrderStatus
                        && !m_UseDynamicDirectEntry
                        && !m_oCurrentStepDynamic.FinalStep
                        && comboApproval.SelectedIndex == 1)
                    {
                        // beginning status, changing approval to yes - be sure they want to move the status

                        string sTargetStatus = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderName(m_oCurrentStepDynamic.TargetStatus);

                        // Asks before a dynamic, non-direct, non-final step moves the line to its
                        // target status because approval was set to Yes; No aborts without saving.
                        DialogResult dr = MessageBox.Show(SpecialOrderResources.Strings.AreYouSureYouWishToMoveTheStatusOfThisSpecialOrderFrom + m_oCurrentStepDynamic.Name + SpecialOrderResources.Strings.To + sTargetStatus + "?",
                                            SpecialOrderResources.Strings.AdvanceStatusConfirmation,
                                            MessageBoxButtons.YesNo);

                        if (dr == DialogResult.No)
                        {
                            return;
                        }

                    }

                    // Saves the line; in workflow mode this runs after the tasks were completed.
                    GetData(false, false, false);

                    if (m_bUpdateQuoteStatus && m_oQuote.SpecialOrderEngineerOnOrder)
                    {
                        // Ordering sequence: save the master on the server, set the last update
                        // time to DateTime.MaxValue, unlock the quote for this user, call the
                        // order callback and record that the quote was ordered.
                        m_oAppObject.RemoteDataAccessSQL.AddSmartLineItemMaster(m_oQuote.QuotationID, LineItemMaster, Guid.Empty, false, null, null, m_oQuote.HashCodeTypeVersion);
                        m_oAppObject.RemoteDataAccessSQL.SetLastUpdateTime(m_oQuote.QuotationID, DateTime.MaxValue, "Special Order Advance");
                        m_oAppObject.RemoteDataAccessSQL.UnlockQuote(m_oQuote.QuotationID, m_oAppObject.RemoteDataAccessSQL.UserID);

                        m_oOrderDelegate(m_oQuote.QuotationID);
                        m_bQuoteOrdered = true;
                    }

                    // Closes the modal form with OK.
                    this.DialogResult = DialogResult.OK;
                }
            }
            else
            {

                // this if rule keeps us from updating the data in manufacturing AccountManagerSpecialOrder
                if (m_oAppObject.User.Manufacturer)
                {
                    // In edit-unit-only mode only manufacturers write the document and notes back,
                    // and GetData is not used, so prices and statuses are left as they are.
                    m_oLI.SpecialOrderChangesDocument = textDocument.Text;
                    m_oLI.SpecialOrderChangesInternalNotes = rtfInternalNotes.Text;

                    UpdateLineItemMaster();
                }
                //exit this from without data update ... they can do stuff in the RO view
                if (NoLinesNeedEngineering(m_oLI.LineItemID, m_oLIM))
                {
                    // With no line left needing engineering, the quote may go to order; this path
                    // does not set QuoteOrdered.
                    m_bUpdateQuoteStatus = true;
                }

                if (m_bUpdateQuoteStatus && m_oQuote.SpecialOrderEngineerOnOrder)
                {
                    m_oOrderDelegate(m_oQuote.QuotationID);
                }

                //close this form
                this.DialogResult = DialogResult.OK;
            }


        }

        /// <summary>
        /// This loads everything from the forms to the line item
        /// </summary>
        private void GetData(bool UpdateFinalStatus, bool Cancel, bool CancelFinal)
        {
            // Dynamic-status mode has its own save routine. UpdateFinalStatus is not read on
            // either path; Cancel and CancelFinal choose how the status is set when engineering is
            // cancelled.
            if (m_bUseDynamicSpecialOrderStatus)
            {
                GetDataDynamic(UpdateFinalStatus, Cancel, CancelFinal);
                return;

            }

            // Special-order fields, approval and the change documents are only written for lines
            // that are still special units.
            if (m_oLI.SpecialOrderUnit)
            {
                if (!m_bEnableCustomProcessWF)
                {
                    if (m_oCurrentStep == null && m_oLI.ConfiguratorType == ConfiguratorTypes.Inventory) // Only Inventory Manager uses this route.
                    {
                        // Without this step object the status comparison on the next lines would
                        // read a null step; the synthetic step targets Finished.
                        m_oCurrentStep = new CustomProcessStep();
                        m_oCurrentStep.TargetStatus = SpecialOrderStatus.Finished;
                    }
                    //set the date
                    if (m_oLI.specialOrderStatus != m_oCurrentStep.TargetStatus)
                    {
                        // The special-order date is stamped with server time only when the line's
                        // status will change to the step's target.
                        m_oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                    }
                }


                if (!m_bEnableCustomProcessWF && (comboApproval.SelectedIndex == 1))
                {
                    // Approval Yes first sets Finished; when not cancelling, the status block
                    // further down replaces it with the step's target status.
                    m_oLI.specialOrderStatus = SpecialOrderStatus.Finished;
                }

                m_oLI.SpecialOrderCanCopy = true;

                if (!m_bEnableCustomProcessWF)
                {
                    // Outside workflow mode approval follows the combo index (0 false, 1 true); in
                    // workflow mode it was set by task completion.
                    m_oLI.SpecialOrderApproval = Convert.ToBoolean(comboApproval.SelectedIndex);
                }

                m_oLI.SpecialOrderAttachmentData = m_btAttachment;
                m_oLI.SpecialOrderAttachementFileName = textBoxAttachmentName.Text;

                // Approval date and process-complete flag always move together with approval.
                if (m_oLI.SpecialOrderApproval)
                {
                    m_oLI.SpecialOrderApprovalDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                    m_oLI.SpecialOrderProcessComplete = true;
                }
                else
                {
                    m_oLI.SpecialOrderApprovalDate = DateTime.MinValue;
                    m_oLI.SpecialOrderProcessComplete = false;
                }

                m_oLI.SpecialOrderChangesDocument = textDocument.Text;
                m_oLI.SpecialOrderChangesInternalNotes = rtfInternalNotes.Text;
                m_oLI.Description = textDescription.Text;

            }

            #region Programming Point For SO
            var param = new BeforeSpecialOrderUnitUpdatePricingParams(m_oAppObject, m_oQuote, m_oLIM, m_oLI);
            // The before-pricing hook can stop the rest of the save, including custom fields,
            // status changes, silent-line processing and the write-back into the master.
            if (!m_oProgrammingPoints.BeforeSpecialOrderUnitUpdatePricing(param))
            {
                return;
            }
            #endregion

            // When prices come from configuration or price mods they are only marked as set,
            // unless the hook forces a pricing call; then the branches below run.
            if ((m_oAppObject.AppConfig.PKSetsSpecialOrderPrice || m_oAppObject.AppConfig.SpecialOrderShowPriceMods)
                && !param.Result.ForceUpdatePricingCall)
            {
                m_oLI.SpecialUnitPricingSet = true;
            }
            else if (m_oLI.SpecialOrderUnit && (float.Parse(textPrice.Text) > 0 || float.Parse(textDealerPrice.Text) > 0))
            {
                // Entered prices become the line's list, dealer and manufacturer prices; the
                // dealer price counts as overridden only when positive. For example list 1200 and
                // dealer 0 give ListPrice 1200, DealerPrice 0, no override, and UpdatePricing then
                // recalculates the margin.
                m_oLI.SpecialUnitPricingSet = true;
                m_oLI.ListPrice = double.Parse(textPrice.Text);
                m_oLI.DealerPrice = double.Parse(textDealerPrice.Text);

                m_oLI.ManufacturerPrice = double.Parse(textPrice.Text);
                m_oLI.OverrideDealerPrice = float.Parse(textDealerPrice.Text) > 0 && m_oLI.SpecialOrderUnit;

                UpdatePricing();

            }
            else if (param.Result.ForceUpdatePricingCall)
            {
                // A forced pricing call without entered prices reprices the line using its current
                // values.
                UpdatePricing();
            }

            if (m_oLI.SpecialOrderUnit
                && m_oLI.SpecialOrderChangesNotApproved != null
                && m_oLI.SpecialOrderChangesNotApproved.Length > 0)
            {

                // The rejection reason is written back only when the line already had one,
                // matching when LoadData made the box editable.
                m_oLI.SpecialOrderChangesNotApproved = textOrderFailed.Text;
            }

            // Any special-order expiry date is cleared on each save.
            m_oLI.SpecialOrderExpireDate = DateTime.MinValue;

            if (pnlCustomComboBox.Visible)
            {
                if (cboCustom.SelectedItem != null)
                {
                    // The custom combo value is only saved while its panel is shown and an item is
                    // selected.
                    m_oLI.SpecialOrderCustomField1 = cboCustom.SelectedItem.ToString();
                }
            }

            if (pnlCustomTextBox.Visible)
            {
                // Stored in CustomTextField1 here; GetDataDynamic stores the same box in
                // SpecialOrderCustomField2, and only when it has text.
                m_oLI.CustomTextField1 = txtCustom.Text;
            }

            if (!m_bEnableCustomProcessWF)
            {

                // Not cancelling: approval Yes moves the line to the step's target status.
                // Cancelling: a final cancel sets Error, otherwise the line is requeued, and
                // either way the date is stamped with server time.
                if (!Cancel)
                {
                    if (comboApproval.SelectedIndex == 1)
                    {
                        m_oLI.specialOrderStatus = m_oCurrentStep.TargetStatus;
                    }
                }
                else
                {
                    if (CancelFinal)
                    {
                        m_oLI.specialOrderStatus = SpecialOrderStatus.Error;
                        m_oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                    }
                    else
                    {
                        m_oLI.specialOrderStatus = SpecialOrderStatus.STATUS_REQUEUED;
                        m_oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                    }

                }

                // The quote-level flag is raised when the current step is final, the cancel is
                // final or the line is no longer special, and then only if no line of the master
                // still needs engineering; otherwise the opened flag and email date are reset so
                // the special-order email is sent again.
                if (m_oQuote != null)
                {

                    //if the engineering is complete OR the unit has been requeued
                    if ((!m_bEnableCustomProcessWF && m_oCurrentStep.FinalStep || m_bEnableCustomProcessWF && m_oCurrentTask.ChildLinks.Count == 0) || (CancelFinal) || (m_oLI.SpecialOrderUnit == false))
                    {
                        //If the approval box has been marked then display the approval button = true and
                        if (m_oLI.SpecialOrderApproval && NoLinesNeedEngineering(m_oLI.LineItemID, m_oLIM))
                        {
                            // Approved with no line left to engineer: the caller should update the
                            // quote status.
                            m_bUpdateQuoteStatus = true;
                        }
                        else
                        {
                            if (m_oLI.SpecialOrderUnit == false && NoLinesNeedEngineering(this.m_oLI.LineItemID, m_oLIM))
                                m_bUpdateQuoteStatus = true;
                            else if (CancelFinal && NoLinesNeedEngineering(this.m_oLI.LineItemID, this.m_oLIM))
                                m_bUpdateQuoteStatus = true;
                        }
                    }
                    else
                    {
                        m_oLI.SpecialOrderOpened = false;
                        m_oLI.SpecialOrderEmailSent = DateTime.MinValue;
                    }

                    // The chosen engineer is stored on the quote; the assignment for the selected
                    // status is recorded on the server only when every other line shares that
                    // status.
                    if (m_oAppObject.AppConfig.SpecialOrderShowQuoteListView && cboUserAssigned.Enabled && cboUserAssigned.SelectedItem != null)
                    {
                        m_oQuote.SpecialOrderAssignedToUserID = ((clsUser)cboUserAssigned.SelectedItem).UserID;

                        // 35990 -  Set this user as personal, if he has accepted the task
                        SpecialOrderStatusAssignment();

                    }
                    // The owner is stored on the quote only when its combo is enabled and has a
                    // selection.
                    if (m_oAppObject.AppConfig.SpecialOrderShowQuoteListView && cboOwner.Enabled && cboOwner.SelectedItem != null)
                    {
                        m_oQuote.SpecialOrderOwnerUserID = ((clsUser)cboOwner.SelectedItem).UserID;
                    }
                }
                else
                {
                    //If close on final or 
                    if (m_oCurrentStep.FinalStep || m_oCurrentTask.ChildLinks.Count == 0 || CancelFinal || (m_oLI.SpecialOrderUnit == false))
                    {
                        // Without a quote object the quote's status is reset on the server by the
                        // cached quote ID.
                        m_oAppObject.RemoteDataAccessSQL.UpdateQuoteStatus(m_gQuoteID, QuoteStatus.None);

                    }
                    else
                    {
                        //26549 - make sure that the SO email get re-sent when engineering is cancelled
                        m_oLI.SpecialOrderOpened = false;
                        m_oLI.SpecialOrderEmailSent = DateTime.MinValue;
                    }
                }
            }

            // Runs after all line fields are set so the copy to silent lines sees the final
            // values.
            ProcessEditedLineItems((!m_bFromQuote));    //OBJ-1261 GetData is used in ProgrammingPoint which is only called from quote, 
                                                        //however, for safety, set this as !m_bFromQuote, in case this method is used for other source.

            UpdateLineItemMaster();
        }


        /// <summary>
        /// Same job as GetData for dynamic statuses: statuses are integer IDs, approval depends on
        /// whether the status is final, and a markup percent can raise the entered prices.
        /// </summary>
        private void GetDataDynamic(bool UpdateFinalStatus, bool Cancel, bool CancelFinal)
        {
            if (m_oLI.SpecialOrderUnit)
            {
                if (!m_bEnableCustomProcessWF)
                {
                    //set the date
                    if (m_oLI.SpecialOrderStatusID != m_oCurrentStepDynamic.TargetStatus)
                    {
                        // The date is stamped with server time when the line's status ID differs
                        // from the current step's target.
                        m_oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                    }

                    SpecialOrderStatusDynamic oSOSD = (comboStatus.SelectedItem as SpecialOrderStatusDynamic);

                    if (m_UseDynamicDirectEntry)
                    {
                        // Direct entry stores the selected status ID, or -1 when nothing is
                        // selected.
                        int iStatus = (oSOSD == null) ? -1 : oSOSD.ID;
                        m_oLI.SpecialOrderStatusID = iStatus;
                    }
                    else
                        if (comboApproval.SelectedIndex == 1)
                        {
                            // Approval Yes moves the line to the step's target. If the selected
                            // status is not final, approval is reset to No, which also fires the
                            // approval handler.
                            m_oLI.SpecialOrderStatusID = m_oCurrentStepDynamic.TargetStatus;
                            // rules (easier to maintain this way)
                            //Not final - not approved, final - approved
                            if (oSOSD == null || (!oSOSD.IsFinal))
                            {
                                comboApproval.SelectedIndex = 0;
                            }
                        }

                    if (m_UseDynamicDirectEntry)
                    {
                        // Direct entry takes approval from the combo. Otherwise approval needs
                        // both a final status and Yes in the combo; for example a non-final target
                        // with Yes was reset to No above, so approval ends false.
                        m_oLI.SpecialOrderApproval = Convert.ToBoolean(comboApproval.SelectedIndex);
                    }
                    else//dynamic, mix, not direct
                    {
                        m_oLI.SpecialOrderApproval = m_oAppObject.SpecialOrderStatuses.IsFinal(m_oLI.SpecialOrderStatusID) && Convert.ToBoolean(comboApproval.SelectedIndex);
                    }

                    // Approval date and process-complete flag follow approval.
                    if (m_oLI.SpecialOrderApproval)
                    {
                        m_oLI.SpecialOrderApprovalDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                        m_oLI.SpecialOrderProcessComplete = true;
                    }
                    else
                    {
                        m_oLI.SpecialOrderApprovalDate = DateTime.MinValue;
                        m_oLI.SpecialOrderProcessComplete = false;
                    }
                }

                // These fields are written for every special unit, including in workflow mode.
                m_oLI.SpecialOrderCanCopy = true;
                m_oLI.SpecialOrderAttachmentData = m_btAttachment;
                m_oLI.SpecialOrderAttachementFileName = textBoxAttachmentName.Text;
                m_oLI.SpecialOrderChangesDocument = textDocument.Text;
                m_oLI.SpecialOrderChangesInternalNotes = rtfInternalNotes.Text;
                m_oLI.Description = textDescription.Text;

            }
            // With configured or price-mod pricing the prices are only marked as set.
            if (m_oAppObject.AppConfig.PKSetsSpecialOrderPrice || m_oAppObject.AppConfig.SpecialOrderShowPriceMods)
            {
                m_oLI.SpecialUnitPricingSet = true;

            }
            else if (float.Parse(textPrice.Text) > 0 && m_oLI.SpecialOrderUnit)
            {
                // Entered prices are used, and a positive markup raises the list price and copies
                // it to dealer and manufacturer price. For example list 1000 with markup 15 gives
                // 1000 × 115 / 100 = 1150 for all three, replacing the entered dealer price.
                m_oLI.SpecialUnitPricingSet = true;
                m_oLI.ListPrice = double.Parse(textPrice.Text);
                m_oLI.DealerPrice = double.Parse(textDealerPrice.Text);

                m_oLI.ManufacturerPrice = double.Parse(textPrice.Text);
                if (double.Parse(txtMarkupPercent.Text) > 0)
                {
                    // Iterate prices by markup percentage
                    m_oLI.ListPrice = (m_oLI.ListPrice * ((100 + double.Parse(txtMarkupPercent.Text)) / 100));
                    // Dealer and manufacturer price follow the marked-up list price.
                    m_oLI.DealerPrice = m_oLI.ListPrice;
                    m_oLI.ManufacturerPrice = m_oLI.ListPrice;
                }

                UpdatePricing();

            }
            //If dealer price is changed to zero then update the line price.
            else if (float.Parse(textDealerPrice.Text) > 0 && m_oLI.SpecialOrderUnit)
            {
                // Same assignments as the branch above, reached when the list price is not
                // positive but the dealer price is.
                m_oLI.SpecialUnitPricingSet = true;
                m_oLI.ListPrice = double.Parse(textPrice.Text);
                m_oLI.DealerPrice = double.Parse(textDealerPrice.Text);
                m_oLI.ManufacturerPrice = double.Parse(textPrice.Text);
                if (double.Parse(txtMarkupPercent.Text) > 0)
                {
                    // Iterate prices by markup percentage
                    m_oLI.ListPrice = (m_oLI.ListPrice * ((100 + double.Parse(txtMarkupPercent.Text)) / 100));
                    m_oLI.DealerPrice = m_oLI.ListPrice;
                    m_oLI.ManufacturerPrice = m_oLI.ListPrice;
                }

                UpdatePricing();
            }

            if (m_oLI.SpecialOrderUnit
                && m_oLI.SpecialOrderChangesNotApproved != null
                && m_oLI.SpecialOrderChangesNotApproved.Length > 0)
            {
                // Only written back when the line already had a rejection reason.
                m_oLI.SpecialOrderChangesNotApproved = textOrderFailed.Text;
            }

            // Expiry cleared on each save.
            m_oLI.SpecialOrderExpireDate = DateTime.MinValue;
            if (pnlCustomComboBox.Visible)
            {
                if (cboCustom.SelectedItem != null)
                {
                    m_oLI.SpecialOrderCustomField1 = cboCustom.SelectedItem.ToString();
                }
            }
            // The custom text box is written only when it is shown and has text.
            if (pnlCustomTextBox.Visible && txtCustom.Text.Length > 0)
            {
                m_oLI.SpecialOrderCustomField2 = txtCustom.Text;
            }

            // Cancelling sets a status looked up by name and stamps the date; a final cancel uses
            // the Error status. The assigned engineer is then replaced by the server's assignment
            // for the new status.
            if (Cancel)
            {

                if (CancelFinal)
                {
                    m_oLI.SpecialOrderStatusID = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("Error");
                    m_oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                }
                else
                {
                    m_oLI.SpecialOrderStatusID = m_oAppObject.SpecialOrderStatuses.FindSpecialOrderID("BOM)");
                    m_oLI.SpecialOrderDate = m_oAppObject.RemoteDataAccessSQL.GetServerTime();
                }
                m_oQuote.SpecialOrderAssignedToUserID = this.m_oAppObject.RemoteDataAccessSQL.GetSpecialOrderStatusAssignment(m_oQuote.QuotationID, m_oLI.SpecialOrderStatusID);
            }

            // The quote-level flag is raised as in GetData; here an approved line also counts as
            // closing. A final step clears the email-sent date; other steps also clear the opened
            // flag.
            if (!m_bEnableCustomProcessWF)
            {
                if (m_oQuote != null)
                {
                    //If close on final or close because item is complete don't delete everything because cost shows
                    //may need to add additional cost showing and still be able to engineer
                    if (m_oCurrentStepDynamic.FinalStep || CancelFinal || (m_oLI.SpecialOrderUnit == false) || m_oLI.SpecialOrderApproval)
                    {
                        //If the approval box has been marked then display the approval button = true and
                        if (m_oLI.SpecialOrderApproval && NoLinesNeedEngineering(m_oLI.LineItemID, m_oLIM))
                        {
                            // Approved with no line left to engineer: the caller should update the
                            // quote status.
                            m_bUpdateQuoteStatus = true;
                        }
                        else
                        {
                            if (m_oLI.SpecialOrderUnit == false && NoLinesNeedEngineering(m_oLI.LineItemID, m_oLIM))
                                m_bUpdateQuoteStatus = true;
                            else if (CancelFinal && NoLinesNeedEngineering(m_oLI.LineItemID, m_oLIM))
                                m_bUpdateQuoteStatus = true;
                        }
                        if (m_oCurrentStepDynamic.FinalStep && !m_bEnableCustomProcessWF)
                            m_oLI.SpecialOrderEmailSent = DateTime.MinValue;

                    }
                    else
                    {
                        m_oLI.SpecialOrderOpened = false;
                        m_oLI.SpecialOrderEmailSent = DateTime.MinValue;
                    }

                    // Assigned user and owner are saved under the same conditions as in GetData.
                    if (m_oAppObject.AppConfig.SpecialOrderShowQuoteListView && cboUserAssigned.Enabled && cboUserAssigned.SelectedItem != null)
                    {
                        m_oQuote.SpecialOrderAssignedToUserID = ((clsUser)cboUserAssigned.SelectedItem).UserID;
                        // 35990 -  Set this user as personal, if he has accepted the task
                        SpecialOrderStatusAssignment();
                    }

                    if (m_oAppObject.AppConfig.SpecialOrderShowQuoteListView && cboOwner.Enabled && cboOwner.SelectedItem != null)
                    {
                        m_oQuote.SpecialOrderOwnerUserID = ((clsUser)cboOwner.SelectedItem).UserID;
                    }

                }
                else
                {
                    //If close on final or 
                    if (m_oCurrentStepDynamic.FinalStep || CancelFinal || (m_oLI.SpecialOrderUnit == false) || m_oLI.SpecialOrderApproval)
                    {
                        // Without a quote object the quote's status is reset on the server by the
                        // cached quote ID.
                        m_oAppObject.RemoteDataAccessSQL.UpdateQuoteStatus(m_gQuoteID, QuoteStatus.None);
                        if (m_oCurrentStepDynamic.FinalStep && !m_bEnableCustomProcessWF)
                            m_oLI.SpecialOrderEmailSent = DateTime.MinValue;
                    }
                    else
                    {
                        //26549 - make sure that the SO email get re-sent when engineering is cancelled
                        m_oLI.SpecialOrderOpened = false;
                        m_oLI.SpecialOrderEmailSent = DateTime.MinValue;
                    }
                }
            }

            // Passes false, so workflow info for silent lines is updated but not saved through
            // SaveQuoteWFInfo here.
            ProcessEditedLineItems(false);

            // Puts the edited line back into the master after all fields are set.
            UpdateLineItemMaster();


        }

        /// <summary>
        /// Puts the line item back into the line item master for saving.
        /// </summary>
        private void UpdateLineItemMaster()
        {
            // Top-level lines are checked first; a match is replaced in place at the same index so
            // line order is kept. Otherwise that line's child lines are searched before moving on,
            // and the search stops at the first match.
            for (int iCLI = 0; iCLI < m_oLIM.LineItems.Count; iCLI++)
            {
                clsLineItem oLILooped = (clsLineItem)m_oLIM.LineItems[iCLI];
                if (oLILooped.LineItemID == m_oLI.LineItemID)
                {
                    m_oLIM.LineItems.RemoveAt(iCLI);
                    m_oLIM.LineItems.Insert(iCLI, m_oLI);
                    break;
                }

                if (UpdateLineItem(oLILooped))
                    break;
            }

        }

        /// <summary>
        /// Depth-first search through nested child lines for the edited line's ID; a match is
        /// replaced at its index and true stops every caller's loop. Returns false when the subtree
        /// has no match.
        /// </summary>
        private bool UpdateLineItem(clsLineItem LI)
        {
            for (int iCLI = 0; iCLI < LI.LineItems.Count; iCLI++)
            {
                clsLineItem oLILooped = LI.LineItems[iCLI];
                if (oLILooped.LineItemID == m_oLI.LineItemID)
                {
                    LI.LineItems.RemoveAt(iCLI);
                    LI.LineItems.Insert(iCLI, m_oLI);
                    return true;
                }
                else
                {
                    if (UpdateLineItem(oLILooped))
                        return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Updates the margin so that the the pricing is all correct when the unit is becoming 
        /// a special order.
        /// </summary>
        private void UpdatePricing()
        {
            // Repricing path: with no tiered pricing for the brand (from the hook) and none on the
            // line, the line's margin is updated between the before and after margin hooks.
            // Otherwise every master of the brand that needs repricing is updated through the
            // tiered-promotion helper.
            var useCustomerListPriceCodes = m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);
            //check for tiered promotions first
            var param = new WeltaRia.ProgrammingPoints.DoesTieredPricingExistForBrandParameters(m_oQuote, m_oLIM.BrandID);
            if (!m_oProgrammingPoints.DoesTieredPricingExistForBrand(param) && !m_oLI.DoesTieredPricingExist())
            {
                var beforeUpdateMarginParams = new WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters(
                    WeltaRia.ProgrammingPoints.BeforeUpdateMarginParametersTypes.LineItem,
                    m_oQuote,
                    m_oLIM,
                    m_oLI,
                    m_oAppObject);
                m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParams);

                m_oAppObject.UpdateMarginFromQuote(m_oLIM, m_oLI, m_oQuote, true, false, useCustomerListPriceCodes);

                var afterUpdateMarginParams = new WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters(
                    WeltaRia.ProgrammingPoints.AfterUpdateMarginParametersTypes.LineItem,
                    m_oQuote,
                    m_oLIM,
                    m_oLI,
                    m_oAppObject);
                m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParams);
            }
            else
            {
                LineItemMasterList newLIMsWithModifiedPriceFields = m_oQuote.GetLineItemMastersToReprice(m_oLIM.BrandID);
                ZALDETIA.HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, m_oAppObject,
                    useCustomerListPriceCodes, newLIMsWithModifiedPriceFields, m_oLIM.BrandID);
            }

        }



        private bool NoLinesNeedEngineering(Guid LineItemID, clsLineItemMaster oLIM)
        {
            // Passes the edited line's ID and the master to the shared helper, which decides
            // whether any line still needs engineering.
            return SpecialOrderHelper.NoLinesNeedEngineering(m_oAppObject, m_oQuote, oLIM, LineItemID);
        }

        /// <summary>
        /// Each check shows its own message, so two bad prices give two message boxes. Both prices
        /// must parse as double and the markup must parse and be zero or more; for example markup
        /// -5 throws inside the try, is caught and reported. Returns false if any check failed.
        /// </summary>
        private bool ValidData()
        {
            bool bRes = true;

            try
            {
                double.Parse(textPrice.Text);
            }
            catch
            {
                ZALDETIABox.Show(SpecialOrderResources.Strings.InvalidPrice, SpecialOrderResources.Strings.Error);
                bRes = false;
            }

            try
            {
                double.Parse(textDealerPrice.Text);
            }
            catch
            {
                ZALDETIABox.Show(SpecialOrderResources.Strings.InvalidPrice, SpecialOrderResources.Strings.Error);
                bRes = false;
            }
            try
            {
                if (double.Parse(txtMarkupPercent.Text) < 0)
                {
                    throw new ApplicationException("Invalid percent");
                }

            }
            catch
            {
                ZALDETIABox.Show(SpecialOrderResources.Strings.InvalidMarkupPercent, SpecialOrderResources.Strings.Error);
                bRes = false;
            }

            return bRes;
        }

        private void butCancelEng_Click(object sender, EventArgs e)
        {
            RunCancelEngineering();
        }

        /// <summary>
        /// Shows the cancel dialog with the current rejection reason. On OK the line is saved as a
        /// final cancel, approval and pricing are reset, workflow handlers are told, the form
        /// closes with OK and true is returned; dismissing returns false and changes nothing.
        /// </summary>
        private bool RunCancelEngineering()
        {
            //Added for reason engineering is not being accepted

            FormCancelSpecialUnit oFCSU = new FormCancelSpecialUnit(this.Icon, m_oLI.SpecialOrderChangesNotApproved);

            if (oFCSU.ShowDialog(this) == DialogResult.OK)
            {
                // GetData runs before the reason is set, so the text it copied from the rejection
                // box is replaced by the dialog's message.
                GetData(false, true, true);

                m_oLI.SpecialOrderChangesNotApproved = oFCSU.Message;
                m_oLI.SpecialOrderApproval = false;
                m_oLI.SpecialOrderApprovalDate = DateTime.MinValue;
                m_oLI.SpecialOrderOpened = false;
                m_oLI.SpecialOrderEmailSent = DateTime.MinValue;
                m_oLI.SpecialUnitPricingSet = false;

                if (!m_oAppObject.AppConfig.AllowReEngineerCanceledLines)
                {
                    // When cancelled lines may not be re-engineered, this line and every silent
                    // line are marked complete; otherwise the line is left open for
                    // re-engineering.
                    m_oLI.SpecialOrderProcessComplete = true;  //having this true stops the silent process lines from getting reengineered
                    foreach (clsLineItem oLi in m_oLIM.LineItems)
                    {
                        if (m_oSilentlyProcessingLIs.Exists(x => x.LineItemID == oLi.LineItemID && oLi.LineItemID != m_oLI.LineItemID))
                        {
                            oLi.SpecialOrderProcessComplete = true;  //having this true stops the parallet process lines from getting reengineered
                        }
                    }
                }
                else
                {
                    m_oLI.SpecialOrderProcessComplete = false;
                }

                if (CancelEngineering != null)
                {
                    if (m_oCurrentTask == null)
                    {
                        // With no current task, the first task of this line in the quote, of any
                        // type, is used.
                        foreach (QuoteTask oTask in m_oQuote.QuoteWFInfo.Tasks)
                        {
                            if (oTask.LineItemID == m_oLI.LineItemID)
                            {
                                m_oCurrentTask = oTask;
                                break;
                            }
                        }

                    }
                    //Found the current task and call event
                    WorkflowEventArgs oWEA = new WorkflowEventArgs();
                    oWEA.QuoteTask = m_oCurrentTask;
                    oWEA.QuoteInfo = m_oQuote.QuoteWFInfo;
                    oWEA.FromQuote = m_bFromQuote;

                    // Raised for the current task first, then for each silent task of another line
                    // in this master with the same task and group; unlike Advance, task status is
                    // not checked here.
                    CancelEngineering(this, oWEA);


                    //Find all parallel tasks that were created for the same event
                    QuoteTask[] oAllRelatedTasks = m_oQuote.QuoteWFInfo.Tasks.Cast<QuoteTask>().Where(x =>
                            x.IsSilentProcess
                            && x.LineItemID != m_oCurrentTask.LineItemID
                            && x.TaskID == m_oCurrentTask.TaskID
                            && x.GroupID == m_oCurrentTask.GroupID
                            && m_oLIM.LineItems.Cast<clsLineItem>().FirstOrDefault(li => li.LineItemID == x.LineItemID) != null
                    ).ToArray();


                    //Now cancel engineering on line items in line item master
                    for (int iCTI = 0; iCTI < oAllRelatedTasks.Count(); iCTI++)
                    {
                        oWEA = new WorkflowEventArgs();
                        oWEA.QuoteTask = oAllRelatedTasks[iCTI];
                        oWEA.QuoteInfo = m_oQuote.QuoteWFInfo;
                        oWEA.FromQuote = m_bFromQuote;

                        CancelEngineering(this, oWEA);
                    }

                }

                // Setting DialogResult closes the modal form.
                DialogResult = DialogResult.OK;

                return true;
            }

            return false;

        }

        /// <summary>
        /// Add an attachment to the special order
        /// </summary>
        private void butAddAttachment_Click(object sender, System.EventArgs e)
        {
            // The chosen file is read whole, zipped into memory and named after the part after the
            // last backslash; it only reaches the line item when the form saves.
            OpenFileDialog ofd = new OpenFileDialog();

            ofd.CheckFileExists = true;
            ofd.InitialDirectory = "C:\\";
            ofd.Filter = "All Files (*.*)|*.*";
            ofd.FilterIndex = 0;
            ofd.RestoreDirectory = true;

            if (ofd.ShowDialog() == DialogResult.OK)
            {
                string sNameAndPath = ofd.FileName;

                if (File.Exists(sNameAndPath))
                {
                    m_btAttachment = Zip.ZipData(GetFile(sNameAndPath));
                    textBoxAttachmentName.Text = GetFileName(sNameAndPath);
                }
            }
        }

        /// <summary>
        /// Deletes the attachment that was put up by the AccountManager
        /// </summary>
        private void butDelete_Click(object sender, System.EventArgs e)
        {
            // Clearing the name and bytes removes the attachment from the line on the next save;
            // nothing happens when no name is shown.
            if (textBoxAttachmentName.Text.Length > 0)
            {
                if (MessageBox.Show(this, SpecialOrderResources.Strings.DeleteAttachment, SpecialOrderResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    textBoxAttachmentName.Text = "";
                    m_btAttachment = null;
                }
            }
        }

        /// <summary>
        /// Saves the attachment off to the directory that the user chooses
        /// </summary>
        private void butSaveAttachment_Click(object sender, System.EventArgs e)
        {
            // Offered only when an attachment name is shown; the stored bytes are unzipped and
            // written to the chosen path.
            if (textBoxAttachmentName.Text.Length > 0)
            {
                SaveFileDialog sfd = new SaveFileDialog();
                sfd.InitialDirectory = ".";
                sfd.Filter = "All files (*.*)|*.*";
                sfd.FilterIndex = 1;
                sfd.OverwritePrompt = true;
                sfd.FileName = textBoxAttachmentName.Text;

                if (sfd.ShowDialog() == DialogResult.OK)
                {
                    SaveFile(sfd.FileName, Zip.UnZipDataByte(m_btAttachment));
                }
            }
        }

        /// <summary>
        /// Saves a file off
        /// </summary>
        private bool SaveFile(string FileAndPath, byte[] Data)
        {
            // OpenOrCreate followed by SetLength(0) truncates an existing file before writing. The
            // method always returns true; IO errors propagate to the caller.
            FileStream fs = new FileStream(FileAndPath, FileMode.OpenOrCreate);
            fs.SetLength(0);
            BinaryWriter bw = new BinaryWriter(fs);
            bw.Write(Data);
            bw.Close();
            fs.Close();
            return true;
        }

        /// <summary>
        /// Opens a file
        /// </summary>
        private byte[] GetFile(string FileAndPath)
        {
            // Reads the whole file into a buffer sized from the stream length with one Read call;
            // files too large for an int length make the conversion throw.
            byte[] baFile = null;

            FileStream fs = new FileStream(FileAndPath, FileMode.Open);
            BinaryReader br = new BinaryReader(fs);
            baFile = new Byte[fs.Length];
            br.Read(baFile, 0, Convert.ToInt32(fs.Length));
            br.Close();
            fs.Close();

            return baFile;
        }

        /// <summary>
        /// Gets a file name from a full path
        /// </summary>
        private string GetFileName(string Name)
        {
            // Returns the text after the last backslash, for example "C:\docs\spec.pdf" gives
            // "spec.pdf"; with no backslash LastIndexOf returns -1, so the whole string is
            // returned.
            return Name.Substring(Name.LastIndexOf("\\") + 1);
        }

        /// <summary>
        /// Check enable the advance button based on the status.
        /// </summary>
        private void comboStatus_SelectedIndexChanged(object sender, EventArgs e)
        {
            // User changes only, and never in workflow mode. In dynamic mode, when every other
            // line already has the chosen status, the server's assignment for that status is
            // loaded and its user is selected; the selection is cleared first so no user stays
            // selected if none matches.
            if (!m_bLoading && !m_bEnableCustomProcessWF)
            {
                comboStatusChanged();
                if (m_bUseDynamicSpecialOrderStatus && UpdateAssignedTo())
                {
                    SpecialOrderStatusDynamic oSOSD = (comboStatus.SelectedItem as SpecialOrderStatusDynamic);

                    int iStatus = (oSOSD == null) ? -1 : oSOSD.ID;

                    m_oQuote.SpecialOrderAssignedToUserID = this.m_oAppObject.RemoteDataAccessSQL.GetSpecialOrderStatusAssignment(m_oQuote.QuotationID, iStatus);
                    cboUserAssigned.SelectedItem = null;
                    foreach (clsUser oU in cboUserAssigned.Items)
                    {
                        if (oU.UserID == m_oQuote.SpecialOrderAssignedToUserID)
                        {
                            cboUserAssigned.SelectedItem = oU;
                            break;
                        }

                    }

                }

            }
        }

        /// <summary>
        /// Dynamic mode only: the selected status becomes the current dynamic step. While the quote
        /// is in EngineeringOnOrder, a final step enables approval; a non-final step resets
        /// approval to No and leaves it editable only without direct entry. Otherwise both combos
        /// are locked.
        /// </summary>
        private void comboStatusChanged()
        {
            if (m_bUseDynamicSpecialOrderStatus)
            {
                SpecialOrderStatusDynamic oSOSD = (comboStatus.SelectedItem as SpecialOrderStatusDynamic);

                int iStatus = (oSOSD == null) ? -1 : oSOSD.ID;

                CustomProcessStepDynamic cpsd = null;
                // GetCustomProcessStepDynamic never returns null, so the null check below always
                // passes.
                cpsd = GetCustomProcessStepDynamic(iStatus);

                m_oCurrentStepDynamic = cpsd;
                if (m_oQuote.Status == QuoteStatus.EngineeringOnOrder)
                {
                    if (cpsd != null)
                    {
                        if (cpsd.FinalStep)
                        {
                            comboApproval.Enabled = true;
                        }
                        else
                        {
                            comboApproval.SelectedIndex = 0;
                            if (m_UseDynamicDirectEntry)
                            {
                                comboApproval.Enabled = false;
                            }
                            else
                            {
                                comboApproval.Enabled = true;
                            }

                        }
                    }
                }
                else
                {
                    comboApproval.Enabled = false;
                    comboStatus.Enabled = false;
                }

            }

        }

        /// <summary>
        /// Returns true when every other line in every master of the quote already has the selected
        /// status ID, and also when the quote has no other lines. For example other lines at 3 and
        /// 3 with selection 3 give true; 3 and 4 give false. The break only leaves the inner loop,
        /// but a false result cannot change back.
        /// </summary>
        private bool UpdateAssignedTo()
        {
            bool bRes = true;

            int iStatus;
            if (m_bUseDynamicSpecialOrderStatus)
            {
                SpecialOrderStatusDynamic oSOSD = (comboStatus.SelectedItem as SpecialOrderStatusDynamic);

                iStatus = (oSOSD == null) ? -1 : oSOSD.ID;

            }
            else
            {
                // Fixed-step mode compares the step's waiting status converted to int with the
                // lines' status IDs.
                iStatus = Convert.ToInt32(((CustomProcessStep)comboStatus.SelectedItem).WaitingStatus);
            }

            foreach (object oLIMLooped in m_oQuote.LineItemMasters)
            {
                foreach (clsLineItem oLI in ((clsLineItemMaster)oLIMLooped).LineItems)
                {
                    if (m_oLI.LineItemID != oLI.LineItemID && oLI.SpecialOrderStatusID != iStatus)
                    {
                        bRes = false;
                        break;
                    }

                }
            }



            return bRes;
        }

        /// <summary> if we are going to a status where some one is already Personal for this lineitemmaster, we don't need to manually assign again
        /// </summary>
        private void SpecialOrderStatusAssignment()
        {

            // Recorded on the server only when all other lines share the selected status; callers
            // check that a user is selected before calling.
            if (UpdateAssignedTo())
            {
                int iStatus;
                if (m_bUseDynamicSpecialOrderStatus)
                {
                    SpecialOrderStatusDynamic oSOSD = (comboStatus.SelectedItem as SpecialOrderStatusDynamic);

                    iStatus = (oSOSD == null) ? -1 : oSOSD.ID;

                }
                else
                {
                    iStatus = Convert.ToInt32(((CustomProcessStep)comboStatus.SelectedItem).WaitingStatus);
                }

                m_oAppObject.RemoteDataAccessSQL.SetSpecialOrderStatusAssignment(m_oQuote.QuotationID, iStatus, ((clsUser)cboUserAssigned.SelectedItem).UserID);
            }
        }

        /// <summary>
        /// Returns the first dynamic step whose waiting status equals the ID. When none matches it
        /// returns a placeholder step with waiting and target status -1 and FinalStep false, so
        /// callers always get an object.
        /// </summary>
        private CustomProcessStepDynamic GetCustomProcessStepDynamic(int iStatus)
        {
            foreach (KeyValuePair<int, CustomProcessStepDynamic> o in m_oCPC.DynamicSteps)
            {
                CustomProcessStepDynamic oStep = o.Value;
                if (oStep.WaitingStatus == iStatus)
                {
                    return oStep;
                }
            }
            return new CustomProcessStepDynamic() { FinalStep = false, Name = "", WaitingStatus = -1, TargetStatus = -1 };
        }

        /// <summary>
        /// Changeing your status changes the next status
        /// </summary>
        private void comboApproval_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Caption and width are reset on each change. Yes locks the status combo; in dynamic
            // non-direct mode the button then reads the configured advance-status name at width
            // 104 when the line's status is not final, or Finish when it is. No re-enables the
            // status combo only with direct entry.
            btnAdvance.Text = SpecialOrderResources.Strings.Advance;
            btnAdvance.Width = m_iWidthForSaveButton;

            if (comboApproval.SelectedIndex == 1)
            {
                comboStatus.Enabled = false;

                if (m_bUseDynamicSpecialOrderStatus)
                {
                    if (!m_UseDynamicDirectEntry)
                    {
                        if (!m_oAppObject.SpecialOrderStatuses.IsFinal(m_oLI.SpecialOrderStatusID))
                        {
                            btnAdvance.Text = m_oAppObject.AppConfig.SpecialOrderAdvanceStatusButtonName;
                            btnAdvance.Width = 104;
                        }
                        else
                        {
                            btnAdvance.Text = SpecialOrderResources.Strings.Finish;
                        }
                    }
                }
            }
            else
                if (m_bUseDynamicSpecialOrderStatus)
                {
                    if (m_UseDynamicDirectEntry)
                    {
                        comboStatus.Enabled = true;
                    }
                }

            // The button's panel is kept 6 pixels wider than the button.
            pnlAdvanceBtn.Width = btnAdvance.Width + 6;
        }

        /// <summary>
        /// When a user clicks the item for pricemods these ar the actions taken. 
        /// </summary>
        private void btnPriceMod_Click(object sender, EventArgs e)
        {
            ShowPriceMods();
        }

        /// <summary>
        /// Display the pricemod form
        /// </summary>
        private void ShowPriceMods()
        {
            //Get the client information from the server security
            var useCustomerListPriceCodes = m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);

            bool bSelectionChanged, bApplyPricingModifierTree, bApplyFactory, bApplyDiscounts;

            ZALDETIA.PriceMods.LineItemDiscountsShared.DisplayLineItemDiscountsForm(
                m_oLIM, m_oLI, m_oQuote, -1, m_oAppObject, m_oProgrammingPoints, this.Icon, this, 
                useCustomerListPriceCodes,
                LineItemDiscountsFormContext.SpecialOrder,
                out bApplyDiscounts, out bSelectionChanged, out bApplyPricingModifierTree, out bApplyFactory);

            textPrice.Text = m_oLI.ListPrice.ToString();
            textDealerPrice.Text = m_oLI.DealerPrice.ToString();

        }

        private void btnEditBOM_Click(object sender, EventArgs e)
        {
            // Uses the line's stored special-order BOM, or generates one when none is stored. The
            // configurator struct stays at its default here; only the type table is filled.
            this.Cursor = Cursors.WaitCursor;
            string sBOM = m_oLI.SpecialOrderBOM;
            List<MultilevelBomWrapper> bomContent = new List<MultilevelBomWrapper>();
            string rootName = string.Empty;

            #region get configurator setting
            ConfiguratorStruct oConfigSetting = new ConfiguratorStruct();
            //get the configurator settings from database
            ConfiguratorStructList oConfiguratorStructList = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false);
            Hashtable oConfiguratorTypes = new Hashtable();
            foreach (ConfiguratorStruct iCFu in oConfiguratorStructList)
            {
                oConfiguratorTypes.Add(iCFu.ConfiguratorID, iCFu);
            }
            #endregion

            var oCallConfigurator = new CallConfigurator(oConfigSetting, m_oAppObject, m_oProgrammingPoints, m_oQuote, oConfiguratorTypes);

            //Fix for the issue that the bom are not working properly when call eclipse.
            if(m_oAppObject.User.Manufacturer && m_oAppObject.RemoteDataAccessSQL.IsCalnovioEnvironment())
            {
                // Manufacturer users get the generation data-access mode when the server reports
                // the particular environment checked here.
                oCallConfigurator.DataAccessMode = WeltaRia.ConfiguratorDataAccessModes.Generation;
            }
            
            oCallConfigurator.ParentWindowHandle = this.Handle;

            #region generate BOM
            if (sBOM == null || sBOM.Length == 0)
            {
                sBOM = oCallConfigurator.GenerateBOM(m_oLIM, m_oLI.LineItemID, m_oLI.PKGeneratedLineID);
            }
            #endregion

            #region open multilevel BOM viewer to display
            // Parses the BOM into viewer wrappers and reports the root node name.
            bomContent = ZALDETIA.CommonLibrary.MultilevelBom.GetMultilevelBillOfMaterialsForLine(sBOM, out rootName);

            CallConfigurator.EnsureAppObjectConfiguratorLatestVersionsSet(m_oAppObject);

            this.m_oViewer = new ZALDETIA.CommonLibrary.MultilevelBomViewer(new ZALDETIA.CommonLibrary.MultiLevelBomViewerParameters()
            {
                Wrappers = bomContent,
                Editable = true,
                SchedulerConnectionString = m_oAppObject.AppConfig.SQLServerConnectionString,
                RootNodeName = rootName,
                InternalUser = m_oAppObject.User.Manufacturer,
                PkBrandID = Convert.ToInt32(m_oLIM.BrandID)
            });
            Cursor = Cursors.Default;
            // The handler reads m_oViewer, which is why the viewer is kept in a field until it is
            // disposed and cleared.
            this.m_oViewer.SearchPartNamesButtonClick += new EventHandler(m_oViewer_SearchPartNamesButtonClick);
            // Only OK writes the edited BOM XML back onto the line; any other result discards the
            // edits.
            if (this.m_oViewer.ShowDialog(this) == DialogResult.OK)
            {
                m_oLI.SpecialOrderBOM = m_oViewer.GetBOMXml();
            }
            this.m_oViewer.Dispose();
            this.m_oViewer = null;
            #endregion
        }

        /// <summary>
        /// Open another Gui search for find part names
        /// </summary>
        void m_oViewer_SearchPartNamesButtonClick(object sender, EventArgs e)
        {
            // Builds a scheduler data-access object from a new scheduler configuration, opens the
            // part search in return-part mode and passes the chosen item's text back to the
            // viewer. Any exception is shown in a message box.
            try
            {
                SchedulerConfiguration config = new SchedulerConfiguration();
                if (config != null)
                {
                    BaseDataAccess oDA = BaseDataAccessStatic.CreateDataAccessObject(config);
                    oDA.Initialize(config, m_oAppObject.User);
                    oDA.ApplicationConfig = m_oAppObject.AppConfig;
                    FormSearch oFS = new FormSearch(oDA, CallMenuTypes.CallMenuType_Scheduler);
                    oFS.BehavioralState = FormSearchBehavioralStates.ReturnPart;
                    if (oFS.ShowDialog(this) == DialogResult.OK)
                    {
                        if (oFS.ReturnListViewItem != null)
                        {
                            m_oViewer.SearchPartNamesResult = oFS.ReturnListViewItem.Text;
                        }
                    }
                }
            }
            catch (Exception errMsg)
            {
                MessageBox.Show("There was an error while loading the Part Search form: " + errMsg.ToString(),
                    "Error Occurred");
            }
        }

        private void btnExtApp1_Click(object sender, EventArgs e)
        {
            // The hook receives whether the first program is available and decides whether to
            // launch it.
            var oParams = new OnBaseSpecialOrderExternalApp1ClickParameters(m_oAppObject, m_oQuote, m_oLI) { 
                IsExternalApp1Available = this.IsExternalApp1Available()
            };
            var result = m_oProgrammingPoints.OnBaseSpecialOrderExternalApp1Click(oParams);
            if (result.LaunchExternalApp)
            {
                LaunchExternalApp1();
            }
        }

        private void btnExtApp2_Click(object sender, EventArgs e)
        {
            // The second program is launched without a hook.
            LaunchExternalApp2();
        }

        /// <summary>
        /// The configured path must be non-empty and exist. Parameters are added in order and stop
        /// at the first None, so parameter 1 QuoteNumber, 2 None, 3 UserID passes only the quote
        /// number; values are joined with single spaces.
        /// </summary>
        private void LaunchExternalApp1()
        {
            if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath1.Length == 0)
            {
                MessageBox.Show(SpecialOrderResources.Strings.ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator,
                    SpecialOrderResources.Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            if (!File.Exists(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath1))
            {
                MessageBox.Show(SpecialOrderResources.Strings.TheFile + m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath1 + SpecialOrderResources.Strings.DoesNotExistPleaseContactYourSystemAdministrator,
                    SpecialOrderResources.Strings.ExternalApplicationLaunch,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return;
            }

            string sCommandLineParams = "";

            if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter1 != ExternalAppLaunchParameter.None)
            {
                sCommandLineParams = GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter1);

                if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter2 != ExternalAppLaunchParameter.None)
                {
                    sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter2);

                    if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter3 != ExternalAppLaunchParameter.None)
                    {
                        sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter3);

                        if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter4 != ExternalAppLaunchParameter.None)
                        {
                            sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter4);

                            if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter5 != ExternalAppLaunchParameter.None)
                            {
                                sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter5);

                                if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter6 != ExternalAppLaunchParameter.None)
                                {
                                    sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter6);

                                    if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter7 != ExternalAppLaunchParameter.None)
                                    {
                                        sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch1Parameter7);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Launch failures are shown to the user with the exception message.
            try
            {
                Process.Start(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath1, sCommandLineParams);
            }
            catch (Exception ex)
            {
                MessageBox.Show(SpecialOrderResources.Strings.ThereWasAnErorrLaunchingTheApplication + ex.Message + "\n\n" + SpecialOrderResources.Strings.IfTheProblemPersistsPleaseContactYourSystemAdministrator,
                    SpecialOrderResources.Strings.ExternalApplicationLaunch,
                    MessageBoxButtons.OK, 
                    MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Same checks and parameter chain as LaunchExternalApp1, for the second configured program
        /// and its parameters, with the Hand icon on errors.
        /// </summary>
        private void LaunchExternalApp2()
        {
            if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath2.Length == 0)
            {
                MessageBox.Show(SpecialOrderResources.Strings.ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator,
                    SpecialOrderResources.Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            if (!File.Exists(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath2))
            {
                MessageBox.Show(SpecialOrderResources.Strings.TheFile + m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath2 + SpecialOrderResources.Strings.DoesNotExistPleaseContactYourSystemAdministrator,
                    SpecialOrderResources.Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            string sCommandLineParams = "";

            if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter1 != ExternalAppLaunchParameter.None)
            {
                sCommandLineParams = GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter1);

                if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter2 != ExternalAppLaunchParameter.None)
                {
                    sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter2);

                    if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter3 != ExternalAppLaunchParameter.None)
                    {
                        sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter3);

                        if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter4 != ExternalAppLaunchParameter.None)
                        {
                            sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter4);

                            if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter5 != ExternalAppLaunchParameter.None)
                            {
                                sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter5);

                                if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter6 != ExternalAppLaunchParameter.None)
                                {
                                    sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter6);

                                    if (m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter7 != ExternalAppLaunchParameter.None)
                                    {
                                        sCommandLineParams += " " + GetCommandLineString(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunch2Parameter7);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Launch failures are shown to the user with the exception message.
            try
            {
                Process.Start(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath2, sCommandLineParams);
            }
            catch (Exception ex)
            {
                MessageBox.Show(SpecialOrderResources.Strings.ThereWasAnErorrLaunchingTheApplication + "+\n" + ex.Message + "\n\n " + SpecialOrderResources.Strings.IfTheProblemPersistsPleaseContactYourSystemAdministrator,
                    SpecialOrderResources.Strings.ExternalApplicationLaunch,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            }
        }

        private bool IsExternalApp1Available()
        {
            // The && short-circuits, so the right is checked only for a non-empty path and the
            // file only when the user holds the right.
            return m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath1.Length > 0
                && m_oAppObject.User.ValidateSecurity("SpecialOrderExternalAppLaunch1")
                && File.Exists(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath1);
        }

        private bool IsExternalApp2Available()
        {
            // Same three checks as IsExternalApp1Available, for the second program and its right.
            return m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath2.Length > 0
                && m_oAppObject.User.ValidateSecurity("SpecialOrderExternalAppLaunch2")
                && File.Exists(m_oAppObject.AppConfig.SpecialOrderExternalAppLaunchPath2);
        }

        /// <summary>
        /// Returns a string for a type of External App Launcher parameter
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        private string GetCommandLineString(ExternalAppLaunchParameter eType)
        {
            // Returns the value for one launch parameter type, or the literal text "null" when the
            // value is missing or the type is unknown. Only the customer ID case falls through to
            // the return at the end.
            DataSet dsClientShipping;
            string _ret;
            switch (eType)
            {
                case ExternalAppLaunchParameter.CompanyID:
                    if (m_oQuote != null)
                    {
                        return m_oAppObject.DataAccess.GetClientIntegrationID(m_oQuote.ClientID);
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.CusmtomerID:
                    if (m_oQuote != null && m_oQuote.quoteShippingInfo != null)
                    {
                        dsClientShipping = m_oAppObject.DataAccess.GetClientShipping2(m_oQuote.quoteShippingInfo.ClientShippingRecordID);
                        try
                        {
                            // Reads the first row of the shipping dataset; manufacturers read one
                            // column name and other users another. A missing table, row or column
                            // gives "null".
                            if (m_oAppObject.User.Manufacturer)
                                _ret = dsClientShipping.Tables[0].Rows[0]["IntegrationID"].ToString();
                            else
                                _ret = dsClientShipping.Tables[0].Rows[0]["IntergrationID"].ToString();
                        }
                        catch
                        {
                            _ret = "null";
                        }
                    }
                    else
                    {
                        return "null";
                    }

                    break;
                case ExternalAppLaunchParameter.LineItemNumber:
                    if (m_oQuote != null && m_oLIM != null && m_oLI != null)
                    {
                        // Master number, a dash and line number, for example 3 and 2 give "3-2";
                        // the display variant below uses the master's display number.
                        return m_oLIM.Number + "-" + m_oLI.Number;
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.DisplayLineItemNumber:
                    if (m_oQuote != null && m_oLIM != null && m_oLI != null)
                    {
                        return m_oLIM.NumberForDisplay + "-" + m_oLI.Number;
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.ExternalQuoteID:
                    if (m_oQuote != null)
                    {
                        if (m_oQuote.IntegrationID.Length > 0)
                        {
                            return m_oQuote.IntegrationID;
                        }
                        else
                        {
                            return "null";
                        }
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.QuoteNumber:
                    if (m_oQuote != null)
                    {
                        if (m_oQuote.UserQuoteNumber.Length > 0)
                        {
                            return m_oQuote.UserQuoteNumber;
                        }
                        else
                        {
                            return "null";
                        }
                    }
                    else
                    {
                        return "null";
                    }

                case ExternalAppLaunchParameter.UserID:
                    if (m_oAppObject.User != null)
                    {
                        if (m_oAppObject.User.UserName.Length > 0)
                        {
                            return m_oAppObject.User.UserName;
                        }
                        else
                        {
                            return "null";
                        }
                    }
                    else
                    {
                        return "null";
                    }
                default:
                    return "null";
            } // switch (param)   
            return _ret;
        }

        private void btnLIMDrawing_Click(object sender, EventArgs e)
        {
            // Same flow as butDrawing_Click, but the drawing is stored on the master rather than
            // the line, and the dialog also lists all files.
            String sFile = "";

            OpenFileDialog ofd = new OpenFileDialog();
            ofd.CheckFileExists = false;
            ofd.InitialDirectory = "C:\\";
            ofd.Filter = "DXF files (*.dxf)|*.dxf|All Files (*.*)|*.*";
            ofd.FilterIndex = 0;
            ofd.RestoreDirectory = true;

            if (ofd.ShowDialog() == DialogResult.OK)
            {
                sFile = ofd.FileName;
            }

            try
            {
                FileInfo oFI = new FileInfo(sFile);
                if (oFI.Exists)
                {
                    StreamReader stREAD = File.OpenText(sFile);


                    RenderDXF oRDXF = new RenderDXF();
                    ArrayList oAL = oRDXF.RenderDXFDrawing(stREAD);
                    if (oAL != null && oAL.Count > 0)
                    {
                        PrimeConverter oPC = new PrimeConverter();
                        m_oLIM.SpecialUnitDrawing = oPC.ConvertPrimeToStream(oAL);
                        m_oLIM.SpecialUnitDrawingSet = true;
                    }

                    stREAD.Close();
                    stREAD = null;
                }
            }
            catch
            {
            }
        }
        //Set a flag used to warn about unsaved changes before editing the unit
        private void textPrice_TextChanged(object sender, EventArgs e)
        {
            // Any edit of a price or text field marks the form as changed until the next LoadData.
            m_bQuoteDirty = true;
        }
        private void textDealerPrice_TextChanged(object sender, EventArgs e)
        {
            m_bQuoteDirty = true;
        }
        private void textDocument_TextChanged(object sender, EventArgs e)
        {
            m_bQuoteDirty = true;
        }
        private void rtfInternalNotes_TextChanged(object sender, EventArgs e)
        {
            m_bQuoteDirty = true;
        }

        //Load the Attachments UI dialog
        private void btnQuoteAttachments_Click(object sender, EventArgs e)
        {
            // The attachments are copied once, before the first dialog opened from a quote, so
            // Cancel can restore that state. The dialog is told whether it is not opened from a
            // quote, and an OK from a quote marks the form changed.
            if (m_bFromQuote && m_oOriginalQuoteAttachments == null)
            {
                m_oOriginalQuoteAttachments = m_oQuote.QuoteAttachments.Clone(false);
            }
            FormQuoteAttachments attachmentsForm = new FormQuoteAttachments(this.Icon, m_oQuote, m_oAppObject.DataAccess, !m_bFromQuote, m_oAppObject, m_oLIM);
            //If we're in mfr mode, and the user clicked OK in the dialog, the quote will be dirty
            if (attachmentsForm.ShowDialog(this) == DialogResult.OK && m_bFromQuote)
            {
                m_bQuoteDirty = true;
            }
        }

        //Handle the reversion of quote attachments when "Cancel" is clicked and the quote is dirty
        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // On Cancel, which ShowDialog also reports when the close box is used, the quote's
            // attachments are replaced by the saved copy; nothing happens if the attachments
            // dialog was never opened.
            base.OnFormClosing(e);
            if (this.DialogResult == DialogResult.Cancel && m_oOriginalQuoteAttachments != null)
            {
                m_oQuote.QuoteAttachments.Clear();
                foreach (QuoteAttachmentBase qa in m_oOriginalQuoteAttachments)
                {
                    m_oQuote.QuoteAttachments.Add(qa);
                }
            }
        }

        /// <summary>
        /// Removes approval status for other lines in LIM. A special order approval, when the unit has been changed
        /// Dec201409 -M32SP7-1080 : 'special order approval' is now lineitemmaster-based / no longer line item based  
        /// </summary>
        private void RemoveApprovalForOtherLinesInLIM()
        {
            // Every other line of the master loses approval, status, email and pricing flags; in
            // workflow mode its tasks are removed and the status combo is rebuilt once per line.
            foreach (clsLineItem oLineItem in m_oLIM.LineItems)
            {
                if (oLineItem.LineItemID != m_oLI.LineItemID)
                {
                    oLineItem.SpecialOrderApproval = false;
                    oLineItem.specialOrderStatus = SpecialOrderStatus.None;
                    oLineItem.SpecialOrderStatusID = 0;
                    oLineItem.SpecialOrderOpened = false;
                    oLineItem.SpecialOrderEmailSent = DateTime.MinValue;
                    oLineItem.SpecialUnitPricingSet = false;
                    oLineItem.SpecialOrderProcessComplete = false;
                    if (m_bEnableCustomProcessWF)
                    {
                        QuoteWFInfo.RemoveAllCustomProcessTasksForLine(m_oQuote.QuoteWFInfo, oLineItem.LineItemID);
                        LoadStatusList();
                    }
                }
            }
        }

        private void CopySpecialOrderInfoToSilentProcessLineItems()
        {
            // Every silent line other than the edited one gets the edited line's approval, dates,
            // attachment, notes, rejection reason, custom fields, statuses and flags; prices,
            // description and change document are not copied.
            foreach (clsLineItem oLi in m_oLIM.LineItems)
            {
                if (m_oSilentlyProcessingLIs.Exists(x => x.LineItemID == oLi.LineItemID && oLi.LineItemID != m_oLI.LineItemID))
                {
                    //copy the SO info to this line
                    oLi.SpecialOrderApproval = m_oLI.SpecialOrderApproval;
                    oLi.SpecialOrderApprovalDate = m_oLI.SpecialOrderApprovalDate;
                    oLi.SpecialOrderAttachementFileName = m_oLI.SpecialOrderAttachementFileName;
                    oLi.SpecialOrderAttachmentData = m_oLI.SpecialOrderAttachmentData;
                    oLi.SpecialOrderCanCopy = m_oLI.SpecialOrderCanCopy;
                    oLi.SpecialOrderChangesInternalNotes = m_oLI.SpecialOrderChangesInternalNotes;
                    oLi.SpecialOrderChangesNotApproved = m_oLI.SpecialOrderChangesNotApproved;
                    oLi.SpecialOrderCustomField1 = m_oLI.SpecialOrderCustomField1;
                    oLi.SpecialOrderCustomField2 = m_oLI.SpecialOrderCustomField2;
                    oLi.SpecialOrderDate = m_oLI.SpecialOrderDate;
                    oLi.SpecialOrderEmailSent = m_oLI.SpecialOrderEmailSent;
                    oLi.SpecialOrderExpireDate = m_oLI.SpecialOrderExpireDate;
                    oLi.SpecialOrderOpened = m_oLI.SpecialOrderOpened;
                    oLi.SpecialOrderProcessComplete = m_oLI.SpecialOrderProcessComplete;
                    oLi.specialOrderStatus = m_oLI.specialOrderStatus;
                    oLi.SpecialOrderStatusID = m_oLI.SpecialOrderStatusID;
                    oLi.SpecialOrderUnit = m_oLI.SpecialOrderUnit;
                    oLi.SpecialUnitPricingSet = m_oLI.SpecialUnitPricingSet;

                }
            }
        }

        /// <summary>
        /// Lines whose tasks are queued for deletion leave the silent list before the copy. Tasks
        /// for the remaining silent lines are created and written only when engineering has started
        /// or tasks are queued for deletion, and workflow info is saved directly only when
        /// isSaveToDatabase is true.
        /// </summary>
        private void ProcessEditedLineItems(bool isSaveToDatabase)
        {
            if (m_oSilentlyProcessingLIs != null)
            {
                if (m_oQuote.QuoteWFInfo.TasksToDelete != null)
                {
                    foreach (QuoteTask oTask in m_oQuote.QuoteWFInfo.TasksToDelete)
                    {
                        clsLineItem oLI = m_oSilentlyProcessingLIs.FirstOrDefault(x => x.LineItemID == oTask.LineItemID);
                        if (oLI != null)
                            m_oSilentlyProcessingLIs.Remove(oLI);
                    }
                }


                //copy info from main line item to all of the silent processing lines
                CopySpecialOrderInfoToSilentProcessLineItems();
            }

            if ((m_oSilentlyProcessingLIs != null && m_oSilentlyProcessingLIs.Count > 0 && m_bEngineeringStarted) ||
                (m_oQuote.QuoteWFInfo.TasksToDelete != null && m_oQuote.QuoteWFInfo.TasksToDelete.Count > 0))
            {
                //This is where we handle silent tasks
                Workflow oWF = WorkflowHelperShared.GetCustomProcessWF(m_oAppObject);
                QuoteWFInfo oWorkFlowInfo = m_oQuote.QuoteWFInfo;
                // Creates the custom process tasks for the silent lines in the quote's workflow
                // info, passed by ref so the helper can replace it.
                WorkflowHelperShared.AddCustomProcessTasks(m_oAppObject, m_oSilentlyProcessingLIs, ref oWorkFlowInfo, oWF, true);

                //Insert silent task into the database
                WorkflowHelperShared.UpdateQuoteWorkflow(m_oAppObject, oWorkFlowInfo, true, false);
                // Orphaned tasks are removed after the new ones are added, so tasks for lines no
                // longer in the master or silent list are dropped.
                WorkflowHelperShared.CleanUpOrphanedTasks(m_oQuote, m_oSilentlyProcessingLIs, m_oLIM);

                if (isSaveToDatabase)
                {
                    WorkflowHelperShared.SaveQuoteWFInfo(oWorkFlowInfo, m_oAppObject);
                }



            }

        }

    }
}
