// BusinessSegmentData, used by 057 GetBusinessSegmentOptions.
namespace WeltaRia.WebCommon
{
    public class BusinessSegmentData
    {
        public int BusinessSegmentID { get; set; }
        public string BusinessSegmentName { get; set; }

        /// <summary>The list in the service's XML reply.</summary>
        public static BusinessSegmentDataList LoadSerialization(string xml)
        {
            return (BusinessSegmentDataList)new System.Xml.Serialization.XmlSerializer(typeof(BusinessSegmentDataList)).Deserialize(new System.IO.StringReader(xml));
        }
    }
}
