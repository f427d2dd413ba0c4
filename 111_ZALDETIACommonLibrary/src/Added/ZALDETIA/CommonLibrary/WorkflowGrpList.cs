// WorkflowGrpList: missing from the first commit; written from its callers (106 and 121 load and save the workflow groups).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowGrpList : List<WorkflowGrp>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            List<WorkflowGrp> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<WorkflowGrp>>(xml);
            if (items != null)
                AddRange(items);
        }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<WorkflowGrp> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<WorkflowGrp>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
