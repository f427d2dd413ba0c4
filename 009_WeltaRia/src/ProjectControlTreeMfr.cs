// ProjectControlTreeMfr, used by ProjectControl.
// The manufacturer's project list when the grid-based project tree is not chosen. It shows what ProjectControlGrid
// shows; its events are static (ProjectControl subscribes to them on the class, once), so each grid event is passed on
// to the static one.
using System;
using System.Collections;

namespace WeltaRia
{
    /// <summary>
    /// Every instance forwards its grid events to the same static events, because each constructor
    /// subscribes to its own base events and raises the class-level ones. A subscriber added once
    /// on the class therefore hears from all instances, including ones created after it subscribed.
    /// </summary>
    public class ProjectControlTreeMfr : ProjectControlGrid
    {
        /// <summary>
        /// This delegate hides the grid's delegate of the same name and takes only the quote ID.
        /// The forwarder for DeleteQuote drops the grid event's second argument.
        /// </summary>
        public new delegate void OnDeleteQuoteHandler(Guid gQuoteID);

        /// <summary>
        /// This is typed with the narrower delegate declared above, so its subscribers never
        /// receive the grid's second DeleteQuote argument.
        /// </summary>
        public static new event OnDeleteQuoteHandler DeleteQuote;
        /// <summary>
        /// The other events reuse the grid's handler types, so their forwarders pass every argument
        /// through unchanged and in the same order.
        /// </summary>
        public static new event OnSelectedQuoteHandler SelectedQuote;
        public static new event OnCreateNewQuoteHandler CreateQuote;
        public static new event OnCreateNewPurchaseOrderHandler CreatePurchaseOrder;
        public static new event OnUpdatePKHandler UpdatePK;
        public static new event OnUpdatePriceHandler UpdatePrice;
        public static new event OnUpdateDPRatingsHandler UpdateDPRatings;
        public static new event OnCopyQuoteHandler CopyQuote;
        public static new event OnCreateAlternateHandler CreateAlternate;
        public static new event OnDeleteQuoteErrorHandler DeleteQuoteError;
        public static new event OnSetQuoteFlagHandler SetQuoteFlag;
        public static new event OnClearQuoteFlagHandler ClearQuoteFlag;
        public static new event OnViewQuoteXMLHandler ViewQuoteXML;
        public static new event OnResetQuoteLastUpdateHandler ResetQuoteLastUpdate;
        public static new event OnResetQuoteLockHandler ResetQuoteLock;
        public static new event OnPrintQuoteHandler PrintQuote;
        public static new event OnSetQuoteCancelledStatusHandler SetQuoteCancelledStatus;
        public static new event OnSetQuoteReadOnlyHandler SetQuoteReadOnly;
        public static new event OnRemoveCertifyHandler RemoveCertify;
        public static new event OnForecastingHandler ForecastClicked;
        public static new event OnRevertToActiveHandler RevertToActiveClicked;
        public static new event OnCustomProcessHandler CustomProcessClicked;
        public static new event OnCreateCredit CreateCreditClicked;
        public static new event OnOpenForReturn OpenForReturnClicked;
        public static new event OnCreateContractAdjustment CreateContractAdjustmentClicked;
        public static new event OnViewManufacturingDetails ViewManufacturingDetails;
        public static new event OnUpdateAfterCopy Form_UpdateAfterCopy;
        public static new event OnIsQuoteOpen IsQuoteOpen;
        public static new event OnCreateServiceOrder CreateServiceOrderClicked;
        public static new event OnAddTemplateOption AddTemplateOptionClicked;
        public static new event OnCreateNewQuoteFromQuoteHandler CreateNewQuoteFromQuote;
        public static new event OnShipOrder ShipOrderClicked;
        public static new event OnCloseQuote CloseQuote;
        public static new event OnCustomMenuItemHandler CustomMenuItemClicked;
        public static event ProjectControlTreeShared.ViewProjectInfoHandler ViewProjectInfo;

