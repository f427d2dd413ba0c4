// WorkflowGrpList, used by 106 and 121, which load and save the workflow groups.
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
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
