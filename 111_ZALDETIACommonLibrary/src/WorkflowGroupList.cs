// WorkflowGroupList, used by IDataAccess.GetAllWorkflowGroups, 106 and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowGroupList : List<WorkflowGroup>
    {
        /// <summary>
        /// The group with this GroupID, or null when the list has none: its callers look groups up by ID.
        /// </summary>
        public new WorkflowGroup this[int groupID]
        {
            get { return Find(g => g.GroupID == groupID); }
        }

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
