/*
 * A list of CustomCodeInfo items that writes itself as a CustomCodeInfoList element with one child
 * per item, and rebuilds items from such an element.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
	public class CustomCodeInfoList : System.Collections.Generic.List<CustomCodeInfo>
	{
		/// <summary>
		/// The new list holds the same item objects, not copies, so editing an item through either
		/// list shows in both.
		/// </summary>
		public CustomCodeInfoList Clone()
		{
			CustomCodeInfoList oList = new CustomCodeInfoList();
			foreach (CustomCodeInfo oInfo in this)
			{
				oList.Add(oInfo);
			}
			return oList;
		}

		public void GetSerialization(System.Xml.XmlWriter oWriter)
		{
			//Begin Element: CustomCodeInfoList
			oWriter.WriteStartElement(@"CustomCodeInfoList");

			foreach (CustomCodeInfo oInfo in this)
			{
				oInfo.GetSerialization(oWriter);
			}

			//End Element: CustomCodeInfoList
			oWriter.WriteEndElement();

		}
		public void LoadSerialization(string sXML)
		{
			System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
			oDoc.LoadXml(sXML);

			// Each child of the root becomes a new item appended after any existing entries.
			foreach (System.Xml.XmlNode node in oDoc.DocumentElement.ChildNodes)
			{
				CustomCodeInfo oInfo = new CustomCodeInfo();
				oInfo.LoadSerialization(node);
				this.Add(oInfo);
			}
		}
	}
}
