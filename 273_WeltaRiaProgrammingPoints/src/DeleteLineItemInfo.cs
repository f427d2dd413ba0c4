/*
 * Carries the quote and application object for a line-item deletion programming point, plus the
 * deleted line master, which starts null and is set afterwards through DeletedLIM.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class DeleteLineItemInfo : BaseQuoteProgrammingPointParams
    {
        private clsLineItemMaster m_oDeletedLIM;

        public DeleteLineItemInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
            m_oDeletedLIM = null;
        }

        public clsLineItemMaster DeletedLIM
        {
            get
            {
                return m_oDeletedLIM;
            }
            set
            {
                m_oDeletedLIM = value;
            }
        }
    }
}
