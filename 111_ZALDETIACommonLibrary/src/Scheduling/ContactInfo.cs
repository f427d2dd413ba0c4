/*
 * Holds a contact's name, postal address and phone numbers as strings. It offers a copy
 * constructor and a writer that emits each value as its own XML element.
 */
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Scheduling
{
	public class ContactInfo
	{
		public ContactInfo()
		{
		}

        /// <summary>
        /// Copies the ten string properties one by one. Strings are immutable, so the copy shares
        /// nothing that can change in place. Passing null throws NullReferenceException on the
        /// first read.
        /// </summary>
        public ContactInfo(ContactInfo info)
        {
            this.Name = info.Name;
            this.Address1 = info.Address1;
            this.Address2 = info.Address2;
            this.Address3 = info.Address3;
            this.City = info.City;
            this.State = info.State;
            this.ZipCode = info.ZipCode;
            this.Country = info.Country;
            this.Phone = info.Phone;
            this.Fax = info.Fax;
        }

		/// <summary>
		/// Every property starts null under the parameterless constructor, so ToString can return
		/// null.
		/// </summary>
		public string Name { get; set; }
		public string Address1 { get; set; }
		public string Address2 { get; set; }
		public string Address3 { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string ZipCode { get; set; }
		public string Country { get; set; }
		public string Phone { get; set; }
		public string Fax { get; set; }

		public override string ToString()
		{
			return this.Name;
		}

		/// <summary>
		/// Emits ten sibling elements in a fixed order with no enclosing element, so a caller that
		/// needs a single element must wrap the fragment itself. Whether the writer accepts several
		/// top-level elements depends on the settings from XmlSettingHelper.
		/// </summary>
		public string GenerateXML()
		{
			StringBuilder builder = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());

			writer.WriteStartElement("Name");
			writer.WriteString(this.Name);
			writer.WriteEndElement();

			writer.WriteStartElement("Address1");
			writer.WriteString(this.Address1);
			writer.WriteEndElement();

			writer.WriteStartElement("Address2");
			writer.WriteString(this.Address2);
			writer.WriteEndElement();

			writer.WriteStartElement("Address3");
			writer.WriteString(this.Address3);
			writer.WriteEndElement();

			writer.WriteStartElement("City");
			writer.WriteString(this.City);
			writer.WriteEndElement();

			writer.WriteStartElement("State");
			writer.WriteString(this.State);
			writer.WriteEndElement();

			writer.WriteStartElement("ZipCode");
			writer.WriteString(this.ZipCode);
			writer.WriteEndElement();

			writer.WriteStartElement("Country");
			writer.WriteString(this.Country);
			writer.WriteEndElement();

			writer.WriteStartElement("Phone");
			writer.WriteString(this.Phone);
			writer.WriteEndElement();

			writer.WriteStartElement("Fax");
			writer.WriteString(this.Fax);
			writer.WriteEndElement();

			writer.Flush();
			writer.Close();

			return builder.ToString();
		}
	}
}
