/*
 * Keeps an ordered list of EDI configuration items, deep-copies it, and turns it to and from an
 * XML string whose root element holds one child element per item. Every Add and AddRange call goes
 * through CheckMaxListCount, which raises MaxListCount once the count has reached ListCountMax.
 * The limit only signals and never blocks an insert. LoadSerialization builds each item from a
 * child node and appends it through Add, so loading can raise the event too.
 */
using System.Collections;
using System.Text;
using System.Xml;
namespace ZALDETIA.CommonLibrary.Quotation
{
    public class EDIConfiguratorDataList : ArrayList
    {
        private const int SerializationVersion = 1;

        public delegate void OnMaxListCount();
        public event OnMaxListCount MaxListCount;

        /// <summary>
        ///  List used for EDI Configurations
        /// </summary>
        public EDIConfiguratorDataList()
        {
            ListCountMax = int.MaxValue; // set for a very large amount to allow default of unlimited
        }

        /// <summary>
        /// Hides the ArrayList indexer with a typed one; reading an element that is not an
        /// EDIConfiguratorData throws InvalidCastException.
        /// </summary>
        public new EDIConfiguratorData this[int indexin]
        {
            get { return (EDIConfiguratorData)base[indexin]; }
            set { base[indexin] = value; }
        }

        public int ListCountMax { get; set; }

        public override int Add(object value)
        {
            int returnValue = base.Add(value);
            CheckMaxListCount();

            return returnValue;
        }

        public override void AddRange(ICollection c)
        {
            base.AddRange(c);
            CheckMaxListCount();
        }

        /// <summary>
        /// The clone is a fresh list with the default ListCountMax and no MaxListCount subscribers;
        /// each item is copied through its own CloneMe.
        /// </summary>
        public EDIConfiguratorDataList CloneMe()
        {
            EDIConfiguratorDataList oNewlist = new EDIConfiguratorDataList();

            foreach (EDIConfiguratorData oConfigData in this)
            {
                oNewlist.Add(oConfigData.CloneMe());
            }

            return oNewlist;
        }

        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("EDIDatas");
            writer.WriteAttributeString("Version", SerializationVersion.ToString());
            foreach (EDIConfiguratorData oItem in this)
            {
                // WriteRaw inserts each item's XML text unescaped, so every item must return a
                // well-formed fragment.
                writer.WriteRaw(oItem.GetSerialization());
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument xdoDoc = new XmlDocument();
            xdoDoc.LoadXml(sXML);
            foreach (XmlNode oNode in xdoDoc.DocumentElement.ChildNodes)
            {
                EDIConfiguratorData oEDIData = new EDIConfiguratorData();
                oEDIData.LoadSerialization(oNode);
                Add(oEDIData);
            }
        }

        private void CheckMaxListCount()
        {
            // Once the limit is reached, each further add raises the event again; with the default
            // int.MaxValue the count would have to reach that value first.
            if (Count >= ListCountMax && MaxListCount != null)
            {
                MaxListCount();
            }
        }
    }
}
