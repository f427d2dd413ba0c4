/*
 * Holds one branch location's address, contact and ownership values as public fields, and turns
 * them into an XML fragment for display code. The constructor gives every string field an empty
 * value, turns IsActive on and sets LocationType to Both, so a new Branch has no null fields until
 * a caller assigns one. GetSerialization writes a single Location element with one child per
 * field. It uses the shared writer settings from XmlSettingHelper. CountryCode, IsActive,
 * CompanyID and ParentBranchID are not written. ToString returns Name, so list controls that bind
 * Branch objects show that field.
 */
using System;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    public class Branch
    {
        //Members
        public int ID;
        public string Name;
        public string Code;
        public string Address1;
        public string Address2;
        public string City;
        public string State;
        public string Zip;
        public int CountryCode;
        public string Phone;
        public string Fax;
        public string Email;
        public bool IsActive;
        public int CompanyID;
        /// <summary>
        /// Zero by default, the same as ID and CompanyID; nothing in this class reads it.
        /// </summary>
        public int ParentBranchID;
        /// <summary>
        /// Separate from Name: GetSerialization writes this value under a "Branch" element, while
        /// ToString uses Name.
        /// </summary>
        public string BranchName;
        public LocationType LocationType;

        /// <summary>
        /// Strings start as empty rather than null. A Branch that has just been built therefore
        /// serializes to empty elements and returns an empty ToString, but callers can still set
        /// any field to null later.
        /// </summary>
        public Branch()
        {
            ID = 0;
            Name = string.Empty;
            Code = string.Empty;
            Address1 = string.Empty;
            Address2 = string.Empty;
            City = string.Empty;
            State = string.Empty;
            Zip = string.Empty;
            CountryCode = 0;
            Phone = string.Empty;
            Fax = string.Empty;
            Email = string.Empty;
            // New branches count as active unless a caller clears this flag.
            IsActive = true;
            CompanyID = 0;
            ParentBranchID = 0;
            BranchName = string.Empty;
            // Both is the starting location type. GetSerialization writes it by name, not by
            // number.
            LocationType = LocationType.Both;
        }

        /// <summary>
        /// To String of Branch is the branch name.
        /// </summary>
        public override string ToString()
        {
            // Returns Name, not BranchName; the two fields are kept apart.
            return Name;
        }

        /// <summary>
        /// Gets the branch XML serialization.  THis is used primarily for passing branch data to
        /// navigator controls for rendering.  The data served up is the branch details.
        /// </summary>
        /// <returns>The XML serialization of the branch.</returns>        
        public string GetSerialization()
        {
            System.Text.StringBuilder sbXml = new System.Text.StringBuilder();
            // The writer builds into sbXml, and the text in the builder is only complete after the
            // Flush and Close at the end of the method.
            XmlWriter oXmlTextWriter = XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());
            oXmlTextWriter.WriteStartElement("Location");

            //ID NODE
            oXmlTextWriter.WriteStartElement("ID");
            oXmlTextWriter.WriteString(ID.ToString());
            oXmlTextWriter.WriteEndElement();

            //NAME NODE
            oXmlTextWriter.WriteStartElement("Name");
            oXmlTextWriter.WriteString(Name);
            oXmlTextWriter.WriteEndElement();

            //CODE NODE
            oXmlTextWriter.WriteStartElement("Code");
            oXmlTextWriter.WriteString(Code);
            oXmlTextWriter.WriteEndElement();

            //Address 1 NODE
            oXmlTextWriter.WriteStartElement("Address1");
            oXmlTextWriter.WriteString(Address1);
            oXmlTextWriter.WriteEndElement();

            //Address 2 NODE
            oXmlTextWriter.WriteStartElement("Address2");
            oXmlTextWriter.WriteString(Address2);
            oXmlTextWriter.WriteEndElement();

            //City NODE
            oXmlTextWriter.WriteStartElement("City");
            oXmlTextWriter.WriteString(City);
            oXmlTextWriter.WriteEndElement();

            //State NODE
            oXmlTextWriter.WriteStartElement("State");
            oXmlTextWriter.WriteString(State);
            oXmlTextWriter.WriteEndElement();

            //Zip NODE
            oXmlTextWriter.WriteStartElement("Zip");
            oXmlTextWriter.WriteString(Zip);
            oXmlTextWriter.WriteEndElement();

            //Phone NODE
            oXmlTextWriter.WriteStartElement("Phone");
            oXmlTextWriter.WriteString(Phone);
            oXmlTextWriter.WriteEndElement();

            //Fax NODE
            oXmlTextWriter.WriteStartElement("Fax");
            oXmlTextWriter.WriteString(Fax);
            oXmlTextWriter.WriteEndElement();

            //Email NODE
            oXmlTextWriter.WriteStartElement("Email");
            oXmlTextWriter.WriteString(Email);
            oXmlTextWriter.WriteEndElement();

            //Branch NODE
            oXmlTextWriter.WriteStartElement("Branch");
            oXmlTextWriter.WriteString(BranchName);
            oXmlTextWriter.WriteEndElement();

            //LocationType Node
            oXmlTextWriter.WriteStartElement("LocationType");
            // Enum ToString writes the member name, for example "Both". DataDefinition writes its
            // enums as integers instead.
            oXmlTextWriter.WriteString(LocationType.ToString());
            oXmlTextWriter.WriteEndElement();

            // Closes the Location element; all child elements above sit inside it.
            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            // The result is the whole Location fragment, in whatever form XmlSettingHelper's
            // settings produce.
            return sbXml.ToString();
        }

    }
}
