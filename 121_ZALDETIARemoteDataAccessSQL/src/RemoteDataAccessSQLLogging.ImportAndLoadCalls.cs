/*
 * Wraps data-access calls for versions, warranties, workflows, client groupings, imports, filter
 * rules, line items and quotes so that each one runs inside a LogMethod scope before it reaches
 * the wrapped m_oRemoteDataAccessSQL object. Every method builds a LogMethod from that object's
 * MachineID, UserID and ConnectionString plus a label matching the method name. It then calls the
 * same-named member on m_oRemoteDataAccessSQL with its arguments unchanged and returns that result
 * as is. Because the LogMethod sits in a using block, it is disposed when the inner call returns
 * or throws. No method here calls another or depends on one being called first.
 */
using ZALDETIA.DealerIntegration.Framework;
using System;
using System.Collections.Generic;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using System.Net.Http;
using System.Data.SqlClient;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.RemoteDataAccessSQL;
using System.Runtime.Caching;
using ResourceSchedulingClassLibrary;
using MindFusion.Scheduling;

namespace ZALDETIA.RemoteDataAccessSQL
{
	internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
	{
		/// <summary>
		/// The LogMethod is created before the delegated call, so the three identity values are
		/// read from the wrapped object at the moment of each call. The return expression inside
		/// the using block is evaluated first, and only then is the LogMethod disposed.
		/// </summary>
		public override ConfiguratorStruct GetVersionInfo(System.Guid VersionID, ConfiguratorClasses ClassToLoad)
		{
			// If constructing LogMethod throws, the wrapped GetVersionInfo is never reached. If
			// the wrapped call throws, the using block still disposes the LogMethod before the
			// exception leaves this method.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVersionInfo"))
			{
				return m_oRemoteDataAccessSQL.GetVersionInfo(VersionID, ClassToLoad);
			}
		}

		/// <summary>
		/// The two-argument overload forwards to the wrapped two-argument overload, not to the
		/// three-argument one, so how archived and purged versions are treated here is left to the
		/// wrapped object.
		/// </summary>
		public override List<int> GetVersionsByBrand(int BrandID, VersionType RuleType)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVersionsByBrand"))
			{
				return m_oRemoteDataAccessSQL.GetVersionsByBrand(BrandID, RuleType);
			}
		}