        /// <summary>
        /// Each lambda reads the static event when the grid event fires, not when it is subscribed.
        /// Static subscribers added after construction are still called, and with no static
        /// subscriber the grid event does nothing.
        /// </summary>
        public ProjectControlTreeMfr()
        {
            // The grid passes two values here; only the first, the quote ID, reaches the static
            // DeleteQuote.
            base.DeleteQuote += (g, j) => { if (DeleteQuote != null) DeleteQuote(g); };
            base.SelectedQuote += (g) => { if (SelectedQuote != null) SelectedQuote(g); };
            base.CreateQuote += (p) => { if (CreateQuote != null) CreateQuote(p); };
            base.CreatePurchaseOrder += (p) => { if (CreatePurchaseOrder != null) CreatePurchaseOrder(p); };
            base.UpdatePK += (g, d) => { if (UpdatePK != null) UpdatePK(g, d); };
            base.UpdatePrice += (g) => { if (UpdatePrice != null) UpdatePrice(g); };
            base.UpdateDPRatings += (g) => { if (UpdateDPRatings != null) UpdateDPRatings(g); };
            // Events that return a bool give false when no static subscriber exists. Otherwise
            // they give the static delegate's result, which for several subscribers is the return
            // value of the last one invoked. For example, with no CopyQuote subscriber the grid
            // gets false back.
            base.CopyQuote += (g) => CopyQuote != null && CopyQuote(g);
            base.CreateAlternate += (g) => CreateAlternate != null && CreateAlternate(g);
            base.DeleteQuoteError += (g) => { if (DeleteQuoteError != null) DeleteQuoteError(g); };
            base.SetQuoteFlag += (g, n) => { if (SetQuoteFlag != null) SetQuoteFlag(g, n); };
            base.ClearQuoteFlag += (g) => { if (ClearQuoteFlag != null) ClearQuoteFlag(g); };
            base.ViewQuoteXML += (g) => { if (ViewQuoteXML != null) ViewQuoteXML(g); };
            base.ResetQuoteLastUpdate += (g) => { if (ResetQuoteLastUpdate != null) ResetQuoteLastUpdate(g); };
            base.ResetQuoteLock += (g) => { if (ResetQuoteLock != null) ResetQuoteLock(g); };
            base.PrintQuote += (g) => { if (PrintQuote != null) PrintQuote(g); };
            base.SetQuoteCancelledStatus += (g, s) => { if (SetQuoteCancelledStatus != null) SetQuoteCancelledStatus(g, s); };
            base.SetQuoteReadOnly += (g, r) => { if (SetQuoteReadOnly != null) SetQuoteReadOnly(g, r); };
            base.RemoveCertify += (g) => { if (RemoveCertify != null) RemoveCertify(g); };
            // ForecastClicked follows the same rule: false when the class has no subscriber,
            // otherwise the last subscriber's answer.
            base.ForecastClicked += (g) => ForecastClicked != null && ForecastClicked(g);
            base.RevertToActiveClicked += (g) => { if (RevertToActiveClicked != null) RevertToActiveClicked(g); };
            base.CustomProcessClicked += (g) => { if (CustomProcessClicked != null) CustomProcessClicked(g); };
            base.CreateCreditClicked += (q, c) => { if (CreateCreditClicked != null) CreateCreditClicked(q, c); };
            base.OpenForReturnClicked += (q, r) => { if (OpenForReturnClicked != null) OpenForReturnClicked(q, r); };
            base.CreateContractAdjustmentClicked += (q) => { if (CreateContractAdjustmentClicked != null) CreateContractAdjustmentClicked(q); };
            base.ViewManufacturingDetails += (n) => { if (ViewManufacturingDetails != null) ViewManufacturingDetails(n); };
            base.Form_UpdateAfterCopy += (q) => { if (Form_UpdateAfterCopy != null) Form_UpdateAfterCopy(q); };
            // With no static IsQuoteOpen subscriber, the grid is told false for every quote.
            base.IsQuoteOpen += (g) => IsQuoteOpen != null && IsQuoteOpen(g);
            base.CreateServiceOrderClicked += (q) => { if (CreateServiceOrderClicked != null) CreateServiceOrderClicked(q); };
            base.AddTemplateOptionClicked += (q) => { if (AddTemplateOptionClicked != null) AddTemplateOptionClicked(q); };
            base.CreateNewQuoteFromQuote += (g) => { if (CreateNewQuoteFromQuote != null) CreateNewQuoteFromQuote(g); };
            // ShipOrderClicked and CloseQuote on the next line also fall back to false when nobody
            // has subscribed on the class.
            base.ShipOrderClicked += (g) => ShipOrderClicked != null && ShipOrderClicked(g);
            base.CloseQuote += (g) => CloseQuote != null && CloseQuote(g);
            base.CustomMenuItemClicked += (l) => { if (CustomMenuItemClicked != null) CustomMenuItemClicked(l); };
        }

        /// <summary>
        /// This overload fixes the third argument of the grid's Initialize to false and passes the
        /// other three through in their given order.
        /// </summary>
        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject oAO, SimpleQuoteOperations oSQO, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            Initialize(oAO, oSQO, false, programmingPoints);
        }

        /// <summary>The manufacturer tree selects without raising SelectedQuote.</summary>
        public void SelectQuote(Guid QuoteID)
        {
            // The second argument is fixed to false for every selection made through this
            // overload.
            SelectQuote(QuoteID, false);
        }
    }
}
