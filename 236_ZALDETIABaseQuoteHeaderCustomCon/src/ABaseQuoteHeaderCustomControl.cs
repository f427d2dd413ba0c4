/*
 * Defines the abstract WinForms base control for custom quote header panels. The host gives it
 * state through write-only properties: the quote, the application object, the client and ship-to
 * IDs, and the parent header. Derived controls read that state from the protected fields. The
 * control reports changes back to the host by raising events through protected On… methods, each
 * of which does nothing when no handler is attached. Every other member is a virtual hook with a
 * neutral default. The validation defaults reset the error list and pass, and the other hooks do
 * nothing.
 */
using System;
using System.Collections;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IASIQuoteHeader;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.ProgrammingPoints;


namespace ZALDETIA.BaseQuoteHeaderCustomControl
{
    public abstract class ABaseQuoteHeaderCustomControl : System.Windows.Forms.UserControl , IBaseQuoteHeaderCustomControl
    {
        /// <summary>
        /// Null until ValidateSubmit or ValidateSave runs, so Errors returns null before the first
        /// validation.
        /// </summary>
        protected QuoteHeaderErrorList m_ErrorList;
        protected clsQuotation m_oQuote;
        protected clsApplicationObject m_oAppObject;
        /// <summary>
        /// Guid.Empty until the host sets ClientID; likewise for the ship-to ID below.
        /// </summary>
        protected Guid m_gClientID;
        protected Guid m_gClientShipID;
        protected IASIQuoteHeader.IASIQuoteHeader m_ParentQuoteHeader;
        /// <summary>
        /// Exposed read/write through ProgrammingPoints; this class only stores it.
        /// </summary>
        protected AProgrammingPoints m_programmingPoints;

        /// <summary>
        /// Property QuoteHeaderXML - Read Quote Header XML
        /// </summary>
        public abstract string QuoteHeaderXML { get; }


        public event OnQuoteSetDirtyHandler QuoteSetDirty;
        protected virtual void OnQuoteSetDirty()
        {
            // With no subscriber, marking the quote dirty is silently skipped; the other On…
            // raisers follow the same pattern.
            if (QuoteSetDirty != null) QuoteSetDirty();
        }

        public event OnUpdatePricingHandler QuoteUpdatePricing;
        protected virtual void OnQuoteUpdatePricing(bool updatePricing)
        {
            if (QuoteUpdatePricing != null) QuoteUpdatePricing(updatePricing);
        }

        public event OnRefreshLinesHandler RefreshLineItems;
        protected virtual void OnRefreshLineItems(clsQuotation oQuote, bool RefreshQuoteHeader)
        {
            if (RefreshLineItems != null) RefreshLineItems(oQuote, RefreshQuoteHeader);
        }

        public event OnSetQuoteNoteHandler SetQuoteNote;
        protected virtual void OnSetQuoteNote(int NoteBox, string Note)
        {
            if (SetQuoteNote != null) SetQuoteNote(NoteBox, Note);
        }

        public event OnChangeClientHandler ChangeClient;

        protected virtual void OnChangeClient(Guid gOldClientID, bool DoNotDisplaySelectClientUI)
        {
            if (ChangeClient != null) ChangeClient(gOldClientID, DoNotDisplaySelectClientUI);
        }

        public event OnChangeBusinessSegmentHandler BusinessSegmentChanged;

        public event OnFieldValueChangeHandler FieldValueChanged;

        /// <summary>
        /// A callback supplied from outside; this class never invokes it, so it may stay null
        /// unless a derived control or the host uses it.
        /// </summary>
        public System.Action<bool> EnableJobInfo { get; set; }

        public AProgrammingPoints ProgrammingPoints
        {
            get
            {
                return m_programmingPoints;
            }
            set
            {
                m_programmingPoints = value;
            }
        }


        protected virtual void OnFieldValueChanged(Control controlChanged)
        {
            if (FieldValueChanged != null)
                FieldValueChanged(controlChanged);
        }
        protected virtual void OnBusinessSegmentChanged(int businessSegmentID)
        {
            // The handler takes no arguments, so subscribers are told only that a change happened,
            // not which segment was chosen.
            if (BusinessSegmentChanged != null)
                BusinessSegmentChanged();
        }
        /// <summary>
        /// Event OnSetClientTaxCode - will be called by SourceControl when it wants to inform
        /// other controls about the clientID that has been selected and about the fact that the 
        /// Tax code has been assigned
        /// </summary>
        public event OnSetClientTaxCodeHandler SetClientTaxCode;
        protected virtual void OnSetClientTaxCode(ref ClientTaxCode ctc, bool DefaultTaxCode, bool IgnoreUserOverride, ref bool TaxExempt, bool DefaultTaxExempt)
        {
            // Because ctc and TaxExempt are passed by ref, subscribers can overwrite them and the
            // caller sees the new values. With no subscriber, both keep the values passed in.
            if (SetClientTaxCode != null) SetClientTaxCode(ref ctc, DefaultTaxCode, IgnoreUserOverride, ref TaxExempt, DefaultTaxExempt);
        }

