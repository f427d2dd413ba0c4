/*
 * Two list types give their items an XML form alongside the binary form from the base list.
 * FaxQueueSecondaryList holds secondary entries and can deep-copy them, and FaxQueueDataList holds
 * whole FaxQueueData jobs. Each GetSerialization places the items' own XML inside a root element.
 * Each LoadSerialization builds one new item per child of the root and appends it to the list.
 */
using System;
using System.Globalization;
using System.Text;

using System.Xml;
using WeltaRia.WebCommon;



namespace ZALDETIA.CommonLibrary
{
	public class FaxQueueSecondaryList : WELLERIABinarySerializationList<FaxQueueSecondary>
	{
		private const short m_iBinarySerializeVersion = 1;
		
		/// <summary>
		/// Each item is cloned through its own CloneMe, so the new list shares no item objects with
		/// this one.
		/// </summary>
		public FaxQueueSecondaryList CloneMe()
		{
			FaxQueueSecondaryList faxQueueSecondaryList = new FaxQueueSecondaryList();
			foreach(FaxQueueSecondary i in this)
			{
				faxQueueSecondaryList.Add(i.CloneMe());
			}
			return faxQueueSecondaryList;
		}

		public string GetSerialization()
		{
			StringBuilder s = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(s, XmlSettingHelper.GetSettings());
			
			writer.WriteStartElement("FaxQueueSecondaryList");
			foreach(FaxQueueSecondary faxQueueSecondary in this)
				writer.WriteRaw(faxQueueSecondary.GetSerialization());
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return s.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			CultureInfo enUS = CultureInfo.InvariantCulture;
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			// Every child node of the root is parsed as an item and appended; items already in the
			// list are kept.
			foreach (XmlNode node in doc.DocumentElement.ChildNodes)
			{
                FaxQueueSecondary faxQueueSecondary = new FaxQueueSecondary();
                faxQueueSecondary.LoadSerialization(node);
				Add(faxQueueSecondary);
			}
		}

        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(FaxQueueSecondary); }
        }
	}

	public class FaxQueueDataList : WELLERIABinarySerializationList<FaxQueueData>
	{
		private const short m_iBinarySerializeVersion = 1;
		
		public string GetSerialization()
		{
			StringBuilder s = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(s, XmlSettingHelper.GetSettings());
			
			writer.WriteStartElement("FaxQueueDataList");
			foreach(FaxQueueData FaxQueueData in this)
				writer.WriteRaw(FaxQueueData.GetSerialization());
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return s.ToString();
		}

        public void LoadSerialization(string sXML)
        {
            CultureInfo enUS = CultureInfo.InvariantCulture;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                FaxQueueData FaxQueueData = new FaxQueueData();
                // Each node goes to the node overload, so a child lacking a required element
                // throws partway through, after earlier items were already added.
                FaxQueueData.LoadSerialization(node);
                Add(FaxQueueData);
            }
        }

        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(FaxQueueData); }
        }
	}
}
