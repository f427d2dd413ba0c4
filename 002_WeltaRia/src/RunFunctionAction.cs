using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Security.Principal;
using System.Diagnostics.CodeAnalysis;

namespace WeltaRia
{
	/// <summary>
	/// Unknown is 0, so a default value reads as Unknown. Later members take successive values, so
	/// inserting a member in the middle renumbers every member after it.
	/// </summary>
	public enum RunFunctionAction
	{
		Unknown = 0,
		NewQuote,
		EditQuote,
		CertifyQuote,
		LeadTimeQuote,
		OrderQuote,
		ContractQuote,
		BookQuote,
		EngineerQuote,
		CopyQuote,
		UpdatePKQuote,
		ProcessMessagesForQuote,
		DownloadQuote,
		UpdatePOData,
		GetVendorSecurity,
		CopyLineAcrossQuotes,
		TemplateChanges,
		SaveQuote,
		LEADTIMEGRAB = LeadTimeQuote,
		EDITLINECOPYACROSSQUOTE = CopyLineAcrossQuotes,
        // Named by 009 (VendorRemoteHost): the client actions a vendor host asks of the quoting client.
        CreateNewQuote = NewQuote, Delete = 18, UpdateAvailability, UpdateAutomap, UpdateTimeStampOnly, ReservationStatus, ApproveReservation, EditQuoteNoLoad, SaveQuoteAsTemplate, LogOff, Refresh, MarkDirty, MarkClean,
		// Named by 009 (Form1).
		CalculateVendorQuote = 30, SaveVendorQuote
	}
	/// <summary>
	/// Hooks for bringing a process to the front and for requesting a pricing-preference refresh.
	/// </summary>
	public delegate void SetFocusToThisProcess();
	public delegate void VendorQuotePricingPreferencesChangedRequest();
    /// <summary>
    /// Defines a delegate that hooks onto a process that has started.
    /// </summary>
    /// <param name="dv">The DealerVendorProcess associated with the process.</param>
	public delegate void ProcessStartedHandler(DealerVendorProcess dv);
    /// <summary>
    /// Defines a delegate that hooks onto a process that has stopped.
    /// </summary>
    /// <param name="dv">The DealerVendorProcess associated with the process.</param>
	public delegate void ProcessStoppedHandler(DealerVendorProcess dv);
}
