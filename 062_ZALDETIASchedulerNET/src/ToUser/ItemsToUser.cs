/*
 * Pairs a user, given by Guid, user name, first and last name, with an item, given by an int ID
 * and a byte type, and serializes itself through the reflection-based helpers it inherits from
 * BaseSerialization. Both directions pass every public property returned by
 * GetType().GetProperties(), so adding a public property changes the XML. GetSerialization wraps
 * the output in an itemtouser element, which is the name ItemsToUserList selects when reading a
 * list.
 */
namespace ZALDETIA.SchedulerNET.ToUser
{
	using System;
	using System.Reflection;
	using ZALDETIA.CommonLibrary;

	/// <summary>
	/// Summary description for ItemsToUser.
	/// </summary>
	public class ItemsToUser : BaseSerialization
	{
		private Guid m_UserId = Guid.Empty;
		private string m_UserName = string.Empty;
		private string m_FirstName = string.Empty;
		private string m_LastName = string.Empty;
		private int m_ItemId;
		private byte m_ItemType;


		#region "Properties"
		public string LastName
		{
			get
			{
				return m_LastName;
			}
			set
			{
				m_LastName = value;
			}
		}
		public string FirstName
		{
			get
			{
				return m_FirstName;
			}
			set
			{
				m_FirstName = value;
			}
		}
		public byte ItemType
		{
			get
			{
				return m_ItemType;
			}
			set
			{
				m_ItemType = value;
			}
		}
		public int ItemId
		{
			get
			{
				return m_ItemId;
			}
			set
			{
				m_ItemId = value;
			}
		}
		public Guid UserId
		{
			get
			{
				return m_UserId;
			}
			set
			{
				m_UserId = value;
			}
		}

		public string UserName
		{
			get
			{
				return m_UserName;
			}
			set
			{
				m_UserName = value;
			}
		}
		#endregion

		#region overrides

		public override string ToString()
		{
            // With the default empty names this returns a single space; if a setter stored null in
            // either name, the ToString call on it throws NullReferenceException.
            return this.m_FirstName.ToString() + " ".ToString() + this.m_LastName.ToString();
		}
		#endregion


		#region serialization
		public void LoadSerialization(string sXml)
		{
			// Uses the runtime type, so a subclass's extra public properties are read as well.
			PropertyInfo[] pi = this.GetType().GetProperties();
			this.LoadSerialization(sXml, this.GetType(), (object) this, pi);
		}

		public void GetSerialization(System.Xml.XmlWriter oXmlTextWriter)
		{
			oXmlTextWriter.WriteStartElement("itemtouser");

			PropertyInfo[] pi = this.GetType().GetProperties();
			// Writes only the itemtouser element and its content into the caller's writer;
			// flushing and closing are left to the caller.
			this.GetSerialization(oXmlTextWriter,this.GetType(),(object) this,pi);


			oXmlTextWriter.WriteEndElement();
		}
		#endregion
	}
}
