/*
 * Wraps data-access calls in a LogMethod scope and forwards each one unchanged to the wrapped
 * m_oRemoteDataAccessSQL object. The calls cover tax code, template, touch time, training,
 * two-step company, user and vendor lookups. Each override builds a LogMethod from the wrapped
 * object's MachineID, UserID and ConnectionString plus a literal method name, then calls the
 * member of the same name on the wrapped object inside a using block. Arguments go in and results
 * come back untouched. The identity values are read from the wrapped object at the moment of each
 * call, so the scope reflects whatever that object holds then. These methods keep no state of
 * their own.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.IDataAccess;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.User;
using TaxCodeBilling = ZALDETIA.CommonLibrary.TaxCodeBilling;
using TaxCodeBillingList = ZALDETIA.CommonLibrary.TaxCodeBillingList;
using TemplateInfo = ZALDETIA.CommonLibrary.TemplateInfo;

namespace ZALDETIA.RemoteDataAccessSQL
{
  /// <summary>
  /// Instrumentation variant of <see cref="RemoteDataAccessSQL"/>
  /// </summary>
  partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
  {
    /// <summary>
    /// The wrapped call assigns the out parameters inside the using block. If that call throws, the
    /// LogMethod scope is still disposed and the exception propagates, so the caller receives no
    /// values.
    /// </summary>
    public override void GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
    {
      // The scope is created before delegation, so its lifetime brackets the whole inner call. It
      // is disposed when the block exits, whether normally or by exception.
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetSystemMarginSettings"))
      {
        m_oRemoteDataAccessSQL.GetSystemMarginSettings(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);
      }
    }

    /// <summary>
    /// Returning from inside the using block runs the wrapped call first, then disposes the
    /// LogMethod, then hands back the TaxCodeBilling. The scope therefore spans the full query.
    /// </summary>
    public override TaxCodeBilling GetTaxCodeBilling(int iTaxCodeID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTaxCodeBilling"))
      {
        return m_oRemoteDataAccessSQL.GetTaxCodeBilling(iTaxCodeID);
      }
    }

    /// <summary>
    /// ClientID is passed on as given. An empty Guid is not filtered here and reaches the wrapped
    /// implementation unchanged.
    /// </summary>
    public override TaxCodeBillingList GetTaxCodeBillingList(Guid ClientID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTaxCodeBillingList"))
      {
        return m_oRemoteDataAccessSQL.GetTaxCodeBillingList(ClientID);
      }
    }
    /// <summary>
    /// The DataSet comes straight from the wrapped object. This wrapper neither copies nor inspects
    /// its tables.
    /// </summary>
    public override DataSet GetTaxCodeGroup(int iTaxCodeID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTaxCodeGroup"))
      {
        return m_oRemoteDataAccessSQL.GetTaxCodeGroup(iTaxCodeID);
      }
    }


    /// <summary>
    /// This overload and the one taking an EffectiveDate both pass "GetTaxCodeSchedule" as the
    /// method name, so their LogMethod scopes carry identical names and cannot be told apart by
    /// name.
    /// </summary>
    public override DataSet GetTaxCodeSchedule(int iTaxCodeID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTaxCodeSchedule"))
      {
        return m_oRemoteDataAccessSQL.GetTaxCodeSchedule(iTaxCodeID);
      }
    }
    /// <summary>
    /// The EffectiveDate is forwarded beside the tax code ID. Its time of day and Kind are not
    /// adjusted here.
    /// </summary>
    public override DataSet GetTaxCodeSchedule(int iTaxCodeID, DateTime EffectiveDate)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTaxCodeSchedule"))
      {
        return m_oRemoteDataAccessSQL.GetTaxCodeSchedule(iTaxCodeID,EffectiveDate);
      }
    }
  
    /// <summary>
    /// Nothing ties the literal "GetTemplateByID" to the member, so renaming the method requires
    /// updating the string by hand to keep the scope name accurate.
    /// </summary>
    public override clsTemplate GetTemplateByID(int ID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTemplateByID"))
      {
        return m_oRemoteDataAccessSQL.GetTemplateByID(ID);
      }
    }

    /// <summary>
    /// Keyed by quote Guid. Whatever the wrapped call returns, including null, is returned to the
    /// caller as is.
    /// </summary>
    public override clsTemplate GetTemplateByQuoteID(Guid quoteID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTemplateByQuoteID"))
      {
        return m_oRemoteDataAccessSQL.GetTemplateByQuoteID(quoteID);
      }
    }

    /// <summary>
    /// The TemplateInfo alias at the top fixes the return type to
    /// ZALDETIA.CommonLibrary.TemplateInfo, whatever other type of that name the using directives
    /// bring in.
    /// </summary>
    public override TemplateInfo GetTemplateInfo(int templateID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTemplateInfo"))
      {
        return m_oRemoteDataAccessSQL.GetTemplateInfo(templateID);
      }
    }

    /// <summary>
    /// The name string is returned unchanged. A null or empty result from the wrapped call reaches
    /// the caller as it is.
    /// </summary>
    public override string GetTemplateNameByID(int ID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTemplateNameByID"))
      {
        return m_oRemoteDataAccessSQL.GetTemplateNameByID(ID);
      }
    }

    /// <summary>
    /// Because the parameter is a params array, a call with no group IDs forwards an empty array,
    /// while an explicit null is forwarded as null. The array goes on as one argument, not expanded
    /// again.
    /// </summary>
    public override Dictionary<string, int> GetTestCaseCount(params string[] sGroupIDs)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTestCaseCount"))
      {
        return m_oRemoteDataAccessSQL.GetTestCaseCount(sGroupIDs);
      }
    }

    /// <summary>
    /// The search criteria pass through without validation. The wrapper adds only the LogMethod
    /// scope around the display query.
    /// </summary>
    public override TokenRemotingMessageLogDisplayList GetTokenRemotingMessageLogForDisplay(BaseRemotingMessageLogSearch search)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTokenRemotingMessageLogForDisplay"))
      {
        return m_oRemoteDataAccessSQL.GetTokenRemotingMessageLogForDisplay(search);
      }
    }

    /// <summary>
    /// A single touch time is fetched by integer ID, with the same open-scope, delegate, dispose
    /// order as the other methods.
    /// </summary>
    public override TouchTime GetTouchTime(int ID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTime"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTime(ID);
      }
    }

    /// <summary>
    /// The two IDs are forwarded in the order received, serviceID then problemID. Since both are
    /// int, a caller who swaps them gets no compile error.
    /// </summary>
    public override List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimeComponentRelationships"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimeComponentRelationships(serviceID, problemID);
      }
    }

    /// <summary>
    /// This overload takes a license ID and returns a raw DataSet, whereas the overload below
    /// returns a typed TouchTimeData. Both open their scope under the name "GetTouchTimeData".
    /// </summary>
    public override DataSet GetTouchTimeData(int licenseID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimeData"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimeData(licenseID);
      }
    }

    /// <summary>
    /// eContext selects nothing in this wrapper. It is only forwarded with the ID for the wrapped
    /// implementation to use.
    /// </summary>
    public override TouchTimeData GetTouchTimeData(int ID, TouchTimesContext eContext)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimeData"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimeData(ID, eContext);
      }
    }

    /// <summary>
    /// The quote type carries its ResourceSchedulingClassLibrary qualifier in the signature. The
    /// resulting DataTable is returned without being copied.
    /// </summary>
    public override DataTable GetTouchTimeInfoForQuote(ResourceSchedulingClassLibrary.QuoteInformation Quote)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimeInfoForQuote"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimeInfoForQuote(Quote);
      }
    }
 
    /// <summary>
    /// CrewSize and RateType are nullable and go through as they are, so a null stays null here
    /// rather than becoming zero. licenseID is a plain int and must always be supplied.
    /// </summary>
    public override TouchTimePricingList GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimePricing"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimePricing(CrewSize, RateType, licenseID);
      }
    }

    /// <summary>
    /// Problem relationships are looked up from a service ID and a component ID, forwarded in the
    /// order received.
    /// </summary>
    public override List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimeProblemRelationships"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimeProblemRelationships(serviceID, componentID);
      }
    }
 
    /// <summary>
    /// All four IDs are forwarded in the order ComponentID, ServiceID, ProblemID, TouchTimeID.
    /// Because all are int, reordering them would change the query without any compile error.
    /// </summary>
    public override TouchTimeRelationshipList GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimeRelationships"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimeRelationships(ComponentID, ServiceID, ProblemID, TouchTimeID);
      }
    }

    /// <summary>
    /// The parameter order here is problemID then componentID, which differs from the two sibling
    /// relationship lookups. It is forwarded exactly as declared.
    /// </summary>
    public override List<int> GetTouchTimeServiceRelationships(int problemID, int componentID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTouchTimeServiceRelationships"))
      {
        return m_oRemoteDataAccessSQL.GetTouchTimeServiceRelationships(problemID, componentID);
      }
    }

    /// <summary>
    /// A parameterless lookup. The scope still receives the wrapped object's machine, user and
    /// connection values.
    /// </summary>
    public override TrainingAreaList GetTrainingAreas()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTrainingAreas"))
      {
        return m_oRemoteDataAccessSQL.GetTrainingAreas();
      }
    }

    /// <summary>
    /// Forwards with no arguments and returns the TrainingAreaList the wrapped call produces, under
    /// its own scope name.
    /// </summary>
    public override TrainingAreaList GetTrainingDataCombined()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTrainingDataCombined"))
      {
        return m_oRemoteDataAccessSQL.GetTrainingDataCombined();
      }
    }

    /// <summary>
    /// AreaID and CustomAreaID are both forwarded. The wrapper does not decide which of the two
    /// applies.
    /// </summary>
    public override TrainingGroupList GetTrainingGroups(int AreaID, int CustomAreaID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTrainingGroups"))
      {
        return m_oRemoteDataAccessSQL.GetTrainingGroups(AreaID, CustomAreaID);
      }
    }

    /// <summary>
    /// GroupID and CustomGroupID are passed together in that order. Choosing between them is left
    /// to the wrapped call.
    /// </summary>
    public override TrainingLinkList GetTrainingLinks(int GroupID, int CustomGroupID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTrainingLinks"))
      {
        return m_oRemoteDataAccessSQL.GetTrainingLinks(GroupID, CustomGroupID);
      }
    }

    /// <summary>
    /// No arguments are involved, yet a LogMethod is still constructed and disposed around the
    /// call, as in every method of this file.
    /// </summary>
    public override TransformationPKInfoList GetTransformationPKInfo()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTransformationPKInfo"))
      {
        return m_oRemoteDataAccessSQL.GetTransformationPKInfo();
      }
    }

    /// <summary>
    /// LCID, the global-change flag and the configurator Guid are forwarded in that order. The
    /// translated string comes back unchanged.
    /// </summary>
    public override string GetTranslatedPrefsGlobalChanges(int LCID, bool isGlobalChange, Guid configuratorGuid)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTranslatedPrefsGlobalChanges"))
      {
        return m_oRemoteDataAccessSQL.GetTranslatedPrefsGlobalChanges(LCID, isGlobalChange, configuratorGuid);
      }
    }

    /// <summary>
    /// Discounts are looked up by the two-step company's Guid. The list object is returned as the
    /// wrapped call built it.
    /// </summary>
    public override TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTwoStepCompanyDiscounts"))
      {
        return m_oRemoteDataAccessSQL.GetTwoStepCompanyDiscounts(twoStepCompanyID);
      }
    }

    /// <summary>
    /// The markup price type value is returned without any mapping, so whatever the wrapped call
    /// yields reaches the caller.
    /// </summary>
    public override TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceType(Guid companyID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTwoStepCompanyMarkupPriceType"))
      {
        return m_oRemoteDataAccessSQL.GetTwoStepCompanyMarkupPriceType(companyID);
      }
    }

    /// <summary>
    /// Mirrors the price-type lookup above but returns TwoStepCompanyMarkupTypes. The two scope
    /// names differ only by the word Price.
    /// </summary>
    public override TwoStepCompanyMarkupTypes GetTwoStepCompanyMarkupType(Guid companyID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTwoStepCompanyMarkupType"))
      {
        return m_oRemoteDataAccessSQL.GetTwoStepCompanyMarkupType(companyID);
      }
    }

    /// <summary>
    /// Returns the company name string from the wrapped call. A missing company produces whatever
    /// that call returns.
    /// </summary>
    public override string GetTwoStepCompanyName(Guid companyID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTwoStepCompanyName"))
      {
        return m_oRemoteDataAccessSQL.GetTwoStepCompanyName(companyID);
      }
    }

    /// <summary>
    /// recentOnly is forwarded as a flag. Any filtering it implies happens in the wrapped
    /// implementation, not here.
    /// </summary>
    public override List<DateTime> GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentOnly)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUnavailableDatesForResourceGroup"))
      {
        return m_oRemoteDataAccessSQL.GetUnavailableDatesForResourceGroup(resourceGroupID, recentOnly);
      }
    }

    /// <summary>
    /// Same shape as the resource-group variant, but keyed by a user Guid instead of an int group
    /// ID.
    /// </summary>
    public override List<DateTime> GetUnavailableDatesForUser(Guid userID, bool recentOnly)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUnavailableDatesForUser"))
      {
        return m_oRemoteDataAccessSQL.GetUnavailableDatesForUser(userID, recentOnly);
      }
    }

    /// <summary>
    /// Returns an int count. If the wrapped call throws, no count is returned and the scope is
    /// disposed on the way out.
    /// </summary>
    public override int GetUnreadMessageCount()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUnreadMessageCount"))
      {
        return m_oRemoteDataAccessSQL.GetUnreadMessageCount();
      }
    }

    /// <summary>
    /// The dictionary for the quote is handed back directly. The wrapper adds no entries and makes
    /// no copy.
    /// </summary>
    public override UpdatePKResultDictionary GetUpdatePKResultsForQuote(Guid QuoteID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUpdatePKResultsForQuote"))
      {
        return m_oRemoteDataAccessSQL.GetUpdatePKResultsForQuote(QuoteID);
      }
    }

    /// <summary>
    /// The security string for a client is returned as the wrapped call produces it. It is not
    /// parsed here.
    /// </summary>
    public override string GetUserClientSecurity(Guid ClientID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserClientSecurity"))
      {
        return m_oRemoteDataAccessSQL.GetUserClientSecurity(ClientID);
      }
    }

    /// <summary>
    /// Company information for a user comes back as a DataSet whose shape is defined by the wrapped
    /// call.
    /// </summary>
    public override DataSet GetUserCompanyInfo(Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserCompanyInfo"))
      {
        return m_oRemoteDataAccessSQL.GetUserCompanyInfo(userID);
      }
    }

    /// <summary>
    /// The Guid overload of GetUserEmail. It shares its scope name with the string overload below.
    /// </summary>
    public override string GetUserEmail(Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserEmail"))
      {
        return m_oRemoteDataAccessSQL.GetUserEmail(userID);
      }
    }

    /// <summary>
    /// The string overload of GetUserEmail. The compiler chooses between the two overloads by the
    /// static type of the argument, so passing a Guid binds to the overload above.
    /// </summary>
    public override string GetUserEmail(string UserName)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserEmail"))
      {
        return m_oRemoteDataAccessSQL.GetUserEmail(UserName);
      }
    }

    /// <summary>
    /// Resolves an email through a quote Guid rather than a user Guid. The scope name keeps the
    /// full method name.
    /// </summary>
    public override string GetUserEmailForOriginalUserOnQuote(Guid QuoteID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserEmailForOriginalUserOnQuote"))
      {
        return m_oRemoteDataAccessSQL.GetUserEmailForOriginalUserOnQuote(QuoteID);
      }
    }

    /// <summary>
    /// loadUnitConfiguraton is forwarded unchanged. Whether configuration data is loaded is decided
    /// by the wrapped call.
    /// </summary>
    public override Favorite GetUserFavorite(int favoriteID, bool loadUnitConfiguraton)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserFavorite"))
      {
        return m_oRemoteDataAccessSQL.GetUserFavorite(favoriteID, loadUnitConfiguraton);
      }
    }

    /// <summary>
    /// Returns the favorite count for the given user Guid. The count reaches the caller unaltered.
    /// </summary>
    public override int GetUserFavoriteCount(Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserFavoriteCount"))
      {
        return m_oRemoteDataAccessSQL.GetUserFavoriteCount(userID);
      }
    }

    /// <summary>
    /// Two overloads open their scope as "GetUserID". This one resolves from a user name string,
    /// and the next one from a quote Guid.
    /// </summary>
    public override Guid GetUserID(string Username)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserID"))
      {
        return m_oRemoteDataAccessSQL.GetUserID(Username);
      }
    }

    /// <summary>
    /// A Guid argument binds to this overload, not the string one. Both return a Guid from the
    /// wrapped call.
    /// </summary>
    public override Guid GetUserID(Guid QuoteID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserID"))
      {
        return m_oRemoteDataAccessSQL.GetUserID(QuoteID);
      }
    }

    /// <summary>
    /// The List&lt;Guid&gt; reference is forwarded without copying, so the wrapped call sees the
    /// caller's own list object.
    /// </summary>
    public override List<Guid> GetUserIDsForSalesPeople(List<Guid> SalesRepIDs)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserIDsForSalesPeople"))
      {
        return m_oRemoteDataAccessSQL.GetUserIDsForSalesPeople(SalesRepIDs);
      }
    }

    /// <summary>
    /// The DateTime is returned exactly as the wrapped call supplies it, with no time-zone
    /// conversion here.
    /// </summary>
    public override DateTime GetUserLastUpdated(Guid userId)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserLastUpdated"))
      {
        return m_oRemoteDataAccessSQL.GetUserLastUpdated(userId);
      }
    }

    /// <summary>
    /// The manufacturer flag is returned directly. A failing lookup surfaces as an exception from
    /// the wrapped call rather than a default false.
    /// </summary>
    public override bool GetUserManufacturerFlag(Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserManufacturerFlag"))
      {
        return m_oRemoteDataAccessSQL.GetUserManufacturerFlag(userID);
      }
    }

    /// <summary>
    /// The user name is looked up by Guid and returned unchanged.
    /// </summary>
    public override string GetUserName(Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserName"))
      {
        return m_oRemoteDataAccessSQL.GetUserName(userID);
      }
    }

    /// <summary>
    /// A parameterless DataSet lookup passed straight through.
    /// </summary>
    public override DataSet GetUserNamesAndIDs()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserNamesAndIDs"))
      {
        return m_oRemoteDataAccessSQL.GetUserNamesAndIDs();
      }
    }

    /// <summary>
    /// GetUserPreferences and GetUserPreferencesAll take no user argument. The wrapped object's
    /// state determines whose preferences are read, and its UserID also feeds the scope.
    /// </summary>
    public override QuotingPreferences GetUserPreferences()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserPreferences"))
      {
        return m_oRemoteDataAccessSQL.GetUserPreferences();
      }
    }

    /// <summary>
    /// Returns the full clsPreferencesList from the wrapped call, with no filtering in this layer.
    /// </summary>
    public override clsPreferencesList GetUserPreferencesAll()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserPreferencesAll"))
      {
        return m_oRemoteDataAccessSQL.GetUserPreferencesAll();
      }
    }

    /// <summary>
    /// activeOnly travels with the user Guid. The PricingProfiles result is not filtered again
    /// here.
    /// </summary>
    public override PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserPricingProfiles"))
      {
        return m_oRemoteDataAccessSQL.GetUserPricingProfiles(userID, activeOnly);
      }
    }

    /// <summary>
    /// UserIDs is a single string, not a list, and AllUsers is a flag. Both pass through untouched,
    /// so any format the string needs is defined by the wrapped call.
    /// </summary>
    public override clsUserList GetUsers(bool AllUsers, string UserIDs)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsers"))
      {
        return m_oRemoteDataAccessSQL.GetUsers(AllUsers, UserIDs);
      }
    }

    /// <summary>
    /// The two-argument overload. It shares the "GetUsersCorrespondingTo" scope name with the
    /// nullable-filter overload below.
    /// </summary>
    public override UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersCorrespondingTo"))
      {
        return m_oRemoteDataAccessSQL.GetUsersCorrespondingTo(userID, isManufacturer);
      }
    }

    /// <summary>
    /// filterByUserId is nullable and forwarded as is, so a null filter reaches the wrapped call as
    /// null.
    /// </summary>
    public override UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer, Guid? filterByUserId)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersCorrespondingTo"))
      {
        return m_oRemoteDataAccessSQL.GetUsersCorrespondingTo(userID, isManufacturer, filterByUserId);
      }
    }

    /// <summary>
    /// The only method here whose name does not start with Get. It still follows the same
    /// wrap-and-forward shape and opens its scope under its own name.
    /// </summary>
    public override bool DoesUserCorrespondTo(Guid userID, bool isManufacturer, Guid lookForUserId)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "DoesUserCorrespondTo"))
      {
        return m_oRemoteDataAccessSQL.DoesUserCorrespondTo(userID, isManufacturer, lookForUserId);
      }
    }

    /// <summary>
    /// Takes no argument. The security string concerns whatever the wrapped object's state selects.
    /// </summary>
    public override string GetUserSecurity()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserSecurity"))
      {
        return m_oRemoteDataAccessSQL.GetUserSecurity();
      }
    }

    /// <summary>
    /// Users for a client come back as a DataSet from the wrapped call.
    /// </summary>
    public override DataSet GetUsersForClient(Guid ClientID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersForClient"))
      {
        return m_oRemoteDataAccessSQL.GetUsersForClient(ClientID);
      }
    }

    /// <summary>
    /// The Manufacturer flag is forwarded with the client Guid, and a NameGUIDList is returned
    /// unchanged.
    /// </summary>
    public override NameGUIDList GetUsersForClientLimitedInfo(Guid ClientID, bool Manufacturer)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersForClientLimitedInfo"))
      {
        return m_oRemoteDataAccessSQL.GetUsersForClientLimitedInfo(ClientID, Manufacturer);
      }
    }

    /// <summary>
    /// The fully qualified System.Collections.Generic.List&lt;Guid&gt; is the same type as
    /// List&lt;Guid&gt; elsewhere in this file. The list is forwarded by reference.
    /// </summary>
    public override clsUserList GetUsersFromIDs(System.Collections.Generic.List<Guid> UserIDs)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersFromIDs"))
      {
        return m_oRemoteDataAccessSQL.GetUsersFromIDs(UserIDs);
      }
    }

    /// <summary>
    /// Returns group membership as a list of strings for the given group Guid.
    /// </summary>
    public override List<string> GetUsersInGroup(Guid groupID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersInGroup"))
      {
        return m_oRemoteDataAccessSQL.GetUsersInGroup(groupID);
      }
    }

    /// <summary>
    /// Takes no user argument, unlike GetUsersToApps below, which takes an explicit userID.
    /// </summary>
    public override List<string> GetUserAllowedApplications()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserAllowedApplications"))
      {
        return m_oRemoteDataAccessSQL.GetUserAllowedApplications();
      }
    }

    /// <summary>
    /// Application entries for an explicit user Guid, returned as the wrapped call builds them.
    /// </summary>
    public override List<string> GetUsersToApps(Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersToApps"))
      {
        return m_oRemoteDataAccessSQL.GetUsersToApps(userID);
      }
    }

    /// <summary>
    /// Brand IDs for the user come back as integers, passed through as is.
    /// </summary>
    public override List<int> GetUsersToBrands(Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersToBrands"))
      {
        return m_oRemoteDataAccessSQL.GetUsersToBrands(userID);
      }
    }

    /// <summary>
    /// No arguments; the codes relate to whichever user the wrapped object's state selects.
    /// </summary>
    public override List<string> GetUsersToSalesRepCodes()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersToSalesRepCodes"))
      {
        return m_oRemoteDataAccessSQL.GetUsersToSalesRepCodes();
      }
    }

    /// <summary>
    /// Same source as the codes lookup above, but returns Guid IDs instead of strings.
    /// </summary>
    public override List<Guid> GetUsersToSalesRepIDs()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersToSalesRepIDs"))
      {
        return m_oRemoteDataAccessSQL.GetUsersToSalesRepIDs();
      }
    }

    /// <summary>
    /// Combines IDs and names into a NameGUIDList. The scope name matches the method name exactly.
    /// </summary>
    public override NameGUIDList GetUsersToSalesRepIDsAndNames()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUsersToSalesRepIDsAndNames"))
      {
        return m_oRemoteDataAccessSQL.GetUsersToSalesRepIDsAndNames();
      }
    }

    /// <summary>
    /// localFavorites goes in and a Favorites object comes out. The wrapper returns the wrapped
    /// call's result, not localFavorites itself.
    /// </summary>
    public override Favorites GetUserSyncFavorites(Favorites localFavorites, Guid userID)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserSyncFavorites"))
      {
        return m_oRemoteDataAccessSQL.GetUserSyncFavorites(localFavorites, userID);
      }
    }

    /// <summary>
    /// Both strings, including ColumnNameInUsersTable, are forwarded as given.
    /// </summary>
    public override string GetUserTerritory(string UserName, string ColumnNameInUsersTable)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserTerritory"))
      {
        return m_oRemoteDataAccessSQL.GetUserTerritory(UserName, ColumnNameInUsersTable);
      }
    }

    /// <summary>
    /// invDataBaseLocation is a string passed through with the vendor Guid. The wrapper does not
    /// resolve it.
    /// </summary>
    public override string GetVendorEmail(Guid VendorID, string invDataBaseLocation)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVendorEmail"))
      {
        return m_oRemoteDataAccessSQL.GetVendorEmail(VendorID, invDataBaseLocation);
      }
    }

    /// <summary>
    /// Same arguments as GetVendorEmail, but the fax number string is returned instead.
    /// </summary>
    public override string GetVendorFaxNumber(Guid VendorID, string invDataBaseLocation)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVendorFaxNumber"))
      {
        return m_oRemoteDataAccessSQL.GetVendorFaxNumber(VendorID, invDataBaseLocation);
      }
    }

    /// <summary>
    /// Maps a purchase order Guid to a vendor Guid using the scheduler location string, both
    /// forwarded as received.
    /// </summary>
    public override Guid GetVendorID(Guid POID, string schedulerDataBaseLocation)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVendorID"))
      {
        return m_oRemoteDataAccessSQL.GetVendorID(POID, schedulerDataBaseLocation);
      }
    }

    /// <summary>
    /// A parameterless vendor list lookup, returned as a DealerVendorDefinitionList.
    /// </summary>
    public override DealerVendorDefinitionList GetVendorList()
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVendorList"))
      {
        return m_oRemoteDataAccessSQL.GetVendorList();
      }
    }

    /// <summary>
    /// pkVersion and configuratorType are forwarded together. The resulting Guid comes back
    /// unchanged, closing the scope on return.
    /// </summary>
    public override Guid GetVersionID(int pkVersion, ConfiguratorTypes configuratorType)
    {
      using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetVersionID"))
      {
        return m_oRemoteDataAccessSQL.GetVersionID(pkVersion, configuratorType);
      }
    }
  }
}