        public event OnSaveCurrentQuote SaveCurrentQuote;
        protected virtual bool OnSaveCurrentQuote(clsQuotation quote, bool reopen, bool updateTimeStamp, bool saveToServer, bool checkReorder, bool checkCertifyStatus, bool skipMasterControlValidation, bool askUserAboutServerSave, bool secondaryPass)
        {
            // Defaults to false, so a save requested with no subscriber reports failure rather
            // than success.
            bool retvalue = false;
            // Forwards all nine flags unchanged and appends a fixed false as the tenth delegate
            // argument, which callers of this method cannot set.
            if (SaveCurrentQuote != null) retvalue = SaveCurrentQuote(quote, reopen, updateTimeStamp, saveToServer, checkReorder, checkCertifyStatus, skipMasterControlValidation, askUserAboutServerSave, secondaryPass, false);
            return retvalue;
        }

        /// <summary>
        /// UpdateQuoteHeader - updates the quote header
        /// </summary>
        public virtual void UpdateQuoteHeader(IBaseQuoteHeaderCustomControlParams param)
        {
        }

        /// <summary>
        /// Overridable function ReFreshQuoteHeader - rewrite this.  It refreshes the quote header.
        /// </summary>
        public virtual void ReFreshQuoteHeader(IBaseQuoteHeaderCustomControlParams param)
        {
        }


        /// <summary>
        /// Property "Errors" - Retrieves errors
        /// </summary>
        public virtual QuoteHeaderErrorList Errors
        {
            get
            {
                return m_ErrorList;
            }
        }

        /// <summary>
        /// Function ValidateSubmit - rewrite this
        /// </summary>
        public virtual bool ValidateSubmit(ArrayList LineItemMaster)
        {
            // Replaces any previous list with an empty one so errors from an earlier validation
            // are not reported again. Because this base version adds no errors, it returns true.
            m_ErrorList = new QuoteHeaderErrorList();
            return true;
        }

        /// <summary>
        /// Function ValidateSave - rewrite this
        /// </summary>
        public virtual bool ValidateSave(ArrayList LineItemMaster)
        {
            // Same reset as ValidateSubmit: a fresh empty list, then success.
            m_ErrorList = new QuoteHeaderErrorList();
            return true;
        }




        /// <summary>
        /// Function ValidateControl - rewrite this if its used
        /// </summary>
        public virtual void ValidateControl()
        {
        }


        /// <summary>
        /// Property appObject - sets the application object to use
        /// </summary>
        public virtual clsApplicationObject appObject
        {
            set
            {
                this.m_oAppObject = value;
            }
        }

        /// <summary>
        /// Property Quote - stores quote
        /// </summary>
        public virtual clsQuotation Quote
        {
            set
            {
                this.m_oQuote = value;
            }
        }

        /// <summary>
        /// Property ClientID - set client id
        /// </summary>
        public virtual System.Guid ClientID
        {
            set
            {
                this.m_gClientID = value;
            }
        }

        /// <summary>
        /// Property ClientShipID - set shipping client id
        /// </summary>
        public virtual System.Guid ClientShipID
        {
            set
            {
                this.m_gClientShipID = value;
            }
        }

        /// <summary>
        /// Property AdditionalDisocunts - returns name/value list of additional discounts
        /// </summary>
        public virtual clsNamefValueList AdditionalDiscounts
        {
            get
            {
                // Builds a new empty list on every read, so entries a caller adds to the returned
                // list are not kept.
                return new clsNamefValueList();
            }
        }

        /// <summary>
        /// set's the parent quote header
        /// </summary>
        public virtual IASIQuoteHeader.IASIQuoteHeader ParentQuoteHeader
        {
            set
            {
                m_ParentQuoteHeader = value;
            }
        }

        /// <summary>
        /// Line item notifications (add, value-add add, edit, delete, quantity change) are no-ops
        /// here; override them to react to the given master ID.
        /// </summary>
        public virtual void LineItemAdded(Guid LineItemMasterID)
        {
        }

        public virtual void LineItemAddedValueAdd(Guid LineItemMasterID)
        {
        }


        public virtual void LineItemEdited(Guid LineItemMasterID)
        {
        }

        public virtual void LineItemDeleted(Guid LineItemMasterID)
        {
        }

        public virtual void LineItemQtyChanged(Guid LineItemMasterID)
        {
        }

        /// <summary>
        /// rewrite this function - this function is used to tell the custom control to acquire dirty data 
        /// and store it in the quote header object.
        /// </summary>
        public virtual void AcquireDirtyData()
        {
        }

        public virtual void OpportunitySet(Opportunity opportunity)
        {
        }

        public virtual void ProjectOwnerSet(ClientsStruct projectOwner)
        {

        }

        /// <summary>
        /// An out parameter must be assigned on every path. The default false tells the caller not
        /// to keep existing quote discounts.
        /// </summary>
        public virtual void CustomerSet(ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts)
        {
            keepQuoteDiscounts = false;
        }

        public virtual bool AfterQuoteHeaderFieldValueChange(AfterQuoteHeaderFieldValueChangeParam oParam)
        {
            // Returns true by default, so a field change is accepted unless a derived control
            // overrides this to reject it.
            return true;
        }

        /// <summary>
        /// Suspends layout while the resources stored under "$this" are applied, then resumes
        /// without forcing an immediate layout pass.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ABaseQuoteHeaderCustomControl));
            this.SuspendLayout();
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "ABaseQuoteHeaderCustomControl";
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Protected because the class is abstract; only derived controls construct it.
        /// </summary>
        protected ABaseQuoteHeaderCustomControl()
        {
        }
    }
}
