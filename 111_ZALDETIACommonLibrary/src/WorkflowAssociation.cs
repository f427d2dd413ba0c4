// WorkflowAssociation, used by 219's workflow forms and kept by RemoteDataAccessSQL as a row of WorkflowAssociations:
// one order type, business segment and client a workflow applies to. Two associations are equal when the three match,
// whatever workflow they belong to.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowAssociation
    {
        public WorkflowAssociation(string workflowName, int orderType, int businessSegment, Guid client)
        {
            WorkflowName = workflowName;
            OrderType = orderType;
            BusinessSegment = businessSegment;
            Client = client;
        }

        public string WorkflowName { get; private set; }
        public int OrderType { get; private set; }
        public int BusinessSegment { get; private set; }
        public Guid Client { get; private set; }

        public override bool Equals(object obj)
        {
            WorkflowAssociation other = obj as WorkflowAssociation;
            return other != null && other.OrderType == OrderType && other.BusinessSegment == BusinessSegment && other.Client == Client;
        }

        public override int GetHashCode()
        {
            return OrderType ^ (BusinessSegment << 8) ^ Client.GetHashCode();
        }
    }
}
