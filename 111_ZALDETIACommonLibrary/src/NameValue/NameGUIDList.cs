using System;
using System.Xml;
using System.Collections;
using System.Text;
using System.Runtime.Remoting;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using System.IO;



namespace ZALDETIA.CommonLibrary.NameValue
{
	public class NameGUIDList : ZALDETIAArrayList
	{
		#region Private class level constants
		private const int SerializationVersion = 1;
		#endregion

		#region Constructors
		public NameGUIDList()
		{
		}
		public NameGUIDList( int capacity ) : base(capacity)
		{
		}
		public NameGUIDList( ICollection collection ) : base(collection)
		{
		}
		#endregion

		#region Public Properties
		public new NameGUID this[int indexin]
		{
			get{return (NameGUID) base[indexin];}
			set{base[indexin] = value;}
		}
		// Returns null if Name not found
		public NameGUID this[string name]
		{
			get
			{
				foreach(NameGUID nameGUID in this)
				{
					if (nameGUID.Name == name)
						return nameGUID;
				}
				return null;
			}
			set
			{
				// Replaces every entry with that name, not just the first. Nothing is added when
				// no entry matches.
				for (int i = 0; i < Count; ++i)
				{
					if (this[i].Name == name)
						this[i] = value;
				}
			}
		}
		#endregion

		#region xml Serialization
		public string GetSerialization()
		{
			StringBuilder myStringBuilder = new StringBuilder();
			XmlWriter myWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings());

			// The root element holds one clsnameguid element per entry, and loading walks those
			// children.
			myWriter.WriteStartElement("clsNameGuids");
			foreach(NameGUID n in this)
			{
				n.GetSerialization(myWriter);
			}
			myWriter.WriteEndElement();
			myWriter.Flush();
			myWriter.Close();

			return myStringBuilder.ToString();
		}
		public void LoadSerialization(string sXML)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			// Appends each loaded entry to whatever the list already holds.
			foreach (XmlNode node in doc.DocumentElement.ChildNodes)
			{
				NameGUID currentIn = new NameGUID();
				currentIn.LoadSerialization(node);
				this.Add(currentIn);
			}
		}
		#endregion

		#region Binary Serialization Version and Type overrides
		//DO NOT DELETE THIS CONSTANT either.
		private const short m_iBinarySerializeVersion = 1;		// if this is ever changed it's likel i should change the binary serialize/deserialize code
		//DO NOT DELETE THIS CONSTANT or you'll be hosed and fucked as hell because the serializations will no longer work.

		protected override short BinarySerializeVersion
		{
			// The base list writes this version and checks it on read. Changing it makes older
			// binary data unreadable.
			get { return NameGUIDList.m_iBinarySerializeVersion; }
		}

		protected override Type ChildObjectType
		{
			// Tells the base list which type to create for each child during binary loading.
			get { return typeof(NameGUID); }
		}
		#endregion

	}
}
