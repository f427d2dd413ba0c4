/*
 * Decides whether two zipped BOM XML payloads describe the same bill of materials. It loads both
 * into object trees, sorts them, and compares their re-serialized text. CompareDataBOM picks the
 * multi-level or flat path from the first payload via IsMultiLevelBom, loads both payloads with
 * LoadBomList or LoadFlatBomList, sorts, and compares the strings from GetBomString. The flat tree
 * runs BOMGroup to BOMItem to BOMInstruction and MBOMItem, each with a list class whose SortMe
 * orders it by name or ID through the comparers and recurses, and whose GetSerialization wraps the
 * children's XML. Sorting must happen before serialization so that element order in the source
 * does not affect the comparison.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{

	/// <summary>
	/// Defines helper methods to handle loading and comparing controlSetup BOM's.
	/// </summary>
	internal static class BomHelpers
	{
		/// <summary>
		/// Compares MultilevelBomList or FlatBomList.  Returns true if the BoMs match, otherwise false.
		/// </summary>
		public static bool CompareDataBOM(byte[] Bom1, byte[] Bom2)
		{
			// Starts as a match; each branch can only clear it.
			bool ciRetVal = true;

			// The format is chosen from Bom1 alone, so Bom2 is read with the same loader whatever
			// it holds; a null or empty Bom1 counts as flat.
			if (BomHelpers.IsMultiLevelBom(Bom1))
			{
				MultilevelBomList alBOM1 = BomHelpers.LoadBomList(Bom1);
				MultilevelBomList alBOM2 = BomHelpers.LoadBomList(Bom2);
				// Sorting both lists before serializing makes the result independent of source
				// order: groups listed B, A in one payload and A, B in the other yield the same
				// string.
				alBOM1.Sort();
				alBOM2.Sort();
				string sBOM1 = GetBomString(alBOM1);
				string sBOM2 = GetBomString(alBOM2);
				// Plain string equality on the serialized text, so any difference in names, values
				// or rounded numbers counts as a mismatch.
				if (sBOM1 != sBOM2)
					ciRetVal = false;
			}
			else
			{
				BOMGroupList alBOM1 = BomHelpers.LoadFlatBomList(Bom1);
				BOMGroupList alBOM2 = BomHelpers.LoadFlatBomList(Bom2);
				// SortMe sorts the groups by Name and recurses into items, instructions and MBOM
				// items, so nested order is normalized too.
				alBOM1.SortMe();
				alBOM2.SortMe();
				string sBOM1 = GetBomString(alBOM1);
				string sBOM2 = GetBomString(alBOM2);
				if (sBOM1 != sBOM2)
					ciRetVal = false;
			}

			return ciRetVal;
		}

		/// <summary>
		/// Gets a string from a flat BOM that is used to compare two bom's
		/// </summary>
		public static string GetBomString(BOMGroupList alBOM)
		{
			System.Text.StringBuilder merge = new System.Text.StringBuilder(); 
			// The TopLevel envelope is written only for a non-empty list, so an empty list
			// serializes to an empty string and two empty BOMs compare equal.
			bool bEnvelope = alBOM.Count > 0;

			if (bEnvelope)
			{
				merge.Append("<TopLevel>");
				merge.Append(System.Environment.NewLine);
			}

			foreach (BOMGroup bom in alBOM)
				merge.Append(bom.GetSerialization());
				
			if (bEnvelope)
			{
				merge.Append("</TopLevel>");
				merge.Append(System.Environment.NewLine);
			}

			return merge.ToString();
		}		

		/// <summary>
		/// Gets a string from a multi-level BOM that is used to compare two bom's
		/// </summary>
		public static string GetBomString(MultilevelBomList alBOM)
		{
			System.Text.StringBuilder merge = new System.Text.StringBuilder(); 
			// Same envelope rule as the flat overload: no wrapper when the list is empty.
			bool bEnvelope = alBOM.Count > 0;

			if (bEnvelope)
			{
				merge.Append("<TopLevel>");
				merge.Append(System.Environment.NewLine);
			}

			foreach (MultilevelBom oBom in alBOM)
			{
				// Serializations are concatenated in list order, so callers sort the list first
				// for an order-independent string.
				merge.Append(oBom.GetSerialization());
			}

			if (bEnvelope)
			{
				merge.Append("</TopLevel>");
				merge.Append(System.Environment.NewLine);
			}

			return merge.ToString();
		}		

		/// <summary>
		/// Unzips and parses the payload, then scans the children of LineItemBOMs under the root
		/// and stops at the first whose Multi attribute parses to true. Null or empty data, or a
		/// document without LineItemBOMs, gives false. Each child visited before a true one must
		/// carry a Multi attribute holding a boolean string, or the call throws.
		/// </summary>
		public static bool IsMultiLevelBom(byte[] data)
		{
			bool bIsMultiLevelBom = false; //assume until found otherwise

			if (null != data && data.Length > 0)
			{
				string xml = Zip.UnZipData(data);
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(xml);
				XmlNode top = doc.DocumentElement;
				if (null != top)
				{
					XmlNode itemsNode = top.SelectSingleNode("LineItemBOMs");
					if (null != itemsNode)
					{
						foreach (XmlNode cs in itemsNode.ChildNodes)
						{
							if (bool.Parse(cs.Attributes["Multi"].Value))
							{
								bIsMultiLevelBom = true;
								break;
							}
						}
					}
				}
			}

			return bIsMultiLevelBom;
		}
		
		/// <summary>
		/// LoadFlatBomList.  Loads a serializated flat BOM.
		/// </summary>
		public static BOMGroupList LoadFlatBomList(byte[] data)
		{
			// Flattens every BOMGroup in the payload into one list. For each child of LineItemBOMs
			// it adds the groups under CommonBOMGroups first, then the groups under each window's
			// BOMGroups, in document order. The Multi flag is not consulted, and null or empty
			// data returns an empty list.
			BOMGroupList alBOM = new BOMGroupList();
			if (data != null && data.Length > 0)
			{
				string xml = Zip.UnZipData(data);
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(xml);
				XmlNode top = doc.DocumentElement;
				if (top != null)
				{
					XmlNode itemsNode = top.SelectSingleNode("LineItemBOMs");
					if (itemsNode != null) 
					{
						foreach (XmlNode cs in itemsNode.ChildNodes)
						{
							XmlNode Node = cs.SelectSingleNode("CommonBOMGroups");
							if (Node != null)
							{
								foreach (XmlNode bg in Node.ChildNodes)
								{
									BOMGroup oBOM = new BOMGroup();
									// Each group is parsed from its own outer XML, so
									// BOMGroup.LoadSerialization sees the group element as the
									// document root.
									oBOM.LoadSerialization(bg.OuterXml);
									alBOM.Add(oBOM);
								}
							}

							Node = cs.SelectSingleNode("Windows");
							if (Node != null)
							{
								foreach (XmlNode window in Node.ChildNodes)
								{
									// Windows without a BOMGroups child are skipped rather than
									// treated as errors.
									XmlNode bomsNode = window.SelectSingleNode("BOMGroups");
									if (bomsNode != null) 
									{
										foreach (XmlNode bg in bomsNode.ChildNodes)
										{
											BOMGroup oBOM = new BOMGroup();
											oBOM.LoadSerialization(bg.OuterXml);
											alBOM.Add(oBOM);
										}
									}
								}
							}
						}
					}
				}
			}
			return alBOM;
		}

		/// <summary>
		/// LoadBomList.  Loads MultilevelBom.
		/// </summary>
		public static MultilevelBomList LoadBomList(byte[] data)
		{
			string s = null;
			// s stays null for null or empty data, which skips parsing and returns this empty
			// list.
			MultilevelBomList alBOM = new MultilevelBomList();
			if (null != data && data.Length > 0)
				s = Zip.UnZipData(data);

			if (s != null)
			{
				XmlDocument doc = new XmlDocument();
				doc.LoadXml(s);
				XmlNode top = doc.DocumentElement;
				if (top != null)
				{
					XmlNode itemsNode = top.SelectSingleNode("LineItemBOMs");
					if (itemsNode != null) 
					{
						// index1 numbers the children of LineItemBOMs from 1 and advances for
						// every child, including ones not flagged Multi. The third line item
						// therefore gets 3 even if the first was flat.
						int index1 = 1;
						int index2;
						
						foreach (XmlNode cs in itemsNode.ChildNodes)
						{
							// index2 restarts at 1 for each line item and advances once per window
							// node, even for a window with no BOMS child, so it is the window's
							// position within its line item.
							index2 = 1;
							// Only line items whose Multi attribute parses to true contribute
							// BOMs; the call throws if the attribute is missing or is not a
							// boolean string.
							if (bool.Parse(cs.Attributes["Multi"].Value) == true)
							{
								XmlNode oNode = cs.SelectSingleNode("CommonBOMS");
								if (oNode != null)
								{
									// Common BOMs sit two levels down: each child of CommonBOMS is
									// a container whose own children are the serialized BOMs, each
									// loaded from its outer XML and tagged Common with the
									// line-item index.
									foreach (XmlNode wg in oNode.ChildNodes)
									{
										foreach (XmlNode colWin in wg.ChildNodes)
										{
											MultilevelBom oBOM = new MultilevelBom();
											oBOM.LoadSerialization(colWin.OuterXml);
											oBOM.MullWindowGroupIndex = index1;
											oBOM.BomLevel = MultilevelBomLevelTypes.Common;
											// Runs after the index and level are assigned, so
											// those values are already set on the BOM when it is
											// called.
											BOMVarianceExceptionHelpers.SetMultilevelBomAssemblyProperties(oBOM);
                                            alBOM.Add(oBOM);
										}
									}
								}
								oNode = cs.SelectSingleNode("Windows");
								if (oNode != null)
								{
									foreach (XmlNode window in oNode.ChildNodes)
									{
										XmlNode colNode = window.SelectSingleNode("BOMS");
										if (colNode != null)
										{
											foreach (XmlNode colouritem in colNode.ChildNodes)
											{
												MultilevelBom oBOM = new MultilevelBom();
												// Window BOMs are loaded from the inner XML of each
												// BOMS child, so the child element itself is not
												// part of what is parsed.
												oBOM.LoadSerialization(colouritem.InnerXml);
												oBOM.MullWindowGroupIndex = index1;
												oBOM.BomLevel = MultilevelBomLevelTypes.Windows;
												// For example, the second window of the first line
												// item gets MullWindowGroupIndex 1 and WindowIndex
												// 2.
												oBOM.WindowIndex = index2;
												BOMVarianceExceptionHelpers.SetMultilevelBomAssemblyProperties(oBOM);
                                                alBOM.Add(oBOM);
											}
										}
										index2++;
									}
								}
							}
							index1 ++;
						}
					}
				}
			}

			return alBOM;
		}		
	}

	#region BomComparers

	/// <summary>
	/// Orders items by Name with culture-sensitive string.Compare, where a null name sorts before
	/// any non-null name.
	/// </summary>
	public class BOMItemComparer : IComparer<BOMItem>
    {
		public int Compare(BOMItem x, BOMItem y)
		{
			return string.Compare(x.Name, y.Name);
		}
    }

	/// <summary>
	/// Same Name ordering for groups; BOMGroupList.SortMe uses it.
	/// </summary>
	public class BOMGroupComparer : IComparer<BOMGroup>
	{
		public int Compare(BOMGroup x, BOMGroup y)
		{
			return string.Compare(x.Name, y.Name);
		}
	}

	public class BOMInstructionComparer : IComparer<BOMInstruction>
	{
		public int Compare(BOMInstruction x, BOMInstruction y)
		{
			return string.Compare(x.Name, y.Name);
		}
	}

	/// <summary>
	/// MBOM items have no Name, so they are ordered by ID.
	/// </summary>
	public class MBOMItemComparer : IComparer<MBOMItem>
	{
		public int Compare(MBOMItem x, MBOMItem y)
		{
			return string.Compare(x.ID, y.ID);
		}
	}

	#endregion

	#region BomLists

	public class BOMGroupList : System.Collections.Generic.List<BOMGroup>
	{
		/// <summary>
		/// Sorts the groups, then each group's items, which in turn sort their instructions and
		/// MBOM items, so one call normalizes the whole tree.
		/// </summary>
		public void SortMe()
		{
			Sort(new BOMGroupComparer());
			foreach (BOMGroup bom in this)
				bom.BomItemList.SortMe();
		}
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			xw.WriteStartElement("BOMGroupList");
			foreach (BOMGroup bom in this)
			{
				// WriteRaw inserts the child's XML text unescaped, so each child serialization
				// must itself be well-formed markup.
				xw.WriteRaw(bom.GetSerialization());
			}

			xw.WriteEndElement();
			// Flushing before ToString makes sure the buffered end element has reached the
			// builder.
			xw.Flush();
			xw.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			// Builds one BOMGroup per child of the root element and appends it, keeping any
			// entries already in the list.
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			foreach (XmlNode oNode in doc.DocumentElement.ChildNodes)
			{
				BOMGroup oBOM = new BOMGroup();
				oBOM.LoadSerialization(oNode);
				this.Add(oBOM);
			}
		}
	}

	public class BOMItemList : System.Collections.Generic.List<BOMItem>
	{
		public void SortMe()
		{
			// Items are sorted by Name first, then each item's instruction list by Name and its
			// MBOM list by ID.
			Sort(new BOMItemComparer());
			foreach (BOMItem item in this)
			{
				item.bomInstructionList.SortMe();
				item.MBomItemList.SortMe();
			}
		}
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			xw.WriteStartElement("BOMItemList");
			foreach (BOMItem bom in this)
			{
				xw.WriteRaw(bom.GetSerialization());
			}

			xw.WriteEndElement();
			xw.Flush();
			xw.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			foreach (XmlNode oNode in doc.DocumentElement.ChildNodes)
			{
				BOMItem oBOM = new BOMItem();
				oBOM.LoadSerialization(oNode);
				this.Add(oBOM);
			}
		}
	}

	public class BOMInstructionList : System.Collections.Generic.List<BOMInstruction>
	{
		public void SortMe()
		{
			// Instructions have no nested lists, so sorting stops here.
			Sort(new BOMInstructionComparer());
		}
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			xw.WriteStartElement("BOMInstructionList");
			foreach (BOMInstruction bom in this)
			{
				xw.WriteRaw(bom.GetSerialization());
			}

			xw.WriteEndElement();
			xw.Flush();
			xw.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			foreach (XmlNode oNode in doc.DocumentElement.ChildNodes)
			{
				BOMInstruction oBOM = new BOMInstruction();
				oBOM.LoadSerialization(oNode);
				this.Add(oBOM);
			}
		}
	}

	public class MBOMItemList : System.Collections.Generic.List<MBOMItem>
	{
		public void SortMe()
		{
			// MBOM items are leaves, so only this list is sorted.
			Sort(new MBOMItemComparer());
		}
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			xw.WriteStartElement("MBOMItemList");
			foreach (MBOMItem bom in this)
			{
				xw.WriteRaw(bom.GetSerialization());
			}

			xw.WriteEndElement();
			xw.Flush();
			xw.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			// Appends one MBOMItem per child of the root; a root with no children leaves the list
			// unchanged.
			foreach (XmlNode oNode in doc.DocumentElement.ChildNodes)
			{
				MBOMItem oBOM = new MBOMItem();
				oBOM.LoadSerialization(oNode);
				Add(oBOM);
			}
		}
	}
	#endregion


	#region BomGroup
	public class BOMGroup
	{
		private string m_sName;
		private BOMItemList m_alBomItemList; 

		public BOMGroup()
		{
			// The item list is created up front, so a new group sorts and serializes with an empty
			// BomItemList element instead of failing.
			m_alBomItemList = new BOMItemList();
		}
		public string Name
		{
			get { return m_sName;}
			set { m_sName = value;}
		}

		public BOMItemList BomItemList
		{
			get { return m_alBomItemList;} 
			set { m_alBomItemList = value;}
		}

		public string GetSerialization()
		{
			System.Text.StringBuilder merge = new System.Text.StringBuilder();

			XmlWriter xw = XmlWriter.Create(merge, XmlSettingHelper.GetSettings());
			xw.WriteStartElement("BOMGroup");
				xw.WriteStartElement("Name", null);
				// WriteString escapes markup characters in the name.
				xw.WriteString(this.Name);
				xw.WriteEndElement();
				xw.WriteStartElement("BomItemList", null);
				xw.WriteRaw(this.BomItemList.GetSerialization());
				xw.WriteEndElement();
			xw.WriteEndElement();
			xw.Flush();			
			xw.Close();

			return merge.ToString(); 
		}
		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			// Reads the first attribute of the Name child, not its text, and takes items from a
			// BomItems child. A missing child leaves the current value unchanged.
			XmlNode childNode = node.SelectSingleNode("Name");
			if (childNode != null)
			{
				this.Name = childNode.Attributes[0].Value;
			}
			childNode = node.SelectSingleNode("BomItems");
			if (childNode != null)
			{
				// Items are appended to the existing list, so loading the same node twice
				// duplicates them.
				m_alBomItemList.LoadSerialization(childNode.OuterXml);
			}
		}


	}
	#endregion

	#region BomItem
	public class BOMItem
	{
		private string m_sName;
		private string m_sValue;
		private BOMInstructionList m_alBOMInstructionList;
		private MBOMItemList m_alMBOMItemList; 

		public BOMItem()
		{
			// Both nested lists start empty, so a new item sorts and serializes without null
			// checks.
			m_alBOMInstructionList = new BOMInstructionList();
			m_alMBOMItemList = new MBOMItemList();
		}
		public string Name
		{
			get { return m_sName;}
			set { m_sName = value;}
		}
		public string Value
		{
			get { return m_sValue;}
			set { m_sValue = value;}
		}

		public BOMInstructionList bomInstructionList
		{
			get { return m_alBOMInstructionList;}
			set { m_alBOMInstructionList = value;}
		}

		public MBOMItemList MBomItemList
		{
			get { return m_alMBOMItemList;} 
			set { m_alMBOMItemList = value;}
		}

		public string GetSerialization()
		{
			System.Text.StringBuilder merge = new System.Text.StringBuilder();

			XmlWriter xw = XmlWriter.Create(merge, XmlSettingHelper.GetSettings());
			xw.WriteStartElement("BOMItem");
				xw.WriteStartElement("Name", null);
				xw.WriteString(this.Name);
				xw.WriteEndElement();
				xw.WriteStartElement("Value", null);
				xw.WriteString(this.Value);
				xw.WriteEndElement();
				xw.WriteStartElement("BomInstructionList", null);
				// Each nested list is embedded raw inside its own wrapper element.
				xw.WriteRaw(this.bomInstructionList.GetSerialization());
				xw.WriteEndElement();
				xw.WriteStartElement("MBomItemList", null);
				xw.WriteRaw(this.MBomItemList.GetSerialization());
				xw.WriteEndElement();
			xw.WriteEndElement();
			xw.Flush();			
			xw.Close();

			return merge.ToString(); 
		}
		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			// Each field comes from the first attribute of its child element. Instructions and
			// MBomItems children feed the nested lists by appending to them.
			XmlNode childNode = node.SelectSingleNode("Name");
			if (childNode != null)
			{
				this.Name = childNode.Attributes[0].Value;
			}
			childNode = node.SelectSingleNode("Value");
			if (childNode != null)
			{
				this.Value = childNode.Attributes[0].Value;
			}
			childNode = node.SelectSingleNode("Instructions");
			if (childNode != null)
			{
				m_alBOMInstructionList.LoadSerialization(childNode.OuterXml);
			}
			childNode = node.SelectSingleNode("MBomItems");
			if (childNode != null)
			{
				m_alMBOMItemList.LoadSerialization(childNode.OuterXml);
			}

		}
	}

	#endregion

	#region BomInstruction
	public class BOMInstruction
	{
		private string m_sName;
		private string m_sValue;

		public string Name
		{
			get { return m_sName;}
			set { m_sName = value;}
		}

		public string Value
		{
			get { return m_sValue;}
			set { m_sValue = value;}
		}

		public string GetSerialization()
		{
			System.Text.StringBuilder merge = new System.Text.StringBuilder();

			XmlWriter xw = XmlWriter.Create(merge, XmlSettingHelper.GetSettings());
			xw.WriteStartElement("BOMInstruction");
				xw.WriteStartElement("Name", null);
				xw.WriteString(this.Name);
				xw.WriteEndElement();
				xw.WriteStartElement("Value", null);
				xw.WriteString(this.Value);
				xw.WriteEndElement();
			xw.WriteEndElement();
			xw.Flush();			
			xw.Close();

			return merge.ToString(); 
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			// Name and Value each come from the first attribute of the matching child; an absent
			// child leaves the field as it was.
			XmlNode childNode = node.SelectSingleNode("Name");
			if (childNode != null)
			{
				this.Name = childNode.Attributes[0].Value;
			}

			childNode = node.SelectSingleNode("Value");
			if (childNode != null)
			{
				this.Value = childNode.Attributes[0].Value;
			}
		}
	}
	#endregion

	#region MBomItem
	public class MBOMItem
	{
		private string m_sID;
		private float m_fValue;
		private bool m_bCustomOrder;

		public string ID
		{
			get { return m_sID;}
			set { m_sID = value;}
		}

		public float Value
		{
			get { return m_fValue;}
			set { m_fValue = value;}
		}

		public bool CustomOrder
		{
			get { return m_bCustomOrder;}
			set { m_bCustomOrder = value;}
		}

		public string GetSerialization()
		{
			System.Text.StringBuilder merge = new System.Text.StringBuilder();

			XmlWriter xw = XmlWriter.Create(merge, XmlSettingHelper.GetSettings());
			xw.WriteStartElement("MBOMItem");
				// The invariant culture keeps the decimal separator a period whatever the machine
				// locale, so the same value always produces the same text.
				System.IFormatProvider formatter = CultureInfo.InvariantCulture;
				xw.WriteStartElement("ID", null);
				xw.WriteString(this.ID);
				xw.WriteEndElement();
				xw.WriteStartElement("Value", null);
				// Rounding to 6 decimal places hides float-to-double noise: 0.1f widens to
				// 0.100000001490116 and is written as 0.1.
				xw.WriteString(Math.Round(this.Value,6).ToString(formatter));
				xw.WriteEndElement();
				xw.WriteStartElement("CustomOrder", null);
				// bool.ToString writes True or False.
				xw.WriteString(this.CustomOrder.ToString());
				xw.WriteEndElement();
			xw.WriteEndElement();
			xw.Flush();			
			xw.Close();

			return merge.ToString(); 
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			XmlNode childNode;
			System.IFormatProvider formatter = CultureInfo.InvariantCulture;

			// A CultureInfo attribute on the node switches parsing to that culture; for example,
			// de-DE makes 1,5 parse as 1.5. Without it, the invariant culture is used.
			if (node.Attributes != null)
			{
				childNode = node.Attributes.GetNamedItem("CultureInfo");
				if (childNode != null)
					formatter = new CultureInfo(childNode.Value,true);
			}

			// Only ID and Value are read back; CustomOrder keeps its current value.
			childNode = node.SelectSingleNode("ID");
			if (childNode != null)
			{
				this.ID = childNode.Attributes[0].Value;
			}

			childNode = node.SelectSingleNode("Value");
			if (childNode != null)
			{
				this.Value = float.Parse(childNode.Attributes[0].Value, formatter);
			}
		}
	}
	#endregion
}
