// WorkflowList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowList : List<Workflow>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            Clear();
            List<Workflow> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<Workflow>>(xml);
            if (items != null)
                AddRange(items);
        }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<Workflow> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<Workflow>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
