using System;
using System.Windows.Forms;
using WeltaRia;
using WeltaRia.BusinessLogic;

namespace WeltaRia.Wrap
{
    /// <summary>
    /// The older window control's Wrap tab (used by WindowControl): the wrapping questions of the active mull group,
    /// shown by a WrapQuestionControlB. Making a mull group active reports its index through TabChanged; an answer the
    /// wrapping logic takes raises PropertyChanged.
    /// </summary>
    public class WrapQuestionControlA : UserControl
    {
        public delegate void OnTabChangeHandler(int ix);
        public event OnTabChangeHandler TabChanged;
        public delegate void OnPropertyChangeHandler();
        public event OnPropertyChangeHandler PropertyChanged;

        private WrapQuestionControlB m_oWrapControl;
        private AWindowGroup m_oWG;
        private NumericDisplayParameters m_oNumericDisplayParameters;
        private ParadigmPlusAppConfig m_oAppConfig;
        private ConfiguratorAppObject m_oConfigApp;

        public WrapQuestionControlA()
        {
            m_oWrapControl = new WrapQuestionControlB();
            m_oWrapControl.Dock = DockStyle.Fill;
            m_oWrapControl.PropertyChanged += new WrapQuestionControlB.OnPropertyChangeHandler(delegate() { if (PropertyChanged != null) PropertyChanged(); });
            Controls.Add(m_oWrapControl);
        }

        /// <summary>Shows the first mull group's wrapping questions.</summary>
        public void Initialize(AWindowGroup oWG, NumericDisplayParameters numericDisplayParameters, ParadigmPlusAppConfig appConfig, bool hideTabs, ConfiguratorAppObject configApp)
        {
            m_oWG = oWG;
            m_oNumericDisplayParameters = numericDisplayParameters;
            m_oAppConfig = appConfig;
            m_oConfigApp = configApp;
            m_oWrapControl.Initialize(oWG, 0, numericDisplayParameters, appConfig, configApp);
        }

        public void SetMullGroupActive(Guid mullWindowGroupID)
        {
            int ix = m_oWG.mullWindowGroups.GetMullGroupIndex(mullWindowGroupID);
            if (ix < 0)
            {
                return;
            }
            m_oWrapControl.Initialize(m_oWG, ix, m_oNumericDisplayParameters, m_oAppConfig, m_oConfigApp);
            if (TabChanged != null)
            {
                TabChanged(ix);
            }
        }
    }
}
