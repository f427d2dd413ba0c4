// ReportAssociations, used by 106's UpdateReportAssociationSetting.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ReportAssociations : List<ReportAssociation>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        public string GetSerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this); }
    }
}
