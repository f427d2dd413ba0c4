/*
 * Immutable bundle of five flags and a session context, all set by the constructor and read-only
 * afterwards because every setter is private.
 */
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    public class ClearAnswersButtonSetupParams
    {
        public bool ClearingAnswers { get; private set; }

        public bool IsSubconfigurator { get; private set; }

        public bool IsInitializingConfiguration { get; private set; }

        public ConfigurationSessionContexts Context { get; private set; }

        public bool IsConfiguratorReadOnly { get; private set; }

        public bool UsingProductList { get; private set; }

        /// <summary>
        /// The IsClearingAnswers argument fills ClearingAnswers; every other argument fills the
        /// property with the matching name.
        /// </summary>
        public ClearAnswersButtonSetupParams(bool IsClearingAnswers, bool isSubconfigurator, bool isInitializingConfiguration, ConfigurationSessionContexts context, bool isConfiguratorReadOnly, bool usingProductList)
        {
            ClearingAnswers = IsClearingAnswers;
            IsSubconfigurator = isSubconfigurator;
            IsInitializingConfiguration = isInitializingConfiguration;
            Context = context;
            IsConfiguratorReadOnly = isConfiguratorReadOnly;
            UsingProductList = usingProductList;
        }
    }
}
