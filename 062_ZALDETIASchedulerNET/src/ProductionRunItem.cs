/*
 * Ties one line item, identified by a Guid, to a work order by both its integer ID and its number
 * string; unset values are Guid.Empty, 0 and null.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class ProductionRunItem
    {
        private Guid    m_gLineItemID;
        private int     m_iWorkOrderID;
        private string  m_sWorkOrderNumber;

        public ProductionRunItem()
        {
        }

        public Guid LineItemID
        {
            get    { return m_gLineItemID; }
            set    { m_gLineItemID = value; }
        }

        public int WorkOrderID
        {
            get    { return m_iWorkOrderID; }
            set    { m_iWorkOrderID = value; }
        }

        public string WorkOrderNumber
        {
            get    { return m_sWorkOrderNumber; }
            set    { m_sWorkOrderNumber = value; }
        }
    }
}
