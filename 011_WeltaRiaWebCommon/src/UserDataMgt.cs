/*
 * Holds one user's fields and serializes them two ways, both walking m_Fields. The XML form writes
 * a list of users as sibling "user" elements, each non-null property a child element with its text
 * in a Value attribute, and LoadSerialization wraps them in a root to read them back. The binary
 * form writes a version number, then every property through SerializationWriter.WriteObject with
 * no names, so LoadBinarySerialization must read the same properties in the same order and throws
 * on any other version.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Xml;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// A user as the user management screens and services read and save it: login, contact,
	/// company, markup limits and the lists of brands, sales reps and supported users.
	/// </summary>
	public class UserDataMgt : WELLERIAWebServicesCommonBinarySerialization
	{
		/// <summary>
		/// Must change when a property is added, removed or moved, since binary values are
		/// identified only by their position in m_Fields.
		/// </summary>
		private const Int16 m_iBinarySerializeVersion = 1;

		/// <summary>
		/// A property of a type FromXmlText doesn't name and Convert.ChangeType can't build, such
		/// as List&lt;string&gt;, would write to XML but fail on load.
		/// </summary>
		public Guid UserID { get; set; }
		public string UserName { get; set; }
		public string Password { get; set; }
		public byte[] HashedPassword { get; set; }
		public byte[] Salt { get; set; }
		public string QuoteHeaderConfigXML { get; set; }
		public DateTime LastUpdate { get; set; }
		public DateTime LastServerLogin { get; set; }
		public DateTime PasswordExpirationDate { get; set; }
		public bool SuperUser { get; set; }
		public bool Manufacturer { get; set; }
		public bool ManufacturerRestrictedClients { get; set; }
		public bool AutoAddNewBrands { get; set; }
		public bool TwoStep { get; set; }
		public string SecurityXML { get; set; }
		public Guid GroupID { get; set; }
		public string GroupName { get; set; }
		public string FirstName { get; set; }
		public string LastName { get; set; }
		public string FullName { get; set; }
		public string Email { get; set; }
		public string Phone { get; set; }
		public string CellPhoneNumber { get; set; }
		public string Fax { get; set; }
		public string Address1 { get; set; }
		public string Address2 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string Zipcode { get; set; }
		public string UserProjects { get; set; }
		public float MinMarkupPct { get; set; }
		public float MaxMarkupPct { get; set; }
		public float MinMarkupAmt { get; set; }
		public float MaxMarkupAmt { get; set; }
		public float TwoStepMarkupAmt { get; set; }
		public float TwoStepMarkupPct { get; set; }
		public int MarkupDisplayType { get; set; }
		public string CompanyName { get; set; }
		public string CompanyAddress1 { get; set; }
		public string CompanyAddress2 { get; set; }
		public string CompanyAddress3 { get; set; }
		public string CompanyCity { get; set; }
		public string CompanyState { get; set; }
		public string CompanyZip { get; set; }
		public string CompanyPhone { get; set; }
		public string CompanyFax { get; set; }
		public string CompanyEmail { get; set; }
		public Guid SalesRepID { get; set; }
		public Guid ClientDefaultID { get; set; }
		public int UserStatus { get; set; }
		public int WindowStoreDefaultID { get; set; }
		public int BusinessSegmentDefaultID { get; set; }
		public int RemoteServerID { get; set; }
		public int DealerAdmin { get; set; }
		public int UserNamePrefix { get; set; }
		public int UserContext { get; set; }
		public string CustomField1 { get; set; }
		public string CustomField2 { get; set; }
		public string CustomField3 { get; set; }
		public string CustomField4 { get; set; }
		public string CustomField5 { get; set; }
		public string IntegrationID { get; set; }
		public string ContactID { get; set; }
		public string ContactName { get; set; }
		/// <summary>
		/// Start empty, so a missing element or an empty Value loads as an empty list; e.g.
		/// BrandIDs 3 and 7 write Value="3,7" and read back as [3, 7].
		/// </summary>
		public List<int> BrandIDs { get; set; } = new List<int>();
		public List<Guid> SalesRepIDs { get; set; } = new List<Guid>();
		public List<Guid> SupportedUsers { get; set; } = new List<Guid>();

		/// <summary>The properties in declaration order: the order of both serializations.</summary>
		private static readonly PropertyInfo[] m_Fields = typeof(UserDataMgt).GetProperties(BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly).OrderBy(p => p.MetadataToken).ToArray();

		public override string ToString()
		{
			// Never returns null.
			return UserName ?? String.Empty;
		}

		/// <summary>
		/// The users of the list as "user" elements, one child element per property with its value in
		/// the Value attribute; the list writes the root around them.
		/// </summary>
		public string GetSerialization(UserDataMgtList users)
		{
			StringBuilder sb = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.OmitXmlDeclaration = true;
			// Fragment conformance allows several root-level "user" elements; an empty list gives
			// an empty string.
			settings.ConformanceLevel = ConformanceLevel.Fragment;
			using (XmlWriter writer = XmlWriter.Create(sb, settings))
			{
				// Serializes the users argument only, not this instance.
				foreach (UserDataMgt user in users)
				{
					writer.WriteStartElement("user");
					foreach (PropertyInfo field in m_Fields)
					{
						object value = field.GetValue(user);
						// Null strings, byte arrays or lists write no element, so on load they
						// keep the new user's default.
						if (value == null)
							continue;
						writer.WriteStartElement(field.Name);
						writer.WriteAttributeString("Value", ToXmlText(value));
						writer.WriteEndElement();
					}
					writer.WriteEndElement();
				}
			}
			return sb.ToString();
		}

		/// <summary>Reads the "user" elements that GetSerialization wrote.</summary>
		public UserDataMgtList LoadSerialization(string serialized)
		{
			UserDataMgtList users = new UserDataMgtList();
			XmlDocument xmlDoc = new XmlDocument();
			// The root makes the fragment one document; an empty string yields no users.
			xmlDoc.LoadXml("<users>" + serialized + "</users>");
			foreach (XmlNode userNode in xmlDoc.DocumentElement.ChildNodes)
			{
				UserDataMgt user = new UserDataMgt();
				foreach (PropertyInfo field in m_Fields)
				{
					// Matched by property name, so renaming a property loses its value from XML
					// written under the old name.
					XmlNode node = userNode.SelectSingleNode(field.Name);
					if (node != null)
						field.SetValue(user, FromXmlText(field.PropertyType, node.Attributes["Value"].Value));
				}
				users.Add(user);
			}
			return users;
		}

		/// <summary>
		/// Byte arrays as Base64, dates in round-trip form keeping their Kind, lists comma-joined,
		/// the rest in the invariant culture so numbers read back under any locale.
		/// </summary>
		private static string ToXmlText(object value)
		{
			if (value is byte[] bytes)
				return Convert.ToBase64String(bytes);
			if (value is DateTime date)
				return XmlConvert.ToString(date, XmlDateTimeSerializationMode.RoundtripKind);
			// Strings are excluded because they are IEnumerable of chars; Guids join in their
			// hyphenated form, which Guid.Parse reads back.
			if (value is System.Collections.IEnumerable items && !(value is string))
				return String.Join(",", items.Cast<object>());
			return Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Inverse of ToXmlText by property type; int, float and bool fall to Convert.ChangeType,
		/// e.g. "True" to true and "12.5" to 12.5f.
		/// </summary>
		private static object FromXmlText(Type type, string text)
		{
			if (type == typeof(string))
				return text;
			if (type == typeof(byte[]))
				return Convert.FromBase64String(text);
			if (type == typeof(Guid))
				return new Guid(text);
			if (type == typeof(DateTime))
				return XmlConvert.ToDateTime(text, XmlDateTimeSerializationMode.RoundtripKind);
			// RemoveEmptyEntries turns an empty Value into an empty list instead of a parse error.
			if (type == typeof(List<int>))
				return text.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(int.Parse).ToList();
			if (type == typeof(List<Guid>))
				return text.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(Guid.Parse).ToList();
			return Convert.ChangeType(text, type, System.Globalization.CultureInfo.InvariantCulture);
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			foreach (PropertyInfo field in m_Fields)
				writer.WriteObject(field.GetValue(this));
			// Bytes only for a top-level write to memory; nested and file writes return null.
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// Checked first, so a mismatch throws before any property is set.
			Int16 iOurVersion = reader.ReadOptimizedInt16();
			if (iOurVersion != m_iBinarySerializeVersion)
				throw (new Exception(SerializationReader.GetVersionMismatchMessage()));
			foreach (PropertyInfo field in m_Fields)
				field.SetValue(this, reader.ReadObject());
			// A parent that passed its reader keeps reading after this, so only a top-level load
			// closes it.
			if (CalledFromParent == false)
				reader.Close();
		}
	}
}
