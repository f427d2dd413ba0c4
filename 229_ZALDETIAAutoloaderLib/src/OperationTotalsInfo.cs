/*
 * Holds usage counts for one operation: its type, user type, configurator type, whether it ran
 * locally, a sub-type, an optional brand id and a nested list of preference totals. It converts
 * this to and from an OperationTotalsInfo XML element, storing enums as their integer values in
 * the invariant culture. Every field is written only when it differs from the constructor's
 * default. Loading overwrites only the fields whose element is present, so a constructed record
 * that is then loaded keeps the defaults for anything left out.
 */
using System;
using System.Xml;
using System.Globalization;
namespace ZALDETIA.AutoloaderLib
{
	public class OperationTotalsInfo
	{
		private OperationType		m_eOperation;
		private UserTypes			m_eUserType;
		private int					m_iNumberUses;
		private ConfiguratorTypes	m_oConfiguratorType;
		private bool				m_bLocalOperation;
		private PreferenceTotalsInfoList	m_oPTIL;
		public OperationType Operation
		{
			get{return m_eOperation;}
			set{m_eOperation = value;}
		}
		public UserTypes UserType
		{
			get{return m_eUserType;}
			set{m_eUserType = value;}
		}
		public int NumberUses
		{
			get{return m_iNumberUses;}
			set{m_iNumberUses = value;}
		}
		public ConfiguratorTypes ConfiguratorType
		{
			get{return m_oConfiguratorType;}
			set{m_oConfiguratorType = value;}
		}
		public bool LocalOperation
		{
			get{return m_bLocalOperation;}
			set{m_bLocalOperation = value;}
		}

		public PreferenceTotalsInfoList PreferenceList
		{
			get
			{
				return m_oPTIL;
			}
			set
			{
				m_oPTIL = value;
			}
		}
        public string OperationSubType { get; set; }
        /// <summary>
        /// Reads OperationSubType as an integer and falls back to 0 when it is not one. For
        /// example, "12" gives 12, while "", null or "abc" all give 0.
        /// </summary>
        public int OperationSubTypeInt
        {
            get
            {
                Int32 retVal;
                if (!Int32.TryParse(OperationSubType, out retVal))
                {
                    retVal = 0;
                }
                return retVal;
            }
        }

        public int? BrandID { get; set; }

		/// <summary>
		/// These defaults are the exact values GetSerialization compares against. Changing one here
		/// without changing the matching test there would make that value vanish from the XML, or
		/// be written when it need not be.
		/// </summary>
		public OperationTotalsInfo()
		{
			Operation = OperationType.None;
			UserType = UserTypes.Internal;
			NumberUses = 0;
			ConfiguratorType = ConfiguratorTypes.ErrorCode;
			LocalOperation = true;
			PreferenceList = new PreferenceTotalsInfoList();
            OperationSubType = string.Empty;
            BrandID = null;
		}
		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("OperationTotalsInfo");
			if (Operation != OperationType.None)
			{
				oWriter.WriteStartElement("Operation");
				oWriter.WriteString((Convert.ToInt32(Operation).ToString(CultureInfo.InvariantCulture)));
				oWriter.WriteEndElement();
			}
			if (UserType !=  UserTypes.Internal) //Same as default
			{
				oWriter.WriteStartElement("UserType");
				oWriter.WriteString(Convert.ToInt32(UserType).ToString(CultureInfo.InvariantCulture));
				oWriter.WriteEndElement();
			}
			// Counts of zero or less are not written, so they read back as 0.
			if (NumberUses > 0)
			{
				oWriter.WriteStartElement("NumberUses");
				oWriter.WriteString((NumberUses.ToString(CultureInfo.InvariantCulture)));
				oWriter.WriteEndElement();
			}
			if (ConfiguratorType != ConfiguratorTypes.ErrorCode)
			{
				oWriter.WriteStartElement("ConfiguratorType");
				oWriter.WriteString(Convert.ToInt32(ConfiguratorType).ToString(CultureInfo.InvariantCulture));
				oWriter.WriteEndElement();
			}
			// Only false is written, as bool.ToString's "False", which Convert.ToBoolean parses on
			// load.
			if (LocalOperation != true)
			{
				oWriter.WriteStartElement("LocalOperation");
				oWriter.WriteString(LocalOperation.ToString());
				oWriter.WriteEndElement();
			}
			if (PreferenceList.Count > 0)
			{
				oWriter.WriteStartElement("PreferenceList");
				PreferenceList.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
            // The null check covers a caller who set OperationSubType to null, and both null and
            // empty produce no element.
            if (OperationSubType != null && OperationSubType.Length > 0)
            {
                oWriter.WriteStartElement("OperationSubType");
                oWriter.WriteString(OperationSubType);
                oWriter.WriteEndElement();
            }
            if (BrandID != null)
            {
                oWriter.WriteStartElement("BrandID");
                oWriter.WriteString(((int)BrandID).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement();
		}
		public void LoadSerialization(XmlNode node)
		{
			XmlNode oNode;
			oNode = node.SelectSingleNode("Operation");
			// The integer is cast straight to the enum, so a number with no named member still
			// loads without error.
			if (oNode != null) Operation =  (OperationType)(Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture));
			oNode = node.SelectSingleNode("UserType");
			if (oNode != null) UserType =  (UserTypes)(Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture) );
			oNode = node.SelectSingleNode("NumberUses");
			if (oNode != null) NumberUses = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
			oNode = node.SelectSingleNode("ConfiguratorType");
			if (oNode != null) ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
			oNode = node.SelectSingleNode("LocalOperation");
			if (oNode != null) LocalOperation = Convert.ToBoolean(oNode.InnerText);
			oNode = node.SelectSingleNode("PreferenceList");
			// The PreferenceList wrapper's inner XML is passed on to
			// PreferenceTotalsInfoList.LoadSerialization.
			if (oNode != null) PreferenceList.LoadSerialization(oNode.InnerXml);
            oNode = node.SelectSingleNode("OperationSubType");
            if (oNode != null) OperationSubType = oNode.InnerText;
            oNode = node.SelectSingleNode("BrandID");
            if (oNode != null) BrandID = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
        }
	}
}