		/// <summary>
		/// Both GetVersionsByBrand overloads pass the same label to LogMethod, so the label alone
		/// does not show which overload ran. This form additionally forwards
		/// IncludeArchivedAndPurged.
		/// </summary>
		public override List<int> GetVersionsByBrand(int BrandID, VersionType RuleType, bool IncludeArchivedAndPurged)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVersionsByBrand"))
			{
				return m_oRemoteDataAccessSQL.GetVersionsByBrand(BrandID, RuleType, IncludeArchivedAndPurged);
			}
		}

		/// <summary>
		/// How a missing warranty is reported is whatever the wrapped GetWarranty does; this
		/// wrapper adds no null check or default.
		/// </summary>
		public override Warranty GetWarranty(int WarrantyID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWarranty"))
			{
				return m_oRemoteDataAccessSQL.GetWarranty(WarrantyID);
			}
		}

		public override WarrantyLength GetWarrantyLength(int WarrantyLengthID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWarrantyLength"))
			{
				return m_oRemoteDataAccessSQL.GetWarrantyLength(WarrantyLengthID);
			}
		}

		/// <summary>
		/// This overload shares the GetWarrantyLength label with the ID-only overload. WarrantyDate
		/// is forwarded unchanged, including any time-of-day part it carries.
		/// </summary>
		public override WarrantyLength GetWarrantyLength(int WarrantyID, System.DateTime WarrantyDate)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWarrantyLength"))
			{
				return m_oRemoteDataAccessSQL.GetWarrantyLength(WarrantyID, WarrantyDate);
			}
		}

		public override WarrantyLengthList GetWarrantyLengthsForWarranty(int WarrantyID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWarrantyLengthsForWarranty"))
			{
				return m_oRemoteDataAccessSQL.GetWarrantyLengthsForWarranty(WarrantyID);
			}
		}

		/// <summary>
		/// The LogMethod scope is built from the wrapped object's own ConnectionString, not from
		/// paradigmPlusUserConnectionString. That argument is only forwarded to the wrapped call.
		/// </summary>
		public override string GetWBCProductTypes(string paradigmPlusUserConnectionString, int WBCProductType)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWBCProductTypes"))
			{
				return m_oRemoteDataAccessSQL.GetWBCProductTypes(paradigmPlusUserConnectionString, WBCProductType);
			}
		}
		
		 /// <summary>
		 /// gClientID goes through as given. The bool answer is entirely the wrapped method's.
		 /// </summary>
		 public override bool GetWhetherClientAssociatedWithInstaller(System.Guid gClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWhetherClientAssociatedWithInstaller"))
			{
				return m_oRemoteDataAccessSQL.GetWhetherClientAssociatedWithInstaller(gClientID);
			}
		}

		public override Workflow GetWorkflow(int workflowID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWorkflow"))
			{
				return m_oRemoteDataAccessSQL.GetWorkflow(workflowID);
			}
		}

		public override WorkflowGroup GetWorkflowGroup(int groupID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWorkflowGroup"))
			{
				return m_oRemoteDataAccessSQL.GetWorkflowGroup(groupID);
			}
		}

		/// <summary>
		/// This wrapper makes no copy of the returned list; the caller receives the same reference
		/// the wrapped method returned.
		/// </summary>
		public override System.Collections.Generic.List<System.DateTime> GetWorkflowUnavailableDates(int licenseID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetWorkflowUnavailableDates"))
			{
				return m_oRemoteDataAccessSQL.GetWorkflowUnavailableDates(licenseID);
			}
		}

		public override bool HasActiveClientGroupings()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "HasActiveClientGroupings"))
			{
				return m_oRemoteDataAccessSQL.HasActiveClientGroupings();
			}
		}

		/// <summary>
		/// Both the nullable DefaultValue and the nullable result pass straight through. A null
		/// default is forwarded as null, not replaced.
		/// </summary>
		public override int? GetLockPricesForXDaysFromQuoteCreation(System.Guid ClientID, int? DefaultValue)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLockPricesForXDaysFromQuoteCreation"))
			{
				return m_oRemoteDataAccessSQL.GetLockPricesForXDaysFromQuoteCreation(ClientID, DefaultValue);
			}
		}

		/// <summary>
		/// DefaultValue is a non-nullable DateTime, so a caller must always supply one. The wrapper
		/// forwards it without inspecting it.
		/// </summary>
		public override System.DateTime GetPriceLockClearDate(System.Guid ClientID, System.DateTime DefaultValue)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPriceLockClearDate"))
			{
				return m_oRemoteDataAccessSQL.GetPriceLockClearDate(ClientID, DefaultValue);
			}
		}

        /// <summary>
        /// deferredConversion is passed as is, with no null check here, so null handling belongs to
        /// the wrapped method.
        /// </summary>
        public override bool HasDeferredConversionCompleted(DeferredConversion deferredConversion)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "HasDeferredConversionCompleted"))
            {
                return m_oRemoteDataAccessSQL.HasDeferredConversionCompleted(deferredConversion);
            }
        }

        public override bool HasShippingDay(System.Guid ShippingID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "HasShippingDay"))
			{
				return m_oRemoteDataAccessSQL.HasShippingDay(ShippingID);
			}
		}

		/// <summary>
		/// The int result of the wrapped import is returned unchanged. Version and isImportFromFTP
		/// affect only the wrapped call, not the LogMethod scope.
		/// </summary>
		public override int ImportClientDistributor(string backendName, int Version, bool isImportFromFTP)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ImportClientDistributor"))
			{
				return m_oRemoteDataAccessSQL.ImportClientDistributor(backendName, Version, isImportFromFTP);
			}
		}

        /// <summary>
        /// searchOnly is forwarded along with the records and the distributor ID. The returned int
        /// array is the wrapped method's own array, not a copy.
        /// </summary>
        public override int[] ImportClientGroupingHierarchies(ClientGroupingHierarchyList recordsToImport, int distributorID, bool searchOnly)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ImportClientGroupingHierarchies"))
			{
				return m_oRemoteDataAccessSQL.ImportClientGroupingHierarchies(recordsToImport, distributorID, searchOnly);
			}
		}

        /// <summary>
        /// The change-details object is forwarded together with updateTimestamps. Neither is read
        /// here, so whether timestamps change depends only on the wrapped call.
        /// </summary>
        public override System.Guid[] ImportClientGroupings(ClientGroupingForAdminList recordsToImport, int distributorID, bool updateTimestamps, ClientGroupingChangeUserDetails oClientGroupingChangeUserDetails)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ImportClientGroupings"))
			{
				return m_oRemoteDataAccessSQL.ImportClientGroupings(recordsToImport, distributorID, updateTimestamps, oClientGroupingChangeUserDetails);
			}
		}

        /// <summary>
        /// The second parameter has the same name as its type, ClientGroupingVersion. Inside this
        /// method the name refers to the parameter, which is what gets forwarded.
        /// </summary>
        public override int ImportClientGroupingVersion(System.Guid ClientGroupID, ClientGroupingVersion ClientGroupingVersion)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ImportClientGroupingVersion"))
			{
				return m_oRemoteDataAccessSQL.ImportClientGroupingVersion(ClientGroupID, ClientGroupingVersion);
			}
		}

        /// <summary>
        /// ImportClients has the same argument shape as ImportClientGroupingHierarchies but returns
        /// Guid identifiers instead of ints.
        /// </summary>
        public override System.Guid[] ImportClients(ClientsList recordsToImport, int distributorID, bool searchOnly)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ImportClients"))
			{
				return m_oRemoteDataAccessSQL.ImportClients(recordsToImport, distributorID, searchOnly);
			}
		}

		/// <summary>
		/// This is a void method, so the LogMethod scope brackets only the wrapped delete and
		/// nothing is returned.
		/// </summary>
		public override void InstallationCategoriesDelete(InstallationCategoryList deletedCategories)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "InstallationCategoriesDelete"))
			{
				m_oRemoteDataAccessSQL.InstallationCategoriesDelete(deletedCategories);
			}
		}

		/// <summary>
		/// The client grouping ID is forwarded unchanged, and the wrapped method's bool is returned
		/// directly.
		/// </summary>
		public override bool IsClientGroupingUsedForBrandFiltering(System.Guid clientGroupingID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsClientGroupingUsedForBrandFiltering"))
			{
				return m_oRemoteDataAccessSQL.IsClientGroupingUsedForBrandFiltering(clientGroupingID);
			}
		}

		/// <summary>
		/// The credit-hold answer comes solely from the wrapped call. This wrapper neither caches
		/// nor alters it.
		/// </summary>
		public override bool IsClientOnCreditHold(System.Guid clientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsClientOnCreditHold"))
			{
				return m_oRemoteDataAccessSQL.IsClientOnCreditHold(clientID);
			}
		}

		/// <summary>
		/// userID and favoriteName are forwarded in the order received. Any case or whitespace
		/// handling of the name belongs to the wrapped method.
		/// </summary>
		public override bool IsFavoriteNameUnique(System.Guid userID, string favoriteName)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsFavoriteNameUnique"))
			{
				return m_oRemoteDataAccessSQL.IsFavoriteNameUnique(userID, favoriteName);
			}
		}

		/// <summary>
		/// No arguments are taken, so the identity values and the label are the only inputs handed
		/// to LogMethod for this call.
		/// </summary>
		public override bool IsCalnovioEnvironment()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsCalnovioEnvironment"))
			{
				return m_oRemoteDataAccessSQL.IsCalnovioEnvironment();
			}
		}

		/// <summary>
		/// HeaderName is forwarded without trimming or a null check.
		/// </summary>
		public override bool IsQuotePrintHeaderExist(string HeaderName)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsQuotePrintHeaderExist"))
			{
				return m_oRemoteDataAccessSQL.IsQuotePrintHeaderExist(HeaderName);
			}
		}

		public override bool IsQuoteVerificationRequiredForClient(System.Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsQuoteVerificationRequiredForClient"))
			{
				return m_oRemoteDataAccessSQL.IsQuoteVerificationRequiredForClient(ClientID);
			}
		}

		/// <summary>
		/// The table name is forwarded as a plain string. The bool result is returned unchanged.
		/// </summary>
		public override bool IsTableNeedExport(string Table)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsTableNeedExport"))
			{
				return m_oRemoteDataAccessSQL.IsTableNeedExport(Table);
			}
		}

		/// <summary>
		/// CreditMemoTypeID is forwarded without inspection, and the wrapped bool is returned.
		/// </summary>
		public override bool IsUsedCreditMemoType(System.Guid CreditMemoTypeID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "IsUsedCreditMemoType"))
			{
				return m_oRemoteDataAccessSQL.IsUsedCreditMemoType(CreditMemoTypeID);
			}
		}

		/// <summary>
		/// The wrapped existence check decides the result; this wrapper does not consult any other
		/// method for it.
		/// </summary>
		public override bool LineItemMasterExists(System.Guid lineItemMasterID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LineItemMasterExists"))
			{
				return m_oRemoteDataAccessSQL.LineItemMasterExists(lineItemMasterID);
			}
		}

		/// <summary>
		/// QuoteID comes first and LineItemMasterID second, matching the wrapped signature.
		/// </summary>
		public override bool LinesNeedEngineering(System.Guid QuoteID, System.Guid LineItemMasterID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LinesNeedEngineering"))
			{
				return m_oRemoteDataAccessSQL.LinesNeedEngineering(QuoteID, LineItemMasterID);
			}
		}

		/// <summary>
		/// The dictionaries from the two LoadAll methods come straight from the wrapped object.
		/// This one is keyed by int; the shipping-calendar one is keyed by Guid.
		/// </summary>
		public override System.Collections.Generic.Dictionary<int, string> LoadAllManufacturingBranches()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadAllManufacturingBranches"))
			{
				return m_oRemoteDataAccessSQL.LoadAllManufacturingBranches();
			}
		}

		public override System.Collections.Generic.Dictionary<System.Guid, string> LoadAllShippingCalendars()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadAllShippingCalendars"))
			{
				return m_oRemoteDataAccessSQL.LoadAllShippingCalendars();
			}
		}

        /// <summary>
        /// The contact list and date range are forwarded unchanged, and userContext is passed as a
        /// plain int. This wrapper does not check that dtStartDate precedes dtEndDate.
        /// </summary>
        public override List<AppointmentObject> LoadAppointmentsForContacts(List<Contact> alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadAppointmentsForContacts"))
			{
				return m_oRemoteDataAccessSQL.LoadAppointmentsForContacts(alUsers, dtStartDate, dtEndDate, userContext);
			}
		}

		/// <summary>
		/// AllClients is forwarded together with RuleID, and the rule object returned is the
		/// wrapped method's result.
		/// </summary>
		public override VersionFilterRule LoadBrandVersionFilterRule(int RuleID, bool AllClients)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadBrandVersionFilterRule"))
			{
				return m_oRemoteDataAccessSQL.LoadBrandVersionFilterRule(RuleID, AllClients);
			}
		}

        /// <summary>
        /// Brand and rule type go through unchanged. The returned list reference is not copied.
        /// </summary>
        public override List<VersionFilterRuleForAdmin> LoadBrandVersionFilterRulesForBrand(int BrandID, VersionType RuleType)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadBrandVersionFilterRulesForBrand"))
			{
				return m_oRemoteDataAccessSQL.LoadBrandVersionFilterRulesForBrand(BrandID, RuleType);
			}
		}

        /// <summary>
        /// ClientID is nullable, so a null client reaches the wrapped call unchanged, together with
        /// the search type and the inactive-rule flag.
        /// </summary>
        public override List<VersionFilterRuleForStoreView> LoadBrandVersionFilterRulesForClient(CatalogVersionFilterRulesSearchType eType, System.Nullable<System.Guid> ClientID, bool bIncludeInactiveRule)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadBrandVersionFilterRulesForClient"))
			{
				return m_oRemoteDataAccessSQL.LoadBrandVersionFilterRulesForClient(eType, ClientID, bIncludeInactiveRule);
			}
		}

		/// <summary>
		/// The rule details come back as a single string exactly as the wrapped method produced it.
		/// </summary>
		public override string LoadBrandVersionRuleDetails(int RuleID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadBrandVersionRuleDetails"))
			{
				return m_oRemoteDataAccessSQL.LoadBrandVersionRuleDetails(RuleID);
			}
		}

        /// <summary>
        /// The return type is written with its full namespace,
        /// ZALDETIA.CommonLibrary.VersionRuleHistory, which fixes which VersionRuleHistory type is
        /// meant among the imported namespaces.
        /// </summary>
        public override List<ZALDETIA.CommonLibrary.VersionRuleHistory> LoadBrandVersionRuleHistory(int RuleID, bool IncludeInactiveRules, VersionType RuleType)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadBrandVersionRuleHistory"))
			{
				return m_oRemoteDataAccessSQL.LoadBrandVersionRuleHistory(RuleID, IncludeInactiveRules, RuleType);
			}
		}

		/// <summary>
		/// This has the same shape as LoadBrandVersionFilterRule, but for centralized product
		/// filter rules; RuleID and AllClients are forwarded as given.
		/// </summary>
		public override CentralizedProductFilterRule LoadCentralizedProductFilterRule(int RuleID, bool AllClients)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadCentralizedProductFilterRule"))
			{
				return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRule(RuleID, AllClients);
			}
		}

		/// <summary>
		/// A single rule set is returned for the brand, as produced by the wrapped call.
		/// </summary>
		public override CentralizedProductFilterRuleSet LoadCentralizedProductFilterRuleSetForBrand(int BrandID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadCentralizedProductFilterRuleSetForBrand"))
			{
				return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRuleSetForBrand(BrandID);
			}
		}

		/// <summary>
		/// The return type is written with a fully qualified generic List, but it is the same List
		/// the using directives already import.
		/// </summary>
		public override System.Collections.Generic.List<CentralizedProductFilterRuleForAdmin> LoadCentralizedProductFilterRulesForBrand(int BrandID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadCentralizedProductFilterRulesForBrand"))
			{
				return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRulesForBrand(BrandID);
			}
		}

        /// <summary>
        /// The argument order differs from LoadBrandVersionFilterRulesForClient: here ClientID
        /// comes first and the search type second, matching the wrapped signature.
        /// </summary>
        public override List<CentralizedProductFilterRuleForStoreView> LoadCentralizedProductFilterRulesForClient(System.Nullable<System.Guid> ClientID, CentralizedProductFilterRulesSearchType SearchType)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadCentralizedProductFilterRulesForClient"))
			{
				return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRulesForClient(ClientID, SearchType);
			}
		}

		/// <summary>
		/// clientID and brandID are nullable and clientGroupings is an object list; all three are
		/// passed through untouched.
		/// </summary>
		public override CentralizedProductFilterRuleSets LoadCentralizedProductFilterSets(System.Nullable<System.Guid> clientID, ClientGroupingList clientGroupings, System.Nullable<int> brandID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadCentralizedProductFilterSets"))
			{
				return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterSets(clientID, clientGroupings, brandID);
			}
		}

		/// <summary>
		/// The parent and child IDs are forwarded in the order received, parent first.
		/// </summary>
		public override QuoteRelationShip LoadChildQuote(System.Guid ParentQuoteID, System.Guid ChildQuoteID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadChildQuote"))
			{
				return m_oRemoteDataAccessSQL.LoadChildQuote(ParentQuoteID, ChildQuoteID);
			}
		}

		/// <summary>
		/// This returns the relationship list for the quote's children; LoadParentQuotes below is
		/// its counterpart for parents.
		/// </summary>
		public override QuoteRelationShipList LoadChildQuotes(System.Guid QuoteID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadChildQuotes"))
			{
				return m_oRemoteDataAccessSQL.LoadChildQuotes(QuoteID);
			}
		}

		/// <summary>
		/// Void and parameterless, so the only effect visible here is the wrapped call itself,
		/// inside the LogMethod scope.
		/// </summary>
		public override void LoadDiscountsTranslations()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadDiscountsTranslations"))
			{
				m_oRemoteDataAccessSQL.LoadDiscountsTranslations();
			}
		}

		/// <summary>
		/// lineItemID is forwarded unchanged, and the EDI string is returned exactly as the wrapped
		/// method gives it.
		/// </summary>
		public override string LoadEDIString(System.Guid lineItemID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadEDIString"))
			{
				return m_oRemoteDataAccessSQL.LoadEDIString(lineItemID);
			}
		}

		/// <summary>
		/// ParadigmGuid is passed by ref through to the wrapped method, so a value that method
		/// writes reaches the caller's variable directly.
		/// </summary>
		public override void LoadEnvironmentInfo(ref System.Guid ParadigmGuid)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadEnvironmentInfo"))
			{
				m_oRemoteDataAccessSQL.LoadEnvironmentInfo(ref ParadigmGuid);
			}
		}

		/// <summary>
		/// quote is forwarded by ref, so if the wrapped method assigns a different StandardQuote,
		/// the caller's variable sees it. The bool result is returned as given.
		/// </summary>
		public override bool LoadIntegrationQuoteInfo(ref StandardQuote quote, object additionalSettings)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadIntegrationQuoteInfo"))
			{
				return m_oRemoteDataAccessSQL.LoadIntegrationQuoteInfo(ref quote, additionalSettings);
			}
		}

		/// <summary>
		/// This overload uses the same label as the two-argument one. includePendingQuotes is the
		/// only extra argument, and it is forwarded as is.
		/// </summary>
		public override bool LoadIntegrationQuoteInfo(ref StandardQuote quote, object additionalSettings, bool includePendingQuotes)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadIntegrationQuoteInfo"))
			{
				return m_oRemoteDataAccessSQL.LoadIntegrationQuoteInfo(ref quote, additionalSettings, includePendingQuotes);
			}
		}

		/// <summary>
		/// quoteRowSchemaVersion is not read here; it is passed to the wrapped LoadLineItem
		/// together with the line item ID.
		/// </summary>
		public override clsLineItem LoadLineItem(System.Guid lineItemId, QuoteRowSchemaVersions quoteRowSchemaVersion)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadLineItem"))
			{
				return m_oRemoteDataAccessSQL.LoadLineItem(lineItemId, quoteRowSchemaVersion);
			}
		}

		/// <summary>
		/// majorNumber and minorNumber are forwarded as given, with no check on their values in
		/// this wrapper.
		/// </summary>
		public override HistoryEntryList LoadLineItemHistory(System.Guid QuoteID, int majorNumber, int minorNumber)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadLineItemHistory"))
			{
				return m_oRemoteDataAccessSQL.LoadLineItemHistory(QuoteID, majorNumber, minorNumber);
			}
		}

		/// <summary>
		/// The three LoadLineItemMaster overloads share one label. They differ only in the extra
		/// argument forwarded: none, a quote ID, or LineLoadingOptions.
		/// </summary>
		public override clsLineItemMaster LoadLineItemMaster(System.Guid lineItemMasterId)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadLineItemMaster"))
			{
				return m_oRemoteDataAccessSQL.LoadLineItemMaster(lineItemMasterId);
			}
		}

		/// <summary>
		/// The quote ID is forwarded second, after the line item master ID, matching the wrapped
		/// overload.
		/// </summary>
		public override clsLineItemMaster LoadLineItemMaster(System.Guid lineItemMasterId, System.Guid QuoteID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadLineItemMaster"))
			{
				return m_oRemoteDataAccessSQL.LoadLineItemMaster(lineItemMasterId, QuoteID);
			}
		}

		/// <summary>
		/// loadingOptions is forwarded untouched, so whatever it controls is applied by the wrapped
		/// method, not here.
		/// </summary>
		public override clsLineItemMaster LoadLineItemMaster(System.Guid lineItemMasterId, LineLoadingOptions loadingOptions)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadLineItemMaster"))
			{
				return m_oRemoteDataAccessSQL.LoadLineItemMaster(lineItemMasterId, loadingOptions);
			}
		}

		/// <summary>
		/// Unlike LoadLineItemHistory, only a major number is taken and forwarded.
		/// </summary>
		public override HistoryEntryList LoadLineItemMasterHistory(System.Guid quoteID, int majorNumber)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadLineItemMasterHistory"))
			{
				return m_oRemoteDataAccessSQL.LoadLineItemMasterHistory(quoteID, majorNumber);
			}
		}

		/// <summary>
		/// pplusConn is handed to the wrapped call as is. This wrapper neither opens nor disposes
		/// it, and the LogMethod scope uses the wrapped object's ConnectionString rather than this
		/// connection.
		/// </summary>
		public override ChargeList LoadLineLevelInstallationCharges(System.Guid lineItemId, SqlConnection pplusConn)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadLineLevelInstallationCharges"))
			{
				return m_oRemoteDataAccessSQL.LoadLineLevelInstallationCharges(lineItemId, pplusConn);
			}
		}

		/// <summary>
		/// This mirrors LoadChildQuotes for the parent side and returns the same list type.
		/// </summary>
		public override QuoteRelationShipList LoadParentQuotes(System.Guid QuoteID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadParentQuotes"))
			{
				return m_oRemoteDataAccessSQL.LoadParentQuotes(QuoteID);
			}
		}

		/// <summary>
		/// brandID is forwarded unchanged, and the overlay rule list is returned without copying.
		/// </summary>
		public override List<ImageOverlayTreeNode> LoadProductTreeOverlayImageRules(int brandID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadProductTreeOverlayImageRules"))
			{
				return m_oRemoteDataAccessSQL.LoadProductTreeOverlayImageRules(brandID);
			}
		}

        /// <summary>
        /// projectID is forwarded as an int, and the ProjectData result is returned directly.
        /// </summary>
        public override ProjectData LoadProject(int projectID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadProject"))
			{
				return m_oRemoteDataAccessSQL.LoadProject(projectID);
			}
		}

        /// <summary>
        /// This method takes no arguments and returns the question configuration exactly as the
        /// wrapped object produces it.
        /// </summary>
        public override ProjectConfigQuestionList LoadProjectQuestionsConfig()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadProjectQuestionsConfig"))
			{
				return m_oRemoteDataAccessSQL.LoadProjectQuestionsConfig();
			}
		}

		/// <summary>
		/// LoadQuote has two overloads under one label; this one forwards only the quote ID.
		/// </summary>
		public override clsQuotation LoadQuote(System.Guid quoteId)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadQuote"))
			{
				return m_oRemoteDataAccessSQL.LoadQuote(quoteId);
			}
		}

		/// <summary>
		/// This looks up a quote by its quote-number string rather than by its ID. The string is
		/// forwarded without trimming or a null check.
		/// </summary>
		public override clsQuotation LoadQuoteFromQuoteNumber(string QuoteNumber)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadQuoteFromQuoteNumber"))
			{
				return m_oRemoteDataAccessSQL.LoadQuoteFromQuoteNumber(QuoteNumber);
			}
		}

		/// <summary>
		/// The schema version parameter is named Version, and its type is written with its full
		/// namespace. It is forwarded alongside quoteId.
		/// </summary>
		public override clsQuotation LoadQuote(System.Guid quoteId, ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions Version)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadQuote"))
			{
				return m_oRemoteDataAccessSQL.LoadQuote(quoteId, Version);
			}
		}
	}
}
