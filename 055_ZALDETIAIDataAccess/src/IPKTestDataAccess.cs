/*
 * Declares a contract for test groups, test cases, group attributes, regression-run results,
 * baseline data, nomenclature data and templates. Groups are found either by int ID or by name
 * plus client Guid, and test cases by int ID or by name within a group ID. Add methods return an
 * int, and the session-information save returns one as well.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace ZALDETIA.IDataAccess
{
    public interface IPKTestDataAccess
    {
        #region Test Groups
        PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID);
        /// <summary>
        /// Same query as the three-argument overload, with an extra user Guid in the filter.
        /// </summary>
        PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID, Guid userID);
        PKTestGroup GetPKTestGroup(string Name, Guid clientID);
        PKTestGroup GetPKTestGroup(int ID);
        bool PKGroupExists(int PKTestGroupID);
        bool PKGroupExists(string Name, Guid clientID);
        bool PKTestExists(int PKTestID);
        Guid GetClientIDFromPKGroup(int PKTestGroupID);
        bool PKTestExists(string Name, Guid clientID);
        int AddPKTestGroup(PKTestGroup Group);
        void DeletePKTestGroup(int ID);
        #endregion

        #region Test Cases
        PKTestList GetAllPKTestsLimitedInfo(int PKTestGroupID, bool includePriceMods);
        PKTestList GetAllPKTests(int ID);
        PKTest GetPKTest(string Name, int GroupID);
        PKTest GetPKTest(int ID);
        void DeletePKTest(int ID);
        void MovePKTest(int PKTestID, int GroupID);
        int AddPKTest(PKTest Test);
        #endregion

        #region Test Group Attributes
        void AddEditPKTestGroupAttributes(int groupID, Preferences.clsPreferencesList attributes);
        Preferences.clsPreferencesList GetPKTestGroupAttributes(int groupID);
        #endregion

        #region Save Regression Results

        /// <summary>
        /// The ID array is of nullable ints, so single entries may be null; the overload below
        /// takes one parameter object instead.
        /// </summary>
        void SavePKTestSessionTestCases(int PKTestSessionID, int?[] PKTestCaseID);
        //overload
        void SavePKTestSessionTestCases(SavePKTestSessionTestCaseInputParam inputParam);
        /// <summary>
        /// Returns an int, the same type as the session ID taken by SavePKTestSessionTestCases and
        /// SetBaseLineSessionInfo.
        /// </summary>
        int SavePKTestSessionInformation(PKTestRunSessionInformation session);
        void SavePKTestResultInformation(PKTestCaseResultsList results);
        void SavePKTestSessionClientResults(PKTestSessionClientResultList results);
        #endregion

        #region Baseline data

        BaseLineDataList GetBaseLineSessionInfo();
        /// <summary>
        /// With params, callers may pass any number of group IDs as strings, including none; counts
        /// come back keyed by string.
        /// </summary>
        Dictionary<string, int> GetTestCaseCount(params string[] sGroupIDs);
        void SetBaseLineSessionInfo(int iSessionID, string[] sIDs);
        #endregion

        #region Nomenclature

        bool TestSessionClientResultsHasData();
        NomenclaturePKTestResultData GetNomenclatureTestResultData(int id);

        #endregion

        #region Templates

        PKTestTemplate GetPKTestTemplate(int templateID);
        void SavePKTestTemplate(PKTestTemplate template);
        PKTestTemplateList GetAllPKTestTemplates(PKAutomationTemplateTypeEnum type, bool limitedInfo);
        /// <summary>
        /// Each dictionary key is a template ID mapped to its new active flag, so several templates
        /// change in one call and none can appear twice.
        /// </summary>
        void SavePKTestTemplateActiveStatus(Dictionary<int, bool> templatesToUpdate);
        bool PKTestTemplateNameUnique(string name, int id, PKAutomationTemplateTypeEnum type);
        void DeletePKTestTemplate(PKTestTemplate template);
        #endregion
        clsUserList GetLimitedUserInfoBySecurity(string security);
    }
}
