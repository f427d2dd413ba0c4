/*
 * Holds one ID and a Secondary string and converts them to and from a FaxQueueData XML element and
 * a version-prefixed binary record. Both the XML and binary loaders overwrite the ID, so a loaded
 * object keeps the stored identity rather than the one the constructor made.
 */
using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary
{
	public class FaxQueueSecondary : WELLERIABinarySerialization
    {
		#region Private Variable Fields
	    private const short m_iBinarySerializeVersion = (short)1;
		private Guid			m_gID;
		private string			m_sSecondary;
		#endregion

		#region Constructor/Destructor
		/// <summary>
		/// Every new instance starts with its own random Guid, so an object that is never loaded
		/// still has a distinct ID.
		/// </summary>
		public FaxQueueSecondary()
		{
			m_gID = Guid.NewGuid();
		}

		#endregion

		#region Properties
        public Guid ID
		{
			get {return m_gID; }
			set {m_gID = value;}
		}
		public string Secondary
		{
			get { return m_sSecondary; }
			set { m_sSecondary = value; }
		}

		/// <summary>
		/// Returns a copy with a fresh ID and the same Secondary text, so the clone does not share
		/// identity with the source.
		/// </summary>
		public FaxQueueSecondary CloneMe()
		{
			FaxQueueSecondary cloneMe = new FaxQueueSecondary();
			cloneMe.ID = Guid.NewGuid();
			cloneMe.Secondary = this.Secondary;
			return cloneMe;
		}

		#endregion

		#region Methods
		public string GetSerialization()
		{
			System.Text.StringBuilder xmlString = new System.Text.StringBuilder();
			System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(xmlString, XmlSettingHelper.GetSettings());

			xmlWriter.WriteStartElement("FaxQueueData");
			xmlWriter.WriteStartElement("ID");
			xmlWriter.WriteString(ID.ToString());
			xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("Secondary");
			// A null Secondary writes an empty element, which loads back as an empty string.
			xmlWriter.WriteString(Secondary);
			xmlWriter.WriteEndElement();
			xmlWriter.WriteEndElement();

			xmlWriter.Flush();
			xmlWriter.Close();
			return (xmlString.ToString());
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(serialization);
			LoadSerialization(xmlDoc.DocumentElement);
		}

		/// <summary>
		/// Both elements are required: a missing one makes SelectSingleNode return null and the
		/// InnerText read throw, and ID text that is not a Guid throws a FormatException.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode current = node.SelectSingleNode("ID");
			ID =  new Guid(current.InnerText);
			current = node.SelectSingleNode("Secondary");
			Secondary = current.InnerText;
		}

        /// <summary>
        /// Writes the version, then the ID, then Secondary; the binary loader reads them back in
        /// that exact order.
        /// </summary>
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.ID);
            writer.Write(this.Secondary);
            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // A version mismatch throws before ID or Secondary is changed.
            short iClassVersion = reader.ReadOptimizedInt16();
            if (iClassVersion != m_iBinarySerializeVersion)
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());
            this.ID = reader.ReadGuid();
            this.Secondary = reader.ReadString();

            // Only a standalone call closes the reader, so a parent reading a longer stream can go
            // on using it.
            if (CalledFromParent == false)
                reader.Close();
        }
        #endregion
    }
}
