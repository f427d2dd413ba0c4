/*
 * Updates the line items of a quotation by running each one through a configurator and repricing
 * it, and can also rebuild a quote's lines from an import XML document. ProcessLineItems clones
 * the quote and loads the configurators, user preferences and window and door brand PK
 * dependencies once. It then hands each line to ProcessLineItem, which applies skip rules, finds
 * the line's configurator and runs one of translation, costing, lead time, PK update or price
 * update. Lines that succeed are repriced and queued in UpdatedLineItemMasters, and Finish writes
 * them back into the quote and reprices the quote as a whole. Fatal errors and queued lines are
 * guarded by named mutexes, and results and limitations are collected per line.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.HelperClasses.Resources;
using ZALDETIA.IDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.UpdatePKBusinessLogic;
using PKBrandDependencies = ZALDETIA.AutoloaderLib.PKBrandDependencies;
using PKConversionErrorLevels = WeltaRia.PKConversionErrorLevels;
using System.Collections;
using System.Xml.Linq;
using System.Xml.XPath;

namespace ZALDETIA.UpdatePK
{
	///    <summary>
	///    Create the low-dependency logic for the main body of UpdatePKLine.
	///    </summary>
	///    <remarks>
	///    This class has been reviewed for low-dependency.  Nothing outside of:
	///    System.*
	///    ZALDETIA.IDataAccess
	///    ZALDETIA.ApplicationPrefs
	///    ZALDETIA.ApplicationPrefs.TabPage
	///    ZALDETIA.ApplicationObject
	///    ZALDETIA.CommonLibrary.Quotation
	///    WeltaRia.*
	///    In addition, it may reference the HelperClasses and CallOldParadigm classes in some ways.
	///    Changes inside this class require the developer to read and ensure low-DLL dependency.
	///    </remarks>
	public class UpdateLineItemsLogic
	{
		/// <summary>
		/// When true, every line item touched by a PK update gets a fresh LineItemID, applied
		/// recursively through UpdateLIIDs. It comes from the ChangeLIIDs constructor argument, and
		/// the import constructor leaves it false.
		/// </summary>
		private bool mbUpdateLIIDS = false;
		/// <summary>
		/// Optional filter on which line item masters are processed. Null or an empty list means
		/// every line in the quote is processed; otherwise only lines whose LineItemMasterID is
		/// listed are processed.
		/// </summary>
		private List<Guid> mlLineItemMasterIDs;

		/// <summary>
		/// The caller's quote. ProcessLineItems works on a clone of it, but ImportLineItems, Finish
		/// and the result helpers read or change this instance directly.
		/// </summary>
		private clsQuotation moQuote;
		private clsApplicationObject moAppObject;
		private IDataAccess.IDataAccess moDA;
		/// <summary>
		/// Lines changed by processing or import, which FinishUpdateLines later commits to the
		/// quote. Within this class only the full constructor and ImportLineItems assign it; the
		/// import constructor leaves it null.
		/// </summary>
		public LineItemMasterList UpdatedLineItemMasters;
		/// <summary>
		/// These values are read from the import XML by ImportLineItems. Each stays null when its
		/// element is missing, empty or longer than 50 characters, and Finish then keeps the
		/// quote's existing value.
		/// </summary>
		public string m_sNewQuoteName;
		public string m_sNewProjectName;
		public string m_sNewPONumber;
		private UpdateLineItemsUIProcessor mLineUIProcessor;


		/// <summary>
		/// These options come from the full constructor and feed the configurator calls. The
		/// keep-custom flags go to every update and price call, mbUseLatestPK is passed to
		/// UpdatePrice, and mbScreensRequired is set on each CallConfigurator.
		/// </summary>
		private bool mbKeepCustomCustomerPrice;
		private bool mbUseLatestPK;
		/// <summary>
		/// When true, the ActivePK programming point check is bypassed, and a PK update uses the
		/// configurator version the line already has rather than the latest.
		/// </summary>
		private bool mbUseCurrentPKVersion;
		private bool mbKeepCustomDealerPrice;
		private bool mbScreensRequired;
		/// <summary>
		/// Enables the programming point checks in ProcessLineItem, namely PerformPKUpdate and the
		/// brand-family shortcut that skips the configurator.
		/// </summary>
		private bool mbCheckProgrammingPoint;
		/// <summary>
		/// Passed to CallConfigurator as CenterPointOverridePath; it is empty when the shorter
		/// update constructor is used.
		/// </summary>
		private string msOverrideBasePath;
		private CommonLibrary.WebConfiguratorContext meWebContext;
		private UpdateLocations meLocation;
		/// <summary>
		/// Set only by the import constructor. Finish uses it to decide whether to copy the
		/// imported quote name, project name and PO number onto the quote.
		/// </summary>
		bool mbForImport;
		/// <summary>
		/// Flags giving the purpose of the update. The IsDealerLine, IsLockedLine and IsOOSLine
		/// flags can override a refused ActivePK check. Exact comparisons with IsOutOfDate and
		/// IsLeadTimePriceProjected select the brand shortcut and the lead time paths.
		/// </summary>
		private LineItemsOutOfDateReason meReason;
		/// <summary>
		/// Volatile, so a write made while one line is being processed is seen by readers on other
		/// threads. It is set in several error paths and cleared at the start of ProcessLineItems.
		/// </summary>
		private volatile bool mbHasFatalErrors = false;
		/// <summary>
		/// Programming points consulted for skip rules, PK and lead time decisions, product group
		/// messages and the margin hooks used during repricing.
		/// </summary>
		private AProgrammingPoints mrProgPoints;

		public string NewQuoteName
		{
			get
			{
				return m_sNewQuoteName;
			}
		}

		public string NewProjectName
		{
			get
			{
				return m_sNewProjectName;
			}
		}

		public string NewPONumber
		{
			get
			{
				return m_sNewPONumber;
			}
		}

		public clsQuotation Quote
		{
			get
			{
				return moQuote;
			}
		}

		public List<Guid> LineItemMasterIDs
		{
			get
			{
				return mlLineItemMasterIDs;
			}
		}

		/// <summary>
		/// Collected fatal error texts. ProcessLineItems resets the list. Additions go through the
		/// ProcessLineItemAddFatalError named mutex and create the list if it is still null.
		/// </summary>
		public List<String> FatalErrors { get; private set; }
		public bool HasFatalErrors
		{
			get
			{
				return mbHasFatalErrors;
			}
			set
			{
				mbHasFatalErrors = value;
			}
		}
		/// <summary>
		/// Only ever set to true, by GetResultLimitations. Once any line has a hard-stop limitation
		/// it stays true until the caller clears it.
		/// </summary>
		public bool HasHardStopLimitations { get; set; }
		/// <summary>
		/// Discount applied to each repriced line. The value -1 makes RepriceLineAfterConfigurator
		/// skip Pricing.UpdatePricing; if left at the default 0, a zero discount is still applied.
		/// </summary>
		public float CustomerDiscount { get; set; }
		public string ResultLog { get; set; }
		/// <summary>
		/// Canceled is set when the UI processor reports cancellation. Success is overwritten for
		/// each line in ProcessLineItems, so after the loop it reflects the last line handled.
		/// </summary>
		public bool Canceled { get; private set; }
		public bool Success { get; private set; }
		/// <summary>
		/// Index of the line ProcessLineItems is currently handling; the same number is used as the
		/// progress row index for UI updates.
		/// </summary>
		public int CurrentIndex { get; private set; }
		public bool ReadOnlyOriginalQuote { get; set; }

		/// <summary>
		/// Import constructor. It sets mbForImport and leaves every update option false.
		/// UpdatedLineItemMasters stays unassigned here, and ImportLineItems assigns it before
		/// adding lines.
		/// </summary>
		public UpdateLineItemsLogic(clsQuotation quote, clsApplicationObject appObject, IDataAccess.IDataAccess DA, AProgrammingPoints ppoints, UpdateLineItemsUIProcessor updateLineItemsUIProcessor)
		{
			moQuote = quote;
			moAppObject = appObject;
			moDA = DA;
			mrProgPoints = ppoints;
			mLineUIProcessor = updateLineItemsUIProcessor;
			mbForImport = true;
		}

		/// <summary>
		/// Delegates to the full constructor with an empty override base path and
		/// WebConfiguratorContext.None.
		/// </summary>
		public UpdateLineItemsLogic(clsQuotation Quote, clsApplicationObject appObject, IDataAccess.IDataAccess DA, AProgrammingPoints programmingPoints, bool KeepCustomDealerPrice,
			bool ScreensRequired, bool KeepCustomCustomerPrice, bool UseLatestPK, bool UseCurrentPKVersion, bool ChangeLIIDs, List<Guid> LineItemMasterIDs,
			UpdateLineItemsUIProcessor UpdateLineItemsUIProcessor, UpdateLocations location, LineItemsOutOfDateReason reason, bool checkProgrammingPoint) :
			this(Quote, appObject, DA, programmingPoints, KeepCustomDealerPrice, ScreensRequired, KeepCustomCustomerPrice, UseLatestPK, UseCurrentPKVersion, ChangeLIIDs,
			LineItemMasterIDs, UpdateLineItemsUIProcessor, location, reason, checkProgrammingPoint, string.Empty, WebConfiguratorContext.None)
		{
		}

		/// <summary>
		/// Full update constructor. UpdatedLineItemMasters starts as an empty list created for this
		/// quote.
		/// </summary>
		public UpdateLineItemsLogic(clsQuotation Quote, clsApplicationObject appObject, IDataAccess.IDataAccess DA, AProgrammingPoints programmingPoints, bool KeepCustomDealerPrice,
			bool ScreensRequired, bool KeepCustomCustomerPrice, bool UseLatestPK, bool UseCurrentPKVersion, bool ChangeLIIDs, List<Guid> LineItemMasterIDs,
			UpdateLineItemsUIProcessor UpdateLineItemsUIProcessor, UpdateLocations location, LineItemsOutOfDateReason reason, bool checkProgrammingPoint,
			string overrideBasePath, WebConfiguratorContext context)
		{
			moQuote = Quote;
			moAppObject = appObject;
			moDA = DA;
			mrProgPoints = programmingPoints;
			mbKeepCustomDealerPrice = KeepCustomDealerPrice;
			mbScreensRequired = ScreensRequired;
			UpdatedLineItemMasters = new LineItemMasterList(moQuote);
			mbKeepCustomCustomerPrice = KeepCustomCustomerPrice;
			mbUseLatestPK = UseLatestPK;
			mbUseCurrentPKVersion = UseCurrentPKVersion;
			mbUpdateLIIDS = ChangeLIIDs;
			mlLineItemMasterIDs = LineItemMasterIDs;
			mLineUIProcessor = UpdateLineItemsUIProcessor;
			meLocation = location;
			meReason = reason;
			mbCheckProgrammingPoint = checkProgrammingPoint;
			msOverrideBasePath = overrideBasePath;
			meWebContext = context;
		}

		///    <summary>
		///    Process the line items by executing the quote's update PK or updating the price
		///    This will process line items in the order that they exist in the quote
		///    </summary>
		///    <param name="UseUpdatePKConfiguratorFunction">True for UpdatePK to the latest, false to simply update the price</param>
		///    <param name="UpdateCostInformation">True to update the line item cost values</param>
		///    <param name="forCopy"></param>
		public void ProcessLineItems(bool UseUpdatePKConfiguratorFunction, ConfiguratorDataAccessModes? dataAccessMode, bool UpdateCostInformation, int AlternateCultureID, bool allowTestPK, bool forCopy)
		{
			// Resets per-run state before any line is touched. FatalErrors is recreated below, so
			// errors from a previous run are dropped.
			CurrentIndex = 0;
			HasFatalErrors = false;
			var CurrentCulture = System.Windows.Forms.Application.CurrentCulture;
			var translationCulture = CultureInfo.InvariantCulture;

			// Translation is enabled whenever the alternate culture differs from the invariant
			// culture, whose LCID is 127. For example, AlternateCultureID 1033 turns the
			// translator on with en-US, while passing 127 leaves it off and keeps the invariant
			// culture.
			var enableTranslator = CultureInfo.InvariantCulture.LCID != AlternateCultureID;
			if (enableTranslator)
			{
				translationCulture = new CultureInfo(AlternateCultureID);
			}

			FatalErrors = new List<string>();

			IDataAccess.IDataAccess da;
			ConfiguratorStructList configurators = null;
			// Local data access is preferred when present, and only the local configurator query
			// receives allowTestPK. User preferences are read from the same data access that was
			// chosen.
			if (moAppObject.LocalDataAccess != null)
			{
				da = moAppObject.LocalDataAccess;
				configurators = moAppObject.LocalDataAccess.GetAllConfigurators(allowTestPK, false);
			}
			else
			{
				da = moAppObject.RemoteDataAccessSQL;
				configurators = moAppObject.RemoteDataAccessSQL.GetAllConfigurators(false);
			}

			clsPreferencesList preferenceList = da.GetUserPreferencesAll();

			// Index of configurators by ConfiguratorID, handed to each CallConfigurator.
			// Hashtable.Add throws if two configurators share an ID.
			Hashtable configuratorStructHash = new Hashtable();
			foreach (ConfiguratorStruct configStruct in configurators)
				configuratorStructHash.Add(configStruct.ConfiguratorID, (ConfiguratorStruct)configStruct);

			//for exceptions, so we don't have to call security over and over
			CallConfigurator.EnsureAppObjectConfiguratorLatestVersionsSet(moAppObject);

			// Brand PK dependencies are loaded once, for the window and door configurator at its
			// current PK version, or at version 0 when no such configurator exists.
			// ExistPKChangesForBrand later compares each line's PK version against them.
			ConfiguratorStruct oWindowConfigurator = configurators.Find(cs => cs.ConfiguratorType == (int)ConfiguratorTypes.WindowAndDoor);
			PKBrandDependenciesList oPKDependenciesList = null;
			if (moAppObject.LocalDataAccess != null)
			{
				oPKDependenciesList = moAppObject.LocalDataAccess.GetPKDependencies((int)ConfiguratorTypes.WindowAndDoor, oWindowConfigurator?.PKVersion ?? 0, null as List<int>, false);
			}
			else
			{
				oPKDependenciesList = moAppObject.RemoteDataAccessSQL.GetPKDependencies((int)ConfiguratorTypes.WindowAndDoor, oWindowConfigurator?.PKVersion ?? 0, null as List<int>);
			}

			String ErrorMessage = String.Empty;

			#region set up the parameters to be used for updates themselves (single version for the whole quote)
			// Configurator changes in the loop land on the cloned lines. They reach the caller's
			// quote through UpdatedLineItemMasters and Finish.
			clsQuotation Quote = CloneQuoteForBackgroundUpdates(moQuote);
			Canceled = false;
			Success = true;
			#endregion
			bool customerListPriceCodes = moAppObject.UseCustomerListPriceCodes(moQuote.ClientID);

			StringBuilder resultsBuilder = new StringBuilder();

			double dValue = 0;
			// Running customer pricing summary, with all three values starting at 0.
			// ProcessLineItem adds each line's difference into it.
			UpdatePKChange oCustomerPricingSummary = new UpdatePKChange(moAppObject.AppConfig.SystemNameCustomerPriceSingular + Strings.PriceSuffix,
				dValue.ToString(), dValue.ToString(), dValue.ToString(), PriceType.Customer);
			var brandTotals = Quote.GetBrandTotals();
			// Lines are processed in quote order and cancellation is checked before each one. Once
			// cancellation is seen, the remaining iterations only mark the run as canceled and
			// unsuccessful.
			for (int LimIndex = 0; LimIndex < Quote.LineItemMasters.Count; LimIndex++)
			{
				CurrentIndex = LimIndex;
				if (mLineUIProcessor == null || !mLineUIProcessor.IsCanceled())
				{
					var lim = Quote.LineItemMasters[LimIndex];
					Success = ProcessLineItem(Quote, ref lim, true, out ErrorMessage, UpdateCostInformation,
						configurators, UseUpdatePKConfiguratorFunction, oPKDependenciesList, CurrentIndex, configuratorStructHash, preferenceList, enableTranslator, translationCulture, dataAccessMode, forCopy, customerListPriceCodes, brandTotals, oCustomerPricingSummary
						);
				}
				else
				{
					Canceled = true;
					Success = false;
				}
			}
		}

		/// <summary>
		/// Convenience overload. It packs its arguments into ProcessLineItemParams, runs the main
		/// overload, and copies the possibly replaced line and the error message back to the
		/// caller.
		/// </summary>
		public bool ProcessLineItem(clsQuotation quote, ref clsLineItemMaster lim, bool calculateLineDifferences, out String errorMessage,
			 bool updateCostInformation, ConfiguratorStructList configurators, bool useUpdatePKConfiguratorFunction,
			  PKBrandDependenciesList pkDependenciesList, int currentIndex, Hashtable configuratorStructHash, clsPreferencesList preferenceList,
			  bool enableTranslator, CultureInfo translationCulture, ConfiguratorDataAccessModes? dataAccessMode, bool forCopy, bool useCustomerListPriceCodes, BrandTotalList quoteBrandQuantities, UpdatePKChange oCustomerPricingSummary)
		{
			var parameters = new ProcessLineItemParams
			{
				Quote = quote,
				LineItemMaster = lim,
				CalculateLineDifferences = calculateLineDifferences,
				UpdateCostInformation = updateCostInformation,
				Configurators = configurators,
				UseUpdatePKConfiguratorFunction = useUpdatePKConfiguratorFunction,
				PKDependenciesList = pkDependenciesList,
				CurrentIndex = currentIndex,
				ConfiguratorStructHash = configuratorStructHash,
				PreferenceList = preferenceList,
				DataAccessMode = dataAccessMode,
				ForCopy = forCopy,
				UseCustomerListPriceCodes = useCustomerListPriceCodes,
				CustomerPricingSummary = oCustomerPricingSummary,
				EnableTranslator = enableTranslator,
				TranslationCulture = translationCulture
			};
			var results = ProcessLineItem(parameters);
			lim = parameters.LineItemMaster;
			oCustomerPricingSummary = parameters.CustomerPricingSummary;
			errorMessage = results.ErrorMessage;

			return results.Success;
		}

		/// <summary>
		/// Processes one line: it filters by ID, applies the skip rules, finds the line's
		/// configurator, and runs exactly one update inside a try block. Every outcome of that try
		/// block leaves the configurator loop with break, so the code after it in the loop runs
		/// only for lines a programming point skipped.
		/// </summary>
		public ProcessLineItemResult ProcessLineItem(ProcessLineItemParams mainParams)
		{
			var oResult = new ProcessLineItemResult();
			clsLineItemMaster lim = mainParams.LineItemMaster;

			// Callers that do not share a summary across lines get a fresh zeroed summary here.
			if (mainParams.CustomerPricingSummary == null)
			{
				double dValue = 0;
				mainParams.CustomerPricingSummary = new UpdatePKChange(moAppObject.AppConfig.SystemNameCustomerPriceSingular + Strings.PriceSuffix,
					dValue.ToString(), dValue.ToString(), dValue.ToString(), PriceType.Customer);
			}

			bool bFound = false;
			oResult.Success = true;

			#region if all the ID's or if the specific ID was selected for processing
			// A line outside the ID filter reports NoLIMSeriousError. Because bFound then stays
			// false, that line is also marked skipped at the end.
			if ((mlLineItemMasterIDs == null) || (mlLineItemMasterIDs.Count == 0) || mlLineItemMasterIDs.Contains(lim.LineItemMasterID))
			{
				#region base variables

				// Snapshot of the line before any change, used by the difference and pricing
				// summary calculations. It is only taken when differences are requested, so oldLIM
				// is null otherwise.
				clsLineItemMaster oldLIM = null;
				if (mainParams.CalculateLineDifferences)
					oldLIM = lim.SmartClone(lim.Number, false, false, false);

				bool Modified = false;
				String sConvertMessage = String.Empty;
				String sSkipMessage;
				#endregion

				#region which configurator to use

				// Locked-line rules are checked before anything else. Any reason other than None
				// bypasses the configurator entirely and reports the matching text from
				// GetSkipReasonMessage.
				SkipUpdateLineReason skipUpdateLineReason = AProgrammingPoints.SkipUpdateLockedLine(lim, mainParams.UpdateCostInformation, mrProgPoints, out sSkipMessage);
				oResult.LineSkippedReason = TranslateSkipUpdateReason(skipUpdateLineReason);

				if (skipUpdateLineReason == SkipUpdateLineReason.None)
				{
					if (mainParams.Configurators.Count > 0)
					{
						// The configurator is matched by ID. If no entry in the list matches,
						// bFound stays false and the line is reported as skipped.
						Guid WindowDoorConfiguratorID = lim.GetConfiguratorIDForUpdates();

						#region main configuration selection
						foreach (ConfiguratorStruct ConfigStruct in mainParams.Configurators)
						{
							if (ConfigStruct.ConfiguratorID == WindowDoorConfiguratorID)
							{
								bFound = true;
								// Starts from mbUseCurrentPKVersion and may be forced to true
								// below. When true, a PK update uses the configurator version the
								// line already has instead of the latest.
								bool alwaysAllowPKUpdate = mbUseCurrentPKVersion;
								var ConfigurationStructToUse = ConfigStruct;
								#region ActivePK programming point

								// The ActivePK programming point decides whether this line may
								// move to the latest PK. If it refuses but the update reason
								// carries the IsDealerLine, IsLockedLine or IsOOSLine flag, the
								// refusal is cleared and the line is updated on its current
								// version instead.
								if (mbCheckProgrammingPoint && mainParams.UseUpdatePKConfiguratorFunction && !alwaysAllowPKUpdate)
								{
									PerformUpdatePKSkipReason SkipReason = PerformUpdatePKSkipReason.None;
									oResult.LineSkipped = !mrProgPoints.PerformPKUpdate(lim, ConfigurationStructToUse, false, moQuote, moAppObject, meLocation, mainParams.AlwaysAllowPKUpdate, out SkipReason);
									oResult.LineSkippedReason = SkipReason;
									if (oResult.LineSkipped)
									{
										bool dealerLine = (meReason & LineItemsOutOfDateReason.IsDealerLine) == LineItemsOutOfDateReason.IsDealerLine;
										bool lockedLine = (meReason & LineItemsOutOfDateReason.IsLockedLine) == LineItemsOutOfDateReason.IsLockedLine;
										bool oosLine = (meReason & LineItemsOutOfDateReason.IsOOSLine) == LineItemsOutOfDateReason.IsOOSLine;

										if (lockedLine || dealerLine || oosLine)
										{
											alwaysAllowPKUpdate = true;
											oResult.LineSkipped = false;
											oResult.LineSkippedReason = PerformUpdatePKSkipReason.None;
										}
									}
								}
								#endregion
								// Current-version path: the configurator struct is replaced by the
								// version the line already uses, looked up through moDA by the
								// line's configurator version.
								if (mainParams.UseUpdatePKConfiguratorFunction && alwaysAllowPKUpdate)
								{
									#region use passed in version
									ConfigurationStructToUse = moDA.GetVersionInfo(lim.GetConfiguratorVersionForUpdates());

									if (mbCheckProgrammingPoint)
									{
										//Always pass true as alwaysUpdateToLatest to ignore @LRD prog point.
										PerformUpdatePKSkipReason performItem = PerformUpdatePKSkipReason.None;
										oResult.LineSkipped = !mrProgPoints.PerformPKUpdate(lim, ConfigurationStructToUse,
											true, moQuote, moAppObject, meLocation, mainParams.AlwaysAllowPKUpdate, out performItem);
										oResult.LineSkippedReason = performItem;
									}
									#endregion
								}
								else if (meReason == LineItemsOutOfDateReason.IsLeadTimePriceProjected && mrProgPoints != null)
								{
									var param = new PerformLeadTimeUpdateParams(moAppObject, moQuote, lim)
									{
										UpdateLocation = meLocation
									};
									oResult.LineSkipped = !mrProgPoints.PerformLeadTimeUpdate(param);
								}

								if (!oResult.LineSkipped)
								{
									#region run check for different brand family

									// Brand-family shortcut: for a plain out-of-date window and
									// door update where no dependency shows a newer PK for the
									// line's brand, the configurator is not run. The line and any
									// assessment configuration are stamped with the matched
									// ConfigStruct versions, not ConfigurationStructToUse. The row
									// then shows NoPKChangesForThisBrand and the line is repriced
									// through AfterConfiguratorSuccess.
									if (mbCheckProgrammingPoint
										&& ConfigurationStructToUse.ConfiguratorType == (int)ConfiguratorTypes.WindowAndDoor
										&& meReason == LineItemsOutOfDateReason.IsOutOfDate
										&& !mainParams.AlwaysAllowPKUpdate
										&& !ExistPKChangesForBrand(lim, mainParams.PKDependenciesList))
									{
										// Unleash update
										if (!lim.HasAssessmentWithoutConfiguration())
										{
											lim.ProductKnowledgeVer = ConfigStruct.PKVersion;
											lim.ConfiguratorVersion = ConfigStruct.Version;
											oResult.Success = true;
										}

										// Assessment update
										if (lim.TouchQuote.HasAssessmentUnitConfiguration())
										{
											lim.TouchQuote.AssessmentProductKnowledgeVer = ConfigStruct.PKVersion;
											lim.TouchQuote.AssessmentConfiguratorVersion = ConfigStruct.Version;
											oResult.Success = true;
										}

										if (mLineUIProcessor != null)
										{
											mLineUIProcessor.SetLineUIObjectText(mainParams.CurrentIndex, Strings.NoPKChangesForThisBrand);
										}

										oResult.LineModified = true;

										if (oResult.Success)
										{
											AfterConfiguratorSuccess(mainParams, oResult, oldLIM, lim);
										}
										// Modified keeps the progress row text from being replaced
										// by SetLineUIObjectResult further down.
										Modified = true;
										break;
									}
									#endregion

									// Options come from the instance fields. DataAccessMode keeps
									// the CallConfigurator default when the caller passed none,
									// although the costing branch forces Local.
									CallConfigurator myCallOldParadigm = new CallConfigurator(ConfigurationStructToUse, moAppObject, mrProgPoints, mainParams.Quote, mainParams.ConfiguratorStructHash);
									myCallOldParadigm.ScreensRequired = mbScreensRequired;
									myCallOldParadigm.Preferences = mainParams.PreferenceList;
									myCallOldParadigm.WebContext = meWebContext;
									if (mainParams.DataAccessMode.HasValue)
										myCallOldParadigm.DataAccessMode = mainParams.DataAccessMode.Value;
									myCallOldParadigm.EnableTranslator = mainParams.EnableTranslator;
									myCallOldParadigm.CenterPointOverridePath = msOverrideBasePath;
									if (mLineUIProcessor != null)
									{
										mLineUIProcessor.SetLineUIObjectUpdating(mainParams.CurrentIndex);
									}
									// The branches are exclusive and checked in order:
									// translation, then costing, then lead times, then PK update,
									// then a plain price update. A line with MissingPK that
									// matches no earlier branch fails with LineIsLocked.
									try
									{
										if (mainParams.EnableTranslator)
										{
											var translateParams = new CallConfiguratorTranslateLineItemDescriptionParams
											{
												LineItemMaster = lim,
												ClientID = mainParams.Quote.ClientID,
												TranslationCulture = mainParams.TranslationCulture
											};
											var translateResult = myCallOldParadigm.TranslateLineItemDescription(translateParams);
											lim = translateParams.LineItemMaster;
											sConvertMessage = translateParams.ErrorMessage;
											oResult.Success = (translateResult == TranslatorReturnCodes.Success);

											if (!oResult.Success)
											{
												oResult.ErrorMessage = Strings.TranslatingLineItemsFailed;
											}

											oResult.LineModified = true;
										}
										else if (mainParams.UpdateCostInformation)
										{
											// Costing always reads local data. The price date is
											// the quote's first order date when one exists,
											// otherwise today, so a quote first ordered earlier
											// keeps being costed at that date.
											myCallOldParadigm.DataAccessMode = ConfiguratorDataAccessModes.Local;

											var updateDate = DateTime.MinValue;

											//overriding updated date as first price date
											if (mainParams.Quote.FirstOrderDate != DateTime.MinValue)
											{
												updateDate = mainParams.Quote.FirstOrderDate;
											}
											else
											{
												updateDate = DateTime.Today;
											}

											oResult.Success = myCallOldParadigm.GenerateCosting(lim, updateDate);
											if (!oResult.Success)
											{
												Modified = true;

												// A costing failure is fatal for the line. It is
												// recorded in FatalErrors and on the UI row, and the
												// break skips error collection and repricing for
												// this line.
												HasFatalErrors = true;

												// A named mutex is an operating-system object, so
												// this lock serializes additions to FatalErrors
												// across threads and also across processes that use
												// the same name.
												using (Mutex mutexFatalErrors = new Mutex(false, "ProcessLineItemAddFatalError"))
												{
													mutexFatalErrors.WaitOne();
													try
													{
														if (FatalErrors == null)
															FatalErrors = new List<string>();
														FatalErrors.Add(Strings.UpdateCostInformationFailed);
													}
													finally
													{
														mutexFatalErrors.ReleaseMutex();
													}
												}

												if (mLineUIProcessor != null)
												{
													mLineUIProcessor.SetLineUIObjectError(mainParams.CurrentIndex, Strings.UpdateCostInformationFailed);
												}

												break;
											}
											oResult.LineModified = true;
										}
										else if (meReason == LineItemsOutOfDateReason.IsLeadTimePriceProjected)
										{
											var xml = myCallOldParadigm.GenerateLeadTimes(lim);
											lim.UpdateLeadTimesFromXml(xml, mainParams.Quote.HashCodeTypeVersion);
											oResult.LineModified = true;
										}
										else if (mainParams.UseUpdatePKConfiguratorFunction || moAppObject.AppConfig.DisplayWarningsOnPKUpdate)
										{
											var llErrorMessage = "";

											if (mainParams.DataAccessMode.HasValue)
												myCallOldParadigm.DataAccessMode = mainParams.DataAccessMode.Value;

											PKConformanceRuleList oConformaceList = new PKConformanceRuleList();

											// Translation and the current-version path use
											// UpdatePKToCurrent with the configurator chosen
											// above. Otherwise UseLatestPK is set and
											// UpdatePKToLatest runs.
											if (mainParams.EnableTranslator || alwaysAllowPKUpdate)
												oResult.Success = myCallOldParadigm.UpdatePKToCurrent(ref lim, ref llErrorMessage, mbKeepCustomDealerPrice, mbKeepCustomCustomerPrice, true, false, -1, new TransformationPKInfoList(), oConformaceList, out oConformaceList, mainParams.ForCopy);
											else
											{
												myCallOldParadigm.UseLatestPK = true;
												oResult.Success = myCallOldParadigm.UpdatePKToLatest(ref lim, ref llErrorMessage, mbKeepCustomDealerPrice, mbKeepCustomCustomerPrice, true, false, -1, new TransformationPKInfoList(), oConformaceList, out oConformaceList, mainParams.ForCopy);
											}
											if (!oResult.Success && mainParams.EnableTranslator)
												oResult.ErrorMessage = Strings.TranslatingLineItemsFailed;

											sConvertMessage = llErrorMessage;

											// With ChangeLIIDs, every line item and its nested
											// items get new IDs, and
											// FixUnitConfigAfterAssignNewIDs runs once after all
											// IDs are replaced.
											if (mbUpdateLIIDS)
											{
												foreach (clsLineItem li in lim.LineItems)
												{
													UpdateLIIDs(li);
												}
												lim.FixUnitConfigAfterAssignNewIDs();
											}

											oResult.LineModified = true;
										}
										else if (!lim.MissingPK)
										{
											var ErrorMessage = "";
											// Price-only update, used when no PK update or warning
											// display applies. On failure its error text goes to
											// FatalErrors and to the UI row, and repricing is
											// skipped.
											oResult.Success = myCallOldParadigm.UpdatePrice(ref lim, mbKeepCustomDealerPrice, mbKeepCustomCustomerPrice, mbUseLatestPK, ref ErrorMessage, mainParams.ForCopy);
											if (!oResult.Success)
											{
												Modified = true;
												HasFatalErrors = true;

												using (Mutex mutexFatalErrors = new Mutex(false, "ProcessLineItemAddFatalError"))
												{
													mutexFatalErrors.WaitOne();
													try
													{
														if (FatalErrors == null)
															FatalErrors = new List<string>();
														FatalErrors.Add(ErrorMessage);
													}
													finally
													{
														mutexFatalErrors.ReleaseMutex();
													}
												}

												if (mLineUIProcessor != null)
												{
													mLineUIProcessor.SetLineUIObjectError(mainParams.CurrentIndex, ErrorMessage);
												}

												break;
											}

											oResult.LineModified = true;
										}
										else
										{
											oResult.Success = false;
											oResult.ErrorMessage = Strings.LineIsLocked;
											break;
										}

										// Errors are built from the configurator message. Any
										// error flags the line at the same index in moQuote, the
										// caller's quote rather than the clone, with
										// PKErrorOnProductFilterRules. On failure every message is
										// appended to ErrorMessage, one per text line.
										oResult.UpdateResults.Errors = GetResultErrors(lim, sConvertMessage, oResult.Success);

										if (oResult.UpdateResults.Errors != null && oResult.UpdateResults.Errors.Count > 0)
										{
											moQuote.LineItemMasters[mainParams.CurrentIndex].PKErrorOnProductFilterRules = true;
											if (!oResult.Success)
											{
												foreach (UpdatePKError error in oResult.UpdateResults.Errors)
												{
													oResult.ErrorMessage = oResult.ErrorMessage + error.Message;
													oResult.ErrorMessage = oResult.ErrorMessage + Environment.NewLine;
												}
											}
										}

										// Only successful lines are queued in
										// UpdatedLineItemMasters and repriced.
										if (oResult.Success)
										{
											AfterConfiguratorSuccess(mainParams, oResult, oldLIM, lim);
										}
										break;
									}
									catch (Exception Ex)
									{
										// Any exception from the configurator calls is fatal for
										// the line. The whole exception chain is formatted and
										// added to UpdateResults, then shown on the UI row, or
										// stored in FatalErrors when there is no UI processor.
										oResult.Success = false;
										Modified = true;

										HasFatalErrors = true;

										sConvertMessage = FormatError(Ex);
										oResult.UpdateResults.AddFatalError(sConvertMessage);

										if (mLineUIProcessor != null)
										{
											mLineUIProcessor.SetLineUIObjectError(mainParams.CurrentIndex, sConvertMessage);
										}
										else
										{
											using (Mutex mutexFatalErrors = new Mutex(false, "ProcessLineItemAddFatalError"))
											{
												mutexFatalErrors.WaitOne();
												try
												{
													if (FatalErrors == null)
														FatalErrors = new List<string>();
													FatalErrors.Add(sConvertMessage);
												}
												finally
												{
													mutexFatalErrors.ReleaseMutex();
												}
											}
										}

										break;
									}
								}
								// Reached only for lines a programming point skipped. The pricing
								// summary is still updated from the unchanged line, and the row
								// shows Skipped.
								if (mainParams.CalculateLineDifferences)
								{
									UpdateLineItemsShared.GetCustomerPricingSummary(oldLIM, lim, mainParams.CustomerPricingSummary);
									oResult.UpdateResults.CustomerPricingSummary = mainParams.CustomerPricingSummary;
								}

								if (mLineUIProcessor != null)
									mLineUIProcessor.SetLineUIObjectText(mainParams.CurrentIndex, Strings.Skipped);

								break;
							}
						}
						#endregion
					}
					else
					{
						oResult.ErrorMessage = Strings.NoConfiguratorsFound;
					}
				}
				else
				{
					oResult.ErrorMessage = GetSkipReasonMessage(skipUpdateLineReason, sSkipMessage);

					if (mLineUIProcessor != null)
					{
						mLineUIProcessor.SetLineUIObjectText(mainParams.CurrentIndex, oResult.ErrorMessage);
					}
				}
				#endregion

				#region set the results on the progress bar

				// Rows that already show an error or the brand shortcut text are not overwritten
				// with the update results.
				if (!Modified && mLineUIProcessor != null)
					mLineUIProcessor.SetLineUIObjectResult(mainParams.CurrentIndex, oResult.UpdateResults);

				#endregion
			}
			else
			{
				oResult.ErrorMessage = Strings.NoLIMSeriousError;
			}
			#endregion

			// bFound is false for lines outside the ID filter, lines stopped by a skip rule and
			// lines with no matching configurator, so all of these count as skipped.
			oResult.LineSkipped |= !bFound;

			if (!bFound && mLineUIProcessor != null)
				mLineUIProcessor.SetLineUIObjectText(mainParams.CurrentIndex, Strings.Skipped);

			// The comparison uses the line as it was passed in, before a configurator could
			// replace it. When the skip reason changed, the new reason is stored on the line and
			// the line is queued for the final update unless it is already queued. For example, a
			// line recorded as IsLocked that now has reason None gets None stored.
			bool skipStatusChanged = mainParams.LineItemMaster.LastPKUpdateSkipStatus != oResult.LineSkippedReason;
			mainParams.LineItemMaster = lim;
			if (skipStatusChanged)
				mainParams.LineItemMaster.LastPKUpdateSkipStatus = oResult.LineSkippedReason;

			if (skipStatusChanged && !UpdatedLineItemMasters.Contains(lim))
				AddLineItemMaster(mainParams, lim);

			return oResult;
		}

		/// <summary>
		/// Translate update item skip item to an external skip reason.
		/// </summary>
		/// <param name="reason">Reason.</param>
		/// <returns>PerformUpdatePKSkipReason.</returns>
		PerformUpdatePKSkipReason TranslateSkipUpdateReason(SkipUpdateLineReason reason)
		{
			// Flags are checked in priority order: custom message, canceled, dealer/vendor,
			// locked, past LRD. For example, LineIsLocked combined with LinePastLRD yields
			// IsLocked. A value with none of these flags returns None only when it equals None;
			// any other value throws NotImplementedException.
			if ((reason & SkipUpdateLineReason.CustomSkipUpdateMessageGiven) != 0)
			{
				return PerformUpdatePKSkipReason.CustomSkipUpdateMessageGiven;
			}

			if ((reason & SkipUpdateLineReason.LineIsCanceled) != 0)
			{
				return PerformUpdatePKSkipReason.IsCanceled;
			}

			if ((reason & SkipUpdateLineReason.LineIsDealerVendor) != 0)
			{
				return PerformUpdatePKSkipReason.DealerVendorLine;
			}

			if ((reason & SkipUpdateLineReason.LineIsLocked) != 0)
			{
				return PerformUpdatePKSkipReason.IsLocked;
			}

			if ((reason & SkipUpdateLineReason.LinePastLRD) != 0)
			{
				return PerformUpdatePKSkipReason.PastLRD;
			}

			if ((reason & SkipUpdateLineReason.None) != 0)
			{
				return PerformUpdatePKSkipReason.None;
			}
			else if (reason == SkipUpdateLineReason.None)
			{
				return PerformUpdatePKSkipReason.None;
			}
			throw new NotImplementedException($"Reason type {reason} was not handled; all reason types must be converted here");
		}

		/// <summary>
		/// The priority order here is custom message, dealer/vendor, past LRD, canceled, locked. So
		/// LineIsLocked with LinePastLRD gives the LinePastLRD text while TranslateSkipUpdateReason
		/// gives IsLocked. No recognised flag gives an empty string.
		/// </summary>
		string GetSkipReasonMessage(SkipUpdateLineReason skipReason, string customSkipMessage)
		{
			var reasonMessage = string.Empty;
			if ((skipReason & SkipUpdateLineReason.CustomSkipUpdateMessageGiven) != 0)
			{
				reasonMessage = customSkipMessage;
			}
			else if ((skipReason & SkipUpdateLineReason.LineIsDealerVendor) != 0)
			{
				reasonMessage = Strings.LineIsDealerVendor;
			}
			else if ((skipReason & SkipUpdateLineReason.LinePastLRD) != 0)
			{
				reasonMessage = Strings.LinePastLRD;
			}
			else if ((skipReason & SkipUpdateLineReason.LineIsCanceled) != 0)
			{
				reasonMessage = Strings.LineIsCanceled;
			}
			else if ((skipReason & SkipUpdateLineReason.LineIsLocked) != 0)
			{
				reasonMessage = Strings.LineIsLocked;
			}

			return reasonMessage;
		}

		/// <summary>
		/// Steps after a successful update, in order: queue the line, reprice it, validate
		/// value-add and branch lines through the first Track or Screen configurator, then fill the
		/// result. The integers returned by the validation are passed to the pricing comparisons as
		/// removeList.
		/// </summary>
		void AfterConfiguratorSuccess(ProcessLineItemParams mainParams, ProcessLineItemResult oResult, clsLineItemMaster oldLIM, clsLineItemMaster lim)
		{
			AddLineItemMaster(mainParams, lim);

			RepriceLineAfterConfigurator(mainParams.Quote, lim, moAppObject, mrProgPoints, this.CustomerDiscount, mainParams.UseCustomerListPriceCodes);

			var hasValueAddOrBranch = LineItemMasterHelper.HasValueAddOrBranchLines(lim);
			var removeList = new List<int>();
			if (hasValueAddOrBranch)
			{
				var callConfigValueAddAndBranch = new CallConfigurator(mainParams.Configurators.Find(cs => cs.ConfiguratorType == (int)ConfiguratorTypes.Track || cs.ConfiguratorType == (int)ConfiguratorTypes.Screen),
					moAppObject, mrProgPoints, mainParams.Quote, mainParams.ConfiguratorStructHash);
				removeList.AddRange(callConfigValueAddAndBranch.ValidateValueAddAndBranchLines(ref lim, mainParams.Quote.ClientID));
			}

			FillSuccessfulResult(mainParams, oResult, oldLIM, lim, removeList);
		}

		/// <summary>
		/// Adds the line under its own named mutex, separate from the fatal error lock. A quote
		/// that has an order date or was booked gets the line written back immediately through
		/// EditLineItemMaster; otherwise the write waits for FinishUpdateLines.
		/// </summary>
		void AddLineItemMaster(ProcessLineItemParams mainParams, clsLineItemMaster lim)
		{
			using (var mutex = new Mutex(false, "ProcesLineItemUpdateLineItemMasters"))
			{
				mutex.WaitOne();
				try
				{
					UpdatedLineItemMasters.Add(lim);

					if (mainParams.Quote.OrderDate != DateTime.MinValue || mainParams.Quote.WasBooked)
					{
						mainParams.Quote.EditLineItemMaster(lim);
					}
				}
				finally
				{
					mutex.ReleaseMutex();
				}
			}
		}

		/// <summary>
		/// Reprices a line after the configurator ran, in a fixed order. It fills missing margin
		/// preferences, applies the customer discount, and runs BeforeUpdateMargin. It then updates
		/// margins from the quote, runs AfterUpdateMargin, applies tiered promotions across the
		/// brand, and finally recomputes extended prices. Being static, it uses only its arguments.
		/// </summary>
		public static void RepriceLineAfterConfigurator(clsQuotation quote, clsLineItemMaster lim, clsApplicationObject appObject, AProgrammingPoints programmingPoints, float customerDiscount, bool useCustomerListPriceCodes)
		{
			foreach (clsLineItem lineItem in lim.LineItems)
			{
				// Margin preferences are filled only for line items that lack them, and only when
				// the application has a data access object.
				if (!lineItem.MarginPreferencesSet && appObject.DataAccess != null)
				{
					PricingShared.SetMarginPreferences(quote, lineItem, true, appObject, lim.BrandID);
				}
			}

			// -1 means no discount; any other value, including 0, is applied.
			if (customerDiscount != -1)
			{
				Pricing.UpdatePricing(lim, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
			}

			if (programmingPoints != null)
			{
				// Please refrain from doing any of the following at this programming point:
				// - Changing the customer list price of the line item
				// - Replacing the parts on the line item with different products (conforming products, exploded kits, etc.)
				// - Adjusting the dealer price or any of the margin percentages (manufacturer margin, dealer surcharge, etc.)
				var beforeUpdateMarginParameters = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.AfterWndCalculation, quote, lim, null, appObject);
				programmingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);
			}

			// Checked once before margins are updated, so both later decisions use this snapshot.
			// A line that already has tiered pricing skips UpdateMarginFromQuote and
			// AfterUpdateMargin, and is always repriced by the brand-wide tiered promotion when
			// programming points exist.
			bool hasTheProcessTieredPricingOccured = lim.DoesTieredPricingExist();
			if (!hasTheProcessTieredPricingOccured)
			{
				appObject.UpdateMarginFromQuote(lim, quote, true, useCustomerListPriceCodes);
			}

			if (programmingPoints != null && !hasTheProcessTieredPricingOccured)
			{
				var afterUpdateMarginParameters = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.AfterWndCalculation,
					quote, lim, null, appObject);
				programmingPoints.AfterUpdateMargin(afterUpdateMarginParameters);
			}

			var doesTieredPricingExistParameter = new DoesTieredPricingExistForBrandParameters(quote, lim.BrandID);
			if (programmingPoints != null
				&& (programmingPoints.DoesTieredPricingExistForBrand(doesTieredPricingExistParameter) || hasTheProcessTieredPricingOccured))
			{
				// All lines of the brand returned by GetLineItemMastersToReprice are passed to the
				// tiered promotion together with this line.
				LineItemMasterList linesInBrand = quote.GetLineItemMastersToReprice(lim.BrandID);

				PricingHelper.UpdateMarginWithTieredPromotion(programmingPoints, quote, appObject, useCustomerListPriceCodes, linesInBrand, lim.BrandID, lim);
			}

			// Extended prices are recomputed last so they reflect every price change made above.
			UpdateExtendedPriceStatic(lim);
		}

		/// <summary>
		/// Fills the result for a successful line. Attribute changes read the first line item's
		/// configurator type, so the line must have at least one line item. Pricing, promotion and
		/// customer summaries are computed only when differences are requested and the old line has
		/// an empty MyFavoriteName.
		/// </summary>
		void FillSuccessfulResult(ProcessLineItemParams mainParams, ProcessLineItemResult result, clsLineItemMaster oldLIM, clsLineItemMaster lim, List<int> removeList)
		{
			result.LineModified = true;

			if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.WindowAndDoor && mainParams.CalculateLineDifferences)
			{
				result.UpdateResults.AttributeChanges = UpdatePKBusinessLogic.UpdatePKBusinessLogic.GetAttributeChanges(oldLIM, lim, !mainParams.UseUpdatePKConfiguratorFunction);
			}
			if (mainParams.CalculateLineDifferences && string.IsNullOrEmpty(oldLIM.MyFavoriteName))
			{
				result.UpdateResults.PricingChanges = UpdateLineItemsShared.GetPricingChanges(moAppObject, moQuote, oldLIM, lim, removeList, mrProgPoints);
				result.UpdateResults.PromotionChanges = UpdateLineItemsShared.GetPromotionChanges(oldLIM, lim, true);

				//NOTE: have to pass in old lim and then new lim to protect against 2-step prices modified by parts swap
				//The customer pricing summary for the retail user is written at the line item master and line item level.
				//It was agreed that customer shouldn't be using two-step pricing in the retail quote screen.
				//added the new conditional so the two-step summary applies to admin/designer users with two step access for
				//project comparison.
				//This is a show work issue where two step pricing is not used when doing two things:
				//creating a binder sheet from the project screen (former bug) and
				//comparing projects from the project screen (this bug discovered in testing for the former bug fix.)
				//Changed the conditional to TwoStepUser security instead
				if (moQuote.QuoteType == QuoteTypes.Project && !moAppObject.User.ValidateSecurity("TwoStepUser") && !moAppObject.User.ValidateSecurity("TwoStep"))
					UpdateLineItemsShared.GetTwoStepPricingSummary(oldLIM, lim, removeList, mainParams.CustomerPricingSummary);
				else
					UpdateLineItemsShared.GetCustomerPricingSummary(oldLIM, lim, removeList, mainParams.CustomerPricingSummary);
				// The shared summary object was updated in place by whichever summary ran. The
				// two-step summary runs for project quotes when the user has neither TwoStepUser
				// nor TwoStep security; the customer summary runs otherwise.
				result.UpdateResults.CustomerPricingSummary = mainParams.CustomerPricingSummary;
			}

			// Limitations are always gathered, which may also set HasHardStopLimitations.
			result.UpdateResults.Limitations = GetResultLimitations(lim);
		}

		/// <summary>
		/// This clone is performed so that the background job can do updates without affecting the user's quote object at all
		/// </summary>
		public static clsQuotation CloneQuoteForBackgroundUpdates(clsQuotation original)
		{
			// Clone the updated quote
			var quote = original.SmartClone(false);
			foreach (clsLineItemMaster originalLIM in original)
			{
				// Each line is cloned with its own number and added to the quote copy.
				var line = originalLIM.SmartClone(originalLIM.Number, false, false, false);
				line.LastEngineeringTime = originalLIM.LastEngineeringTime; // Set the last engineering time to ensure that we know if it is engineered or not
				quote.AddLineItemMaster(line);
			}
			return quote;
		}

		/// <summary>
		/// Rebuilds the quote's lines from an XML root holding quotename, projectname, customerpo
		/// and a lineitems element of lineitem children. The header fields are validated first,
		/// then every existing line is removed from moQuote. Each lineitem element is then
		/// converted by the newest window and door configurator, numbered, and added to both the
		/// quote and UpdatedLineItemMasters.
		/// </summary>
		public void ImportLineItems(XDocument xml)
		{
			var importing = xml.Root;

			var sMissingElementsInvalidLength = string.Empty;
			var sMissingElementsNotFound = string.Empty;

			Success = true;
			if (mLineUIProcessor == null || !mLineUIProcessor.IsCanceled())
			{
				#region quote fields
				// A header field is accepted only when present, non-empty and at most 50
				// characters long. Otherwise its label goes into one of two comma-separated lists.
				if (importing.Element("quotename") == null || string.IsNullOrEmpty(importing.Element("quotename").Value))
				{
					sMissingElementsNotFound += "Quote Name";
				}
				else if (importing.Element("quotename").Value.Length > 50)
				{
					sMissingElementsInvalidLength += "Quote Name";
				}
				else
				{
					m_sNewQuoteName = importing.Element("quotename").Value;
				}

				if (importing.Element("projectname") == null || string.IsNullOrEmpty(importing.Element("projectname").Value))
				{
					sMissingElementsNotFound += (sMissingElementsNotFound == string.Empty) ? "Project Name" : ", Project Name";
				}
				else if (importing.Element("projectname").Value.Length > 50)
				{
					sMissingElementsInvalidLength += (sMissingElementsInvalidLength == string.Empty) ? "Project Name" : ", Project Name";
				}
				else
				{
					m_sNewProjectName = importing.Element("projectname").Value;
				}

				if (importing.Element("customerpo") == null || string.IsNullOrEmpty(importing.Element("customerpo").Value))
				{
					sMissingElementsNotFound += (sMissingElementsNotFound == string.Empty) ? "PO Number" : ", PO Number";
				}
				else if (importing.Element("customerpo").Value.Length > 50)
				{
					sMissingElementsInvalidLength += (sMissingElementsInvalidLength == string.Empty) ? "PO Number" : ", PO Number";
				}
				else
				{
					m_sNewPONumber = importing.Element("customerpo").Value;
				}

				if (sMissingElementsNotFound == string.Empty && sMissingElementsInvalidLength == string.Empty)
				{
					if (mLineUIProcessor != null)
						mLineUIProcessor.SetLineUIObjectText(-1, "Import successful.");
				}
				else
				{
					// Both lists are combined into one error text. For example, a missing
					// quotename and a 60-character customerpo give the not-set sentence naming
					// Quote Name followed directly by the length sentence naming PO Number.
					sMissingElementsNotFound = (sMissingElementsNotFound == string.Empty) ? string.Empty : "The following quote fields are not set in the XML: " + sMissingElementsNotFound;
					sMissingElementsNotFound += (sMissingElementsInvalidLength == string.Empty) ? string.Empty : "The following quote fields have more than 50 characters and cannot be set: " + sMissingElementsInvalidLength;
					if (mLineUIProcessor != null)
						mLineUIProcessor.SetLineUIObjectError(-1, sMissingElementsNotFound);
				}
				#endregion
			}
			else
			{
				Success = false;
				Canceled = true;
			}

			CallConfigurator oCallOldParadigm = null;

			// Cancellation is checked again before the destructive step. Past this point moQuote
			// has no lines until the imported ones are added.
			if (mLineUIProcessor == null || !mLineUIProcessor.IsCanceled())
			{
				oCallOldParadigm = CreateCallConfigurator();
				UpdatedLineItemMasters = new LineItemMasterList();
				moQuote.LineItemMasters.Clear();//clears the quote object of all line item masters
			}
			else
			{
				Success = false;
				Canceled = true;
			}

			int LineItemMasterIndex = 0;
			foreach (XElement ele in importing.Element("lineitems").Elements("lineitem"))
			{
				if (mLineUIProcessor == null || !mLineUIProcessor.IsCanceled())
				{
					try
					{
						if (mLineUIProcessor != null)
						{
							mLineUIProcessor.SetLineUIObjectUpdating(LineItemMasterIndex);
						}

						UpdatePKResult result;
						clsLineItemMaster lim = ImportLineItemMaster(moQuote, oCallOldParadigm, ele, out result);

						// Number the imported line item.
						lim.Number = moAppObject.AppConfig.LineItemStartNumber + LineItemMasterIndex * moAppObject.AppConfig.LineNumberSeed;
						UpdatedLineItemMasters.Add(lim);//add the new one
						moQuote.AddLineItemMaster(lim);//add to the quote object
						if (mLineUIProcessor != null)
						{
							mLineUIProcessor.SetLineUIObjectResult(LineItemMasterIndex, result);
						}
						LineItemMasterIndex = LineItemMasterIndex + 1;
					}
					catch (Exception ex)
					{
						HasFatalErrors = true;
						Success = false;
						if (mLineUIProcessor != null)
							mLineUIProcessor.SetLineUIObjectError(LineItemMasterIndex, ex.Message + Environment.NewLine + ex.StackTrace);
						// A failing lineitem element is reported on its row and skipped, but the
						// index still advances. Row indexes and numbering therefore stay aligned
						// with the element order, and the failed line's number is simply not used.
						LineItemMasterIndex = LineItemMasterIndex + 1;
					}
				}
				else
				{
					Success = false;
					Canceled = true;
					return;
				}
			}
		}

		/// <summary>
		/// Converts one lineitem element with the configurator and turns each conversion message
		/// and level into an UpdatePKError. It also collects the line's limitations.
		/// </summary>
		private clsLineItemMaster ImportLineItemMaster(clsQuotation quote, CallConfigurator configurator, XElement lineElem, out UpdatePKResult updateResult)
		{
			updateResult = new UpdatePKResult();
			Dictionary<String, PKConversionErrorLevels> oErrors;
			var lim = configurator.GetLineItemMasterFromXML(lineElem, out oErrors, quote.ClientID);
			foreach (KeyValuePair<String, PKConversionErrorLevels> pair in oErrors)
			{
				updateResult.Errors.Add(new UpdatePKError(pair.Key, pair.Value));
			}
			updateResult.Limitations = this.GetResultLimitations(lim);
			return lim;
		}

		/// <summary>
		/// Formats an exception and its inner exceptions, writing each as message, source and stack
		/// trace on separate lines.
		/// </summary>
		public string FormatError(Exception e)
		{
			int depth = 0;
			return FormatError(e, ref depth);
		}

		private string FormatError(Exception e, ref int Depth)
		{
			StringBuilder retVal = new StringBuilder();
			// At most five exceptions of the chain are written. With a chain of seven, Depth
			// reaches 5 after the fifth and the last two are omitted. A null exception yields an
			// empty string.
			if (e != null && Depth < 5)
			{
				retVal.Append(e.Message);
				retVal.Append(Environment.NewLine);
				retVal.Append(e.Source);
				retVal.Append(Environment.NewLine);
				retVal.Append(e.StackTrace);
				retVal.Append(Environment.NewLine);
				Depth = Depth + 1;
				retVal.Append(FormatError(e.InnerException, ref Depth));
			}
			return retVal.ToString();
		}

		public void UpdateExtendedPrice(clsLineItemMaster lim)
		{
			UpdateExtendedPriceStatic(lim);
		}

		static private void UpdateExtendedPriceStatic(clsLineItemMaster lim)
		{
			// Only the line's direct line items are visited; nested line items are not. For
			// example, quantity 3 with dealer price 120 gives a DealerExtendedPrice of 360. A null
			// line or one without line items is left unchanged.
			if (lim == null || lim.LineItems.Count == 0)
				return;

			for (var i = 0; i < lim.LineItems.Count; i++)
			{
				var line = (clsLineItem)lim.LineItems[i];
				line.DealerExtendedPrice = line.Quantity * line.DealerPrice;
				line.CustomerExtendedPrice = line.Quantity * line.CustomerPrice;
				line.ManufacturerExtendedPrice = line.Quantity * line.ManufacturerPrice;
				line.TwoStepExtendedPrice = line.Quantity * line.TwoStepPrice;
			}
		}

		void UpdateLIIDs(clsLineItem li)
		{
			// Gives the item a new Guid and recurses into every nested line item, so the whole
			// tree gets fresh IDs.
			li.LineItemID = System.Guid.NewGuid();
			foreach (clsLineItem myLi in li.LineItems)
			{
				UpdateLIIDs(myLi);
			}
		}

		#region line scan methods

		/// <summary>
		/// This is for use on the quote screen when the quote information needs to be updated once per change
		/// </summary>
		public void Finish()
		{
			// Only the import flow copies header values, and only the ones import accepted. A null
			// value keeps the quote's existing name, project name or PO number.
			if (mbForImport)
			{
				moQuote.QuotationName = m_sNewQuoteName == null ? moQuote.QuotationName : m_sNewQuoteName;
				moQuote.ProjectName = m_sNewProjectName == null ? moQuote.ProjectName : m_sNewProjectName;
				moQuote.DealerPONumber = m_sNewPONumber == null ? moQuote.DealerPONumber : m_sNewPONumber;
			}
			FinishUpdateLines(moQuote, UpdatedLineItemMasters, moAppObject, CustomerDiscount, mrProgPoints);
		}

		public static void FinishUpdateLines(clsQuotation quote, LineItemMasterList updatedLineItemMasters, clsApplicationObject appObject, float customerDiscount, AProgrammingPoints programmingPoints)
		{
			// Commits the queued lines into the quote first, then applies quote-wide cleanup and
			// repricing.
			foreach (clsLineItemMaster eachLim in updatedLineItemMasters)
			{
				quote.EditLineItemMaster(eachLim);
			}

			// When dates are enabled for product groups and groups like variable grilles are added which are not product groups and 
			// the quote hasn't been booked and hasn't received a first order date, then remove them.
			// They will be added as necessary when the dated product groups are walked through the configurator.
			if (appObject.AppConfig.UseProductGroupDates && !quote.WasBooked && quote.FirstOrderDate == DateTime.MinValue)
			{
				// Lines are collected before deletion so the quote is not modified while it is
				// being enumerated.
				List<clsLineItemMaster> removeList = new List<clsLineItemMaster>();
				foreach (clsLineItemMaster lim in quote)
				{
					if (lim.UseablePermission == UseablePermissions.PromptUseable ||
						lim.UseablePermission == UseablePermissions.RestrictedUseable ||
						lim.UseablePermission == UseablePermissions.NotUseable)
					{
						removeList.Add(lim);
					}
				}
				foreach (clsLineItemMaster lim in removeList)
				{
					quote.DeleteLineItemMaster(lim);
				}
			}

			// #94104: Event "Applied_Limit_Check" is not fired by our web application UI Quick Quote
			// This fixes the ticket by fixing the actual code and allows everyone else to have the $0.00 line removed as well when appropriate (no confirguration was walked and the user aborted).
			if (clsQuotation.UniqueMinorLineNumber && quote.FirstOrderDate == DateTime.MinValue && !quote.WasBooked)
			{
				quote.LineItemMasters.ResetMinorLineNumbers();  // Reset the MinorLineNumbers on the quote's line items.
			}

			// Quote-level pricing is updated last, after lines have been edited and any have been
			// removed.
			PricingHelper.UpdateQuoteAfterLineChanges(quote, customerDiscount, appObject, programmingPoints);
		}

		private bool ExistPKChangesForBrand(int BrandID, int PKVersion, PKBrandDependenciesList PKDependencies)
		{
			// Returns true when the brand may have PK changes newer than the given version, and
			// assumes changes when there is no dependency list. Otherwise it takes the highest
			// PKVersion among dependencies listing the brand. With versions 12 and 15, a line on
			// 14 gives true (15 > 14) and a line on 15 gives false. If no dependency lists the
			// brand, the result stays true. With catalog version filtering enabled, the brand's
			// latest version decides instead, and any difference counts.
			if (PKDependencies == null)
				return true;

			bool PKRequired = true;
			int BrandVersion = 0;
			List<PKBrandDependencies> BrandDependencies = PKDependencies.FindAll(pk => pk.Brands.Contains(BrandID));
			foreach (PKBrandDependencies BrandDependency in BrandDependencies)
			{
				if (BrandDependency.PKVersion > BrandVersion)
					BrandVersion = BrandDependency.PKVersion;
			}
			if (BrandVersion > 0)
				PKRequired = BrandVersion > PKVersion;

			// On new Network, we need to get the latest version depending on Catalog Versioning rules.
			if (moAppObject.DataAccess.CatalogVersionFilteringRulesEnabled)
			{
				BrandVersion = moAppObject.GetLatestVersionForBrand(BrandID, moQuote.ClientID);
				PKRequired = BrandVersion != PKVersion;
			}

			return PKRequired;
		}

		private bool ExistPKChangesForBrand(clsLineItemMaster lim, PKBrandDependenciesList dependencies)
		{
			// ORs the checks for the assessment configuration and the line's own configuration. If
			// the assessment already shows changes, the second check is not run; a line with
			// neither configuration yields false.
			bool existPKChanges = false;

			if (lim.TouchQuote.HasAssessmentUnitConfiguration())
			{
				existPKChanges = existPKChanges || ExistPKChangesForBrand(lim.TouchQuote.AssessmentBrandID, lim.TouchQuote.AssessmentProductKnowledgeVer, dependencies);
			}

			if (!lim.HasAssessmentWithoutConfiguration())
			{
				existPKChanges = existPKChanges || ExistPKChangesForBrand(lim.BrandID, lim.ProductKnowledgeVer, dependencies);
			}

			return existPKChanges;
		}

		#endregion

		#region Import methods

		private CallConfigurator CreateCallConfigurator()
		{
			// First find the window and door configurator.
			Guid configuratorId = moAppObject.DataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor);

			// Second, get the newest version of the window door configurator.
			ConfiguratorStruct version = moAppObject.DataAccess.GetNewestVersion(configuratorId);
			if (version == null) throw new Exception("The latest window and door configurator version could not be determined.");

			Hashtable configuratorHash = new Hashtable();
			configuratorHash.Add(configuratorId, version);

			CallConfigurator retVal = new CallConfigurator(version, moAppObject, mrProgPoints, moQuote, configuratorHash);
			retVal.DataAccessMode = ConfiguratorDataAccessModes.Local;
			return retVal;
		}

		private List<UpdatePKError> GetResultErrors(clsLineItemMaster lim, String errorXML, bool success)
		{
			// Builds the line's error list. When product group dates are used on an unbooked quote
			// with no first order date and the line is only prompt-useable, the programming point
			// may supply a usability message for the shared error builder. Any FatalError level
			// also sets HasFatalErrors.
			List<UpdatePKError> retVal = new List<UpdatePKError>();

			// Perform this check only if we are dated.
			string usabilityError = string.Empty;
			if (moAppObject.AppConfig.UseProductGroupDates && !moQuote.WasBooked && moQuote.FirstOrderDate == DateTime.MinValue &&
				lim.UseablePermission == UseablePermissions.PromptUseable)
			{
				OverrideProductGroupFailMessageParamInfo programmingPoint = new OverrideProductGroupFailMessageParamInfo(Strings.NotValidForProductGroup, lim);
				if (mrProgPoints.OverrideProductGroupFailMessage(programmingPoint))
				{
					usabilityError = programmingPoint.Message;
				}
			}

			retVal = UpdatePKBusinessLogic.UpdatePKBusinessLogic.GetResultErrors(lim, errorXML, success, moAppObject.AppConfig, moQuote, usabilityError);

			if (retVal.Any(error => error.ErrorLevel == PKConversionErrorLevels.FatalError))
			{
				HasFatalErrors = true;
			}

			return retVal;
		}

		///    <summary>
		///    Gets a list of limitations.
		///    </summary>
		///    <param name="lim"></param>
		///    <returns></returns>
		public List<LimitationForUpdatePK> GetResultLimitations(clsLineItemMaster lim)
		{
			var limitations = new List<LimitationForUpdatePK>();
			// Each line item's Limitations text is deserialized, and all entries are returned in
			// line order. A non-Information limitation on a line item that is not a special order
			// unit sets HasHardStopLimitations, which this method never clears.
			foreach (clsLineItem li in lim)
			{
				var serializedLimitations = li.Limitations;
				if (!string.IsNullOrEmpty(serializedLimitations))
				{
					foreach (var limitation in LimitationForUpdatePK.LoadSerialization(serializedLimitations))
					{
						limitations.Add(limitation);
						if (!li.SpecialOrderUnit && limitation.LimitationLevel != LimitationLevels.Information)
						{
							HasHardStopLimitations = true;
						}
					}
				}
			}
			return limitations;
		}
		#endregion
	}
}
