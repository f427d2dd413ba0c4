/*
 * Carries a Windows Forms parent form with the application object, using the base that takes no
 * quote. The form reference is stored without checks and can be replaced.
 */
using System.Windows.Forms;

namespace WeltaRia.ProgrammingPoints
{
    public class RepriceQuotesInfo : BaseProgrammingPointParams
    {
        private Form m_oParentForm;

        public RepriceQuotesInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, Form parentForm) : base (appObject)
        {
            m_oParentForm = parentForm;
        }
        public Form ParentForm 
        {
            get { return m_oParentForm; }
            set { m_oParentForm = value; }
        }
    }
}
