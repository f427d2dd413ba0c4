/*
 * Mutable value pair joining a line item Guid to an integer work-order ID.
 */
using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public struct PairOfID
    {
        public Guid LineItemID;
        public int WorkOrderID;
    }
}
