using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IASIQuoteHeader;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.BaseQuoteHeaderCustomControl
{
    /// <summary>
    /// Raised to mark the quote modified so that the host prompts for a save.
    /// </summary>
    public delegate void OnQuoteSetDirtyHandler();
    /// <summary>
    /// The flag tells the host whether pricing should actually be recalculated.
    /// </summary>
    public delegate void OnUpdatePricingHandler(bool updatePricing);
    /// <summary>
    /// Delegate OnRefreshLinesHandler - This delegate is used when the QuoteHeaderCustomControl wants to tell the QuoteLineItemLibrary that a recalc is needed
    /// </summary>
    public delegate void OnRefreshLinesHandler(clsQuotation oQuote, bool RefreshQuoteHeader);
    /// <summary>
    /// NoteBox picks which note field gets Note.
    /// </summary>
    public delegate void OnSetQuoteNoteHandler(int NoteBox, string Note);
    /// <summary>
    /// Carries the previous client ID and whether to suppress the client selection dialog.
    /// </summary>
    public delegate void OnChangeClientHandler(Guid gOldClientID, bool DoNotDisplaySelectClientUI);

    /// <summary>
    /// The ctc and TaxExempt parameters are passed by ref so that handlers can overwrite them. The
    /// Default flags tell whether the values are defaults rather than user choices.
    /// </summary>
    public delegate void OnSetClientTaxCodeHandler(ref ClientTaxCode ctc, bool DefaultTaxCode, bool IgnoreUserOverride, ref bool TaxExempt, bool DefaultTaxExempt);
    /// <summary>
    /// Interface IBaseQuoteHeaderCustomControl links to the quote header control's public interface.
    /// </summary>
    public interface IBaseQuoteHeaderCustomControl
    {
        /// <summary>
        /// The host subscribes to these events to learn what the panel wants done. The panel never
        /// changes the quote workflow directly.
        /// </summary>
        event OnQuoteSetDirtyHandler QuoteSetDirty;
        event OnUpdatePricingHandler QuoteUpdatePricing;
        event OnRefreshLinesHandler RefreshLineItems;
        event OnSetQuoteNoteHandler SetQuoteNote;
        event OnChangeClientHandler ChangeClient;
        event OnSaveCurrentQuote SaveCurrentQuote;
        event OnChangeBusinessSegmentHandler BusinessSegmentChanged;
        event OnFieldValueChangeHandler FieldValueChanged;

        /// <summary>
        /// Property EnableJobInfo - New UI allows for disabling job info fields in certain situations (set after a quote is locked)
        /// </summary>
        Action<bool> EnableJobInfo { get; set; }

        /// <summary>
        /// Function UpdateQuoteHeader - Updates Quote Header
        /// </summary>
        /// <param name="param"></param>
        void UpdateQuoteHeader(IBaseQuoteHeaderCustomControlParams param);

        /// <summary>
        /// Property Errors - gets Errors from quote header.
        /// </summary>
        QuoteHeaderErrorList Errors { get; }

        /// <summary>
        /// Function ValidateSubmit - Validates all fields on control
        /// </summary>
        /// <returns></returns>
        bool ValidateSubmit(ArrayList LineItemMaster);

        /// <summary>
        /// Function ValidateSave - Validates all fields on control
        /// </summary>
        /// <returns></returns>
        bool ValidateSave(ArrayList LineItemMaster);

        /// <summary>
        /// Property QuoteHeaderXML - Read Quote Header XML
        /// </summary>
        string QuoteHeaderXML { get; }

        /// <summary>
        /// Function ValidateControl - Validates fields on this control
        /// </summary>
        void ValidateControl();

        /// <summary>
        /// Property appObject - sets the application object
        /// </summary>
        clsApplicationObject appObject
        {
            set;
        }

        /// <summary>
        /// Property Quote - stores the quote
        /// </summary>
        clsQuotation Quote
        {
            set;
        }

        /// <summary>
        /// Property ClientID - set client id
        /// </summary>
        Guid ClientID
        {
            set;
        }

        /// <summary>
        /// Property ClientShipID - set shipping client id
        /// </summary>
        Guid ClientShipID
        {
            set;
        }

        /// <summary>
        /// Property AdditionalDisocunts - returns name/value list of additional discounts
        /// </summary>
        clsNamefValueList AdditionalDiscounts
        {
            get;
        }

        /// <summary>
        /// Property ParentQuoteHeader - sets parent quote header
        /// </summary>
        IASIQuoteHeader.IASIQuoteHeader ParentQuoteHeader
        {
            set;
        }

        /// <summary>
        /// Functiion LineItemAdded
        /// </summary>
        /// <param name="LineItemMasterID"></param>
        void LineItemAdded(Guid LineItemMasterID);

        /// <summary>
        /// A separate notice from LineItemAdded, raised for the value-add variant of an added line.
        /// </summary>
        void LineItemAddedValueAdd(Guid LineItemMasterID);
        
        /// <summary>
        /// Function LineItemEdited - For Edited Items
        /// </summary>
        /// <param name="LineItemMasterID"></param>
        void LineItemEdited(Guid LineItemMasterID);

        /// <summary>
        /// Function LineItemDeleted - For Deleted Items
        /// </summary>
        /// <param name="LineItemMasterID"></param>
        void LineItemDeleted(Guid LineItemMasterID);

        /// <summary>
        /// Function LineItemQtyChanged - For Qty Changed
        /// </summary>
        /// <param name="LineItemMasterID"></param>
        void LineItemQtyChanged(Guid LineItemMasterID);

        /// <summary>
        /// Called before the quote is persisted. The panel must copy edited control values into the
        /// quote header here, or those edits are lost.
        /// </summary>
        void AcquireDirtyData();

        /// <summary>
        /// Notices sent when the host assigns the project owner or the opportunity to the quote.
        /// </summary>
        void ProjectOwnerSet(ClientsStruct projectOwner);
        void OpportunitySet(Opportunity opportunity);
        /// <summary>
        /// keepQuoteDiscounts tells the host whether the existing quote discounts survive the
        /// customer change. settingDefaultCustomer marks the automatic initial assignment.
        /// </summary>
        void CustomerSet(ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts);

        /// <summary>
        /// Returns whether the header field change is accepted.
        /// </summary>
        bool AfterQuoteHeaderFieldValueChange(AfterQuoteHeaderFieldValueChangeParam oParam);
    }
}
