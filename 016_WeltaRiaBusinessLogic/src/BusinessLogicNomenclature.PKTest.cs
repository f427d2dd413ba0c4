// The nomenclature window group of a nomenclature product and the nomenclature PK test's data: missing from the first
// commit; written from 059's window and door configurator, which calls them (a global change to a nomenclature product
// and the nomenclature PK test of a configured line), on the reverse mapping beside them.
using System.Collections.Generic;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.BusinessLogic
{
    public static partial class BusinessLogicNomenclature
    {
        /// <summary>
        /// A window group of the nomenclature product (windowset nomenclatureID of the brand that defines nomenclature),
        /// answered from the configuration through the reverse mapping of its nomenclature version when there is one;
        /// null with ProductDoesNotSupportNomenclature when the brand has no such product.
        /// </summary>
        public static AWindowGroup CreateNomenclatureWindowGroup(IAppDataAccess nomenclatureDataAccess, AWindowGroup configuration,
            AddFormBusinessLogic addFormBusinessLogic, int nomenclatureID, NomenclatureRoles role, out GlobalChangeResult? error)
        {
            error = null;
            AWindowset windowset = (AWindowset)nomenclatureDataAccess.GetWindowSet(nomenclatureID, false);
            if (windowset == null)
            {
                error = GlobalChangeResult.ProductDoesNotSupportNomenclature;
                return null;
            }
            AWindowGroup nomenclatureWindowGroup = (AWindowGroup)nomenclatureDataAccess.GetWindowGroupStandardObject();
            bool newWindowGroupCreated;
            addFormBusinessLogic.RunLogicForWindowSetAdd(out newWindowGroupCreated, ref nomenclatureWindowGroup, windowset, EUnitType.Standard, null);
            if (configuration != null)
            {
                int nomenclatureVersion, nomenclatureWSID;
                GetNomenclatureVersionAndWSIDForReverseMapping(configuration, nomenclatureWindowGroup, 0, role, out nomenclatureVersion, out nomenclatureWSID);
                if (nomenclatureVersion > 0)
                {
                    Dictionary<string, string[]> unmappedInputs;
                    UpdateSpecificNomenclatureVersionWindowGroup(configuration, nomenclatureWindowGroup, null, nomenclatureWSID, nomenclatureVersion, false, out unmappedInputs, role);
                }
            }
            return nomenclatureWindowGroup;
        }

        /// <summary>
        /// What the configuration maps back to in each effective nomenclature version of the brands that define
        /// nomenclature whose products include its windowset: each nomenclature question by its backend name, the answer
        /// the mapping gives it (null when no rule answers it) and the version's backend name.
        /// </summary>
        public static NomenclaturePKTestResultData CreateNomenclaturePKTestData(MultiBrandDataAccess allDataAccess, ConfiguratorAppObject configAppObject, AWindowGroup configuration)
        {
            NomenclaturePKTestResultData data = new NomenclaturePKTestResultData();
            if (configuration == null || configuration.WindowSets.Count == 0)
            {
                return data;
            }
            foreach (IAppDataAccess dataAccess in allDataAccess.All.Values)
            {
                NomenclatureVersionList versions = dataAccess.GetEffectiveNomenclatureVersions();
                if (versions == null)
                {
                    continue;
                }
                foreach (NomenclatureVersion version in versions)
                {
                    int versionID = dataAccess.GetNomenclatureVersionID(version);
                    if (!dataAccess.DoesNomenclatureVersionsToWindowSetsContainWSID(versionID, configuration.WindowSets[0].WSID))
                    {
                        continue;
                    }
                    GlobalChangeResult? error;
                    AWindowGroup nomenclatureWindowGroup = CreateNomenclatureWindowGroup(dataAccess, null, new AddFormBusinessLogic(allDataAccess, configAppObject, true),
                        version.WindowSetID, version.Role, out error);
                    if (nomenclatureWindowGroup == null)
                    {
                        continue;
                    }
                    Dictionary<string, string[]> unmappedInputs;
                    UpdateSpecificNomenclatureVersionWindowGroup(configuration, nomenclatureWindowGroup, null, version.WindowSetID, versionID, false, out unmappedInputs, version.Role);
                    foreach (QAPair pair in GetAnsweredPairs(nomenclatureWindowGroup))
                    {
                        data.Questions.Add(pair.QuestionBackendName);
                        data.NomenclatureAnswers.Add(pair.AnswerBackendName);
                        data.NomenclatureAnswerVersion.Add(version.VersionBackendName);
                    }
                    foreach (string question in unmappedInputs.Keys)
                    {
                        data.Questions.Add(question);
                        data.NomenclatureAnswers.Add(null);
                        data.NomenclatureAnswerVersion.Add(version.VersionBackendName);
                    }
                }
            }
            return data;
        }
    }
}
