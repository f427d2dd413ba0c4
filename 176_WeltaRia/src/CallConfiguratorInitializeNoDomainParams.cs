/*
 * Holds the inputs for a configurator initialization: a preferences list, an optional
 * configuration file override path and a test flag, all of which stay publicly settable after
 * construction.
 */
using ZALDETIA.CommonLibrary.Preferences;

namespace WeltaRia
{
    public class CallConfiguratorInitializeNoDomainParams
    {
        public clsPreferencesList PreferencesList { get; set; }
        public string ParadigmPlusConfigFileOverridePath { get; set; }
        public bool RunNomenclaturePKTest { get; set; }
    	
        /// <summary>
        /// Chains to the two-argument constructor, so the override path is null and, through that
        /// constructor, the test flag is false.
        /// </summary>
        public CallConfiguratorInitializeNoDomainParams(clsPreferencesList prefList):this(prefList,null)
        {}

        public CallConfiguratorInitializeNoDomainParams(clsPreferencesList prefList, string paradigmFileOverridePath) : this(prefList, paradigmFileOverridePath, false)
        {}

        public CallConfiguratorInitializeNoDomainParams(clsPreferencesList prefList, string paradigmFileOverridePath, bool runNomenclaturePKTest)
        {
            PreferencesList = prefList;
            ParadigmPlusConfigFileOverridePath = paradigmFileOverridePath;
            RunNomenclaturePKTest = runNomenclaturePKTest;
        }
    }
}
