/*
 * Groups a customer's information with that customer's list of work orders, both replaceable
 * through setters.
 */
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    public class CustomerWorkOrders
    {
        /// <summary>
        /// WorkOrders starts as a new empty WorkOrderList, while CustInfo holds
        /// default(CustomerInfo), the type's default value, until a caller assigns it.
        /// </summary>
        public CustomerWorkOrders()
        {
            m_oWOL = new WorkOrderList();
            m_oCustInfo = default(CustomerInfo);
        }

        public WorkOrderList WorkOrders
        {
            get
            {
                return m_oWOL;
            }
            set
            {
                m_oWOL = value;
            }
        }

        public CustomerInfo CustInfo
        {
            get
            {
                return m_oCustInfo;
            }
            set
            {
                m_oCustInfo = value;
            }
        }

        private WorkOrderList m_oWOL;
        private CustomerInfo m_oCustInfo;
    }
}
