// ICustomProcess, ICustomProcessReadOnly, ICustomProcessForOrdering, OnQuoteReadyForOrder (used by 078 CustomItemsControl,
// FormSpecialOrder, FormSpecialOrderReadOnly; 009 Form1; 154 EditItemShared): the contract of a special-order (custom
// process) form, built in or loaded from AppConfig.SpecialOrderAssembly.
// Here and not in 078: 154 (which 078 uses) names them too.
using System;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia.SpecialOrder
{
    /// <summary>A special-order quote is ready to be ordered.</summary>
    public delegate void OnQuoteReadyForOrder(Guid gQuoteID);

    /// <summary>The editable special-order form of a line.</summary>
    public interface ICustomProcess
    {
        event WorkflowEventHandler CancelEngineering;
        event WorkflowEventHandler CompleteCustomTask;

        /// <summary>Opens on a step of the custom process (from the workflow queue or the quote).</summary>
        void Initialize(clsApplicationObject appObject, clsLineItem LI, Guid LineItemMasterID, string LineItemNumber, string QuoteNumber, Guid ClientID, Guid QuoteID, Guid QuoteUserID, CustomProcessStep CurrentStep, CustomProcessConfiguration cpc, bool EditUnitOnly, ref clsLineItemMaster LineItemMaster, clsQuotation Quote, CustomProcessStepDynamic CurrentStepDynamic, AProgrammingPoints ProgrammingPoint);

        void Initialize(clsApplicationObject appObject, clsQuotation oQuote, ref clsLineItemMaster oLineItemMaster, clsLineItem oLineItem, bool EditUnitOnly, AProgrammingPoints ProgrammingPoints, bool fromQuote);

        clsLineItem LineItem { get; }
        clsLineItemMaster LineItemMaster { get; }
        bool UpdateQuoteStatus { get; }
        bool QuoteOrdered { get; }
    }

    /// <summary>The read-only special-order form of a line.</summary>
    public interface ICustomProcessReadOnly
    {
        void Initialize(clsQuotation quote, clsLineItem lineItem, ref clsLineItemMaster lineItemMaster, clsApplicationObject appObject, AProgrammingPoints ProgrammingPoints, CustomProcessConfiguration cpc);

        void Initialize(clsApplicationObject appObject, clsQuotation oQuote, ref clsLineItemMaster oLineItemMaster, clsLineItem oLineItem, AProgrammingPoints ProgrammingPoints);

        clsLineItemMaster LineItemMaster { get; }
    }

    /// <summary>A special-order form that can order the quote itself: it calls the handler when the quote is ready.</summary>
    public interface ICustomProcessForOrdering
    {
        void AddEventOnQuoteReadyForOrder(OnQuoteReadyForOrder handler);
    }
}
