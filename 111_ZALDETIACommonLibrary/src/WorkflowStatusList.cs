// WorkflowStatusList, used by IDataAccess.LoadWorkflowStatus, 106 and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowStatusList : List<WorkflowStatus>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        /// <summary>A copy to edit: new items with the same values, so the original list and its items stay as they are.</summary>
        public WorkflowStatusList Clone()
        {
            WorkflowStatusList copy = new WorkflowStatusList();
            foreach (WorkflowStatus status in this)
                copy.Add(new WorkflowStatus { StatusID = status.StatusID, StatusName = status.StatusName, StatusType = status.StatusType, StatusOrder = status.StatusOrder });
            return copy;
        }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
