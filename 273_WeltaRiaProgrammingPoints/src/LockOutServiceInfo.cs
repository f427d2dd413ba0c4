/*
 * Quote-based parameters plus one line master, kept in a private field exposed as LineItemMaster;
 * the constructor does not set it, so it is null until assigned.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class LockOutServiceInfo : BaseQuoteProgrammingPointParams
    {
        private clsLineItemMaster m_oMaster;

        public LockOutServiceInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }

        public clsLineItemMaster LineItemMaster
        {
            get { return m_oMaster; }
            set { m_oMaster = value; }
        }
    }
}
