/*
 * Carries a list of line item masters with the application object. The list is kept by reference,
 * so adding or removing items through LIMs changes the caller's own list.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class BeforeDragInInfo : BaseProgrammingPointParams
    {
        private List<clsLineItemMaster> m_LIMs;

        public BeforeDragInInfo(List<clsLineItemMaster> oLIMs, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : base(appObject)
        {
            m_LIMs = oLIMs;
        }

        public List<clsLineItemMaster> LIMs
        {
            get { return m_LIMs; }
            set { m_LIMs = value; }
        }
    }
}
