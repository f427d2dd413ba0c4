using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Linq;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.Common;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.StockUnitDataAccess;
using AProgrammingPointsResources;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Scheduling;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// AProgrammingPoints is the base class used by the WeltaRia.RemoteObjects.ProgrammingPoints.clsProgrammingPoints class.
	/// This class may be modified so that specific functionality may be added to the programming points provide within the ParadigmPlus framework.
	/// Be sure to consult the ZALDETIA ParadigmPlus Administrator Manuals before changing any ParadigmPlus programming point.
	/// </summary>
	public abstract class AProgrammingPoints
	{
		/// <summary>
		/// Interface allowing custom programming points to access UI framework functionality.
		/// </summary>
		private readonly ZALDETIA.CustomUIFramework.Events.IEventAggregator m_oEventAggregator = new ZALDETIA.CustomUIFramework.Events.EventAggregator();
		/// <summary>
		/// Interface allowing custom programming points to access UI framework functionality.
		/// </summary>
		public CustomUIFramework.Events.IEventAggregator GlobalEventAggregator
		{
			get { return m_oEventAggregator; }
		}

		/// <summary>
		/// An object containing context information about the UI or web instance that is instantiating the programming point class.
		/// 
		/// Note that this property is only populated for web sessions or, if a UI instance provides it using the web.context programming
		/// point class setup method at the time that it creates an instance of the programming point class.
		/// </summary>
		public ZALDETIA.CommonLibrary.WebConfiguratorContext WebContext { get; set; }

		/// <summary>
		/// Delegate providing the ability for the main instance of the programming point class to create lockout service lines.
		/// </summary>
		/// <param name="oQuote"></param>
		public delegate void OnCreateLockOutServiceLinesHandler(clsQuotation oQuote);

		/// <summary>
		/// Event providing the ability for the main instance of the programming point class to create lockout service lines.
		/// </summary>
		public event OnCreateLockOutServiceLinesHandler CreateLockOutServiceLines;

		/// <summary>
		/// Notify the main instance to create lockout service lines for the current engaging opening the quote.
		/// </summary>
		/// <param name="oQuote"></param>
		public void OnCreateLockOutServiceLines(clsQuotation oQuote)
		{
			// Raises the event only when a handler is attached.
			if (CreateLockOutServiceLines != null)
				CreateLockOutServiceLines(oQuote);
		}

		public delegate void OnClientChangedHandler(Guid OldClientID, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, bool DoNotDisplaySelectClientUI, bool ClearQuoteHeaderXML);

		public event OnClientChangedHandler ClientChanged;

		public void OnClientChanged(Guid OldClientID, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, bool DoNotDisplaySelectClientUI, bool ClearQuoteHeaderXML)
		{
			if (ClientChanged != null)
				ClientChanged(OldClientID, Quote, DoNotDisplaySelectClientUI, ClearQuoteHeaderXML);
		}

		/// <summary>
		/// Protected constructor to prevent the creation of instances of this class.
		/// </summary>
		protected AProgrammingPoints()
		{
		}

		/// <summary>
		/// Call any clean up or exiting processing.
		/// This virtual procedure should be updated to be able to clean up anything before shutting down.
		/// </summary>
		public virtual void Dispose()
		{ }

		/// <summary>
		/// Base property indicating whether a global changes attempt should perform a quote refresh, which may be unnecessary in some cases.
		/// </summary>
		public bool RefreshQuote { get; set; }

		/// <summary>
		/// Base property indicating whether or not the programming points are executing as part of a preload cycle.
		/// </summary>
		public bool RunningPreload { get; set; }

		/// <summary>
		/// Determines whether any LIMs in a quote are out of date (either general or configurator specific).
		/// </summary>
		/// <param name="LineItemsOutOfDateInfo"></param>
		/// <returns></returns>
		public virtual bool LineItemsOutOfDate(LineItemsOutOfDateInfo LineItemsOutOfDateInfo)
		{
			// Checks each line that is not skipped for staleness, records the reasons in
			// OutOfDateReason, and adds skipped line numbers to SkippedLines. Quote-level data is
			// fetched once before the loop, because CheckLIMOutOfDate receives it for every line.
			clsQuotation quote = LineItemsOutOfDateInfo.Quote;
			clsApplicationObject appObject = LineItemsOutOfDateInfo.AppObject;

			// Reset the out of date flag.
			LineItemsOutOfDateInfo.OutOfDateReason = LineItemsOutOfDateReason.None;

			bool result = false;
			bool inEffectiveDateRange = false;
			DateTime lastPricingChangeDate = DateTime.MinValue;

			// Used to reduce DB hits for fetching the latest PK versions.
			// Syntax <Config ID, Latest Version found in the DB>.
			Dictionary<int, int> latestConfigVersions = new Dictionary<int, int>();

			IStockUnitDataAccess stockUnitDataAccess = LineItemsOutOfDateInfo.AppObject.DataAccess.StockUnitDataAccess;

			// Warranty effective date range cannot be modified within the quote instance therefore we only need to fetch this data once.
			ConfiguratorStructList configuratorOutOfDateDataList = LineItemsOutOfDateHelper.FetchLIMOutOfDateConfiguratorData(appObject, LineItemsOutOfDateInfo.AllowTestPK);

			// Fetch now so we don't have to do multiple times within the global changes effective date logic loop for performance reasons.
			// If the quote sensitive global changes effective date logic changes, then this will need to be moved within the loop.
			DateTime discountEffectiveDate = GetDiscountEffectiveDate(new GetDiscountEffectiveDateParams(appObject, quote));

			// Fetch now so we don't have to do multiple times within the LIM loop for performance reasons.
			bool quoteInEffectiveDateRange;
			DateTime quoteLastPricingChangeDate;
			bool quoteDiscountsOutOfDate;
			Dictionary<string, List<ClientDiscountEffectiveDate>> clientDiscounts;
			LineItemsOutOfDateHelper.FetchLIMOutOfDateQuoteLevelDiscountData(appObject, quote, LineItemsOutOfDateInfo.Location, out quoteInEffectiveDateRange,
																																	out quoteLastPricingChangeDate, out quoteDiscountsOutOfDate, out clientDiscounts);

			// Loop over the quote LIMs looking for any that are out of date.
			for (int limIndex = 0; limIndex < quote.LineItemMasters.Count; limIndex++)
			{
				string skipLineReason;
				// Only lines with no skip reason are checked. Locked, canceled, past-revision-date
				// and vendor lines, or whatever SkipUpdateLines returns, are reported by line
				// number instead.
				if (SkipUpdateLockedLine(quote.LineItemMasters[limIndex], false, this, out skipLineReason) == SkipUpdateLineReason.None)
				{
					// result, inEffectiveDateRange and lastPricingChangeDate accumulate across
					// lines by ref, so the quote-level checks after the loop see the combined
					// state.
					LineItemsOutOfDateHelper.CheckLIMOutOfDate(quote.LineItemMasters[limIndex], LineItemsOutOfDateInfo, configuratorOutOfDateDataList,
																											latestConfigVersions, stockUnitDataAccess, discountEffectiveDate, quoteInEffectiveDateRange,
																											quoteLastPricingChangeDate, quoteDiscountsOutOfDate, clientDiscounts,
																											ref result, ref inEffectiveDateRange, ref lastPricingChangeDate);
				}
				else
				{
					LineItemsOutOfDateInfo.SkippedLines.Add(quote.LineItemMasters[limIndex].Number.ToString());
				}
			}

			// Final logic to determine if quote level data is out of date.
			if (!result && lastPricingChangeDate != DateTime.MinValue)
			{
				bool lastPromotionChange = appObject.DataAccess.PromotionsOutOfDate(quote.ClientID, lastPricingChangeDate, DateTime.Now);

				if (lastPromotionChange == true)
				{
					LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.PricingOutOfDate;
					result = true;
				}
			}

			// Touch quote builds using real catalogs are flagged separately when the quote still
			// needs product-knowledge updates, even if every line is current.
			if (LineItemsOutOfDateInfo.Location == UpdateLocations.LoadTouchQuoteForWindows &&
					appObject.AppConfig.TouchQuoteUsesRealCatalogs && LineItemsOutOfDateInfo.Quote.NeedsTouchQuotePKUpdates())
			{
				LineItemsOutOfDateInfo.OutOfDateReason |= LineItemsOutOfDateReason.TouchQuoteBuild;
				result = true;
			}

			return result;
		}

		/// <summary>
		/// This event is called before a quote is contracted (i.e. "Sent In"). 
		/// </summary>
		/// <param name="Quote">The quote to be contracted.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual BeforeContractResult BeforeContract(BeforeContractParam param)
		{
			return new BeforeContractResult() { Result = true };
		}

		/// <summary>
		/// This event is called after the quote has been contracted and therefore typically has been set to its new contracted status.
		/// All of the quote attributes should have been updated accordingly, including line attributes.
		/// </summary>
		/// <param name="Quote">The quote that was just contracted.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterContract(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a quote is "Booked". A QuoteBook occurs after a quote has been Contracted, SentIn, and its Engineering has been completed.
		/// Typically at this point the quote is ready to be Ordered. This method is called before any of the processing of a QuoteBook begins.
		/// </summary>
		/// <param name="Quote">The quote to be booked.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool BeforeBooking(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after the "Book" has been completed.
		/// </summary>
		/// <param name="Quote">The quote that was just booked.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterBooking(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before the alternate routines are engaged.
		/// An alternate is a new quote created using the same line items as the parent quote.
		/// A different client can be supplied.
		/// </summary>
		/// <param name="iStatus">The status of the new alternate when it is created. This value defaults to Active.</param>
		/// <param name="gClientID">The input client that will be used by the new alternate. A different client can be supplied.</param>
		/// <param name="Quote">The current quote.</param>
		/// <param name="ApplicationObject">The application instance</param>
		public virtual BeforeCreateAlternateResults BeforeCreateAlternate(BeforeCreateAlternateParameters param)
		{
			return new BeforeCreateAlternateResults() { IsSuccess = true };
		}

		/// <summary>
		/// This event is called after the Create Alternate quote selected button has been pressed, but before the alternate is finalized.
		/// </summary>
		/// <param name="Quote">The source quote for the new alternate. Line Item Masters may have been removed based on selection to filter.</param>
		/// <param name="ApplicationObject"></param>
		/// <returns></returns>
		public virtual bool DuringCreateAlternateAfterLinesSelected(CommonLibrary.Quotation.clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after the alternate has been created and after the quote has been saved to the database. 
		/// The new quote ID is accessible using the NewQuote.QuotationID property (Params.NewQuote.QuotationID).
		/// 
		/// One basic change method is available by default.  Projects can add other methods to take advantage of other functionality.
		/// - SetQuoteFieldsForAlternate: Resets a number of quote level fields to their proper values for the alternate.
		/// - BecomeNewQuote: (built-in) redirects the Quote variable over to the alternate quote so it will be the active quote from now on.
		/// A message should be presented to the user directing them to open the new alternate as their active quote, unless the new alternate
		/// was created by the special order wizard. If a user opens the old quote, they will be unable to make changes to it. Any changes made
		/// to the alternate after it has been created will have to made via global changes.
		/// </summary>
		/// <param name="Quote">The source quote that had the alternate generated. This quote number was used to do the initializing data retrieval for the alternate.</param>
		/// <param name="NewQuote">The new alternate quote.</param>
		/// <param name="ApplicationObject">The application instance</param>
		public virtual bool AfterCreateAlternate(AfterQuoteCopyOrAlternateInfo Params)
		{
			// Marking every line as unread on the new alternate means no return state is carried
			// over from the source quote.
			foreach (clsLineItemMaster lim in Params.NewQuote.LineItemMasters)
			{
				lim.ReturnLIM = ReturnLIMTypes.Unread;
			}

			CalculateQuoteClientMarkupSetupCharge(Params.NewQuote, Params.AppObject, null);

			CalculatePKCustomSetupCharge(Params.NewQuote, Params.AppObject);

			return true;
		}

		/// <summary>
		/// This event is called at the time a quote copy is requested.
		/// </summary>
		/// <param name="OldQuote">The source quote to copy.</param>
		/// <param name="ApplicationObject">The application instance</param>
		public virtual bool BeforeQuoteCopy(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote has been copied and saved to the database. This copied quote will become the active quote in Paradigm+ upon completion of the copy processing.
		/// The NewQuote provided in the Params parameter supplies the new quoteid to be referenced (Param.NewQuote.QuotationID).
		/// </summary>
		/// <param name="Quote">The original source quote that was copied.</param>
		/// <param name="NewQuote">The new copied quote. Following the move to this method, everything subsequent will occur on the new quote.</param>
		/// <param name="ApplicationObject">The application instance</param>
		public virtual bool AfterQuoteCopy(AfterQuoteCopyOrAlternateInfo Params)
		{
			CalculateQuoteClientMarkupSetupCharge(Params.NewQuote, Params.AppObject, null);

			CalculatePKCustomSetupCharge(Params.NewQuote, Params.AppObject);

			return true;
		}

		/// <summary>
		/// This event is called just before Paradigm+ calls the Integration code to check the order status.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool GetOrderStatus(GetOrderStatusInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a user selects "Upload Quote" from the New Quote Wizard.
		/// </summary>
		/// <param name="Quote">The quote that will be uploaded.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool BeforeQuoteUpload(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before the quote is saved to the database. This is one of the first things called in the QuoteSave method.
		/// </summary>
		/// <param name="OldQuote">The quote that will be saved. It exists at its current state before saving.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool BeforeQuoteSave(BeforeQuoteSaveParameter param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a the quote is saved to the database.
		/// </summary>
		/// <param name="Quote">The quote that has been saved.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterQuoteSave(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote is uploaded and saved.
		/// </summary>
		/// <param name="Quote">The quote that has been uploaded.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterQuoteUpload(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called whenever a portion of a quote is made dirty. This could be more than two hundred locations where this would be appropriate and is thus not recommended for performance reasons.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AfterQuoteSetDirty(AfterQuoteSetDirtyParams param)
		{
			return true;
		}

		/// <summary>
		/// Fired before a quote is marked as certified, but after all other required validation occurs prior to certification.
		/// </summary>
		/// <param name="Quote">The input quote.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool BeforeQuoteCertify(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote has been certified. At the time of this call the quote has not been saved so any further changes to the quote will need to be saved.
		/// </summary>
		/// <param name="Quote">The certified quote. This variable has not yet been saved after the certification completed.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterQuoteCertify(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before ordering begins.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool BeforeQuoteOrder(BeforeQuoteOrderParameters param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after an order has been submitted to integration.
		/// </summary>
		/// <param name="info"></param>
		public virtual bool AfterQuoteOrder(AfterQuoteOrderInfo info)
		{
			return true;
		}

		/// <summary>
		/// This event is called when an OnKeyDown event happens in the UI. Typically you will want to respond to specific function keys or key combination events.
		/// Paradigm+ keyboard commands are identical to Microsoft's and the below programming point will not preclude the default actions.
		/// </summary>
		/// <param name="Info"></param>
		/// <returns></returns>
		public virtual bool OnKeyDownInFormMain(OnKeyDownInFormMainInfo info)
		{
			return false;
		}

		/// <summary>
		/// This event is called before a quote's lead times are regenerated and saved to the database.
		/// </summary>
		/// <param name="Quote">The quote that will be generating the lead times.</param>
		/// <param name="ApplicationObject">The application instance </param>		
		public virtual bool BeforeQuoteLeadTime(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote's lead times are regenerated and saved to the database.
		/// </summary>
		/// <param name="Quote">The quote that has been lead time refreshed.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterQuoteLeadTime(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a quote is printed. It includes BeforeQuote and BeforeLI events for Text, Bitmap, and WPF Documents, as well as the Crystal Report!
		/// </summary>
		/// <param name="Quote">The quote that will be printed.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool BeforeQuotePrint(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a quote is printed. It includes BeforeQuote and BeforeLI events for Text, Bitmap, and WPF Documents, as well as the Crystal Report!
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool BeforeQuotePrint(BeforeQuotePrintParameters param)
		{
			// Dirty data is gathered first so the print hook sees the finished quote.
			param.AppObject.GetQuoteDirtyData(param.Quote); // finalize the quote before printing.
			return BeforeQuotePrint(param.Quote, param.AppObject);
		}

		/// <summary>
		/// This event is called after a quote is printed. It includes AfterQuote and AfterLI events for Text, Bitmap, and WPF Documents, as well as the Crystal Report!
		/// </summary>
		/// <param name="Quote">The quote that has been printed.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterQuotePrint(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote is printed. It includes AfterQuote and AfterLI events for Text, Bitmap, and WPF Documents, as well as the Crystal Report!
		/// </summary>
		/// <param name="parameters">The parameters wrapper class.</param>
		public virtual bool AfterQuotePrintAttempt(AfterQuotePrintAttemptParameters parameters)
		{
			return true;
		}

		/// <summary>
		/// Provides a mechanism to control how a quote is printed (either Crystal Reports or WPF).
		/// </summary>
		public virtual bool CustomQuotePrintProcessing(clsQuotation oQuote, clsApplicationObject oAppObject, ActiveReport oReport)
		{
			return true;
		}

		/// <summary>
		/// This event is called when the "Preview" button is selected from the Print Preferences UI allowing a project to control the customized UI.
		/// Note that a project can also add to or subtract from, the existing UI.
		/// </summary>
		/// <param name="Quote">The current quote.</param>
		/// <param name="ApplicationObject">The application instance </param>
		/// <param name="Report">The Crystal Reports report that will be printed.</param>
		public virtual bool FetchCustomUserManagementControl(FetchCustomUserManagementControlParams paramsObject)
		{
			return false;
		}

		/// <summary>
		/// This event is called when the user selects the 'Send As' method from the 'SendMethod' on the Print Preferences UI.
		/// </summary>
		/// <param name="userMgtControl">The control to send. CAN BE NULL</param>

		public virtual void CopyCustomUserManagementControl(CopyCustomUserManagementControlParams param)
		{ }

		/// <summary>
		/// This event is called before attributes are displayed for an option. If any controls on the options display forms are modified by this particular programming point,
		/// it will override standard instructions and should be used sparingly.
		/// </summary>
		/// <param name="Control">The control that will be created in order to modify the option display form dynamically.</param>
		/// <param name="fieldID">The fieldid of the option that is being displayed.</param>
		/// <param name="configurator">The configurator structure containing information about the control.</param>
		/// <param name="_value">An object containing controls to setup the Key Value collection used to create control value pairs.</param>
		/// <param name="afterChange">A boolean flag indicating whether the field is on the showafterchangeonly list.</param>
		/// <param name="keyValueCollection">The control value pairs to be used in specific field controls like dropdown lists and explorer bars.</param>
		/// <param name="controlEnabled">A flag indicating whether the control should be enabled once it is displayed.</param>
		/// <param name="controlVisible">A flag indicating whether the control should be enabled once it is displayed.</param>
		/// <param name="zOrder">The tab index of the control within its form.</param>
		/// <param name="controlAnchorPoint">The anchor point of the control within it's form.</param>
		/// <param name="oAppObject">The application instance </param>
		/// <param name="oConfigurator">Information about the configurator to be displayed.</param>
		/// <param name="oLIM">The quotation line item master object</param>
		/// <param name="oLI">The quotation line item attribute object.</param>
		/// <param name="controlTag">The Tag property of the control (if everything else should not be handled as a standard type control processing within the core Paradigm+ application.)
		/// If the control Tag is set to the fieldid value after completing the execution of the programming point code then additional default processing steps will take processing steps to now setup the control accordingly.</param>
		/// <returns>A boolean indicating whether further processing should be engaged by the caller. If true, nothing more should occur however if false, normal additional processing will take place.</returns>
		public virtual bool BeforeAttributeDisplay(BeforeAttributeDisplayFormInfo info, BeforeAttributeDisplayParams param)
		{
			return true;
		}

		/// <summary>
		/// This event is called in when viewing a Configurator for sorting or removing attributes so they do not appear in the user interface. IT does not affect imported EDI lines.
		/// If a false value is returned, the selection will be removed from display.
		/// </summary>
		/// <param name="Quote"></param>
		/// <param name="ApplicationObject"></param>
		/// <param name="Configurator"></param>
		/// <returns></returns>
		public virtual bool FilterConfiguratorSelection(clsQuotation oQuote, clsApplicationObject oAppObject, ConfiguratorStruct oConfigurator)
		{
			return true;
		}

		/// <summary>
		/// This event is called prior to image selection being displayed in the preferences image selection control.
		/// A project programming point can modify the available image list if warranted.
		/// To modify the list you will need to query the WOQuote.DataAccess for the required data.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool BeforeQuotePreferences(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after quote preferences have been modified and saved.
		/// It is differentiated from the BecomeNewQuote method in that this event is for the purposes of setting the active quote reference
		/// in Paradigm+.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="AppObject">The application instance </param>
		public virtual bool AfterQuotePreferences(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before Global Changes are applied.
		/// </summary>
		/// <param name="Quote">The quote that will have global changes applied.</param>
		/// <param name="ApplicationObject">The application instance</param>
		/// <returns></returns>
		public virtual bool BeforeGlobalChanges(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// The AfterGlobalChanges event is fired after the Global Changes have been applied, but prior to writing to the database.
		/// </summary>
		/// <param name="Quote">The quote upon which Global Changes have been applied.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterGlobalChanges(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a global change attempt. All line items have been updated by Global Changes and will be refreshed after this event.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AfterGlobalChangesAttempt(GlobalChangesInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called before the screen is refreshed in response to pressing the OK button.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AfterGlobalChangesBeforeRefresh(GlobalChangesInfo Param)
		{
			// Only calculate client markup for setup charges when this option is enabled.
			CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);

			// Only calculate pk custom setup charge when it is enabled.
			CalculatePKCustomSetupCharge(Param.Quote, Param.AppObject);

			return true;
		}

		/// <summary>
		/// This event is fired after the Global Pricing Changes have been applied.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AfterGlobalPricingChanges(GlobalPricingChangesInfo Param)
		{
			CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);

			return true;
		}

		/// <summary>
		/// This event is called after a global pricing change attempt. All line items have been updated by Global Changes and will be refreshed after this event.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AfterGlobalPricingChangesAttempt(GlobalPricingChangesInfo Param)
		{
			return true;
		}

		public virtual bool BeforeGlobalSeriesChanges(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool AfterGlobalSeriesChanges(AfterGlobalSeriesChangesInfo param)
		{
			return true;
		}

		public virtual bool AfterGlobalSeriesChangesBeforeRefresh(AfterGlobalSeriesChangesInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a global changes series field is applied to a line
		/// </summary>
		/// <returns></returns>
		public virtual bool BeforeApplyGlobalChangeSeriesToLIM(AfterGlobalSeriesChangesInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a global changes series field is applied to a line
		/// </summary>
		/// <returns></returns>
		public virtual bool AfterApplyGlobalChangeSeriesToLIM(AfterGlobalSeriesChangesInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a global changes field is applied to a line
		/// </summary>
		/// <returns></returns>
		public virtual bool BeforeApplyGlobalChangesToLIM(GlobalChangesInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a global changes field is applied to a line
		/// </summary>
		/// <returns></returns>
		public virtual bool AfterApplyGlobalChangesToLIM(GlobalChangesInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a global pricing changes field is applied to a line
		/// </summary>
		/// <returns></returns>
		public virtual bool BeforeApplyGlobalPricingChangesToLIM(GlobalPricingChangesInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a global pricing changes field is applied to a line
		/// </summary>
		/// <returns></returns>
		public virtual bool AfterApplyGlobalPricingChangesToLIM(GlobalPricingChangesInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called before any discounts are applied or updated.
		/// </summary>
		/// <param name="Quote">The quote containing the line items that will have discounts applied.</param>
		/// <returns></returns>
		public virtual bool BeforeLIMDiscounts(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after all of the discounts have been applied and the quote saved.
		/// </summary>
		/// <param name="Quote">The quote with the updated line items.</param>
		/// <returns></returns>
		public virtual bool AfterLIMDiscounts(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			CalculateQuoteClientMarkupSetupCharge(oQuote, oAppObject, null);

			return true;
		}

		/// <summary>
		/// This event is called before any quote export processing is preformed, and is applicable to single or multiple quotes.
		/// </summary>
		/// <param name="oQuote">The quote that will have its XML generated during export processing.</param>
		/// <param name="oAppObject">The application instance """</param>
		/// <returns></returns>
		public virtual bool BeforeQuoteExport(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after any quote export processing has completed, and is applicable to single or multiple quotes.
		/// </summary>
		/// <param name="oQuote">The quote that had its XML generated during export processing.</param>
		/// <param name="oAppObject">The application instance </param>
		/// <returns></returns>
		public virtual bool AfterQuoteExport(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a quote is deleted.
		/// </summary>
		/// <param name="Quote">The quote that will be deleted.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool BeforeQuoteDelete(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote is deleted.
		/// </summary>
		/// <param name="param">Parameters passed in from the caller.</param>
		/// <returns></returns>
		public virtual bool AfterQuoteDelete(AfterQuoteDeleteData parameters)
		{
			return true;
		}

		/// <summary>
		/// This event is called before the update and save of prices based upon a new product knowledge version.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool BeforeQuoteUpdatePK(BeforeAndAfterQuoteUpdatePKInfo parameters)
		{
			return true;
		}

		/// <summary>
		/// This event is called after the update and save of prices based upon a new product knowledge version.
		/// </summary>
		/// <param name="Quote">The quote containing the updated prices.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterQuoteUpdatePK(BeforeAndAfterQuoteUpdatePKInfo Parameters)
		{
			return true;
		}

		/// <summary>
		/// This event is called before the engineering of the Quote. Engineering is typically called prior to Ordering a Quote.
		/// </summary>
		/// <param name="quoteId">The QuoteID of the current quote. Since engineering can calculate on a previous version of the quote this QuoteID can differ from the current quote.</param>
		/// <param name="appObject">The application instance </param>
		public virtual bool BeforeEngineering(BeforeEngineeringParameters param)
		{
			return true;
		}

		/// <summary>
		/// The ability to purposefully hault engineering based on PK updates. Typically used for manual PK updates.
		/// </summary>
		/// <param name="Quote">The input quote.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool ContinueAfterPKUpdate(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after the engineering of the Quote. Engineering is typically called prior to Ordering a Quote.
		/// </summary>
		/// <param name="Quote">The engineered quote.</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterEngineering(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// Ability to introduce a project specific programming point that outlines whether a quote can revert to Active.
		/// </summary>
		/// <param name="oQStatus">The current quote status.</param>
		public virtual bool AllowRevertToActiveOnQuote(QuoteStatus oQStatus)
		{
			return false;
		}

		/// <summary>
		/// This event is called after pressing the OK button in the Installation Search and before spinning the Calendar so that a project can provide customized event information to the framework.
		/// </summary>
		/// <param name="param"></param>
		/// <returns>An error string if the event could not be found.</returns>
		public virtual FENMEROEvent GetEventData(GetEventDataInfo param)
		{
			FENMEROEvent oResultEvent = new FENMEROEvent();
			param.ErrorMessage = string.Empty;
			return oResultEvent;
		}


		/// <summary>
		/// This event is called before a quote is opened.
		/// </summary>
		/// <param name="oQuote">The quote that will be opened.</param>
		/// <param name="oAppObject">The application instance </param>
		/// <returns></returns>
		public virtual bool BeforeQuoteOpen(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote has been opened from the database.
		/// </summary>
		/// <param name="oQuote">The quote that has been opened.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool AfterQuoteOpen(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a quote is open and ready for user modification
		/// </summary>
		/// <param name="oQuote">The quote that will be opened.</param>
		/// <param name="oAppObject">The application instance </param>
		/// <param name="bIsReadOnly">Whether the quote can be modified</param>
		/// <returns></returns>
		public virtual bool BeforeDisplayQuote(DisplayQuoteInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a quote is be opened and ready for user modification
		/// </summary>
		/// <param name="oQuote">The quote that was opened.</param>
		/// <param name="oAppObject">The application instance</param>
		/// <param name="bIsReadOnly">Whether the quote can be modified</param>
		/// <returns></returns>
		public virtual bool AfterDisplayQuote(DisplayQuoteInfo Param)
		{
			return true;
		}

		public virtual bool InstallationSelection(InstallationSelectionInfo Param)
		{
			return true;
		}

		public virtual bool BeforeQuoteSaveEvent(SaveQuoteInfo Param)
		{
			return true;
		}

		public virtual bool AfterQuoteSaveEvent(SaveQuoteInfo Param)
		{
			return true;
		}

		public virtual bool BeforeLoadReturn(ref clsQuotation oParentQuote, ref clsQuotation oReturnQuote,
																			IWin32Window oOwner, SimpleQuoteOperations oSQO,
																			ref List<System.Guid> HiddenLineIDs, clsApplicationObject oAppObject, out bool UseSelected)
		{
			UseSelected = true;
			return true;
		}

		public virtual bool AfterLoadReturn(ref clsQuotation oParentQuote, ref clsQuotation oReturnQuote,
																			SimpleQuoteOperations oSQO, clsApplicationObject oAppObject,
																			 bool Canceled)
		{
			return true;
		}

		public virtual bool BeforeOpenReturn(FormLISelectSetup oSetup, clsQuotation oParentQuote,
																				clsQuotation oReturnQuote, ref List<System.Guid> HiddenLineIDs,
																				clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool AfterOpenReturn(clsQuotation oParentQuote, clsQuotation oReturnQuote,
																			 clsApplicationObject oAppObject, bool Canceled,
																			 ref bool Completed)
		{
			return true;
		}

		public virtual bool BeforeOpenCreditMemo(FormLISelectSetup oSetup, clsQuotation oParentQuote,
																						clsQuotation oReturnQuote, ref List<System.Guid> HiddenLineIDs,
																						clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool AfterOpenCreditMemo(clsQuotation oParentQuote, clsQuotation oCreditQuote,
																			 clsApplicationObject oAppObject, bool Canceled,
																			 ref bool Completed)
		{
			return true;
		}

		public virtual bool BeforeLoadCreditMemo(ref clsQuotation oSourceQuote, ref clsQuotation oCreditQuote,
																			IWin32Window oOwner, SimpleQuoteOperations oSQO,
																			ref List<System.Guid> HiddenLineIDs,
																			clsApplicationObject oAppObject, out bool UseSelected)
		{
			UseSelected = true;
			return true;
		}

		public virtual bool AfterLoadCreditMemo(ref clsQuotation oSourceQuote, ref clsQuotation oCreditQuote,
																			SimpleQuoteOperations oSQO, clsApplicationObject oAppObject,
																			 bool Canceled)
		{
			return true;
		}

		public virtual bool BeforeContractAdjustmentSave(ContractAdjustmentInfo Param)
		{
			CalculateQuoteClientMarkupSetupCharge(Param.QuoteToAdjust, Param.AppObject, null);

			// When zero-quantity cancel is off, each child line's quantity is applied back to its
			// source parent line.
			if (!Param.AppObject.AppConfig.EnableLineItemZeroQtyCancel)
			{
				foreach (clsLineItemMaster childLIM in Param.ChildQuote.LineItemMasters)
				{
					foreach (clsLineItemMaster parentLIM in Param.QuoteToAdjust.LineItemMasters)
					{
						if (parentLIM.LineItemMasterID == childLIM.SourceLineItemMaster)
						{
							SetContractAdjustedQuantityForParentLIM(parentLIM, childLIM);
							break;
						}
					}
				}
			}

			// Under standard child numbering the purchase order number is cleared, and a child
			// quote with no user number gets the next one from the parent quote.
			if (Param.AppObject.AppConfig.EnableStandardChildQuoteNumbering)
			{
				// Clear the PONumber because on save the user quote number is saved as the PO Number (FENMERO Customer Number).
				Param.ChildQuote.PONumber = string.Empty;

				if (Param.ChildQuote != null && Param.QuoteToAdjust != null && Param.AppObject.NetworkIsAvailable
						&& string.IsNullOrEmpty(Param.ChildQuote.UserQuoteNumber))
				{
					// Reset the next child quote number.
					Param.ChildQuote.UserQuoteNumber = GetNextChildQuoteNumber(Param.AppObject, Param.QuoteToAdjust.QuotationID);
				}
			}

			return true;
		}

		public virtual bool AfterContractAdjustmentSave(ContractAdjustmentInfo Param)
		{
			// Clear the PONumber because on save the user quote number is saved as the PO Number (FENMERO Customer Number).
			Param.ChildQuote.PONumber = string.Empty;

			if (Param.ChildQuote != null && Param.QuoteToAdjust != null && Param.AppObject.NetworkIsAvailable
					&& string.IsNullOrEmpty(Param.ChildQuote.UserQuoteNumber))
			{
				// Reset the next child quote number.
				Param.ChildQuote.UserQuoteNumber = GetNextChildQuoteNumber(Param.AppObject, Param.QuoteToAdjust.QuotationID);
			}

			return true;
		}

		public virtual bool BeforeContractAdjustmentOpen(ContractAdjustmentInfo Param)
		{
			return true;
		}

		public virtual bool AfterOrderPricingChange(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool AfterCloseQuote(CloseQuoteInfo Param)
		{
			return true;
		}

		public virtual bool UpdateQuotePrice(UpdateQuotePriceInfo Param)
		{
			return true;
		}

		public virtual bool AfterTaxCodeChange(TaxCodeChangeInfo Param)
		{
			CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);

			return true;
		}

		public virtual bool BeforeTemplateOptionOpen(ContractAdjustmentInfo Param)
		{
			return true;
		}

		public virtual bool TranslateCustomValues(CustomTranslationInfo Param)
		{
			return true;
		}

		public virtual bool OnUpdateClientInstallationChargesForQuotes(ClientInstallationChargeUpdateInfo Param)
		{
			return true;
		}

		public virtual bool AfterConfigurableButtonClicked(AfterConfigurableButtonClickedInfo Param)
		{
			return true;
		}

		public virtual decimal CalculateShippingChargeForInvoice(CalculateShippingChargeForInvoice Param)
		{
			// The invoice shipping charge is the dealer shipping total minus the amount already
			// invoiced.
			return (decimal)(Param.Invoice.TotalDealerShippingAndHandling - Param.Invoice.TotalInvoicedShippingAndHandlingCharges);
		}

		/// <summary>
		/// This method was added specifically for a project that was using Centerpoint to manipulate a quote and update FENMERO when a quote was saved.
		/// One of the features of FENMERO auto save (which by default is turned off) is that the quote is not reloaded in order to save potential resource hits.
		/// When a user closed the quote after using centerpoint auto save was a problem. When a user searched for the quote on the home page, auto save checked
		/// if the users just closed quote was in memory - it was and it thought it found the quote. FENMERO then put up a message telling the user that the quote
		/// was indeed open, however the user had control of the quote and could not open it. We then put together a programming point that allowed for the
		/// customer to send us xml that triggers a prompt within FENMERO that asked the user if they wanted to use the quote in memory or re-load the client instance
		/// so they would have control and not have to close/re-open FENMERO to regain control over the quote.
		/// 
		/// </summary>
		public virtual bool InformUserQuoteAlreadyOpened(AlternateQuoteSearchInfo Param)
		{
			return false;
		}

		/// <summary>
		/// Determines whether the product knowledge of a line should be updated.
		/// </summary>
		/// <param name="lim"></param>
		/// <param name="oCS"></param>
		/// <param name="oQuote"></param>
		/// <param name="oAppObject"></param>
		/// <returns></returns>
		public virtual bool PerformPKUpdate(clsLineItemMaster lim, ConfiguratorStruct oCS, bool UseCurrentPKVersion, clsQuotation oQuote, clsApplicationObject oAppObject, UpdateLocations Location)
		{
			PerformUpdatePKSkipReason lineSkippedReason;
			return PerformPKUpdate(lim, oCS, UseCurrentPKVersion, oQuote, oAppObject, Location, false, out lineSkippedReason);
		}

		/// <summary>
		/// This method is called before update pk is executed and is an opportunity to use custom logic to determine if a line should be update or not.
		/// </summary>
		/// <param name="lim">The line we are determining if the update pk process should execute on.</param>
		/// <param name="oCS">The configurator struct of the selected configurator on the LIM line passed in.</param>
		/// <param name="UseCurrentPKVersion">Boolean indicating if the configurator states it should be update or not.</param>
		/// <param name="oQuote">The current quote being used.</param>
		/// <param name="oAppObject">The application instance</param>
		/// <param name="Location">The location from where the wizard is being executed.</param>
		/// <param name="bAlwaysAllowPKUpdate">This can be used to always allow the line being passed in to update pk.
		///																	Setting to true will have update pk always run on that line.</param>
		/// <returns></returns>
		public virtual bool PerformPKUpdate(clsLineItemMaster lim, ConfiguratorStruct oCS, bool UseCurrentPKVersion, clsQuotation oQuote, clsApplicationObject oAppObject, UpdateLocations Location, bool bAlwaysAllowPKUpdate, out PerformUpdatePKSkipReason lineSkippedReason)
		{
			// Decides whether a line should get a product-knowledge update and reports why not
			// through lineSkippedReason. The checks run in order, and the first that returns ends
			// the decision. Vendor lines and approved special-order lines are refused before any
			// caller override can allow them.
			lineSkippedReason = PerformUpdatePKSkipReason.None;

			// Don't update vendor lines.
			if (lim.IsDealerVendorLine)
			{
				lineSkippedReason = PerformUpdatePKSkipReason.DealerVendorLine;
				return false;
			}

			// Don't update lines past engineering.
			if (!oAppObject.AppConfig.AllowUpdatePKOnSpecialOrderApprovedLines && LineItemEngineeringComplete(lim, oAppObject))
			{
				lineSkippedReason = PerformUpdatePKSkipReason.SpecialUnitSubmitted;
				return false;
			}

			// Update the PK, the line KNOWS
			if (UseCurrentPKVersion || bAlwaysAllowPKUpdate)
				return true;

			ConfiguratorTypes configuratorType = (ConfiguratorTypes)oCS.ConfiguratorType;

			bool bTraditionalDealerConfigurator = configuratorType == ConfiguratorTypes.WindowAndDoor;

			if (!bTraditionalDealerConfigurator &&
					oAppObject.AppConfig.ForceUpdatePKForNonPPConfigurator)
			{
				return true;
			}

			// Always update for product filter modifications.
			if (configuratorType == ConfiguratorTypes.ProductFilter)
			{
				// A missing latest-version entry counts as version 0, so a product filter line at
				// any version other than 0 is updated.
				int latestVersion = 0;
				if (oAppObject.ConfiguratorLatestVersions != null &&
					oAppObject.ConfiguratorLatestVersions.ContainsKey(ConfiguratorTypes.ProductFilter))
				{
					latestVersion = oAppObject.ConfiguratorLatestVersions[ConfiguratorTypes.ProductFilter];
				}
				if (lim.PKVersionNumber != latestVersion)
					return true;
			}

			if (bTraditionalDealerConfigurator &&
				NewCentralizedProductFilterRuleVersionForBrand(oAppObject, lim, oQuote.ClientID))
				return true;

			// A touch quote assessment configuration is compared using its own brand and version
			// fields, not the line's.
			if (lim.TouchQuote.HasAssessmentUnitConfiguration() &&
				oAppObject.LinePKVersionIsNotLatest(oQuote.ClientID, oCS, lim.TouchQuote.AssessmentBrandID,
																					lim.TouchQuote.AssessmentConfiguratorVersion,
																					lim.TouchQuote.AssessmentProductKnowledgeVer))
			{
				return true;
			}

			if (!lim.HasAssessmentWithoutConfiguration() &&
					oAppObject.LinePKVersionIsNotLatest(oQuote.ClientID, oCS, lim.BrandID, lim.ConfiguratorVersion, lim.ProductKnowledgeVer))
			{
				return true;
			}

			// Touch quote loads with real catalogs update any line with no touch quote data or no
			// product id.
			if (Location == UpdateLocations.LoadTouchQuoteForWindows &&
					oAppObject.AppConfig.TouchQuoteUsesRealCatalogs)
			{
				if (lim.TouchQuote == null || lim.TouchQuote.ProductId == 0)
				{
					return true;
				}
			}

			// Reaching here means every check found the line current.
			lineSkippedReason = PerformUpdatePKSkipReason.NoUpatesNeeded;

			return false;
		}

		/// <summary>
		/// This event is called during the initialization of the LineItemControl. This programming point allows a project to determine what tab page item are present (if any) when the control is initialized.
		/// </summary>
		/// <param name="oQuote">The quote containing the line items controls are being initialized for.</param>
		/// <param name="oAppObject">The application instance</param>
		/// <param name="bAddLinesTab">Whether the add lines tab should be displayed or not.</param>
		/// <param name="bPromotionTab">Whether the promotions tab should be displayed or not.</param>
		/// <param name="bCommentTab">Whether the comment tab should be displayed or not.</param>
		/// <param name="bFENMEROCentralTab">Whether the FENMERO central tab should be displayed or not.</param>
		/// <param name="returnCode">A return code that will cause default initialization code not to execute. Indicates whether processing has been performed apart from the default processing.</param>
		/// <returns></returns>
		public virtual CustomizeLineItemControlToolbarItemsResult CustomizeLineItemControlToolbarItems(CustomizeLineItemControlToolbarItemsParameters param)
		{
			// Returns the default result, leaving toolbar setup to the standard code.
			return new CustomizeLineItemControlToolbarItemsResult();

		}

		public virtual AllowDragAndDropLineReorderResults AllowDragAndDropLineReorder(AllowDragAndDropLineReorderParameters param)
		{
			return new AllowDragAndDropLineReorderResults(param);
		}

		public virtual bool PerformLeadTimeUpdate(PerformLeadTimeUpdateParams param)
		{
			DateTime leadTimesLastModified = param.AppObject.LocalDataAccess.GetSynchronizationTableLastModified(LocalSynchronizationTableType.LeadTimeCodes);
			return CheckIfLeadTimesOutOfDateForLine(param.LineItemMaster, leadTimesLastModified, param.Quote, param.AppObject);
		}

		/// <summary>
		/// This event is called before a new line item control data is loaded. A new line item is the line where the new tab slides out on which users are supposed to add new products.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oAppObject">The application instance </param>
		/// <returns></returns>
		public virtual bool BeforeNewLineItem(BeforeNewLineItemParam paramInfo)
		{
			return true;
		}

		public virtual BeforeLaunchTouchQuoteAssessmentsResult BeforeLaunchTouchQuoteAssessments(BeforeLaunchTouchQuoteAssessmentsParam paramInfo)
		{
			return new BeforeLaunchTouchQuoteAssessmentsResult(true);
		}

		/// <summary>
		/// This event is called after a new line item is completely loaded. 
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oAppObject">The application instance</param>
		/// <returns></returns>
		public virtual bool BeforeTQNewAssessmentLine(BeforeTQNewAssessmentLineParam paramInfo)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a new line item is completely loaded. 
		/// </summary>
		/// <param name="Quote">The current quote instance.</param>
		/// <param name="NewLIM">The new line item master</param>
		/// <param name="ApplicationObject">The application instance </param>
		public virtual bool AfterNewLineItem(clsQuotation oQuote, clsLineItemMaster oNewLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a new line item configurator is initialized for the selected configurator.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool AfterNewLineItemConfigurator(AfterNewLineItemConfiguratorParameters param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after the line item control has been deleted, loaded and refreshed.
		/// It should be used to allow projects to consistently deal with any line fields whose settings should be modified.
		/// For example, if you should allow the user to modify the maximum line count allowed to be transacted upon at one time then this is where to do the adjustment.
		/// </summary>
		/// <param name="param">Data setup to use during the custom logic outlining the line item control configuration options and all of the line item master container data contained therein for the load operation.</param>
		public virtual void RunCustomLogicForLineItemControlSettings(LineItemControlSettings lineItemControlSettings,
																																	LineItemMasterContainerSettings lineItemMasterContainerSettings)
		{
		}

		/// <summary>
		/// This event is called after an answer to a filtered previous question is selected in the configurator.
		/// For example, if you should allow the user to modify the maximum line count allowed to be transacted upon at one time then this is where to do the adjustment.
		/// </summary>
		/// <param name="settings"></param>
		public virtual void RunCustomLogicForConfiguratorAnswerSelection(ConfiguratorAnswerSelectionSettings settings) { }

		/// <summary>
		/// This event is called before deleting a LineItemMaster.
		/// </summary>
		/// <param name="oQuote">The active quote instance.</param>
		/// <param name="oSelectedLIM">The selected line item master record for which to determine whether it can be deleted.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool BeforeDeleteLineItem(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after deleting a LineItemMaster.
		/// </summary>
		/// <param name="oQuote">The active quote instance.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool AfterDeleteLineItem(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			CalculateQuoteClientMarkupSetupCharge(oQuote, oAppObject, null);

			CalculatePKCustomSetupCharge(oQuote, oAppObject);

			return true;
		}

		public virtual CustomPKVendorClientMappingOutputParameters UpdatePKVendorClientMapping(CustomPKVendorClientMappingInputParameters paramPKVendorClientMapping)
		{
			return new CustomPKVendorClientMappingOutputParameters();
		}

		/// <summary>
		/// This event is called before inserting a LineItemMaster. It is called before the insertion takes place.
		/// </summary>
		/// <param name="oQuote">The active quote instance.</param>
		/// <param name="oSelectedLIM">The selected line item master for which this insert should believably be occurring.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool BeforeInsertLineItem(BeforeInsertLineItemParam paramInfo)
		{
			return BeforeInsertLineItem(paramInfo.Quote, paramInfo.LineItemMaster, paramInfo.AppObject);
		}
		public virtual bool BeforeInsertLineItem(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a LineItemMaster has been inserted. This event is called after the insertion takes place.
		/// </summary>
		/// <param name="oQuote">The active quote in Paradigm+</param>
		/// <param name="oSelectedLIM">The line item master that has been inserted.</param>
		/// <param name="oAppObject">The application instance </param>
		/// <returns></returns>
		public virtual bool AfterInsertLineItem(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsLineItemMaster oInsertedLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called before editing a LineItem. Pressing the Edit button initiates this event and will eventually launch the configurator indicated for that line item.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oSelectedLIM">The line item master selected.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool BeforeEditLineItem(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after exiting the configurator upon changing parameters for a given line item (or when an item has not yet been selected.)
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oUpdatedLIM">The updated line item master.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool AfterEditLineItem(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			CalculateQuoteClientMarkupSetupCharge(oQuote, oAppObject, oSelectedLIM);

			CalculatePKCustomSetupCharge(oQuote, oAppObject, oSelectedLIM);

			return true;
		}

		/// <summary>
		/// This event is called after exiting the configurator upon changing parameters for a given line item (or when an item has not yet been selected.)
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool AfterEditLineItem(AfterEditLineItemParameters param)
		{
			return AfterEditLineItem(param.Quote, param.LineItemMaster, param.AppObject);
		}

		/// <summary>
		/// Use AfterNewLineItemConfiguratorParameters that allows for new configurator and has more details about the edit operation
		/// This method is called when any of the configurator settings for an existing LineItemMaster, but it is not initially called during AfterEditLineItem.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		[Obsolete]
		public virtual bool AfterEditLineItemConfigurator(AfterEditLineItemConfiguratorParameters param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after exiting the configurator upon changing parameters for a given line item (or when an item has not yet been selected.)
		/// </summary>
		/// <param name="quote">The current quote instance.</param>
		/// <param name="oUpdatedLIM">The updated line item master.</param>
		/// <param name="appObject">The application instance </param>
		/// <param name="currentResult">Boolean indicating when the edit of the line item has succeeded.</param>
		public virtual bool AfterEditLineItemAttempt(clsQuotation quote, clsLineItemMaster LIM, clsApplicationObject appObject, bool currentResult)
		{
			return true;
		}

		/// <summary>
		/// Support for FENMERO: Called Before copying a single LIM line.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oSelectedLIM">The line item master that is the target of the copy.</param>
		/// <param name="oAppObject">The application instance</param>
		public virtual bool BeforeCopyLineItem(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// Support for FENMERO:  Called after a line item has been copied.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oOldLIM">The line item master from which the copy was made.</param>
		/// <param name="oNewLIM">The new line item master that is the result of the copy operation.</param>
		public virtual bool AfterCopyLineItem(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsLineItemMaster oNewLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after called after copying a LI.
		/// </summary>
		/// <param name="Params"></param>
		/// <returns></returns>
		public virtual bool AfterCopyLineItemAttempt(CopyLineItemInfo Params)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a new line item configurator is initialized for the selected configurator.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool BeforeNewLineItemAfterConfiguratorSelected(BeforeNewLineItemAfterConfiguratorSelectedParam param)
		{
			return true;
		}

		public virtual bool AfterLoadProjectQuote(AfterLoadProjectQuoteParameters param)
		{
			return true;
		}

		public virtual bool BeforeAddOrUpdateQuoteInProjectGrid(BeforeAddOrUpdateQuoteInProjectGridParameters param)
		{
			return true;
		}

		/// <summary>
		/// This event is called before updating the quantity for a LineItemMaster.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oSelectedLIM">The line item master for which the quantity will be changed.</param>
		/// <param name="oAppObject">The application instance </param>
		public virtual bool BeforeLIMQuantityChange(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject)
		{
			return true;
		}

		/// <summary>
		/// This event is called after updating the quantity for a LineItemMaster.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oUpdateLIM">The updated line item master.</param>
		/// <param name="oAppObject">The application instance """</param>
		/// <param name="oldQty">The previous quantity for the line item master before the change took place.</param>
		public virtual bool AfterLIMQuantityChange(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject, float oldQty)
		{
			CalculateQuoteClientMarkupSetupCharge(oQuote, oAppObject, null);

			return true;
		}

		/// <summary>
		/// This event is called after updating the quantity for a LineItemMaster.
		/// </summary>
		/// <typeparam name="paramInfo"></param>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="LIM">The updated line item master.</param>
		/// <param name="appObject">The application instance </param>
		/// <param name="oldQty">The previous quantity for the line item master before the change took place.</param>
		/// <param name="currentResult">Boolean indicating when the line item master quantity has been change.</param>
		public virtual bool AfterLIMQuantityChangeAttempt(clsQuotation quote, clsLineItemMaster LIM, clsApplicationObject appObject, bool currentResult)
		{
			return true;
		}

		/// <summary>
		/// This event is called before updating the quantity for a LineItem.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oSelectedLIM">The line item master for where the line item quantity will be changed.</param>
		/// <param name="oAppObject">The application instance """</param>
		/// <param name="fNewQuantity">The new quantity being assigned to the line item.</param>
		/// <returns></returns>
		public virtual bool BeforeLIQuantityChange(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject, float fNewQuantity)
		{
			return true;
		}

		/// <summary>
		/// This event is called after updating the quantity for a LineItem.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oSelectedLIM">The line item master containing the line item for which the quantity change occurred.</param>
		/// <param name="oAppObject">The application instance """</param>
		/// <param name="oldQty">The previous quantity for the line item prior to this method being called (and prior to the quantity being updated.)</param>
		public virtual bool AfterLIQuantityChange(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsApplicationObject oAppObject, float oldQty)
		{
			CalculateQuoteClientMarkupSetupCharge(oQuote, oAppObject, null);

			return true;
		}

		/// <summary>
		/// This event is called after updating the quantity for a LineItem.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="LIM">The line item master containing the line item for which the quantity change occurred.</param>
		/// <param name="appObject">The application instance </param>
		/// <param name="oldQty">The previous quantity for the line item prior to this method being called (and prior to the quantity being updated.)</param>
		/// <param name="currentResult">Boolean indicating when the line quantity has been successfully changed.</param>
		public virtual bool AfterLIQuantityChangeAttempt(clsQuotation quote, clsLineItemMaster LIM, clsApplicationObject appObject, bool currentResult)
		{
			return true;
		}

		/// <summary>
		/// This event is called before the configurator is run.
		/// </summary>
		/// <param name="oQuote">The current quote instance.</param>
		/// <param name="oAppObject">The application instance """</param>
		/// <param name="iConfiguratorType">The type of configurator to be displayed.</param>
		/// <returns></returns>
		public virtual bool BeforeRunConfigurator(clsQuotation oQuote, clsApplicationObject oAppObject, int iConfiguratorType)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a line item is canceled.
		/// </summary>
		/// <param name="beforeCancelParams">Parameters passed in from the caller.</param>
		/// <returns></returns>
		public virtual bool BeforeLineItemCancel(BeforeLineItemCancelParameters beforeCancelParams)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a line item is uncanceled.
		/// </summary>
		/// <param name="beforeUncancelParams">Parameters passed in from the caller.</param>
		/// <returns></returns>
		public virtual bool BeforeLineItemUncancel(BeforeLineItemCancelParameters beforeUncancelParams)
		{
			return true;
		}

		/// <summary>
		/// This event is called after a line item has been canceled.
		/// </summary>
		/// <param name="afterCancelParams">Parameters passed in from the caller.</param>
		/// <returns></returns>
		public virtual bool AfterLineItemCancel(AfterLineItemCancelParameters afterCancelParams)
		{
			CalculateQuoteClientMarkupSetupCharge(afterCancelParams.Quote, afterCancelParams.AppObject, afterCancelParams.SelectedLIM);

			return true;
		}

		/// <summary>
		/// This event is called after a line item has been uncanceled.
		/// </summary>
		/// <param name="afterUncancelParams">Parameters passed in from the caller.</param>
		/// <returns></returns>
		public virtual bool AfterLineItemUncancel(AfterLineItemCancelParameters afterUncancelParams)
		{
			return true;
		}

		public virtual bool LineItemCancelCanDelete(LineItemMasterRelatedParams lineItemDeleteParams)
		{
			return false;
		}

		public virtual bool LineItemDeleteCanDelete(LineItemMasterRelatedParams lineItemDeleteParams)
		{
			return true;
		}

		public virtual bool LineItemMissingPKCanDelete(LineItemMasterRelatedParams lineItemDeleteParams)
		{
			return false;
		}

		public virtual bool BeforeDragIn(BeforeDragInInfo param)
		{
			return true;
		}

		/// <summary>
		/// This event is called when the line item's style is being decided. It allows you to modify a line item's appearance in the line item control based on options, quote's prices,
		/// quote's properties, client's properties, user's properties or anything else if you have custom fields that are not displayed on main interface.
		/// </summary>
		/// <param name="oQuote">The quote the line item belongs to.</param>
		/// <param name="oSelectedLIM">The line item master that the line item belongs to.</param>
		/// <param name="oSelectedLI">The line item styles (backcolor mostly) are being determined for.</param>
		/// <param name="oAppObject">The application instance """</param>
		/// <param name="oStyle">The style that is being determine for the formatting of the line item in the FENMEROLineItem control.</param>
		/// <returns></returns>
		public virtual bool GetLineItemStyle(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsLineItem oSelectedLI, clsApplicationObject oAppObject, ref LineItemStyle Style)
		{
			// Background colour is chosen by the first matching rule: canceled, then unverified
			// lines for manufacturer verification, then stop type, then an explicit line colour,
			// then user-entered parts or line errors. Visibility is decided independently
			// afterwards.
			if (oSelectedLI.Canceled == CanceledStatus.True)
			{
				Style.BackColor = System.Drawing.Color.LightGray;
			}
			else if (oAppObject.User.Manufacturer &&
							oQuote.Status == QuoteStatus.PendingVerification &&
							oQuote.QuoteVerificationStatus != QuoteVerificationStatuses.Verified &&
							oQuote.FirstOrderDate != DateTime.MinValue &&
							oSelectedLIM.QuoteVerificationStatus != QuoteVerificationStatuses.Verified)
			{
				// Only branded lines from brands allowed on the quote get the verification colour;
				// other lines in this state keep the existing colour.
				if (oQuote.BrandsAllowed != null && oSelectedLIM.Branded && oQuote.BrandsAllowed.Contains(oSelectedLIM.BrandID))
				{
					Style.BackColor = oAppObject.AppConfig.VerificationLineColor;
				}
			}
			else if (oSelectedLI.StopType > 0)
			{
				if (oSelectedLI.StopType == StopTypeEnum.Queued)
					Style.BackColor = Color.LemonChiffon;
				else if (oSelectedLI.StopType == StopTypeEnum.FailedBacked)
					Style.BackColor = Color.IndianRed;
				else if (oSelectedLI.StopType == StopTypeEnum.Locked)
					Style.BackColor = Color.Orange;
				else if (oSelectedLI.StopType == StopTypeEnum.Successful)
					Style.BackColor = Color.LightGreen;
				else
					Style.BackColor = Color.White;
			}
			else if (oSelectedLI.LineColors.Count > 0)
			{
				string sColor = oSelectedLI.LineColors[0];
				System.Drawing.ColorConverter colorConverter = new System.Drawing.ColorConverter();

				try
				{
					// The colour string is read as hex after skipping its first two characters,
					// for example "0xFF00FF00" gives opaque green. Strings that fail to parse
					// leave the colour unchanged.
					System.Int32 n = System.Int32.Parse(sColor.Substring(2), System.Globalization.NumberStyles.HexNumber);
					Style.BackColor = System.Drawing.Color.FromArgb(n);
				}
				catch { }
			}
			else
			{
				// The user-entered part colour needs more than two characters, because its first
				// two are skipped before hex parsing. It applies only to user-made or free-form
				// lines with no product code.
				if ((oSelectedLI.ConfiguratorType == ConfiguratorTypes.UserMade || oSelectedLI.ConfiguratorType == ConfiguratorTypes.CustomFree) &&
						Style.ColorUserEnteredParts && Style.UserEnteredPartColor.Length > 2  &&
						(oSelectedLI.ProductCode == null || oSelectedLI.ProductCode.Trim().Length == 0))
				{
					string sColor = Style.UserEnteredPartColor;
					System.Drawing.ColorConverter colorConverter = new System.Drawing.ColorConverter();

					try
					{
						System.Int32 n = System.Int32.Parse(sColor.Substring(2), System.Globalization.NumberStyles.HexNumber);
						Style.BackColor = System.Drawing.Color.FromArgb(n);
					}
					catch { }
				}
				else if (oSelectedLIM.LineItemControlErrorMessage != null && oSelectedLIM.LineItemControlErrorMessage.Length > 0)
				{
					Style.BackColor = Color.Red;
				}
			}

			// Hidden lines, and lines of disallowed brands for users with the
			// HideLinesForInaccessibleBrands right, are hidden regardless of colour.
			if (oSelectedLI.HiddenLine)
			{
				Style.Visible = false;
			}
			else if (oQuote.LineHasDisallowedBrand(oSelectedLIM) &&
				oAppObject.User.ValidateSecurity("HideLinesForInaccessibleBrands"))
			{
				Style.Visible = false;
			}

			return true;
		}

		/// <summary>
		/// This event is called before copying a LineItem to a quote.
		/// </summary>
		/// <param name="Params"></param>
		/// <returns></returns>
		public virtual bool BeforeCopyLIToQuote(CopyLineItemInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after copying a LineItem to a quote. At the time of this call the quote has not yet been saved so final updates to achieve a save must be done afterwards.
		/// </summary>
		/// <param name="Params"></param>
		/// <returns></returns>
		public virtual bool AfterCopyLIToQuote(CopyLineItemInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after the copy of a LineItem2Quote.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AfterCopyLIToQuoteAttempt(CopyLineItemInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called in FENMEROLineItem.CopyLI2Quote after a LineItemMaster has been appended to the target quote object and variables set with the pertinent information.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AfterCopyLIToQuoteBeforeSave(AfterCopyLIToQuoteBeforeSaveInfo Param)
		{
			// The clone is added to the target quote here and listed in LinesToChange so the
			// caller saves it. AddedCopyLineToTargetQuote tells the caller not to add it again.
			Param.Quote.AddLineItemMaster(Param.LIMClone);
			Param.AddedCopyLineToTargetQuote = true;
			Param.LinesToChange.Add(Param.LIMClone);

			// Default taxes are set before the setup charges are recomputed so that the new line
			// is taxed when the charges are priced.
			SetDefaultTaxes(Param.LIMClone.LineItemMasterID, Param.Quote, Param.AppObject);

			CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);

			CalculatePKCustomSetupCharge(Param.Quote, Param.AppObject);

			// The quote is flagged for update only when a setup charge could have changed, meaning
			// recomputation is not suppressed and one of the two charge features is active.
			if (!Param.Quote.SetupCharges.SuppressSCRecomputation)
			{
				if (Param.AppObject.AppConfig.UseQuoteClientMarkupSetupCharge || (Param.AppObject.AppConfig.UsePKCustomSetupCharge && !Param.Quote.PKCustomSetupChargeRemoved))
				{
					Param.UpdateQuote = true;
				}
			}

			return true;
		}

		/// <summary>
		/// This event is called from UserPreferences.GetDefaultClientID before searching any logical order (as would be provided in a particular installation by the clientOptions.xml) for a default client.
		/// It is provided to help accommodate the need for user data to be driven by something other than a user record within the database, which can typically impact performance a lot.
		/// </summary>
		/// <param name="Param">The data used to support the generation of the program whatever it is coded to do.</param>
		public virtual bool GetClientIDForUserOrContactPreferences(GetClientIDForUserOrContactPreferencesData Param)
		{
			return true;
		}

		public virtual bool UpdateCustomColor(UpdateCustomColorInfo Param)
		{
			return true;
		}

		public virtual bool LineItemInfoCanSave(clsQuotation oQuote, clsLineItemMaster oSelectedLIM, clsLineItem oSelectedLI, clsApplicationObject oAppObject, Dictionary<string, object> oValues)
		{
			return true;
		}

		public virtual bool AfterNewLineItemForReal(NewLineItemInfo newLineItemInfo)
		{
			CalculateQuoteClientMarkupSetupCharge(newLineItemInfo.Quote, newLineItemInfo.AppObject, null);

			CalculatePKCustomSetupCharge(newLineItemInfo.Quote, newLineItemInfo.AppObject);

			return true;
		}

		public virtual bool AfterCopyLineItemForReal(CopyLineItemInfo copyLineItemInfo)
		{
			CalculateQuoteClientMarkupSetupCharge(copyLineItemInfo.Quote, copyLineItemInfo.AppObject, null);

			return true;
		}

		public virtual bool LineItemDeleteBeforeScreenRefresh(DeleteLineItemInfo deleteLineItemInfo)
		{
			CalculateQuoteClientMarkupSetupCharge(deleteLineItemInfo.Quote, deleteLineItemInfo.AppObject, null);

			return true;
		}

		public virtual bool ImportCustomNewLineItem(clsQuotation oQuote, clsLineItemMaster oNewLIM, clsApplicationObject oAppObject, ref bool bImported)
		{
			return true;
		}

		public virtual bool AfterPOOrderQtyChange(clsQuotation oQuote, ref clsLineItemMaster itemMaster, clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool AfterChkUseContactChecked(AfterChkUseContactCheckedInfo Param)
		{
			return true;
		}

		public virtual bool AfterApplyGlobalChangesLineItemInfo(AfterApplyGlobalChangesLineItemInfoInfo Param)
		{
			return true;
		}

		public virtual DuringCopyLineItemBeforeUpdateResults DuringCopyLineItemBeforeUpdateWithOutput(DuringCopyLineItemBeforeUpdateParameters Param)
		{
			return new DuringCopyLineItemBeforeUpdateResults() { IsSuccess = true };
		}

		public virtual bool DuringCopyLIToQuoteBeforeUpdate(DuringCopyLIToQuoteBeforeUpdateParameters param)
		{
			return true;
		}

		public virtual DuringCopyQuoteBeforeUpdateResults DuringCopyQuoteBeforeUpdateWithOutput(DuringCopyQuoteBeforeUpdateParameters Param)
		{
			return new DuringCopyQuoteBeforeUpdateResults() { IsSuccess = true, SkipUpdatePK = false };
		}

		public virtual DuringCopyQuoteAfterPriceOverrideResults DuringCopyQuoteAfterPriceOverrideForm(DuringCopyQuoteAfterPriceOverrideParameters Param)
		{
			return new DuringCopyQuoteAfterPriceOverrideResults() { SkipUpdatePK = Param.SkipUpdatePK };
		}

		public virtual BeforeAlternateQuoteWarningResults BeforeAlternateQuoteWarning(BeforeAlternateQuoteWarningParam param)
		{
			return new BeforeAlternateQuoteWarningResults() { SkipUpdatePK = false };
		}

		public virtual bool LineItemControlAllowEdit(LineItemControlAllowEditInfo param)
		{
			return param.CurrentValue;
		}

		public virtual bool IsShowSaveToQuotePreferences()
		{
			return false;
		}

		public virtual bool IsEnableSaveToQuotePreferences(SaveToQuotePreferencesParameters parameters)
		{
			return false;
		}

		public virtual void SaveToQuotePreferences(SaveToQuotePreferencesParameters parameters)
		{
			// Do nothing.
		}

		public virtual bool UseSpecialOrderFormOverride(SpecialOrderFormOverrideParameters parameters)
		{
			return false;
		}

		public virtual void SpecialOrderFormOverride(SpecialOrderFormOverrideParameters parameters)
		{
			// Do nothing.
		}

		public virtual bool DisplayQuoteLevelNote(clsApplicationObject oAppObject, clsQuotation oQuote, NoteTypes noteType, ref string LabelName)
		{
			bool bDisplayed = false;
			QuoteNoteConfiguration oNote = null;

			// Note settings are looked up by the note type's integer value. The security right
			// name uses that value plus one, for example CommentTabHide1 for type 0.
			oNote = (QuoteNoteConfiguration)oAppObject.AppConfig.QuoteNoteConfigs[Convert.ToInt32(noteType)];
			if (oNote.VisibleAtQuoteLevel && !oAppObject.User.ValidateSecurity("CommentTabHide" + Convert.ToString(Convert.ToInt32(noteType + 1))))
			{
				LabelName = oNote.Name + ":";
				bDisplayed = true;
			}

			return bDisplayed;
		}

		public virtual bool DisplayLineLevelNote(clsApplicationObject oAppObject, clsQuotation oQuote, clsLineItem oLI, NoteTypes noteType, bool ForTouchQuote)
		{
			return oAppObject.GetDefaultLineItemNoteIsVisible(noteType, ForTouchQuote);
		}

		public virtual bool DisplayVerificationTabLevelNote(clsApplicationObject appObject, clsQuotation quote, NoteTypes noteType, ref string labelName)
		{
			bool result = false;
			QuoteNoteConfiguration oNote = null;

			oNote = (QuoteNoteConfiguration)appObject.AppConfig.QuoteNoteConfigs[Convert.ToInt32(noteType)];
			if (oNote.VisibleAtVerificationTabLevel && !appObject.User.ValidateSecurity("CommentTabHide" + Convert.ToString(Convert.ToInt32(noteType + 1))))
			{
				labelName = oNote.Name + ":";
				result = true;
			}

			return result;
		}

		public virtual bool QuoteAndLineNoteIsEditable(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.NoteTypes noteType)
		{
			QuoteNoteConfiguration oNote = appObject.AppConfig.QuoteNoteConfigs[Convert.ToInt32(noteType)];
			return (string.IsNullOrEmpty(oNote.EditSecurityName) || appObject.User.ValidateSecurity(oNote.EditSecurityName));
		}

		/// <summary>
		/// This event is called before a new quote is displayed on the front page after the new quote wizard has been completed and before it is saved to the database and opened for the user.
		/// </summary>
		/// <param name="Quote">The newly completed quote, which has not yet been saved and still has a Development Status.</param>
		/// <param name="ApplicationObject">The application instance</param>
		public virtual bool BeforeNewQuote(NewQuoteInfo newQuoteInfo)
		{
			return true;
		}

		public virtual bool ForceClientSelectionForManufacturerUser()
		{
			return false;
		}

		/// <summary>
		/// This event is called to search for clients within the main user interface.
		/// By default, calls the ZALDETIA.DataAccess.AllClients method for External users and for any Manufacturer users who are restricted to viewing specific client information.
		/// Clients related to specific subpages in the client's account should return specific subdepartment information with the data set.
		/// 
		/// </summary>
		/// <param name="sSQL"></param>
		/// <param name="IsManufacturer"></param>
		/// <param name="Filter"></param>
		/// <param name="CheckForSubAccounts"></param>
		/// <param name="Account"></param>
		/// <returns></returns>
		public virtual DataSet GetAllClients(clsApplicationObject oAppObject, bool IsManufacturer, ClientFilter Filter, bool CheckForSubAccounts, clsQuotation oQuote)
		{
			// External users with the client search right, and restricted manufacturer users with
			// client associations enabled, search remotely and fall back to local data when the
			// remote call does not return appended records. All other users use the default data
			// access.
			if (!IsManufacturer && oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers") ||
					oAppObject.User.ManufacturerRestrictedClients && oAppObject.AppConfig.AllowInternalUserClientAssociations)
			{
				DataSet ds = new DataSet();

				ReturnCodes status = oAppObject.RemoteDataAccess.GetAllClients(out ds, Filter, CheckForSubAccounts);

				if (status != ReturnCodes.RecordsInDataSetAndAppended)
					return oAppObject.LocalDataAccess.GetAllClients(false, Filter, CheckForSubAccounts);

				return ds;
			}
			else
			{
				return oAppObject.DataAccess.GetAllClients(IsManufacturer, Filter, CheckForSubAccounts);
			}
		}

		public virtual DataSet GetAllClients(clsApplicationObject AppObject, bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, clsQuotation oQuote)
		{
			if ((!IsManufacturer && AppObject.User.ValidateSecurity("UseClientSearchForExternalUsers")) ||
					 (AppObject.User.ManufacturerRestrictedClients && AppObject.AppConfig.AllowInternalUserClientAssociations))
			{
				DataSet ds = new DataSet();
				ReturnCodes status = AppObject.RemoteDataAccess.GetAllClients(out ds, Filter, searchFields, CheckForSubAccounts);

				if (status != ReturnCodes.RecordsInDataSetAndAppended)
					return AppObject.LocalDataAccess.GetAllClients(false, Filter, searchFields, CheckForSubAccounts);

				return ds;
			}
			else
			{
				return AppObject.DataAccess.GetAllClients(IsManufacturer, Filter, searchFields, CheckForSubAccounts);
			}
		}

		public virtual bool ValidateRequiredProjectAnswers(ValidateRequiredProjectAnswersInfo paramObject)
		{
			return paramObject.AllRequiredQuestionsAnswered;
		}

		public virtual DataSet GetAllClients(clsApplicationObject AppObject, bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses, clsQuotation oQuote)
		{
			if ((!IsManufacturer && AppObject.User.ValidateSecurity("UseClientSearchForExternalUsers")) ||
					 (AppObject.User.ManufacturerRestrictedClients && AppObject.AppConfig.AllowInternalUserClientAssociations))
			{
				DataSet ds = new DataSet();
				// This overload returns the remote result as-is, with no local fallback.
				AppObject.RemoteDataAccess.GetAllClients(out ds, Filter, searchFields, CheckForSubAccounts, SearchShipAddresses);
				return ds;
			}
			else
			{
				return AppObject.DataAccess.GetAllClients(IsManufacturer, Filter, searchFields, CheckForSubAccounts, SearchShipAddresses);
			}
		}

		/// <summary>
		/// This event is called after a new newly completed quote has been saved to the database and opened for the user.
		/// </summary>
		/// <param name="Quote">The newly created and saved quote.</param>
		/// <param name="ApplicationObject">The application instance</param>
		public virtual bool AfterNewQuote(NewQuoteInfo newQuoteInfo)
		{
			return true;
		}

		public virtual bool BeforeNewProject(clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool AfterNewProject(ref string sProjectName, clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool AfterContractAdjustmentLineCancelledStatusChange(SetLineItemCancelledStatusInfo param)
		{
			// Runs only when zero-quantity cancel is off and both quotes' lines are present. It
			// reapplies the affected child line so parent quantities match after the canceled
			// status changes.
			if (!param.AppObject.AppConfig.EnableLineItemZeroQtyCancel && param.ParentQuote != null && param.AffectedLineItemMaster != null)
			{
				// There was a potential issue where a line was being canceled so the LIM in the child quote would have quantity 0,
				// but the LI count would be 1, because setting up the LI canceled status (which happens before the LIM canceled status)
				// was updating the parent quote's qty, so the lines did not end up in parity.
				foreach (clsLineItemMaster parentLIM in param.ParentQuote.LineItemMasters)
				{
					// Find the parent.
					if (parentLIM.LineItemMasterID == param.AffectedLineItemMaster.SourceLineItemMaster)
					{
						SetContractAdjustedQuantityForParentLIM(parentLIM, param.AffectedLineItemMaster);
						break;
					}
				}
			}

			return true;
		}

		public virtual bool BeforeClientChange(ClientChangeInfo Param)
		{
			// Provides the framework the ability to execute custom code prior to a potential client change.
			return true;
		}

		public virtual bool AfterClientChange(ClientChangeInfo Param)
		{
			CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);

			return true;
		}

		public virtual bool SetCustomTreeNodeTextForMfr(clsApplicationObject appObject, QuoteLimitedInfo oQuoteInfo, ref string sNewValue)
		{
			return true;
		}

		public virtual bool SetCustomTreeNodeTextForExt(clsApplicationObject appObject, QuoteLimitedInfo oQuoteInfo, ref string sNewValue)
		{
			return true;
		}

		public virtual string GetStartPage(clsApplicationObject appObject, string defaultStartPage)
		{
			string startPageQueryStringParameter = appObject.AppConfig.StartPageQueryStringParameter.ToLower();
			string startPage = "";

			if (appObject.AppConfig.CustomStartPage && appObject.User.Custom6 != null && appObject.User.Custom6.Length > 0)
			{
				startPage = appObject.User.Custom6;
			}
			else
			{
				startPage = defaultStartPage;
			}

			// The query string parameter is compared in lower case, so configured values such as
			// "UserName" also match.
			if (startPageQueryStringParameter == "username")
			{
				return startPage + "?userName=" + appObject.User.UserName.ToString();
			}
			else if (startPageQueryStringParameter == "userid")
			{
				return startPage + "?userID=" + appObject.User.UserID.ToString();
			}
			else
			{
				return startPage;
			}
		}

		/// <summary>
		/// This event is called while generating the list of menu options for the Customer Self Service Portal.
		/// </summary>
		/// <returns></returns>
		public virtual List<CustomerCPMenuOption> GetCustomMenuOptions(GetCustomerCPMenuOptionsParameters parameters)
		{
			return new List<CustomerCPMenuOption>();
		}

		/// <summary>
		/// This event is called on each sync operation that occurs within the Local Data Manager application.
		/// Allows a project specific key to be setup in order for the Local Database to be encrypted. If the key is not setup drive protection will be the only encryption mechanism.
		/// Note also that the key is integral to any sort of disaster recovery from within the LDM application.
		/// </summary>
		/// <returns></returns>
		public virtual string GetLocalDataEncryptionKey(clsApplicationObject appObject)
		{
			//  Local Database Encryption is optional and is used by projects that, for whatever reason need to encrypt their local database.
			return "";
		}

		/// <summary>
		/// Allows LDM to synchronize additional remote database tables, for which its value will be different depending on the project.
		/// </summary>
		/// <returns></returns>
		public virtual IEnumerable<string> GetCustomTerminalServicesSyncTables()
		{
			return new string[0];
		}

		/// <summary>
		/// This event is called using custom logic to determine whether the editing of the quote status is to be considered completing a credit vs changing the quote.
		/// </summary>
		/// <returns></returns>
		public virtual bool CustomCredit(clsApplicationObject appObject)
		{
			return false;
		}

		public virtual bool BrireLorpingAddressChange(BrireLorpingAddressChangeInfo Param)
		{
			CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);

			return true;
		}

		public virtual bool BeforeDealerCustomPricingForm(BeforeDealerCustomPricingFormInfo inputParams)
		{
			return true;
		}

		public virtual bool AfterDealerCustomPricingForm(AfterDealerCustomPricingFormInfo Param)
		{
			if (Param.Accepted)
			{
				CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);
			}

			return true;
		}

		/// <summary>
		/// This even is called immediately after the client override calculations are complete.  Sales tax is not yet applied.
		/// Typical use would be addition of Setup Charges that are created through a project specific control/logic.
		/// </summary>
		/// <returns></returns>
		public virtual bool AfterSetupChargesCalculated(AfterSetupChargesCalculatedInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called after the user clicks the "Restore" button on the quote level setup charges form, after the new values have been retrieved from the database.
		/// </summary>
		/// <returns></returns>
		public virtual bool AfterSetupChargeRestored(AfterSetupChargeRestored Param)
		{
			// Restoring clears the user's removal, so the product-knowledge charge can be added
			// again.
			Param.Quote.PKCustomSetupChargeRemoved = false;
			CalculatePKCustomSetupCharge(Param.Quote, Param.AppObject);

			return true;
		}

		/// <summary>
		/// This event is called before the enabling of the toolbar buttons but only when quote is null
		/// </summary>
		/// <param name="beforeEnableToolBarButtonsInfo"></param>
		public virtual void BeforeEnableToolBarButtonsWithNoQuote(BeforeEnableToolBarButtonsInfo beforeEnableToolBarButtonsInfo)
		{
			// Do nothing.
		}

		/// <summary>
		/// This event is called before the enabling of the toolbar buttons.
		/// </summary>
		/// <param name="Param"></param>
		/// <returns>
		/// </returns>
		public virtual void BeforeEnableToolBarButtons(BeforeEnableToolBarButtonsInfo Param)
		{
			// Do nothing.
		}

		/// <summary>
		/// This event is called before a user is saved to the database.
		/// </summary>
		/// <param name="Param">An object typically containing any .Net UI controls and a type instance that was modified and is now being saved.</param>
		public virtual BeforeUserSaveResults BeforeUserSave(clsApplicationObject appObject, UserDataMgt beforeStateUserData, bool isNewUser)
		{
			return new BeforeUserSaveResults(appObject);
		}

		/// <summary>
		/// This event is called after a user has been saved tothe database so a project can perform additional modifications manually as required.
		/// </summary>
		/// <param name="beforeStateAppObject">A reference to the "before state" application instance.</param>
		/// <param name="beforeStateCopyOfUser">The user instance with "before state" modifications.</param>
		/// <param name="afterSaveUser">The user instance with "after save" database sourced data.</param>
		/// <param name="isNewUser">The status of, whether this save operation involves an existing record instance or a new one.</param>
		/// <param name="updatedControls">A lit of control names that should be updated.</param>
		/// <param name="IDataAccess">The central IDataAccess object instance assigned to the remote session of this connection.</param>
		public virtual void AfterUserSave(AfterUserSaveParameters Param)
		{
			// no default implementation
		}

		public virtual bool AfterDeleteInstallLI(InstallationSelectionInfo Param)
		{
			CalculateQuoteClientMarkupSetupCharge(Param.Quote, Param.AppObject, null);
			return true;
		}

		public virtual bool RepriceQuotes(RepriceQuotesInfo Param)
		{
			// Implement in the customized app if desired
			return true;
		}

		public virtual bool SendQuoteVerificationReport(QuoteVerificationReportInfo Param)
		{
			return true;
		}

		public virtual bool BrireLorpingZoneChanged(BrireLorpingZoneOrMethodChanged Param)
		{
			return true;
		}

		public virtual bool BrireLorpingMethodChanged(BrireLorpingZoneOrMethodChanged Param)
		{
			return true;
		}

		public virtual bool BeforeSendQuote(BeforeSendQuoteInfo Param)
		{
			return true;
		}

		public virtual bool AfterLoginForAddLimitedActions(AfterLoginForAddLimitedActionsInfo Param)
		{
			return true;
		}

		public virtual bool EditQuoteHeader(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			// Implement in the customized app if desired
			return true;
		}

		public virtual bool BeforeRunCustomIntegration(BeforeRunCustomIntegrationData beforeRunCustomIntegrationParam)
		{
			return true;
		}

		public virtual bool BeforeQuoteSearch(clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool MasterControlInitialize(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			return true;
		}

		public virtual bool CustomClientSearch(CustomClientSearch oInput)
		{
			// Implement in the customized app if desired
			return false;
		}

		public virtual bool SuggestionTriggeredAction(SuggestionTriggeredActionParameters parameters)
		{
			return false;
		}

		public virtual List<KeyValuePair<string, string>> GetExtraInformationForProjectQuote(GetExtraInformationForProjectQuoteParams Param)
		{
			return new List<KeyValuePair<string, string>>();
		}

		public virtual bool TranslateCustomerPromotionText(CustomerPromotionsInfoParam customerPromotionsInfo)
		{
			bool result = true;

			if (customerPromotionsInfo == null)
			{
				throw new ArgumentNullException("CustomerPromotionsInfoParam cannot be null.");
			}

			try
			{
				StringBuilder oDescription = new StringBuilder();

				// Build promotion text reflecting all non customer specific promotions applying to this item.
				StringBuilder oPromotionBuilder = new StringBuilder();

				string oPercent = string.Empty;
				DateTime oEndDate = DateTime.MaxValue;

				double customerPrice;
				// A customer price that fails to parse is read as 0, which makes the extended
				// saving equal the full customer list price.
				double.TryParse(customerPromotionsInfo.CustomerPriceExt, NumberStyles.Currency, CultureInfo.CurrentCulture.NumberFormat, out customerPrice);

				double extSaving = customerPromotionsInfo.CustomerListPriceExt - customerPrice;
				double percentageSaved = 0;

				double totalSaving = 0;

				foreach (AppliedCustomerPromotion oPromotion in customerPromotionsInfo.Promotions)
				{
					// The earliest end date among promotions that have one becomes the end date of
					// the summary line.
					if (oPromotion.EndDate != DateTime.MinValue)
					{
						if (oPromotion.EndDate < oEndDate)
							oEndDate = oPromotion.EndDate;
					}

					if (oPromotionBuilder.Length > 0)
					{
						oPromotionBuilder.AppendLine("");
					}

					if (oPromotion.EndDate != oPromotion.EndDate.MaxValueForSmallDateTime())
					{
						oPromotionBuilder.Append(string.Format(Strings.PromotionUntil, oPromotion.Description, oPromotion.EndDate.ToShortDateString()));
					}
					else
					{
						oPromotionBuilder.Append(string.Format(Strings.Promotion, oPromotion.Description));
					}

					totalSaving += oPromotion.Savings;
				}

				if (oPromotionBuilder.Length > 0)
				{
					// The percentage saved is the total promotion savings over the calculated list
					// price. For example, 25 saved on 200 gives 0.125.
					if (customerPromotionsInfo.CalcListPrice > 0 && totalSaving > 0)
					{
						percentageSaved = totalSaving / customerPromotionsInfo.CalcListPrice;
					}

					if (percentageSaved > 0)
					{
						// Scale the rounded fraction to a whole number so that trailing zeros show how many decimal places the percentage needs.
						string percentStr = (Math.Round(percentageSaved, 4) * 10000).ToString();

						int minDigits = 2;

						if (percentStr.EndsWith("00"))
							minDigits = 0;
						else if (percentStr.EndsWith("0"))
							minDigits = 1;

						// Append percentage (the x.ToString("p" + ...n digits) value is displayed with a space due to globalization, thus remove it with a Replace method.
						oPercent = " (" + percentageSaved.ToString("p" + minDigits.ToString()).Replace(" %", "%") + ")";
					}

					// The "until" wording is used only when some promotion has an end date earlier
					// than the small-date-time maximum.
					if (oEndDate != oEndDate.MaxValueForSmallDateTime())
					{
						oDescription.Append(string.Format(Strings.SaveUntil, extSaving.ToString("c"), oPercent, oEndDate.ToShortDateString()));
					}
					else
					{
						oDescription.Append(string.Format(Strings.Save, extSaving.ToString("c"), oPercent));
					}

					oDescription.AppendLine("");
					oDescription.Append(oPromotionBuilder.ToString());
				}

				customerPromotionsInfo.PromotionDescription = oDescription.ToString();
			}
			catch (Exception)
			{
				result = false;
				throw;
			}

			return result;
		}

		/// <summary>
		/// This event is called at the end of AlternateQuoteSearch if data is found.
		/// AlternateQuoteSearch is called in many different situations but it happens as the user has entered a quote number and the system attempts to match it to a existing quote
		/// or the user has selected a quote number.
		/// An example of use would be, "Are you sure you want to look at this quote?".
		/// </summary>
		/// <param name="Param"></param>
		/// <returns></returns>
		public virtual bool AlternateQuoteSearch(AlternateQuoteSearchInfo Param)
		{
			return true;
		}

		public virtual bool AfterConfigurableDataChanged(AfterConfigurableDataChangedInfo eventData)
		{
			return true;
		}

		public virtual bool UpdateSoldToTabExistingControlProperties(UpdateSoldToTabExistingControlPropertiesInfo Param)
		{
			return false; // return false to complete the assignment in the calling object, true if overriding.
		}

		public virtual bool ShowLineItemInfoPOFields(ShowLineItemInfoPOFieldsInfo Param)
		{
			return false;
		}

		public virtual bool BeforeSaveAs(BeforeSaveAsInfo Param)
		{
			return true;
		}

		public virtual bool BeforePrintQuote(BeforePrintQuoteInfo Param)
		{
			return true;
		}

		public virtual bool AfterNewLineItemAttempt(clsQuotation oQuote, clsApplicationObject appObject)
		{
			return true;
		}

		public virtual bool AfterQuoteOrderAttempt(clsQuotation oQuote, clsApplicationObject appObject)
		{
			return true;
		}

		public virtual bool AfterQuoteCertifyAttempt(clsQuotation oQuote, clsApplicationObject appObject)
		{
			return true;
		}

		public virtual bool AfterLockOutServiceChanged(LockOutServiceInfo oInfo)
		{
			return true;
		}

		public virtual bool AfterCustomerCustomPricingForm(AfterCustomerCustomPricingFormInfo oInfo)
		{
			return true;
		}

		public virtual bool BeforeDisplayReleaseScreensForm(BeforeDisplayReleaseScreensFormInfo oInfo)
		{
			return true;
		}

		public virtual void AfterFirstStartPageNavigate(WebBrowserProgrammingPointInfo info)
		{
		}

		public virtual void BeforeFirstStartPageNavigate(WebBrowserProgrammingPointInfo info)
		{
		}

		public virtual bool FindAutoLoginUser(FindAutoLoginUserParameters oParam)
		{
			return true;
		}

		public virtual bool ValidateGlobalChangesPricing(ValidateGlobalChangesPricingParameters Param)
		{
			return true;
		}

		public virtual bool ValidateCustomPricing(ValidateCustomPricingParameters Param)
		{
			return true;
		}

		public virtual bool SendEmailFromReportForm(ReportFormIntegrationParameters Param)
		{
			return true;
		}

		public virtual bool PrintSpecialOrderContractFromReportForm(ReportFormIntegrationParameters Param)
		{
			return true;
		}

		public virtual bool AfterSKUSelection(AfterSKUSelectionParameters Param)
		{
			return false;
		}

		public virtual bool AfterUpdateMargin(AfterUpdateMarginParameters Param)
		{
			return true;
		}

		public virtual bool BeforeUpdateMargin(BeforeUpdateMarginParameters Param)
		{
			return true;
		}

		public virtual bool GetBestTieredPromotion(GetBestTieredPromotionParameters Param)
		{
			bool result = false;

			if (Param != null && Param.Quote != null)
			{
				Param.Results.BestTieredPromotion = Param.Quote.GetBestTieredPromotion(Param.BrandID, Param.CurrentBrandTotal);

				if (Param.Results.BestTieredPromotion != null)
				{
					result = true;
				}
			}

			return result;
		}

		public virtual bool DoesTieredPricingExistForBrand(DoesTieredPricingExistForBrandParameters Param)
		{
			bool result = false;

			if (Param != null && Param.Quote != null)
			{
				result = Param.Quote.DoesTieredPricingExistForBrand(Param.BrandID);
			}

			return result;
		}

		public virtual void BeforeQuoteClientMarkupSetupChargeUpdate(clsQuotation oQuote, clsApplicationObject oAppObject, BeforeQuoteClientMarkupSetupChargeUpdateParam oInfo)
		{
		}

		public virtual bool OverridePricingDisplay(PricingDisplayControlParameters Param)
		{
			return false; // Default Implementation of non-overridden
		}

		public virtual ShippingHeaderRequiredLabelParameters GetShippingHeaderRequiredLabel(ShippingHeaderRequiredLabelParameters Param)
		{
			return Param;
		}

		public virtual bool RollbackCancelOrder(CancelQuoteInfo cancelQuoteInfo)
		{
			// Restores the quote's cancel flag to its value before the cancel attempt.
			cancelQuoteInfo.Quote.Cancled = cancelQuoteInfo.PreviousCancelFlag;

			return true;
		}

		public virtual void AlternateLoginProcess(AlternateLoginProcessData alternateLoginProcessData)
		{
		}

		/// <summary>
		/// This programming point is called to allow the caller to perform custom logic to determine if the order in general can be cancelled.
		/// </summary>
		/// <param name="inputParams"></param>
		/// <returns>If the method returns true, then the order can be cancelled, false then the order cannot be cancelled.</returns>
		public virtual bool CanEverCancelOrder(CanEverCancelOrderParams inputParams)
		{
			// A missing parameter object means the order cannot be cancelled.
			return inputParams?.PreCalculatedValue ?? false;
		}

		/// <summary>
		/// This programming point carries out all processing of the quote "cancel order" operations.
		/// Programming points should override this function in cases where they need to add modifications to do project specific integration, such as with ERPs or EDI messages.
		/// The integration code required should be put in customized versions of this function and not within the player's (since the modified versions will not 
		/// override or modify custome srcupdates or integrations). If a project needs to change the core functionality of the cancel order, then it should overload this functionality and avoid
		/// calling the player's version or should modify the player's version accordingly for better compatibility.
		/// </summary>
		/// <param name="quoteCancelParams"></param>
		public virtual bool CancelOrder(QuoteCancellationInputParams quoteCancelParams)
		{
			return ProgrammingPointHelperClasses.ProcessQuoteCancelledStatusChange(quoteCancelParams);
		}

		/// <summary>
		/// This programming point carries out all processing of the quote "uncancel order" operations.
		/// Programming points should override this function in cases where they need to add modifications to do project specific integration, such as with ERPs or EDI messages.
		/// The integration code required should be put in customized versions of this function and not within the player's (since the modified versions will not 
		/// override or modify custom upgrades or integrations). If a project needs to change the core functionality of the uncancel order, then it should overload this functionality and avoid
		/// calling the player's version or should modify the player's version accordingly for better compatibility.
		/// </summary>
		/// <param name="quoteUncancelParams"></param>
		public virtual bool UncancelOrder(QuoteUncancellationInputParams quoteUncancelParams)
		{
			return ProgrammingPointHelperClasses.ProcessQuoteUncancelledStatusChange(quoteUncancelParams);
		}

		/// <summary>
		/// This method determines if a line can be cancelled or not.
		/// Projects can modify the logic or customize how the cancellation state is determined for a particular line.
		/// </summary>
		/// <param name="inputParams">Quote and line being passed in for the processing to be carried out on.</param>
		/// <returns>Enumeration of can line be canceled.</returns>
		public virtual CanLineBeCanceled LineCanBeCanceled(LineCancellationInputParams inputParams)
		{
			// A missing parameter object gives the enum's default value.
			return inputParams?.PreCalculatedValue ?? default(CanLineBeCanceled);
		}

		/// <summary>
		/// Perform additional validation before the cancellation process takes place.
		/// </summary>
		/// <param name="inputParams">Parameters passed in from the caller.</param>
		/// <returns>False To abort the cancellation process otherwise true.</returns>
		public virtual bool AllowCancelOrder(AllowCancelOrderParams inputParams)
		{
			return inputParams?.PreCalculatedValue ?? false;
		}

		/// <summary>
		/// Perform additional validation before the un-cancellation process takes place.
		/// </summary>
		/// <param name="inputParams">Parameters passed in from the caller.</param>
		/// <returns>False To abort the un-cancellation process otherwise true.</returns>
		public virtual bool AllowUncancelOrder(AllowUncancelOrderParams inputParams)
		{
			return inputParams?.PreCalculatedValue ?? false;
		}

		public virtual bool CreateServiceOrder(CreateServiceOrderInfo Param)
		{
			return true;
		}

		public virtual bool EditServiceOrder(EditServiceOrderInfo Param)
		{
			return true;
		}

		public virtual bool BeforeEditServiceLine(EditServiceLineInfo Param)
		{
			return true;
		}

		public virtual bool AfterEditServiceLine(EditServiceLineInfo Param)
		{
			return true;
		}

		public virtual bool BeforeServiceOrderOpen(CreateServiceOrderInfo Param)
		{
			return true;
		}

		public virtual bool BeforeServiceOrderSave(CreateServiceOrderInfo Param)
		{
			return true;
		}

		public virtual bool AfterServiceOrderSave(CreateServiceOrderInfo Param)
		{
			return true;
		}

		public virtual bool UpdateAllLineItemWarranties(UpdateLineItemWarrantiesData Params)
		{
			for (int i = 0; i < Params.Quote.LineItemMasters.Count; i++)
			{
				clsLineItemMaster lim = Params.Quote.LineItemMasters[i];
				for (int j = 0; j < lim.LineItems.Count; j++)
				{
					UpdateLineItemWarrantiesData lineItemParams = new UpdateLineItemWarrantiesData((clsLineItem)lim.LineItems[j], Params.AppObject, Params.Quote, lim, Params.Context, Params.SetStatuses);
					UpdateLineItemWarranties(lineItemParams);
				}
			}
			return true;
		}

		/// <summary>
		/// This event is called when a warranty (for the quote context) or a service line (for the service context) are loaded and applicable for updates
		/// in their state, and or migration to a proper state.
		/// 
		/// This mechanism, shared across the framework, should help to determine the states, assign proper expiration dates, etc. It is also intended to 
		/// allow the project specific programming points to sit in after the player's version and add their code, perhaps even recursively calling the 
		/// player's version in case the player's version handles most of the common things and this new one handles specifics.
		/// </summary>
		/// <param name="oParams">An object containing data passed in from the caller.</param>
		/// <returns></returns>
		public virtual bool UpdateLineItemWarranties(UpdateLineItemWarrantiesData Params)
		{
			// If there are no warranties. Then we have nothing to do so return.
			if (Params.LineItem.Warranties == null || Params.LineItem.Warranties.Count == 0)
			{
				return true;
			}

			// Set the default warranty date to Today's date, as it is probably what a project will expect in the case that there is nothing set on the quote.
			DateTime WarrantyDate = DateTime.Today;

			// Call the extracted method logic to hold the result in WarrantyDate.
			if (GetWarrantyDate(Params, ref WarrantyDate))
			{
				// Loop through the warranties of this line in reverse so entries can be removed.
				for (int i = Params.LineItem.Warranties.Count - 1; i >= 0; i--)
				{
					LineItemWarranty liWarranty = Params.LineItem.Warranties[i];
					WarrantyLength length;

					// New entries (length id 0) and not-validated entries look up a length valid
					// at the warranty date. Others reload their stored length, which must exist
					// for the expiration to be computed.
					if (liWarranty.WarrantyLengthID == 0 || liWarranty.Status == LineItemWarrantyStatus.NotSet)
					{
						// Added or Modified, attempt to get a new WarrantyLengthID and update the entry to Validated status.
						length = Params.AppObject.DataAccess.GetWarrantyLength(liWarranty.WarrantyID, WarrantyDate);
						// A lookup that returns id 0 leaves the stored length id unchanged.
						if (length.ID != 0 && liWarranty.WarrantyLengthID != length.ID)
						{
							liWarranty.WarrantyLengthID = length.ID;
							Params.SetDirty();
						}

						if (liWarranty.Status == LineItemWarrantyStatus.NotSet && Params.SetStatuses)
						{
							liWarranty.Status = LineItemWarrantyStatus.Active;
							Params.SetDirty();
						}
					}
					else
					{
						// Normal Mode - Use the WarrantyLength that was located, but do not attempt to search for a new one.
						// However, the length must exist in the database or else an ExpirationDate will not be able to be calculated.
						length = Params.AppObject.DataAccess.GetWarrantyLength(liWarranty.WarrantyLengthID);
					}

					if (liWarranty.Status == LineItemWarrantyStatus.Paid || liWarranty.Payable)
					{
						// If this warranty is "Paid", OR it is "Payable" and the warrany update context is "Service", then the warranty should NOT be on the line.
						// In support of this, it should be deleted from the warranty list. The warranty only remains on the line in context on the original quote
						// to support tracking of how it has been changed.
						if (Params.Context == WarrantyUpdateContext.ForServiceQuote)
						{
							Params.LineItem.Warranties.RemoveAt(i);
							Params.SetDirty();
							continue;
						}
					}

					// The expiration is set only when missing or not validated, as the warranty
					// date plus the length in days. For example, an order date of the 1st with a
					// length of 365 expires 365 days later.
					if (liWarranty.ExpirationDate == DateTime.MinValue || liWarranty.Status == LineItemWarrantyStatus.NotSet)
					{
						liWarranty.ExpirationDate = WarrantyDate.AddDays(Convert.ToDouble(length.Length));
					}

					// An expired warranty is never also marked payable, because the payable branch
					// is an else.
					if (DateTime.Today >= liWarranty.ExpirationDate && Params.SetStatuses)
					{
						liWarranty.Status = LineItemWarrantyStatus.Expired;
						Params.SetDirty();
					}
					else if (Params.Context == WarrantyUpdateContext.ForServiceQuote && liWarranty.Status == LineItemWarrantyStatus.Active)
					{
						liWarranty.Payable = true;
						Params.SetDirty();
					}

					// On the original quote, payable warranties become Paid, but only when
					// statuses may be set. This change does not mark the line dirty.
					if (Params.Context == WarrantyUpdateContext.ForQuote && liWarranty.Payable && Params.SetStatuses)
					{
						liWarranty.Status = LineItemWarrantyStatus.Paid;
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Given the input of UpdateLineItemWarrantiesData Params object, determine the proper date to use when updating the line item warranties.
		/// </summary>
		public virtual bool GetWarrantyDate(UpdateLineItemWarrantiesData Params, ref DateTime WarrantyDate)
		{
			// The date is resolved once per parameter object and cached, so later calls return the
			// same value even if the quote changes.
			if (!Params.WarrantyDateSet)
			{
				WarrantyDate = DateTime.Today;

				// If the parameter didn't come with a set warranty date, attempt to get one from the quote, if a quote is available.
				if (Params.Quote != null && Params.Quote.OrderDate != DateTime.MinValue)
				{
					WarrantyDate = Params.Quote.OrderDate;
				}

				// Cache the value so we don't have to search again later.
				Params.SetWarrantyDate(WarrantyDate);
			}

			WarrantyDate = Params.WarrantyDate;
			return Params.WarrantyDateSet;
		}

		public virtual bool AfterDeleteShippingBranch(AfterDeleteShippingBranchParam param)
		{
			return true;
		}

		public virtual bool AfterDeleteShippingZone(AfterDeleteShippingZoneParam param)
		{
			return true;
		}

		/// <summary>
		/// Keeps one quote-level setup charge, named by QuoteClientMarkupSetupChargeName, that
		/// equals the client's markup percentage of the dealer extended total of active lines. It
		/// does nothing when the feature is off or recomputation is suppressed. When the client
		/// markup is 0, any existing charge is replaced with a zero-priced one rather than removed.
		/// overrideLIM lets a caller price a line being edited in place of the copy of that line in
		/// the quote's own list.
		/// </summary>
		public void CalculateQuoteClientMarkupSetupCharge(clsQuotation quote, clsApplicationObject appObject, clsLineItemMaster overrideLIM)
		{
			SetupCharge clientMarkupSC = null;

			if (appObject.AppConfig.UseQuoteClientMarkupSetupCharge && !quote.SetupCharges.SuppressSCRecomputation)
			{
				// Get the markup percentage on the client.
				var markup = appObject.DataAccess.GetClientBilling(quote.ClientID).QuoteClientMarkupSetupCharge;

				// A zero markup takes the else branch, which leaves a zero-priced charge on the
				// quote so that tax setup below still runs against it.
				if (markup != 0)
				{
					// Accumulate the dealer extended price of the active line items.
					double subTotal = 0;

					foreach (clsLineItemMaster lim in quote.LineItemMasters)
					{
						clsLineItemMaster clim;

						// Lines are matched by LineItemMasterID, so an edited copy passed as
						// overrideLIM replaces the quote's own copy in the total.
						if (overrideLIM != null && overrideLIM.LineItemMasterID == lim.LineItemMasterID)
						{
							clim = overrideLIM;
						}
						else
						{
							clim = lim;
						}

						// Lines with zero or negative quantity add nothing to the total.
						if (clim.Quantity > 0)
						{
							foreach (clsLineItem li in clim.LineItems)
							{
								// Deleted and canceled lines are excluded; child lines of an
								// included line are summed through
								// LineItemTotalDealerExtendedPriceSum.
								if (!li.Deleted && li.Canceled != CanceledStatus.True)
								{
									subTotal += LineItemTotalDealerExtendedPriceSum(li);
								}
							}
						}
					}

					// Calculate the client markup setup charge amounts.
					double price = subTotal * (markup / 100);

					var quoteClientMarkupSetupChargePriceItem = new BeforeQuoteClientMarkupSetupChargeUpdateParam(quote, appObject, subTotal, markup, price, price, price);

					// invoke the programing point that provide a chance for project to modify the listPrice, dealerPrice and customerPrice values
					BeforeQuoteClientMarkupSetupChargeUpdate(quote, appObject, quoteClientMarkupSetupChargePriceItem);

					double listPrice = quoteClientMarkupSetupChargePriceItem.ListPrice;
					double dealerPrice = quoteClientMarkupSetupChargePriceItem.DealerPrice;
					double customerPrice = quoteClientMarkupSetupChargePriceItem.CustomerPrice;

					// Remove the old client markup setup charge, and add a new one with the updated pricing.
					if (FindSetupCharge(quote.SetupCharges, appObject.AppConfig.QuoteClientMarkupSetupChargeName) == null)
					{
						clientMarkupSC = new SetupCharge()
						{
							Name = appObject.AppConfig.QuoteClientMarkupSetupChargeName,
							ListPrice = listPrice,
							DealerPrice = dealerPrice,
							CustomerPrice = customerPrice,
							Custom = true,
						};

						float ioAmt = 0;
						float ioAmtPct = 0;
						float ioPct = 0;
						float ioPctAmt = 0;

						bool pctCalculated = true;
						bool amtCalculated = true;

						clsPreferencesList preferenceList = appObject.DataAccess.GetQuotePreferences(quote.QuotationID, true);

						// The margin range checks run against the new charge's own markup fields
						// before it is added, and their outputs feed SetMarginPreferences.
						amtCalculated = PricingShared.CheckMarginAmtRange(quote.ClientID, quote.TwoStepCompanyID, (float)clientMarkupSC.MarkupAmt, out ioAmt, out ioAmtPct, appObject.DataAccess);
						pctCalculated = PricingShared.CheckMarginPctRange(quote.ClientID, quote.TwoStepCompanyID, (float)clientMarkupSC.MarkupPct, out ioPct, out ioPctAmt, appObject.DataAccess);

						// Preferences conditions for quote client markup.
						Pricing.SetMarginPreferences(quote, clientMarkupSC, ioAmt, ioAmtPct, ioPct, ioPctAmt, pctCalculated, amtCalculated, preferenceList);
						quote.SetupCharges.Add(clientMarkupSC);
					}
					else
					{
						foreach (SetupCharge currentSetupCharge in quote.SetupCharges)
						{
							if (currentSetupCharge.Name == appObject.AppConfig.QuoteClientMarkupSetupChargeName)
							{
								currentSetupCharge.ListPrice = listPrice;
								currentSetupCharge.DealerPrice = dealerPrice;
								currentSetupCharge.CustomerPrice = customerPrice;

								clientMarkupSC = currentSetupCharge;
							}
						}
					}

					bool IsTwoStep = appObject.User.ValidateSecurity("TwoStepUser") || appObject.User.ValidateSecurity("TwoStep");

					// UpdatePricing and UpdateMargin run on both new and existing charges, so
					// margins are recomputed after every price change.
					Pricing.UpdatePricing(clientMarkupSC, -1, appObject.AppConfig.DiscountUserEnteredParts);

					Pricing.UpdateMargin(clientMarkupSC, quote.CustomerPriceItems, IsTwoStep, IsTwoStep, quote.MarkupType, quote.QuoteType, appObject.AppConfig.UseCustomerListPrice, true, false, false, null, null, false, UserContexts.FENMERO, -1, appObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, quote.TwoStepCompanyMarkupPriceType, quote.TwoStepCompanyDiscounts, null);

					// This option zeroes all customer-side prices after margin calculation, so it
					// overrides whatever UpdateMargin produced.
					if (appObject.AppConfig.QuoteClientMarkupSetupChargeZeroCustomerPrice)
					{
						clientMarkupSC.CustomerExtendedPrice = 0;
						clientMarkupSC.CustomerListPrice = 0;
						clientMarkupSC.CustomerPrice = 0;
					}
				}
				else
				{
					// Any existing charge is removed before the zero-priced one is added, which
					// keeps a single charge with this name.
					if (FindSetupCharge(quote.SetupCharges, appObject.AppConfig.QuoteClientMarkupSetupChargeName) != null)
					{
						quote.SetupCharges.Remove(FindSetupCharge(quote.SetupCharges, appObject.AppConfig.QuoteClientMarkupSetupChargeName));
					}

					clientMarkupSC = new SetupCharge()
					{
						Name = appObject.AppConfig.QuoteClientMarkupSetupChargeName,
						ListPrice = 0,
						DealerPrice = 0,
						CustomerPrice = 0,
						Custom = true,
					};
					quote.SetupCharges.Add(clientMarkupSC);
				}
			}

			// Tax setup runs only when a charge was created or updated. When the feature is off,
			// suppressed, or no charge matched by name, clientMarkupSC stays null and this block
			// is skipped.
			if (clientMarkupSC != null)
			{
				// Dealer systems, and those that price tax codes by customer price, set customer
				// tax info. Otherwise dealer taxes come from the quote's Tax3 and Tax4 plus the
				// client tax code.
				if (appObject.AppConfig.DealerSystem || appObject.AppConfig.UseCustomerPriceForTaxCodes)
				{
					clientMarkupSC.SetCustomerPricingInfoFromTaxCode(appObject.DataAccess.GetClientTaxCode(quote.ClientTaxCodeID));
				}
				else
				{
					clientMarkupSC.SetDealerTax1(quote.Tax3);
					clientMarkupSC.SetDealerTax2(quote.Tax4);
					clientMarkupSC.SetDealerPricingInfoFromTaxCode(appObject.DataAccess.GetClientTaxCode(quote.ClientTaxCodeID));
				}
			}
		}

		/// <summary>
		/// Returns the first non-empty room and true when every non-empty room matches it.
		/// Otherwise it returns an empty room and false. Lines with no rooms count as the same
		/// room.
		/// </summary>
		private bool LineItemHasSameRoom(clsLineItemMaster oLim, out string room)
		{
			bool bSameRoom = true;
			room = string.Empty;

			foreach (clsLineItem li in oLim)
			{
				if (!string.IsNullOrEmpty(li.Room))
				{
					room = li.Room;
					break;
				}
			}

			foreach (clsLineItem li in oLim)
			{
				if (!string.IsNullOrEmpty(li.Room))
				{
					if (room != li.Room)
					{
						room = string.Empty;
						bSameRoom = false;
					}
				}
			}

			return bSameRoom;
		}

		/// <summary>
		/// Recursive total of a line's dealer extended price and those of all its nested lines. For
		/// example, 100 with children of 20 and 30 gives 150.
		/// </summary>
		private double LineItemTotalDealerExtendedPriceSum(clsLineItem oLI)
		{
			double result = oLI.DealerExtendedPrice;

			foreach (clsLineItem childLineItem in oLI.LineItems)
			{
				result += LineItemTotalDealerExtendedPriceSum(childLineItem);
			}

			return result;
		}

		/// <summary>
		/// Returns the first setup charge whose name matches exactly, using case-sensitive ordinal
		/// comparison, or null when none matches.
		/// </summary>
		private SetupCharge FindSetupCharge(SetupChargeList setupChargesList, string setupChargeName)
		{
			SetupCharge result = null;

			foreach (SetupCharge currentSetupCharge in setupChargesList)
			{
				if (currentSetupCharge.Name.Equals(setupChargeName))
				{
					result = currentSetupCharge;
					break;
				}
			}

			return result;
		}

		/// <summary>
		/// Calculates and adds the centralized product knowledge custom "pass through" setup charge.
		/// </summary>
		/// <param name="oQuote"></param>
		/// <param name="oAppObject"></param>
		/// <returns></returns>
		public void CalculatePKCustomSetupCharge(clsQuotation oQuote, clsApplicationObject oAppObject)
		{
			// An empty line item master stands in for "no selected line". Its quantity is taken to
			// be not above zero, so every line is then read from the quote itself.
			CalculatePKCustomSetupCharge(oQuote, oAppObject, new clsLineItemMaster());
		}

		/// <summary>
		/// Adds the product-knowledge custom setup charge, at the configured fixed amount, when any
		/// line with positive quantity carries HasPKCustomSetupCharge. It removes the charge when
		/// no such line remains. An existing charge is never repriced. It does nothing when the
		/// feature is off, when the user removed the charge from the quote, or when recomputation
		/// is suppressed.
		/// </summary>
		private void CalculatePKCustomSetupCharge(clsQuotation oQuote, clsApplicationObject oAppObject, clsLineItemMaster oSelectedLIM)
		{
			if (oAppObject.AppConfig.UsePKCustomSetupCharge && !oQuote.PKCustomSetupChargeRemoved && !oQuote.SetupCharges.SuppressSCRecomputation)
			{
				bool quoteContainsLinesWithCustomCharge = false;

				// The selected line is checked first, and its copy in the quote is skipped below,
				// so an edited line's pending state counts instead of the stored state.
				if (oSelectedLIM.Quantity > 0)
				{
					foreach (clsLineItem li in oSelectedLIM)
					{
						if (li.HasPKCustomSetupCharge)
						{
							quoteContainsLinesWithCustomCharge = true;
						}
					}
				}

				foreach (clsLineItemMaster currentLineItemMaster in oQuote.LineItemMasters)
				{
					bool lineItemMasterIsSelected = false;

					if (oSelectedLIM.Quantity > 0 && oSelectedLIM.LineItemMasterID == currentLineItemMaster.LineItemMasterID)
						lineItemMasterIsSelected = true;

					if (currentLineItemMaster.Quantity > 0 && !lineItemMasterIsSelected)
					{
						foreach (clsLineItem li in currentLineItemMaster)
						{
							if (li.HasPKCustomSetupCharge)
							{
								quoteContainsLinesWithCustomCharge = true;
							}
						}
					}
				}

				// The charge is added only once; a quote that already has a charge with this name
				// keeps it unchanged.
				if (quoteContainsLinesWithCustomCharge && FindSetupCharge(oQuote.SetupCharges, oAppObject.AppConfig.PKCustomSetupChargeName) == null)
				{
					var pkCustomSetupCharge = new SetupCharge();
					pkCustomSetupCharge.Name = oAppObject.AppConfig.PKCustomSetupChargeName;
					pkCustomSetupCharge.ListPrice = oAppObject.AppConfig.PKCustomSetupChargeAmount;
					pkCustomSetupCharge.DealerPrice = oAppObject.AppConfig.PKCustomSetupChargeAmount;
					pkCustomSetupCharge.CustomerPrice = oAppObject.AppConfig.PKCustomSetupChargeAmount;
					pkCustomSetupCharge.Custom = true;

					float ioAmt = 0;
					float ioAmtPct = 0;
					float ioPct = 0;
					float ioPctAmt = 0;

					bool pctCalculated = true;
					bool amtCalculated = true;

					clsPreferencesList preferenceList = oAppObject.DataAccess.GetQuotePreferences(oQuote.QuotationID, true);

					amtCalculated = PricingShared.CheckMarginAmtRange(oQuote.ClientID, oQuote.TwoStepCompanyID, (float)pkCustomSetupCharge.MarkupAmt, out ioAmt, out ioAmtPct, oAppObject.DataAccess);
					pctCalculated = PricingShared.CheckMarginPctRange(oQuote.ClientID, oQuote.TwoStepCompanyID, (float)pkCustomSetupCharge.MarkupPct, out ioPct, out ioPctAmt, oAppObject.DataAccess);

					Pricing.SetMarginPreferences(oQuote, pkCustomSetupCharge, ioAmt, ioAmtPct, ioPct, ioPctAmt, pctCalculated, amtCalculated, preferenceList);

					if (oAppObject.AppConfig.DealerSystem || oAppObject.AppConfig.UseCustomerPriceForTaxCodes)
					{
						pkCustomSetupCharge.SetCustomerPricingInfoFromTaxCode(oAppObject.DataAccess.GetClientTaxCode(oQuote.ClientTaxCodeID));
					}
					else
					{
						pkCustomSetupCharge.SetDealerTax1(oQuote.Tax3);
						pkCustomSetupCharge.SetDealerTax2(oQuote.Tax4);
						pkCustomSetupCharge.SetDealerPricingInfoFromTaxCode(oAppObject.DataAccess.GetClientTaxCode(oQuote.ClientTaxCodeID));
					}

					bool bIsTwoStep = oAppObject.User.ValidateSecurity("TwoStepUser") || oAppObject.User.ValidateSecurity("TwoStep");

					Pricing.UpdatePricing(pkCustomSetupCharge, -1, oAppObject.AppConfig.DiscountUserEnteredParts);

					Pricing.UpdateMargin(pkCustomSetupCharge, oQuote.CustomerPriceItems, bIsTwoStep, bIsTwoStep,
						oQuote.MarkupType, oQuote.QuoteType, oAppObject.AppConfig.UseCustomerListPrice, true, false, false, null, null,
						false, UserContexts.FENMERO, -1, oAppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, oQuote.TwoStepCompanyMarkupPriceType,
						oQuote.TwoStepCompanyDiscounts, null);

					oQuote.SetupCharges.Add(pkCustomSetupCharge);
				}

				// Removing the charge when no line needs it keeps the quote from billing a charge
				// with no source line.
				if (!quoteContainsLinesWithCustomCharge && FindSetupCharge(oQuote.SetupCharges, oAppObject.AppConfig.PKCustomSetupChargeName) != null)
				{
					SetupCharge pkCustomSetupCharge = FindSetupCharge(oQuote.SetupCharges, oAppObject.AppConfig.PKCustomSetupChargeName);
					oQuote.SetupCharges.Remove(pkCustomSetupCharge);
				}
			}
		}

		/// <summary>
		/// Pairs each line of the child line item master with the parent line it was sourced from.
		/// Child lines with no matching parent line are left unapplied.
		/// </summary>
		private void SetContractAdjustedQuantityForParentLIM(clsLineItemMaster parentLIM, clsLineItemMaster childLIM)
		{
			foreach (clsLineItem childLI in childLIM.LineItems)
			{
				foreach (clsLineItem parentLI in parentLIM.LineItems)
				{
					if (childLI.SourceLineItem == parentLI.LineItemID)
					{
						SetContractAdjustedQuantityForParentLI(parentLI, childLI);
						break;
					}
				}
			}
		}

		/// <summary>
		/// Applies a child line's quantity to its source parent line as a contract adjustment, then
		/// recurses into nested child lines. Children are matched to parents by SourceLineItem
		/// equal to the parent's LineItemID, and only the first match at each level is used. A
		/// canceled child adds its quantity to ContractAdjustedQuantity. A non-canceled child
		/// subtracts it. For example, a parent at 0 with a non-canceled child of quantity 3 ends at
		/// -3; if that child is canceled, the parent ends at +3.
		/// </summary>
		private void SetContractAdjustedQuantityForParentLI(clsLineItem parentLI, clsLineItem childLI)
		{
			if (childLI.Canceled == CanceledStatus.True)
			{
				// Subtracting a negated quantity adds it, so a canceled child of quantity 3 raises
				// the parent's adjusted quantity by 3.
				parentLI.ContractAdjustedQuantity -= -1 * childLI.Quantity;
			}
			else
			{
				// Adding a negated quantity subtracts it, so a non-canceled child of quantity 3
				// lowers the parent's adjusted quantity by 3.
				parentLI.ContractAdjustedQuantity += -1 * childLI.Quantity;
			}

			// Nested lines are matched only within the already-matched parent line, so a child is
			// never paired with a line from a different branch of the tree.
			foreach (clsLineItem _childLI in childLI.LineItems)
			{
				foreach (clsLineItem _parentLI in parentLI.LineItems)
				{
					if (_childLI.SourceLineItem == _parentLI.LineItemID)
					{
						SetContractAdjustedQuantityForParentLI(_parentLI, _childLI);
						break;
					}
				}
			}
		}

		protected bool SetDefaultTaxes(Guid gLineItemMasterID, clsQuotation oQuote, clsApplicationObject AppObject)
		{
			return PricingShared.SetDefaultTaxes(AppObject, oQuote, gLineItemMasterID);
		}

		public string GetNextChildQuoteNumber(clsApplicationObject oAppObject, Guid gParentQuoteID)
		{
			string result = string.Empty;
			// The SQL data access is preferred when available.
			if (oAppObject.RemoteDataAccessSQL != null)
			{
				result = oAppObject.RemoteDataAccessSQL.GetNextChildQuoteNumber(gParentQuoteID).ToString();
			}
			else
			{
				result = oAppObject.RemoteDataAccess.GetNextChildQuoteNumber(gParentQuoteID).ToString();
			}
			return result;
		}

		/// <summary>
		/// Returns "N" at the first line, at any depth, whose purchase order data has no
		/// integration status; otherwise "Y".
		/// </summary>
		private string GetIntegrationStatus(clsQuotation oQuote)
		{
			string sStatus = "Y";

			foreach (clsLineItemMaster oLim in oQuote.LineItemMasters)
			{
				foreach (clsLineItem li in oLim.LineItems)
				{
					if (li.POLineItem.HaveData() && !li.POLineItem.IntegrationStatus1)
					{
						sStatus = "N";
						break;
					}

					if (GetIntegrationStatus(li) == false)
					{
						sStatus = "N";
						break;
					}
				}

				if (sStatus == "N")
				{
					break;
				}
			}

			return sStatus;
		}

		private bool GetIntegrationStatus(clsLineItem oParentLine)
		{
			foreach (clsLineItem li in oParentLine.LineItems)
			{
				if (li.POLineItem.HaveData() && !li.POLineItem.IntegrationStatus1)
				{
					return false;
				}

				if (GetIntegrationStatus(li) == false)
				{
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Returns an empty string when the status code is not found.
		/// </summary>
		private string GetIntegrationStatus(int StatusCode, clsApplicationObject appObject)
		{
			string sDescription = "";
			POLineItemStatusCode objPOLineItemStatusCode = appObject.DataAccess.GetPOHeaderStatusCodes().FindStatusCode(StatusCode);
			if (objPOLineItemStatusCode != null)
			{
				sDescription = objPOLineItemStatusCode.Name;
			}
			return sDescription;
		}

		public virtual void UpdateCustomerPriceForConfigurator(UpdateCustomerPriceForConfiguratorParameters parameters)
		{
			// omit or implement in project.
		}

		/// <summary>
		/// This event is called before a quote is booked.
		/// </summary>
		/// <returns></returns>
		public virtual bool BeforeQuoteBookEvent(SaveQuoteInfo Param)
		{
			return true;
		}

		/// <summary>
		/// This event is called when hovering or drag droping a contact record over a quote after Float (and thus can be dropped). It provides an opportunity to perform further restrictions on whether the contact can be dropped in combination with the rest of the environment.
		/// </summary>
		/// <returns></returns>
		public virtual bool DoDragDropContactOnQuote(DragDropContactInfo Param)
		{
			return true;
		}

		public virtual bool BeforeEnableScheduleOVButton(ScheduleOVInfo scheduleOVInfo)
		{
			return true;
		}

		public virtual bool BeforeScheduleOV(ScheduleOVInfo scheduleOVInfo)
		{
			return true;
		}

		public virtual bool ScheduleOV(ScheduleOVInfo scheduleOVInfo)
		{
			return true;
		}

		/// <summary>
		/// This event is called before a configurable user control is added to the user interface by the ConfigurableInterface.
		/// </summary>
		/// <param name="CallInfo"></param>
		/// <returns></returns>
		public virtual bool BeforeConfigurableFieldAdded(BeforeConfigurableFieldAddedInfo CallInfo)
		{
			return true;
		}

		public virtual bool CustomIntegrationButtonVisible(clsApplicationObject AppObject)
		{
			return false;
		}

		public virtual Image CustomIntegrationButtonImage(clsApplicationObject AppObject)
		{
			return null;
		}

		/// <summary>
		/// This event is called in clsFormMain.cs just prior to setting the CustomIntegrationButton enabled state.
		/// </summary>
		public virtual bool CustomIntegrationButtonEnabled(clsApplicationObject AppObject, clsQuotation Quote)
		{
			return false;
		}

		/// <summary>
		/// This event is called in clsFormMain.cs just prior to setting the display value of the 
		/// CustomIntegrationButton's caption. This event is passed the Caption value as specified
		/// in the AppSettings section of the .config file and returns the value to be used as the
		/// caption.
		/// </summary>
		public virtual string CustomIntegrationButtonCaption(clsApplicationObject AppObject, clsQuotation Quote)
		{
			return AppObject.AppConfig.CustomIntegrationButtonCaption;
		}

		/// <summary>
		/// This event is called in clsFormMain.cs just prior to setting the display value of the 
		/// CustomIntegrationButton's ToolTip Text. This event is passed the ToolTip value as 
		/// specified in the AppSettings section of the .config file and returns the value to 
		/// be used as the ToolTip.
		/// </summary>
		public virtual string CustomIntegrationButtonToolTip(clsApplicationObject AppObject, clsQuotation Quote)
		{
			return AppObject.AppConfig.CustomIntegrationButtonToolTip;
		}

		/// <summary>
		/// This event is called in clsFormMain.cs whenever the user selects the 
		/// CustomIntegrationButton from the toolbar.
		/// </summary>
		public virtual void RunCustomIntegration(RunCustomIntegrationData runCustomIntegrationData)
		{
			runCustomIntegrationData.CloseApplication = false;
		}

		/// <summary>
		/// This event is called after the ApplicationExit is called in clsFormMain.cs
		/// </summary>
		public virtual void AfterRunCustomIntegration(AfterRunCustomIntegrationParams parameters)
		{
			// no default implementation
		}

		/// <summary>
		/// Returns a custom text message as to why the custom integration button would be disabled by having more than one quote open.
		/// Used to tell the user why the custom integration button is grayed out.
		/// </summary>
		/// <value></value>
		public virtual string CustomIntegrationDisabledDueToOpenQuoteCountGreaterThanOneMessage
		{
			get
			{
				return string.Empty;
			}
		}

		public virtual CustomButtonSettings InitializeCustomButton(clsApplicationObject appObject, clsQuotation quote, CustomButtonLocation location)
		{
			return new CustomButtonSettings();
		}

		public virtual void RunCustomButtonLogic(RunCustomButtonData runCustomButtonData)
		{
			// do nothing in base class
		}

		public virtual void BeforeCloseQuote(BeforeCloseQuoteInfo closeQuoteInfo)
		{
			// do nothing in base class
		}

		public virtual void CloseQuoteCanceled(CancelCloseQuoteInfo cancellationInfo)
		{
			// do nothing in base class
		}

		public virtual void BeforeLaunchCenterpoint(BeforeLaunchCenterpointInfo launchInfo)
		{
			// do nothing in base class
		}

		public virtual void AfterLaunchCenterpoint(AfterLaunchCenterpointInfo launchInfo)
		{
			// do nothing in base class
		}

		/// <summary>
		/// Authentices the user on the current configurator in ZALDETIA.Configurator.Client.
		/// </summary>
		/// <param name="IDataAccess">A remote IDataAccess object.</param>
		/// <param name="clientId">The user's clientId.</param>
		public virtual void AuthenticateUser(AuthenticateUserInfo authenticateInfo)
		{
			// do nothing in base class
		}

		/// <summary>
		/// Called to see if the LineItemAdditionalInfo control should be displayed and if the 
		/// first TabPage should be mdoified
		/// </summary>
		/// <param name="param">This parameter carries the information to determine whether the user can see the LineItemAdditionalInfo control.</param>
		/// <returns></returns>
		public virtual void GetLineItemAdditionalInfoVisibility(LineItemAdditionalInfoInitializeParam param)
		{
			//do nothing in base class
		}

		/// <summary>
		/// Gets the layout for the LineItemAdditionalInfo control
		/// </summary>
		/// <param name="param">This parameter contains the data used to build the LineItemAdditionalInfo control.</param>
		/// <returns></returns>
		public virtual void GetLineItemAdditionalInfoColumns(LineItemAdditionalInfoColumnsParam param)
		{
			//do nothing in base class
		}

		/// <summary>
		/// Gets the data for display in the LineItemAdditionalInfo
		/// </summary>
		/// <param name="param">This parameter contains the data used to populate the line item control user selections and various field values.</param>
		/// <returns></returns>
		public virtual void GetLineItemAdditionalInfoForLine(LineItemAdditionalInfoDataParam param)
		{
			//do nothing in base class
		}

		/// <summary>
		/// Saves the customer edited value into the database
		/// </summary>
		/// <param name="param">This parameter contains the data used to save the userSelection to the database.</param>
		/// <returns></returns>
		public virtual void SaveLineItemAdditionalInfo(LineItemAdditionalInfoSaveFieldParam param)
		{
			//do nothing in base class
		}

		/// <summary>
		/// This programming point is called when calculating the part price of a part in the configurator tree (including
		/// custom parts). The price of the part can be set to any variation of data depending on the project needs.
		/// </summary>
		/// <param name="param">The parameter options</param>
		/// <returns>The price to set for the part in the configurator tree.</returns>
		public virtual float CalculatePartConfiguratorPartPrice(CalculatePartConfiguratorPartPriceParams param)
		{
			// Custom parts are priced at their custom cost, and other parts at list price; a
			// missing value gives 0.
			if (param.Part.PartType == PartConfiguratorPartType.Custom)
			{
				return param.Part.CustomPartCost ?? 0;
			}

			return param.Part.ListPrice ?? 0;
		}

		/// <summary>
		/// This programming point is called when a user clicks a part node within the configurator. Upon calling this
		/// programming point, the part node the user clicked on has already been added to the tree along with any customer discounts.
		/// The projects will need to handle if they want to add more discounts to the tree.
		/// </summary>
		/// <param name="param">The parameter options</param>
		/// <returns>A search discount to add to the tree (if they don't wish to add a search discount they need to return null).</returns>
		public virtual clsNamefValue SelectPartConfiguratorPartDiscount(SelectPartConfiguratorPartDiscountParams param)
		{
			// By default no additional discounts are added so just return null.
			return null;
		}

		/// <summary>
		/// This Programming Point is called after the TabIndex changed event is called. Allows projects to modify things on the control when navigating between the tabs.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual MasterControlTabIndexChangedResults MasterControlTabIndexChanged(MasterControlTabIndexChangedParam param)
		{
			// Do nothing in the base implementation
			return new MasterControlTabIndexChangedResults();
		}

		/// <summary>
		/// This Programming Point is called before doing preloading on a quote. This programming point allows the client to abort preloading logic in the case where they think that the data is not going to be used if they perform an heuristic on the quote structure initially.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual BeforePrintQuoteWarningResults BeforePrintQuoteWarning(BeforePrintQuoteWarningParam param)
		{
			// Do nothing in the base implementation
			return new BeforePrintQuoteWarningResults();
		}

		/// <summary>
		/// This Programming Point is called after quote being created from template and user decide to copy quote or create alternate quote.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual AfterCreateQuoteFromTemplateResults AfterCreateQuoteFromTemplate(AfterCreateQuoteFromTemplateParam param)
		{
			// Do nothing in the base implementation
			return new AfterCreateQuoteFromTemplateResults();
		}

		public virtual void PartsConfiguratorCustomConversion(PartsConfiguratorCustomConversionParam param)
		{
			// Do nothing in base class
		}

		public virtual void CustomLoadQuote(CustomLoadQuoteParam param)
		{
			// Do nothing in base class
		}

		public virtual void CustomLoadContact(CustomLoadContactParam param)
		{
			// Do nothing in base class
		}

		public virtual void BeforeApplicationClosing(BeforeApplicationClosingParam param)
		{
			// Do nothing in base class
		}

		public virtual void ApplicationClosing(ApplicationClosingParam param)
		{
			// Do nothing in base class
		}

		public virtual bool AfterQuoteHeaderFieldValueChange(AfterQuoteHeaderFieldValueChangeParam oParam)
		{
			return true; // Do nothing in base class
		}

		public virtual bool RejectLines(RejectQuoteParams Param)
		{
			Param.Message = string.Empty; // Default implementation return empty.
			return true;
		}

		/// <summary>
		/// This programming point can be used to modify the comment to be displayed, given current FENMERO logic for which line item attribute to use, based on the display type.
		/// </summary>
		public virtual string GetLineItemControlComment(LineItemControlCommentParam oParam)
		{
			// For assessment touch quote lines outside a group, the comment is the location
			// followed by the first "Floor" value, separated by a space when both exist.
			switch (oParam.DisplayType)
			{
				case LineItemDisplayType.LineItem:
					if (oParam.LineItem != null)
					{
						string room = string.Empty;

						// For assessment touch quote lines display the location and floor information.
						if (oParam.Quote.TouchQuote != null && oParam.Quote.TouchQuote.QuoteType == TabletQuoteType.Assessment &&
								oParam.LineItemMaster != null && oParam.LineItemMaster.TouchQuote.TabletInformation != null &&
								oParam.LineItemMaster.TouchQuote.TabletInformation.HasData() &&
								oParam.LineItemMaster.TouchQuote.TabletInformation.QuoteLineGroupID == Guid.Empty)
						{
							room += oParam.LineItemMaster.TouchQuote.TabletInformation.Location;

							if (oParam.LineItemMaster.TouchQuote.TakeoffData != null)
							{
								foreach (TouchQuoteLineItemMasterTakeoffData floorData in oParam.LineItemMaster.TouchQuote.TakeoffData)
								{
									if (floorData.Name == "Floor")
									{
										if (!string.IsNullOrEmpty(room))
											room += " ";

										room += floorData.StringValue;
										break;
									}
								}
							}

							return room;
						}
						else if (!oParam.AppObject.AppConfig.DisplayCommentOnMaster)
						{
							return oParam.LineItem.Room;
						}
						else if (oParam.AppObject.AppConfig.DisplayCommentOnMaster)
						{
							// With comments on the master, lines sharing one room show nothing
							// when there is more than one line, because the master shows the room
							// instead.
							if (LineItemHasSameRoom(oParam.LineItemMaster, out room) && oParam.LineItemMaster.LineItemCount() > 1)
							{
								return string.Empty;
							}
							else if (oParam.LineItem.Room.ToLower() != "unanswered")
							{
								return oParam.LineItem.Room;
							}
						}
					}

					return string.Empty;

				case LineItemDisplayType.LineItemMaster:
					if (oParam.LineItemMaster != null)
					{
						string sameroom = string.Empty;
						if (oParam.AppObject.AppConfig.DisplayCommentOnMaster && LineItemHasSameRoom(oParam.LineItemMaster, out sameroom))
						{
							if (sameroom.ToLower() != "unanswered")
							{
								return sameroom;
							}
						}
						else if (oParam.LineItemMaster.ChildLineVisibleCount == 0 && oParam.LineItemMaster.LineItems.Count != 0)
						{
							return Strings.SeeChildLine;
						}
					}

					return string.Empty;

				case LineItemDisplayType.LineItemMasterNoumenon:
					return string.Empty;

				default:
					return string.Empty;
			}
		}

		public virtual string GetLineItemControlDescription(LineItemControlDescriptionParam oParam)
		{
			switch (oParam.DisplayType)
			{
				case LineItemDisplayType.LineItem:
					if (oParam.LineItem != null)
					{
						// Assessment and service touch quote lines outside a group are described
						// from takeoff data: the description value for takeoff configurators,
						// otherwise the product type followed by width x height, measurement type
						// and the number wide.
						if (oParam.Quote.TouchQuote != null && (oParam.Quote.TouchQuote.QuoteType == TabletQuoteType.Assessment || oParam.Quote.TouchQuote.QuoteType == TabletQuoteType.Service))
						{
							if (oParam.LineItemMaster != null && oParam.LineItemMaster != null && oParam.LineItemMaster.TouchQuote.TabletInformation != null &&
									oParam.LineItemMaster.TouchQuote.TabletInformation.HasData() &&
									oParam.LineItemMaster.TouchQuote.TabletInformation.QuoteLineGroupID == Guid.Empty)
							{
								string touchQuoteData = string.Empty;

								if (oParam.LineItem.ConfiguratorType == ConfiguratorTypes.AssessmentTakeoffConfigurator)
								{
									TouchQuoteLineItemMasterTakeoffData toData = oParam.LineItemMaster.TouchQuote.TakeoffData.FirstOrDefault(tod => tod.Name == "Description");

									if (toData != null)
									{
										touchQuoteData = toData.StringValue;
									}
								}
								else
								{
									string width = string.Empty;
									string height = string.Empty;
									string frameSize = string.Empty;
									string opsWide = string.Empty;

									if (oParam.AppObject != null && oParam.AppObject.RemoteDataAccessSQL != null)
									{
										touchQuoteData = oParam.AppObject.RemoteDataAccessSQL.GetWBCProductTypes(oParam.AppObject.AppConfig.DSNParadigmPlusUserData,
										                                                                         oParam.LineItemMaster.TouchQuote.TabletInformation.WBCProductType);
									}

									// The product type's enum name is the fallback when no SQL
									// access exists or the lookup returns nothing.
									if (string.IsNullOrEmpty(touchQuoteData))
									{
										touchQuoteData = ((WBCProductType) oParam.LineItemMaster.TouchQuote.TabletInformation.WBCProductType).ToString();
									}

									foreach (TouchQuoteLineItemMasterTakeoffData tod in oParam.LineItemMaster.TouchQuote.TakeoffData)
									{
										if (tod.Name == "Width")
										{
											width = tod.NumericValue.ToString("N2");
										}
										else if (tod.Name == "Height")
										{
											height = tod.NumericValue.ToString("N2");
										}
										else if (tod.Name == "NumberWide")
										{
											opsWide = ((int) tod.NumericValue).ToString();
										}
										else if (tod.Name == "MeasurementEntryType")
										{
											switch ((int) tod.NumericValue)
											{
												case 0:
													frameSize = Strings.FrameSize;
													break;
												case 1:
													frameSize = Strings.RoughOpening;
													break;
												case 2:
													frameSize = Strings.Masonry;
													break;
												case 3:
													frameSize = Strings.BrickMould;
													break;
											}
										}
									}

									touchQuoteData = touchQuoteData + " " + width + "x" + height + " " + frameSize + ", " + opsWide + " " + Strings.Wide;
								}

								return touchQuoteData;
							}
						}

						if (oParam.LineItem.ClientSKU != null)
						{
							if (!string.IsNullOrEmpty(oParam.LineItem.ClientSKU.OverrideDescription))
							{
								return oParam.LineItem.ClientSKU.SKUNumber + Environment.NewLine + oParam.LineItem.ClientSKU.OverrideDescription;
							}
                            else
                            {
                                return oParam.LineItem.ClientSKU.SKUNumber + Environment.NewLine + oParam.LineItem.Description;
                            }
						}
						else if (oParam.LineItemMaster.ClientSKU != null && oParam.LineItemMaster.LineItemCount() == 1)
						{
							if (!string.IsNullOrEmpty(oParam.LineItemMaster.ClientSKU.OverrideDescription))
							{
								return oParam.LineItemMaster.ClientSKU.SKUNumber + Environment.NewLine + oParam.LineItemMaster.ClientSKU.OverrideDescription;
							}
							else
							{
								return oParam.LineItemMaster.ClientSKU.SKUNumber + Environment.NewLine + oParam.LineItem.Description;
							}
						}
						else if (oParam.AppObject.AppConfig.ShowUOMForPartsDescriptionOnLineItemControl &&
								oParam.LineItem.ConfiguratorType == ConfiguratorTypes.CentralizedProduct)
						{
							// The Description has the UOM appeneded to it in the following format (for FENMERO): 'PK - UOM - Description'
							// In order to show the UOM for parts on the line item control, we will need to parse the description
							// to: 'PK Line1: UOM - Description Line2'
							// This check will only pull the LIs that are parts and will be for the line item control only.
							// Also, there is an assumption since only part configurator information will trigger here and the default
							// UOM that the category code will be setup where UOM is the 0 position on the Extra Fields collection.  
							// Description  = '1392  - EA - 1/4 RANGE TOP RAIL'
							// ProductCode = '1392'
							// oLineItem.ExtraField[0] = UOM
							if (!string.IsNullOrEmpty(oParam.LineItem.Description) && !string.IsNullOrEmpty(oParam.LineItem.ProductCode) &&
								oParam.LineItem.ExtraFields.Count > 0 && oParam.LineItem.ExtraFields[0] != null)
							{
								// With a description such as "1392  - EA - 1/4 RANGE TOP RAIL" and
								// product code "1392", the code goes on its own line, then the UOM
								// label and the first extra field, then everything after the code
								// in the description.
								int indexOfPdtCode = oParam.LineItem.Description.IndexOf(oParam.LineItem.ProductCode);
								if (indexOfPdtCode > -1)
								{
									StringBuilder sb = new StringBuilder();
									sb.AppendLine(oParam.LineItem.ProductCode);
									sb.Append(Strings.UOM + " " + (string)oParam.LineItem.ExtraFields[0]);
									// Append the remainder of the description that follows the product code.
									sb.Append(oParam.LineItem.Description.Substring(oParam.LineItem.ProductCode.Length + indexOfPdtCode));
									return sb.ToString();
								}

								// A description that does not contain the product code is shown
								// unchanged.
								return oParam.LineItem.Description;
							}

							return string.Empty;
						}

						return oParam.LineItem.Description;
					}

					return string.Empty;

				case LineItemDisplayType.LineItemMaster:
					if (oParam.LineItemMaster != null)
					{

						if (oParam.LineItemMaster.ClientSKU != null)
						{
							if (!string.IsNullOrEmpty(oParam.LineItemMaster.ClientSKU.OverrideDescription))
								return oParam.LineItemMaster.ClientSKU.SKUNumber + Environment.NewLine + oParam.LineItemMaster.ClientSKU.OverrideDescription;
							else if (!string.IsNullOrEmpty(oParam.LineItemMaster.Description))
								return oParam.LineItemMaster.ClientSKU.SKUNumber + Environment.NewLine + oParam.LineItemMaster.Description;
							else if (oParam.LineItemMaster.ChildLineVisibleCount == 0)
								return oParam.LineItemMaster.ClientSKU.SKUNumber + Environment.NewLine + Strings.SeeChildLine;
							else
								return oParam.LineItemMaster.ClientSKU.SKUNumber;
						}
						else if (oParam.LineItemMaster.ChildLineVisibleCount == 0)
						{
							if (oParam.LineItemMaster.Description == null || oParam.LineItemMaster.Description.Length == 0)
							{
								return Strings.SeeChildLine;
							}
						}

						return oParam.LineItemMaster.Description;
					}

					return string.Empty;

				case LineItemDisplayType.LineItemMasterNoumenon:
					if (oParam.LineItem != null)
					{
						return oParam.LineItem.Description;
					}
					else if (oParam.LineItemMaster != null)
					{
						return oParam.LineItemMaster.Description;
					}

					return string.Empty;

				default:
					return string.Empty;
			}
		}

		public virtual void CenterpointApplicationClosing(clsApplicationObject appObject, QuotationList openQuotes)
		{
			// Do nothing in base class.
		}

		public virtual void BeforeStockUnitSearch(StockUnitDataAccess.StockUnitDescriptionSearchOptions searchOptions, clsQuotation quote, clsApplicationObject appObject)
		{
			// Do nothing in base class.
		}

		public virtual void AfterReorderFlagDetailsChanged(AfterReorderFlagDetailsChangedParameter changeParameters)
		{
			// Do nothing in the base class
		}

		public virtual void InsteadOfLineItemEdit(InsteadOfLineItemEditParameter editParameters)
		{
			// Do nothing in the base class
		}

		public virtual void EditSpecialOrderPart(EditSpecialOrderPartParameter editParameter)
		{
			// Do nothing in base class.
		}

		public virtual int GetStartBackgroundThreadDeferTime(bool isUserExternal)
		{
			// The default defer time is 50, whatever the user type.
			int sleepTime;
			sleepTime = 50;
			return sleepTime;
		}

		public virtual bool EnableQuoteOpenProgressDialog(BaseProgrammingPointInfo parameter)
		{
			return false;
		}

		public virtual bool EnableSetupChargeModification(EnableSetupChargeModificationParameters parameters)
		{
			return true;
		}

		public virtual bool RunCustomLogicForConfiguratorUpdateLineItemMasterForCopy(ConfiguratorUpdateLineItemMasterForCopySettings settings)
		{
			return true;
		}

		public virtual TranslatorReturnCodes RunCustomLogicForConfiguratorTranslateLineItemDescription(ConfiguratorTranslateLineItemDescriptionSettings settings)
		{
			return TranslatorReturnCodes.NoAction;
		}

		public virtual bool RunCustomLogicForConfiguratorUpdateProductKnowledge(ConfiguratorUpdateProductKnowledgeSettings settings)
		{
			return true;
		}

		public virtual void BeforeUpdateBtnAction(BeforeUpdateBtnActionParam BeforeUpdateBtnActionParameters)
		{
			//do nothing in the base class
		}

		public virtual void AfterUpdateBtnAction(AfterUpdateBtnActionParam AfterUpdateBtnActionParameters)
		{
			//do nothing in the base class
		}

		public virtual void SetCustomConfiguratorProductGroups(CustomConfiguratorProductGroupsSettings customProductGroupSettings)
		{
			//do nothing in the base class
		}

		/// <summary>
		/// Determine if return order is allowed to be performed for a given action.
		/// </summary>
		/// <param name="action">Current action that is to be performed.</param>
		public virtual bool AllowGlobalChanges(AllowGlobalChangesSettings param)
		{
			return true;
		}

		/// <summary>
		/// This event is called before an external custom pricing application is run.
		/// </summary>
		/// <returns>True to continue.</returns>
		public virtual bool BeforeRunExternalCustomPricingApp(RunExternalCustomPricingParameters param)
		{
			return true;
		}

		public virtual bool AfterRunExternalCustomPricingApp(RunExternalCustomPricingParameters param)
		{
			return true;
		}

		/// <summary>
		/// Allows projects to import pricing data produced by an external custom pricing application.
		/// </summary>   
		public virtual bool ImportCustomPricingFromExternalApp(ImportCustomPricingFromExternalAppSettings param)
		{
			return false;
		}

		public virtual bool ProcessingPKTestCaseGrouping(ProcessingPKTestCaseGroupingSettings param)
		{
			return true;
		}

		/// <summary>
		/// Method to set the shippingbranch for the new quote during the start of the workflow.
		/// </summary>
		public virtual bool GetDefaultShippingBranchIdForQuote(GetDefaultShippingBranchIdForQuoteParam param)
		{
			return true;
		}

		public virtual string SetQuotationNameByPrefix(clsQuotation oQuote, clsApplicationConfiguration appObject)
		{
			return string.Empty;
		}

		public virtual bool BomCustomCompare(BomCustomCompare BomCompare)
		{
			return true;
		}

		/// <summary>
		///  This event is called after an order has been submitted to integration while sending In the quote.
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool BeforeSendInQuote(BeforeSendInQuoteParam param)
		{
			return true;
		}

		/// <summary>
		///  This event is called when using the $DATE$ replacement variable in sales rep address.
		/// </summary>
		/// <returns></returns>
		public virtual string GetDate()
		{
			return DateTime.Now.ToLongDateString();
		}

		/// <summary>
		/// This Programming Point is called to get Custom UI Framework instance. Override this to return your customized 
		/// instance of the Custom UI Framework. Expecting a single instance created during the start up.
		/// </summary>
		public virtual CustomUIFramework.ABootstrapper GetCustomUIFrameworkInstance()
		{
			return null;
		}

		/// <summary>
		/// An event that is triggered right before Quote is refreshed on tab change. This is necessary, so pro can be defualted to 'Pro 1'
		/// </summary>
		public virtual void BeforeQuoteRefreshOnTabChange(BeforeQuoteRefreshOnTabChangeParameter param)
		{
			return;
		}

		public virtual bool AfterAChangeInNewQuoteControlRefreshUI(AfterAChangeInNewQuoteControlRefreshUIParam param)
		{
			return true;
		}

		public virtual bool OverrideProductGroupFailMessage(OverrideProductGroupFailMessageParamInfo overrideProductGroupFailMessageParamInfo)
		{
			return true;
		}

		public virtual void EnablePaymentControlItems(EnablePaymentControlItemsParameters param)
		{
			//do nothing in the base class
		}

		public virtual bool SkipLoadingImageOverlayRepository(SkipLoadingImageOverlayRepositoryParam Param)
		{
			// Implement in the customized app if desired
			return false;
		}

		/// <summary>
		/// Allows projects to execute custom code before DXF generation. Parm has the CallingForm and SelectedLI.
		/// </summary>
		public virtual void BeforeDXFGeneration(DXFGenerationParameters param)
		{
			// Implementation for projects to call is not implemented
		}

		/// <summary>
		/// Allows projects to execute custom code before DXF generation. Parm has the CallingForm and SelectedLI.
		/// </summary>
		public virtual void AfterDXFGeneration(DXFGenerationParameters param)
		{
			// Implementation for projects to call is not implemented
		}

		public virtual void ContactShippingEnter(ContactShippingEnterParameters param)
		{
		}

		public virtual void AfterSetContact(AfterSetContactParameter param)
		{
			// Implement in the customized app if desired
		}

		public virtual void AfterContactControlLoad(AfterContactControlLoadParameters param)
		{
			// Implement in the customized app if desired
		}

		public virtual void TotalPanelPriceDisplayOverride(TotalPanelPriceDisplayOverrideParameters param)
		{
		}

		/// <summary>
		/// Allows projects to manually handle displaying price data on the line item control.
		/// </summary>
		/// <param name="param">Parameter input values.</param>
		/// <returns>Return false for default logic, true to bypass default logic.</returns>
		public virtual bool LineItemControlPriceDisplayOverride(LineItemControlPriceDisplayOverrideParameters param)
		{
			// Implement in the customized app if desired
			return false;
		}

		/// <summary>
		/// Allows projects to manually handle displaying price data on the line item control.
		/// </summary>
		/// <param name="param">Parameter input values.</param>
		/// <returns>Return false for default logic, true to bypass default logic.</returns>
		public virtual bool LineItemMasterControlPriceDisplayOverride(LineItemControlPriceDisplayOverrideParameters param)
		{
			return false;
		}

		public virtual bool UpdateLineItemsPricingChangeOverride(UpdateLineItemsPricingChangeOverrideParameters param)
		{
			return false;
		}

		public virtual bool UpdateLineItemsPricingChangeOverrideCurrentRecord(UpdateLineItemsPricingChangeOverrideParameters param)
		{
			return true;
		}

		/// <summary>
		/// Allows projects to execute custom code after quote header tab is load.
		/// </summary>
		/// <param name="param"></param>
		public virtual void AfterQuoteHeaderLoaded(AfterQuoteHeaderLoadedParam param)
		{
		}

		public virtual bool BeforeCustomMenuOptionClickEvent(BeforeCustomMenuOptionClickEventInfo parameters)
		{
			return true;
		}

		public virtual void AfterCustomMenuOptionClickEvent(AfterCustomMenuOptionClickEventInfo parameters)
		{
		}

		public virtual bool CustomFilterShippingBranches(CustomFilterShippingBranchesParameters param)
		{
			// Implement in the customized app if desired
			return false;
		}

		public virtual bool CustomFilterShippingZones(CustomFilterShippingZonesParameters param)
		{
			// Implement in the customized app if desired
			return false;
		}

		/// <summary>
		/// Allows projects to dynamically setup the first custom programming point button.
		/// </summary>
		/// <param name="parameters"></param>
		public virtual void InitCustomToolbarButton1(InitCustomToolbarButtonParams parameters)
		{
			// The button stays hidden unless a project override shows it.
			parameters.Visible = false;
		}

		/// <summary>
		/// This event is called right before the user clicks the first programming point button.
		/// </summary>
		/// <param name="param"></param>
		public virtual void BeforeCustomToolbarButton1Click(BeforeCustomToolbarButtonClickParams parameters)
		{
			// It is the projects responsibility to code this.
		}

		/// <summary>
		/// This event is called when the first programming point button is clicked.
		/// </summary>
		/// <param name="param"></param>
		public virtual void CustomToolbarButton1Click(CustomToolbarButtonClickParams parameters)
		{
			parameters.ReturnCode = CustomActionCode.NoAction;
		}

		/// <summary>
		/// This event is called before creating a new quote from quote list.
		/// Projects can use a custom way to create new quote.
		/// </summary>
		/// <param name="param"></param>
		public virtual bool BeforeCreateNewQuoteFromQuote(BeforeCreateNewQuoteFromQuoteParams parameters)
		{
			// Implement in the customized app if desired
			parameters.ReturnCode = CustomActionCode.Default;
			return true;
		}

		public virtual bool BeforeCreateNewQuoteForm(BeforeCreateNewQuoteFormParameter parameters)
		{
			// Implement in the customized app if desired
			return true;
		}

		/// <summary>
		/// Allows projects to dynamically setup the first custom programming point button.
		/// </summary>
		/// <param name="parameters"></param>
		public virtual void InitCustomProjectControlMenuItem(InitCustomProjectControlMenuItemParams parameters)
		{
			parameters.Visible = false;
		}

		/// <summary>
		/// This event is called when the custom programming point menu item in the project control context menu is clicked.
		/// </summary>
		/// <param name="param"></param>
		public virtual void CustomProjectControlMenuItemClick(CustomProjectControlMenuItemClickParams parameters)
		{
			parameters.ReturnCode = CustomActionCode.NoAction;
		}

		/// <summary>
		/// Allows projects to have no custom quote form displayed after clicking the "New Quote" toolbar button. A project should develop
		/// a mechanism to create a new quote within the Pro fraework if this functionality is used.
		/// </summary>
		public virtual bool CanSkipNewQuoteForm()
		{
			return false;
		}

		public virtual CustomDataRequestResults CustomDataRequest(CustomDataRequestParams request)
		{
			return new CustomDataRequestResults();
		}

		/// <summary>
		/// Allows projects to manually do custom pricing for a line item.
		/// </summary>
		/// <param name="parameters">Parameterized input values.</param>
		/// <returns>True to enable the method to return a value that overrides the "managed" or "standard" pricing.</returns>
		public virtual bool DoCustomPricing(DoCustomPricingParams parameters)
		{
			return true;
		}

		/// <summary>
		/// This event is called before the workflow is started.
		/// </summary>
		/// <param name="Params"></param>
		/// <returns></returns>
		public virtual bool BeforeStartWorkflow(BeforeStartWorkflowParams parameters)
		{
			return true;
		}

		/// <summary>
		/// This event is called before an order is submitted to integration and allows a project to control whether the order
		/// will be completed if there is no workflow for the order to start.
		/// </summary>
		/// <param name="parameters">Input parameters used in this method.</param>
		/// <returns>Boolean indicating whether the order should be completed.</returns>
		public virtual bool OrderStartWorkflow(OrderStartWorkflowParams parameters)
		{
			bool orderResult = true;

			// With this option on, an order with no workflow id is not completed.
			if (parameters.AppObject.AppConfig.SubmitOrderIfNoWorkflowFound)
			{
				if (!parameters.WorkflowID.HasValue)
				{
					orderResult = false;
				}
			}

			return orderResult;
		}

		/// <summary>
		/// This method is used to allow projects to process custom logic to determine what configurator should be run for a line.
		/// The client export often times creates invalid configurator data for the particular line but when certain configurtor
		/// data is provided other configurator data is no longer required due to "filtering" and so certain processing results 
		/// should then be sent back.
		/// </summary>
		public virtual ConfiguratorStruct OverrideSelectedConfiguratorStruct(OverrideSelectedConfiguratorStructParams parameters)
		{
			return parameters.ConfigStruct;
		}

		/// <summary>
		/// This event is called to determine what the retrieval for discounting and pricebook data will be based off of.
		/// </summary>
		/// <returns></returns>
		public virtual DateTime GetDiscountEffectiveDate(GetDiscountEffectiveDateParams parameters)
		{
			return parameters.Quote.GetDiscountEffectiveDate();
		}
		/// <summary>
		/// This event is called to determine what the retrieval for discounting and pricebook data will be based off of.
		/// </summary>
		/// <returns></returns>
		public virtual DateTime GetPriceBookEffectiveDate(GetPriceBookEffectiveDateParams parameters)
		{
			DateTime? priceBookEffectiveDate = parameters.Quote.EffectiveDate;
			// During order workflows, or when the quote has no effective date, pricing uses
			// today's date.
			if (parameters.InOrderWorkflow || !parameters.Quote.EffectiveDate.HasValue)
			{
				priceBookEffectiveDate = DateTime.Today;
			}
			return priceBookEffectiveDate.Value;
		}

		/// <summary>
		/// This event is called before displaying the prompt to determine if the user wants to update cent PK or not.
		/// </summary>
		/// <param name="parameters">Input parameter values.</param>
		/// <returns>True to allow update pk to occur, false to prevent update pk from occurring.</returns>
		public virtual bool AllowUpdatePKForPrompt(AllowUpdatePKForPromptParams parameters)
		{
			// Copies are always allowed when the user may save quotes, before the status checks
			// below are applied.
			if (parameters.ForCopy && !parameters.AppObject.User.ValidateSecurity("CannotSaveQuotes"))
			{
				return true;
			}

			bool bAllowCentPKUpdate = true;

			// Updates are blocked for users who cannot save, for booked or ordered quotes unless
			// allowed after booking, and for quotes in verification, ordered or held states when
			// those options are enabled.
			if (parameters.AppObject.User.ValidateSecurity("CannotSaveQuotes") ||
					(!parameters.AppObject.AppConfig.AllowUpdatePKAfterBooking &&
							(parameters.Quote.Status == QuoteStatus.Ordered ||
									(parameters.AppObject.DataAccess.GetQuoteBookDate(parameters.Quote.QuotationID) != DateTime.MinValue))) ||
					(parameters.AppObject.AppConfig.EnableQuoteVerificationQueue &&
							parameters.Quote.Status == QuoteStatus.PendingVerification) ||
					(parameters.AppObject.AppConfig.DisableResaveOrderedQuote &&
							parameters.Quote.Status == QuoteStatus.Ordered) ||
					(parameters.AppObject.AppConfig.DisableReSaveOrderHeldQuote &&
							parameters.Quote.Status == QuoteStatus.OrderHeld))
			{
				bAllowCentPKUpdate = false;
			}

			return bAllowCentPKUpdate;
		}

		/// <summary>
		/// This event is called to determine if a new PK has been released for a configurator and brand the line is using.
		/// </summary>
		/// <param name="parameters">Input parameter values.</param>
		/// <returns>True if new PK released, false if not.</returns>
		public virtual bool NewPKHasBeenReleasedForLineItems(NewPKHasBeenReleasedForLineItemsParams parameters)
		{
			bool newPKFound = false;

			// Brand ids are collected per configurator, duplicates included, so the latest version
			// can be requested once per configurator.
			Dictionary<Guid, List<int>> pkVersions = new Dictionary<Guid, List<int>>();
			foreach (clsLineItemMaster lim in parameters.Quote.LineItemMasters)
			{
				if (!pkVersions.ContainsKey(lim.ConfiguratorID))
				{
					pkVersions.Add(lim.ConfiguratorID, new List<int>());
				}
				if (lim.BrandID > 0)
				{
					pkVersions[lim.ConfiguratorID].Add(lim.BrandID);
				}
			}

			NameGUIDList oReturnList = new NameGUIDList();
			foreach (Guid oKey in pkVersions.Keys)
			{
				NameGUID oNew = new NameGUID();
				oNew.ID = oKey;

				int latestPKVersion = 0;
				parameters.AppObject.RemoteDataAccess.GetCurrentPKVersion(ref latestPKVersion, oKey, pkVersions[oKey]);
				oNew.Name = latestPKVersion.ToString();
				oReturnList.Add(oNew);
			}

			foreach (NameGUID item in oReturnList)
			{
				// A new version exists when any remote latest version exceeds the local maximum
				// for that configurator.
				if (int.Parse(item.Name) > parameters.AppObject.LocalDataAccess.GetMaxVersionInt(item.ID))
				{
					newPKFound = true;
					break;
				}
			}

			return newPKFound;
		}

		/// <summary>
		/// Allows projects to set quote effective date when the enable quote effective dates user features is not enabled.
		/// </summary>
		/// <param name="parameters">Input data.</param>
		/// <returns>Results from calling the function.</returns>
		public virtual BeforeQuoteEffectiveDateDisabledResults BeforeQuoteEffectiveDateDisabled(BeforeQuoteEffectiveDateDisabledParams parameters)
		{
			BeforeQuoteEffectiveDateDisabledResults results = new BeforeQuoteEffectiveDateDisabledResults();
			// The override is cleared with the date, so the quote no longer carries an effective
			// date.
			parameters.Quote.IsEffectiveDateOverridden = false;
			parameters.Quote.EffectiveDate = null;
			results.QuoteEffectiveDate = parameters.Quote.EffectiveDate;

			return results;
		}

		/// <summary>
		/// Allows projects to execute custom code to determine what workflow should be used for a quote and line.
		/// </summary>
		/// <param name="parameters">Input parameter values.</param>
		/// <returns>Object containing output parameter values.</returns>
		public virtual FindWorkflowResults FindWorkflow(FindWorkflowParams parameters)
		{
			return new FindWorkflowResults();
		}

		public virtual GetCustomDiscountsResults GetCustomDiscounts(GetCustomDiscountsParameters parameters)
		{
			return new GetCustomDiscountsResults() { Discounts = parameters.Discounts };
		}

		public virtual List<int> GetAllowedBrandsForPartConfigurator(GetAllowedBrandsForPartConfiguratorParameters param)
		{
			return null;
		}

		public virtual string OverridePartsTreePriceDisplay(OverridePartsTreePriceDisplayParam param)
		{
			return null;
		}

		// Hook processing that is required afterwards.
		public virtual bool AfterOrderQuoteValidation(AfterOrderQuoteValidationParams param)
		{
			// Lead times are offered for update only when product knowledge was not just updated
			// and lead times are generated locally. The first stale line that allows generation
			// sets the prompt.
			if (!param.PKUpdated && param.AppObject.AppConfig.GenerateLeadTimesLocally)
			{
				DateTime leadTimesLastModified = param.AppObject.LocalDataAccess.GetSynchronizationTableLastModified(LocalSynchronizationTableType.LeadTimeCodes);

				foreach (clsLineItemMaster lim in param.Quote.LineItemMasters)
				{
					if (CheckIfLeadTimesOutOfDateForLine(lim, leadTimesLastModified, param.Quote, param.AppObject))
					{
						if (AllowLeadTimeGenerationForLine(lim, param.AppObject.AppConfig) == true)
						{
							param.UpdateLeadTimes = true;
							param.UpdateLeadTimesPrompt = Strings.UpdateLeadTimesPrompt;
							break;
						}
					}
				}
			}

			return true;
		}

		/// <summary>
		/// An event that is triggered after the ShipDateControl.Date has been set. This is necessary since the Date is set to today's date when the ShipDateControl is built each time.
		/// </summary>
		public virtual bool BrireLorDateControlDateChanged(BrireLorDateControlDateChangedParameters param)
		{
			return true;
		}

		/// <summary>
		/// An event that is triggered after the ShipDateControl.SetShipDateRestrictions has been called.
		/// </summary>
		public virtual void AfterSetShipDateRestrictions(AfterSetShipDateRestrictionsParameters param)
		{
		}

		/// <summary>
		/// An event that is triggered after a new setup charge has been entered by the user
		/// </summary>
		public virtual void AfterNewSetupCharge(AfterSetupChargeParams param)
		{
		}

		/// <summary>
		/// An event that is triggered after a setup charge has been edited by the user
		/// </summary>
		public virtual void AfterEditSetupCharge(AfterSetupChargeParams param)
		{
		}

		/// <summary>
		/// An event that is triggered after a setup charge has been deleted by the user
		/// </summary>
		public virtual void AfterDeleteSetupCharge(AfterSetupChargeParams param)
		{
		}

		public virtual void AfterGetCandidateLinesForGlobalChanges(AfterGetCandidateLinesForGlobalChangesParameters param)
		{
		}

		public virtual ValidateCompanyInfoResults ValidateCompany(ValidateCompanyInfoParams param)
		{
			return new ValidateCompanyInfoResults() { Success = true, InvalidReason = CompanyInfoInvalidReasons.None };
		}

		/// <summary>
		/// An event that is triggered after a quote note has been saved to the database. This allows customers to
		/// take further actions after a note has been saved. Known scenarios: clearing the Unvisited Quote Notes 
		/// flag on a quote line.
		/// </summary>
		/// <param name="param">Input parameters</param>
		public virtual void AfterLineItemNoteSave(AfterLineItemNoteSaveParameters param)
		{
		}

		public virtual DataSet FilterClientShippingAddress(FilterClientShippingAddressParameters param)
		{
			return param.ClientShippingAddresses;
		}

		public virtual void UpdatePricingWorksheetSettings(UpdatePricingWorksheetSettingsParameters param)
		{
		}

		public virtual bool BeforeApplyPricingWorksheet(BeforeApplyPricingWorksheetParameters param)
		{
			return true;
		}

		public virtual bool BeforeRunPKTests(BeforeRunPKTestParameters param)
		{
			return true;
		}

		/// <summary>
		/// Overrides the Quote Status Label that displays on the Master Control (Quote Response).
		/// </summary>
		/// <param name="param">Holds properties loaded by a DataReader with the data used to load the Master Control.</param>
		/// <returns>Holds the Quote Status to display.</returns>
		/// <remarks>
		/// To use, implement the AProgrammingPoint class and customize the 
		/// OverrideMasterControlQuoteStatus(OverrideQuoteStatusLabelParameters param) method.
		/// </remarks>
		public virtual OverrideQuoteStatusLabelResults OverrideQuoteStatusLabel(OverrideQuoteStatusLabelParameters param)
		{
			OverrideQuoteStatusLabelResults results = new OverrideQuoteStatusLabelResults();

			if (param != null)
			{
				results.QuoteStatus = param.QuoteStatus;
			}

			return results;
		}

		/// <summary>
		/// An event that is triggered after the Base Special Order has been loaded, and before the Text Special Order is loaded.
		/// </summary>
		public virtual AfterBaseSpecialOrderLoadResults AfterBaseSpecialOrderLoad(AfterBaseSpecialOrderLoadParameters param)
		{
			return new AfterBaseSpecialOrderLoadResults();
		}

		/// <summary>
		/// An event that is triggered when the External 1 Special Order button is clicked.
		/// </summary>
		public virtual OnBaseSpecialOrderExternalApp1ClickResults OnBaseSpecialOrderExternalApp1Click(OnBaseSpecialOrderExternalApp1ClickParameters param)
		{
			return new OnBaseSpecialOrderExternalApp1ClickResults() { LaunchExternalApp = param.IsExternalApp1Available };
		}

		/// <summary>
		/// A line's lead times are stale when its last product-knowledge change predates the local
		/// lead-time table's last sync. Empty, fully canceled or deleted, and lines with no window and door configuration
		/// never are.
		/// </summary>
		public virtual bool CheckIfLeadTimesOutOfDateForLine(clsLineItemMaster oLIM, DateTime localLeadTimesLastModified, clsQuotation quote, clsApplicationObject appObject)
		{
			if (oLIM == null)
			{
				return false;
			}

			if (oLIM.AllLinesCanceledOrDeleted())
			{
				return false;
			}

			if (oLIM.ConfiguratorTypeCount(ConfiguratorTypes.WindowAndDoor) == 0)
			{
				return false;
			}

			return oLIM.LastPKModification < localLeadTimesLastModified;
		}

		/// <summary>
		/// An event that is triggered after the Master Control (Quote Response) has been loaded by the Framework.  Allows projects to overlay Controls on the Master Control.
		/// </summary>
		/// <remarks>
		/// To use, implement the AProgrammingPoint class and customize the 
		/// BeforeMasterControlQuoteResponseUpdateControls(BeforeMasterControlQuoteResponseUpdateControlsParameters param) method.
		/// </remarks>
		public virtual BeforeMasterControlQuoteResponseUpdateControlsResults BeforeMasterControlQuoteResponseUpdateControls(
				BeforeMasterControlQuoteResponseUpdateControlsParameters param)
		{
			BeforeMasterControlQuoteResponseUpdateControlsResults results = new BeforeMasterControlQuoteResponseUpdateControlsResults();

			// Quotes queued in a workflow show an ordered status to users with the workflow right,
			// unless they are return entries.
			if (param.Quote.WorkflowQueueQuoteStatus > 0 && param.Quote.Status != QuoteStatus.ReturnEntered &&
					param.AppObject.User.ValidateSecurity("OrderStartWorkflow"))
			{
				// Show BuyF status
				results.QuoteStatus = QuoteStatus.Ordered.ToString();
			}
			else if (param.Quote.Status == QuoteStatus.None)
			{
				results.QuoteStatus = CommonLibraryResources.Strings.ActiveQuoteStatusName;
			}
			else
			{
				if (param.AppObject.AppConfig.ShowAggregateQuoteStatuses && param.Quote.Status == QuoteStatus.Ordered &&
						(param.Quote.ManufacturingStatus == ScheduledStatus.Scheduled ||
						param.Quote.ManufacturingStatus == ScheduledStatus.InProduction ||
						param.Quote.ManufacturingStatus == ScheduledStatus.Completed))
				{
					results.QuoteStatus = EnumUIStaticLibrary.GetLocalizedName(param.Quote.ManufacturingStatus, CommonLibraryResources.Strings.ResourceManager);
				}
				else
				{
					results.QuoteStatus = EnumUIStaticLibrary.GetLocalizedName(param.Quote.Status, CommonLibraryResources.Strings.ResourceManager);
				}
			}

			results.ContractDate = param.Quote.ContractDate != DateTime.MinValue ? param.Quote.ContractDate.ToShortDateString() : "";
			results.BookDate = param.Quote.BookDate != DateTime.MinValue ? param.Quote.BookDate.ToShortDateString() : "";
			results.EarliestLRD = param.Quote.EarliestLastRevisionDate != DateTime.MinValue ? param.Quote.EarliestLastRevisionDate.ToShortDateString() : "";
			// A revision number of -1 means none and shows blank; 0 and above are shown.
			results.NumberOfRevisions = param.Quote.RevisionNumber > -1 ? param.Quote.RevisionNumber.ToString() : "";
			results.NumberOfChangeOrders = param.Quote.ChangeOrderNumber > 0 ? param.Quote.ChangeOrderNumber.ToString() : "";
			// The integration flag is "Y" only when the quote was booked and every line with
			// purchase order data, at any depth, has integration status set.
			results.IntegrationFlag = param.Quote.WasBooked ? GetIntegrationStatus(param.Quote) : "N";
			results.POStatus = GetIntegrationStatus(param.Quote.POStatusCode, param.AppObject);
			results.NumberOfOrders = param.Quote.NumberOfTimesOrdered > -1 ? param.Quote.NumberOfTimesOrdered.ToString() : "";
			results.FirstOrderDate = param.Quote.FirstOrderDate != DateTime.MinValue ? param.Quote.FirstOrderDate.ToShortDateString() : "";
			results.LatestOrderDate = param.Quote.OrderDate != DateTime.MinValue && param.Quote.FirstOrderDate != DateTime.MinValue ? param.Quote.OrderDate.ToShortDateString() : "";

			return results;
		}

		public virtual SkipUpdateLinesResults SkipUpdateLines(SkipUpdateLinesParameters param)
		{
			return new SkipUpdateLinesResults() { SkipReason = param.SkipReason };
		}

		/// <summary>
		///  Allows projects to execute custom reversal logic to determine if the quote is currently in a workflow.
		/// </summary>
		/// <returns></returns>
		public virtual QuoteIsReadOnlyCheckResults QuoteIsReadOnlyCheck(QuoteIsReadOnlyCheckParameters param)
		{
			return new QuoteIsReadOnlyCheckResults();
		}

		public virtual void AfterInitializeQuoteHeaderControl2(AfterInitializeQuoteHeaderControl2Parameters param)
		{
			// Do nothing in base implementation
		}

		public virtual void AfterInitializeClientInfo(AfterInitializeClientInfoParameters param)
		{
			// Do nothing in base implementation
		}

		public virtual void AfterInitializeUserInfo(AfterInitializeUserInfoParameters param)
		{
			// Do nothing in base implementation
		}

		public virtual void AfterInitializeBaseShippingControl(AfterInitializeBaseShippingControlParameters param)
		{
			// Do nothing in base implementation
		}

		public virtual string GetCompanyFormText()
		{
			// Do nothing in base implementation
			return string.Empty;
		}

		public virtual string GetCreateContactCheckCustomText()
		{
			// Do nothing in base implementation
			return string.Empty;
		}

		public virtual AfterBuildPriceChangesResults AfterBuildPriceChanges(AfterBuildPriceChangesParameters param)
		{
			// Do nothing in base implementation
			return new AfterBuildPriceChangesResults() { PriceChanges = param.PriceChanges };
		}

		public virtual AfterInitializePricingMarginResults AfterInitializePricingMargin(AfterInitializePricingMarginParameters param)
		{
			// Do nothing in base implementation
			return new AfterInitializePricingMarginResults() { MarginAmt = param.MarginAmt, MarginPct = param.MarginPct, TwoStepAmt = param.TwoStepAmt, TwoStepPct = param.TwoStepPct };
		}

		public virtual AfterGetUpdatedPricingPreferencesResults AfterGetUpdatedPricingPreferences(AfterGetUpdatedPricingPreferencesParameters param)
		{
			// Do nothing in base implementation
			return new AfterGetUpdatedPricingPreferencesResults() { MarginAmt = param.Preferences.MarginAmt, MarginPct = param.Preferences.MarginPct, 
       		TwoStepAmt = param.Preferences.TwoStepMarkupAmt, TwoStepPct = param.Preferences.TwoStepMarkupPct };
		}

		public virtual BeforeSetPricingWorksheetMarginValueResults BeforeSetPricingWorksheetMarginValue(BeforeSetPricingWorksheetMarginValueParameters param)
		{
			// Do nothing in base implementation
			return new BeforeSetPricingWorksheetMarginValueResults() { MarginAmt = param.MarginAmt, MarginPct = param.MarginPct, TwoStepAmt = param.TwoStepAmt, TwoStepPct = param.TwoStepPct,
																																	FirstLineMarginAmt = param.FirstLineMarginAmt, FirstLineMarginPct = param.FirstLineMarginPct, FirstLineTwoStepAmt = param.FirstLineTwoStepAmt, FirstLineTwoStepPct = param.FirstLineTwoStepPct };
		}

		public virtual string UpdateQuotePreferencesbyContactPreferences(UpdateQuotePreferencesbyContactPreferencesParameters param)
		{
			// Do nothing in base implementation
			return clsQuotation.GeneratePreferencesXML(param.ConfiguratorPreferences, param.Contact.MarginAmtPreference, param.Contact.MarginPctPreference, param.Contact.Tax1Preference, param.Contact.Tax2Preference, param.Contact.FreightPctPreference,
					param.Contact.FreightAmtPreference, param.Contact.LaborAmtPreference, param.Contact.LaborPctPreference, param.Contact.FreightTaxablePreference, param.Contact.LaborTaxablePreference, param.Contact.DisclaimerPreference, param.Quote.TwoStepMarginAmtPreference,
					param.Quote.TwoStepMarginPctPreference, param.Contact.DiscountCodes, param.Contact.CustomerListPriceCodes, param.Contact.MarginAmtPreference, param.Contact.MarginPctPreference, null, param.Quote.MarkupTypeFromDealerPoint, param.Contact.PricingProfile);
		}

		public virtual bool EnableTwoStepFields()
		{
			// Do nothing in base implementation
			return true;
		}

		public virtual void CustomizeManualLineForm(CustomizeManualLineFormParameters parammeter)
		{
			// Do nothing in base implementation
		}

		public virtual void CustomizePricingGlobalChangesForm(CustomizePricingGlobalChangesFormParameters parameters)
		{
			// Do nothing in base implementation
		}

		public virtual void OnLineItemViewChange(OnLineItemViewChangeParameters parameters)
		{
			// Do nothing in base implementation
		}

		public virtual void FilterBaseQuoteHeaderAvailableData(FilterBaseQuoteHeaderAvailableDataParameters parameter)
		{
			// Do nothing in base implementation
		}

		//This event is called after "oDSTable.Load(oFileNameReader);" on the load of the form 'EditFax'. This allows the ability to add/edit/remove columns to custom FAX log files.
		public virtual AfterEditFaxLoadResults AfterEditFaxLoad(AfterEditFaxLoadParameters param)
		{
			return new AfterEditFaxLoadResults();
		}

		// This event is called before Deleting File on 'Promo/Rebate' Tab. Allow to save the deleted file for database.
		public virtual void DeleteFileCustomAction(FileInfo fileToDelete, string userName)
		{
			// We do not have any default logic to execute, skipping.
		}

		// This event is called when user manually "ValidatePassword".
		// The return True, and given error message, when the validation succeeds
		// The return False, and given error message, when the validation fails
		public virtual void ValidatePassword(ValidatePasswordParameters param)
		{
			bool isValid = true;

			// Check if Default FENMERO criteria for password is valid if  UseEnhancedPasswordCriteria is enabled
			if (param.AppConfig.UseEnhancedPasswordCriteria)
			{
				string message = string.Empty;
				// Only enhanced criteria are checked; without them every password is valid.
				isValid = CommonLibrary.HelperClasses.PasswordRequirementHelper.ValidateStandardPasswordRequirements(param.PasswordToValidate, out message);

				if (!isValid)
				{
					param.ErrorMessage = message;
				}
			}

			// Final validation result
			param.IsValid = isValid;
		}

		public virtual BeforeLoadDefaultClientTaxCodeResults BeforeLoadDefaultClientTaxCode(BeforeLoadDefaultClientTaxCodeParam param)
		{
			return new BeforeLoadDefaultClientTaxCodeResults() { IsTaxExempt = param.IsTaxExempt, OverrideDefaultTaxCode = false };
		}

		public virtual bool ValidateQuoteForSKUSave(ValidateQuoteForSKUSaveParameters param)
		{
			return string.IsNullOrEmpty(param.ErrorMessage);
		}

		public virtual void GetConfigurableFilterValuesForProductBuilder(GetConfigurableFilterValuesForProductBuilderParameters param)
		{
		}

		/// <summary>
		/// Allows project to override messaging and check validation processing for the company info form
		/// </summary>
		/// <param name="param">Request information for validation</param>
		/// <returns>The input parameters, which are expected to be modified by the project</returns>
		public virtual GetCompanyInfoModificationsResults GetCompanyInfoModifications(GetCompanyInfoModificationsParameters param)
		{
			GetCompanyInfoModificationsResults result = new GetCompanyInfoModificationsResults();

			return result;
		}

		public virtual void BeforeInitializeGroupList(BeforeInitializeGroupListParameters param)
		{
		}

		/// <summary>
		/// Provides an override point for modifying the data that is being used to create the hover text flyover for a Line Item Control
		/// </summary>
		/// <param name="param">The defualt information being passed around.</param>
		/// <returns>A custom object that has the settings defined.</returns>
		public virtual LineItemControlHoverTextResponse OverrideLineItemControlHoverText(LineItemControlHoverTextParams param)
		{
			LineItemControlHoverTextResponse response = new LineItemControlHoverTextResponse();

			//update the response based on the changes made by the user.
			response.Text = param.Text;
			response.Row = param.Row;
			response.Column = param.Column;
			response.RowSpan = param.RowSpan;
			response.ColumnSpan = param.ColumnSpan;
			response.Type = param.Type;
			response.PriceType = param.PriceType;
			response.CreateNewBorder = param.CreateNewBorder;
			response.GridType = param.GridType;
			response.TAlignment = param.TAlignment;
			response.RemoveLineFeeds = param.RemoveLineFeeds;
			response.ToolTip = param.ToolTip;
			response.GridRowNumber = param.GridRowNumber;
			response.NonColumnStyleType = param.NonColumnStyleType;

			//adding in a hook to be able to disable the tool tip at the control.
			response.DisableToolTip = false;

			return response;
		}

		public virtual ModifyCustomItemsControlRowDisplayDataOutput ModifyCustomItemsControlRowDisplayData(ModifyCustomItemsControlRowDisplayDataInput param)
		{
			ModifyCustomItemsControlRowDisplayDataOutput result = new ModifyCustomItemsControlRowDisplayDataOutput();
			result.CurrentRowDisplayData = param.CurrentRowDisplayData;
			return result;
		}

		/// <summary>
		/// Allows projects to perform actions right before displaying a special order unit
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool BeforeSpecialOrderUnitEdit(SpecialOrderUnitEditParams param)
		{
			// default required for generated interface.
			return true;
		}

		/// <summary>
		/// Allows projects to perform actions right before displaying a special order unit
		/// </summary>
		/// <param name="param"></param>
		/// <returns></returns>
		public virtual bool AfterSpecialOrderUnitEdit(SpecialOrderUnitEditParams param)
		{
			// default required for generated interface.
			return true;
		}

		public virtual bool BeforeSpecialOrderUnitUpdatePricing(BeforeSpecialOrderUnitUpdatePricingParams param)
		{
			return true;
		}

		public virtual AfterLoadCompanyFormResult AfterLoadCompanyForm(AfterLoadCompanyFormInfo param)
		{
			return new AfterLoadCompanyFormResult();
		}

		protected virtual bool AllowLeadTimeGenerationForLine(clsLineItemMaster lim, clsApplicationConfiguration appConfig)
		{
			if (lim == null)
			{
				return false;
			}

			bool skipNonApprovedCustomConfigurators = false;
			bool generateChildLines = false;

			if (appConfig != null)
			{
				skipNonApprovedCustomConfigurators = appConfig.GenerateLeadTimeForNonApprovedCustomlines == false || appConfig.LeadTimeSkipNonApprovedCustomProcessLines == true;
				generateChildLines = appConfig.GenerateWorkflowTasksForLineItemChildLines;
			}

			return lim.AllowLeadTimeGenerationForLine(skipNonApprovedCustomConfigurators, generateChildLines);
		}

		public static void GetLineItemNotesForDisplay(AProgrammingPoints ProgrammingPoints, clsApplicationObject AppObject,
																									clsQuotation Quote, clsLineItem LI, bool ForTouchQuote,
																									out List<NoteRuntimeInformation> NoteInfoForDisplay,
																									out bool HasAnyVisibleNotesFields)
		{
			clsApplicationObject.GetNoteVisibility getVisibilityFunction =
					(a, b, c, d, f) =>
					{
						return ProgrammingPoints.DisplayLineLevelNote(a, b, c, d, f);
					};

			clsApplicationObject.GetNoteEnabled getEnabledFunction =
				(a, b) =>
				{
					return ProgrammingPoints.QuoteAndLineNoteIsEditable(a, b);
				};

			NoteInfoForDisplay = AppObject.GetLineItemNotesForDisplay(Quote, LI, ForTouchQuote, out HasAnyVisibleNotesFields,
																																getVisibilityFunction,
																																getEnabledFunction);
		}

		/// <summary>
		/// A line counts as engineered when any of its active lines is an approved special-order
		/// unit.
		/// </summary>
		public static bool LineItemEngineeringComplete(clsLineItemMaster oLIM, clsApplicationObject oAppObject)
		{
			bool engineered = false;

			foreach (clsLineItem li in oLIM.LineItems)
			{
				if (li.IsSpecialOrderUnit(oAppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines) &&
						li.IsSpecialOrderApproved(oAppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines) &&
						!li.Deleted && li.Canceled != CanceledStatus.True)
				{
					engineered = true;
				}
			}

			return engineered;
		}

		/// <summary>
		/// Reports whether the brand's centralized product filter rule set is newer than the line's
		/// recorded rule version. Local data is preferred over remote SQL. With neither source, or
		/// no rule set for the brand, it returns false.
		/// </summary>
		public static bool NewCentralizedProductFilterRuleVersionForBrand(clsApplicationObject oAppObject, clsLineItemMaster lim, Guid? clientID)
		{
			bool retVal = false;

			if (lim.HasAssessmentWithoutConfiguration())
				return false;

			CentralizedProductFilterRuleSets ruleSets = null;

			if (oAppObject.LocalDataAccess != null)
			{
				if (clientID.HasValue)
				{
					ClientInfo clientInfo = oAppObject.DataAccess.GetConfiguratorClientInfo(clientID.Value);

					ruleSets = oAppObject.LocalDataAccess.LoadCentralizedProductFilterSets(clientInfo.ClientID, clientInfo.Groupings, null);
				}
				else
				{
					ruleSets = oAppObject.LocalDataAccess.LoadCentralizedProductFilterSets(null, null, null);
				}
			}
			else if (oAppObject.RemoteDataAccessSQL != null)
			{
				if (clientID.HasValue)
				{
					ClientInfo clientInfo = oAppObject.RemoteDataAccessSQL.GetConfiguratorClientInfo(clientID.Value);

					ruleSets = oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterSets(clientInfo.ClientID, clientInfo.Groupings, lim.BrandID);
				}
				else
				{
					ruleSets = oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterSets(null, null, lim.BrandID);
				}
			}

			if (ruleSets != null)
			{
				CentralizedProductFilterRuleSet ruleSet;

				if (ruleSets.TryGetValue(lim.BrandID, out ruleSet))
				{
					// By default if no rules were defined we say the version is 0
					int baseVersion = 0;

					// An empty rule set counts as version 0.
					if (ruleSet.Count > 0)
					{
						baseVersion = ruleSet.VersionNumber;
					}

					// With version filtering rules enabled any version difference counts as a new version.
					if (oAppObject.AppConfig != null && oAppObject.AppConfig.EnableProductFilterVersionFilteringRules)
					{
						if (baseVersion != lim.CentralizedProductFilterRuleVersion)
						{
							retVal = true;
						}
					}
					else if (baseVersion > lim.CentralizedProductFilterRuleVersion)
					{
						retVal = true;
					}
				}
			}

			return retVal;
		}

		/// <summary>
		/// Works out which update-skip reasons apply to a line, then lets SkipUpdateLines replace
		/// them. It also clears AccIsDirty on every direct child line as a side effect, so a second
		/// call no longer sees the dirty state.
		/// </summary>
		public static SkipUpdateLineReason SkipUpdateLockedLine(clsLineItemMaster line, bool forCostCalculation,
			AProgrammingPoints programmingPoints, out string skipMessage)
		{
			SkipUpdateLineReason skipReason = SkipUpdateLineReason.None;
			skipMessage = string.Empty;
			bool checkSkipLine = true;
			bool accDirty = false;

			// Set AccIsDirty = false for all since we now determined whether to skip or not skip the line.
			foreach (clsLineItem childLine in line.LineItems)
			{
				if (childLine.AccIsDirty)
				{
					accDirty = true;
					childLine.AccIsDirty = false;
				}
			}

            // If a DVL then just skip right away.
            if (checkSkipLine && line.IsDealerVendorLine)
			{
				skipReason |= SkipUpdateLineReason.LineIsDealerVendor;
			}

			// If in context of cost calculation, stop checking further reasons.
			if (checkSkipLine && forCostCalculation)
			{
				checkSkipLine = false;
			}

			// If the EarliestLastRevisionDate is not empty and is prior to today, then we will skip the updates for this quote.
			if (checkSkipLine && (line.EarliestLastRevisionDate != DateTime.MinValue && line.EarliestLastRevisionDate < DateTime.Today))
			{
				skipReason |= SkipUpdateLineReason.LinePastLRD;
			}

			// A line with dirty child lines is never skipped for being canceled or locked, though
			// a past-revision-date reason set earlier stays.
			if (checkSkipLine && accDirty)
			{
				checkSkipLine = false;
			}

			if (checkSkipLine && clsLineItemMaster.LineItemMasterIsCanceled(line))
			{
				skipReason |= SkipUpdateLineReason.LineIsCanceled;
			}

			if (checkSkipLine && line.IsLocked)
			{
				skipReason |= SkipUpdateLineReason.LineIsLocked;
			}

			// The programming point's result replaces the computed reason, so an override can
			// clear or add reasons.
			SkipUpdateLinesParameters param = new SkipUpdateLinesParameters(line, skipReason);
			SkipUpdateLinesResults results = programmingPoints.SkipUpdateLines(param);

			skipReason = results.SkipReason;
			skipMessage = results.Message;

			return skipReason;
		}

		#region ServiceQuote Programming points

		public virtual void ModifyResourceSchedulingSearchResults(ModifyResourceSchedulingSearchResultsParameters param)
		{
			// Should be overriden by the projects if necessary.
		}

		public virtual void RunResourceSchedulingSearch(RunResourceSchedulingSearchParameters param)
		{
			//Any custom logic to run the search can be added by the project
			param.SearchResults.Load(param.ResourceSchedulingDataAccess.GetServiceQuoteSearchResults(param.Filters).CreateDataReader());

		}

		public virtual void ConfigureGridCustomColumns(DataGridView dgvSearchResults, bool standardView)
		{
		}

		public virtual string GetColumnNameForCustomSearchColumn(int? searchColumn)
		{
			return string.Empty;
		}

		public virtual void ShowHideCustomColumnsBasedOnView(DataGridView dgvSearchResults, bool standardView)
		{
		}

		#endregion

		#region SQO programming points

		public virtual ShippingBranchList GetShippingBranches(GetShippingBranchesParameters param)
		{
			if (param.AppObject != null && param.AppObject.DataAccess != null)
				return param.AppObject.DataAccess.GetShippingBranches();

			return new ShippingBranchList();
		}

		public virtual ShippingZoneList GetShippingZones(GetShippingZonesParameters param)
		{
			if (param.AppObject != null && param.AppObject.DataAccess != null)
				return param.AppObject.DataAccess.GetShippingZoneList();

			return new ShippingZoneList();
		}

		public virtual GetUsersToServiceQuoteResultsParameters GetUsersToServiceQuote(GetUsersToServiceQuoteParameters param)
		{
			return new GetUsersToServiceQuoteResultsParameters();
		}

		#endregion

		public virtual LookupProductKeyResults LookupProductKey(LookupProductKeyInput parameter)
		{
			return new LookupProductKeyResults
			{
				Status = LookupProductKeyResults.LookupResult.ProductKeyNotFound
			};
		}

		public virtual ReverseLookupProductKeyResults ReverseLookupProductKey(ReverseLookupProductKeyInput parameter)
		{
			return new ReverseLookupProductKeyResults();
		}

		public virtual GetProductKeysForBrandResults GetProductKeysForBrand(GetProductKeysForBrandInput parameter)
		{
			return new GetProductKeysForBrandResults();
		}

		#region Web Configurator

		public virtual bool WcmBeforeDeleteLine(WcmDeleteLineInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterDeleteLine(WcmDeleteLineInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmBeforeUpdateLine(WcmUpdateLineInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterUpdateLine(WcmUpdateLineInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmBeforeCopyLine(WcmCopyLineInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterCopyLine(WcmCopyLineInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmBeforeAcceptConfigurationGenerateLine(WcmAcceptConfigurationInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterAcceptConfigurationGenerateLine(WcmAcceptConfigurationInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmBeforeGetQuoteData(WcmGetQuoteDataInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterGetQuoteData(WcmGetQuoteDataInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmBeforeInitializeOrderProcess(WcmOrderProcessingInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterInitializeOrderProcess(WcmOrderProcessingInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmBeforeCancelOrderProcess(WcmOrderProcessingInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterCancelOrderProcess(WcmOrderProcessingInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmBeforeFinalizeOrderProcess(WcmOrderProcessingInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterFinalizeOrderProcess(WcmOrderProcessingInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterGetLatestPKVersionAvailable(WcmGetLatestPKVersionInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual WcmBeforeInitializeConfiguratorResult WcmBeforeInitializeConfigurator(WcmBeforeInitializeConfiguratorInfo functionInfo)
		{
			return new WcmBeforeInitializeConfiguratorResult
			{
				ConfigStruct = functionInfo.ConfigStruct
			};
		}

		public virtual bool WcmAfterCreateQuoteForPricing(WcmCreateQuoteForPricingInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterLoadCenterpointQuote(WcmLoadCenterpointQuoteInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		public virtual bool WcmAfterCreateNewQuote(WcmCreateNewQuoteInfo functionInfo)
		{
			return true; /* Implementation Optional */
		}

		#endregion
	}
}
