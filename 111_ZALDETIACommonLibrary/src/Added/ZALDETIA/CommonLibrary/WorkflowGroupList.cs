// WorkflowGroupList: missing from the first commit; written from its callers (IDataAccess.GetAllWorkflowGroups, 106, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowGroupList : List<WorkflowGroup>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            List<WorkflowGroup> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<WorkflowGroup>>(xml);
            if (items != null)
                AddRange(items);
        }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<WorkflowGroup> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<WorkflowGroup>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
