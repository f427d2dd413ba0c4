/*
 * Pairs an IReleaseScreens instance with the application object. The reference is stored as given
 * and can be replaced through a property that has the same name as the interface.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
    public class BeforeDisplayReleaseScreensFormInfo : BaseProgrammingPointParams
    {
        private IReleaseScreens m_oIReleaseScreens;

        public BeforeDisplayReleaseScreensFormInfo(ZALDETIA.CommonLibrary.IReleaseScreens releaseScreens, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject)
        {
            m_oIReleaseScreens = releaseScreens;
        }

        public IReleaseScreens IReleaseScreens
        {
            get { return m_oIReleaseScreens; }
            set { m_oIReleaseScreens = value; }
        }
    }
}
