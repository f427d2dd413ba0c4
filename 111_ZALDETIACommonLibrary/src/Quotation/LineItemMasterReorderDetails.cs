/*
 * Holds the details needed to create a quote by reordering a previous order: contact data, defect
 * text and a list of previous lines to reorder. The object round-trips through two formats, an XML
 * string written with XmlWriter and read back through XmlDocument, and a versioned binary stream.
 * In both formats the nested LineItemMasterReorderLineList is serialized inside the details, so
 * the two classes' formats must stay in step. ReorderDetailsID is written by neither format, so a
 * new instance that loads either one keeps the -1 set by the constructor.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemMasterReorderDetails : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary stream and checked on load; a stream whose leading value
        /// differs makes LoadBinarySerialization throw before any field is read.
        /// </summary>
        private short m_iBinarySerializeVersion = 1;

        public LineItemMasterReorderDetails()
        {
            // Strings start empty rather than null, which GetSerialization relies on: it compares
            // each field with a fresh instance and omits fields still equal to string.Empty. The
            // -1 ID marks an instance with no assigned ID.
            ReorderDetailsID = -1;
            ReorderLines = new LineItemMasterReorderLineList();
            AdditionalComments = string.Empty;
            CellPhone = string.Empty;
            ContactPerson = string.Empty;
            DefectDescription = string.Empty;
            Email = string.Empty;
            OfficePhone = string.Empty;
            PreviousOrderNumber = string.Empty;
            SerialNumber = string.Empty;
        }

        #region Public Properties

        public int ReorderDetailsID { get; set; }
        public string PreviousOrderNumber { get; set; }
        public string SerialNumber { get; set; }
        public string DefectDescription { get; set; }
        public string AdditionalComments { get; set; }
        public string ContactPerson { get; set; }
        public string OfficePhone { get; set; }
        public string CellPhone { get; set; }
        public string Email { get; set; }
        public LineItemMasterReorderLineList ReorderLines { get; set; }

        #endregion Public Properties

        #region Public Methods

        /// <summary>
        /// Strings are copied by reference, which is enough because strings are immutable.
        /// ReorderLines.Clone gives the clone its own list and clones each line, so editing the
        /// clone's lines leaves this instance unchanged.
        /// </summary>
        public LineItemMasterReorderDetails Clone()
        {
            var clone = new LineItemMasterReorderDetails()
            {
                ReorderDetailsID = ReorderDetailsID,
                PreviousOrderNumber = PreviousOrderNumber,
                SerialNumber = SerialNumber,
                DefectDescription = DefectDescription,
                AdditionalComments = AdditionalComments,
                ContactPerson = ContactPerson,
                OfficePhone = OfficePhone,
                CellPhone = CellPhone,
                Email = Email,
                ReorderLines = ReorderLines.Clone()
            };

            return clone;
        }

        /// <summary>
        /// Returns false when any of PreviousOrderNumber, DefectDescription, ContactPerson,
        /// OfficePhone or Email is null or empty, or when there are no reorder lines; SerialNumber,
        /// AdditionalComments and CellPhone may stay empty.
        /// </summary>
        public bool HasValidData()
        {
            //check to make sure everything has proper data to create the Quote via a Reorder of a previous one.
            var isValid = true;

            //Check if needed properties have valid data
            if (string.IsNullOrEmpty(PreviousOrderNumber) ||
                string.IsNullOrEmpty(DefectDescription) ||
                string.IsNullOrEmpty(ContactPerson) ||
                string.IsNullOrEmpty(OfficePhone) ||
                string.IsNullOrEmpty(Email) ||
                ReorderLines.Count == 0)
            {
                //These properties must have data
                isValid = false;
            }

            return isValid;
        }

        /// <summary>
        /// Returns true when the two differ, not when they match, and a null argument counts as
        /// different. Strings are compared with !=, so the check is case-sensitive and null differs
        /// from empty. Lines are matched only by major number, minor number and description, in any
        /// order; their PreviousLineItemMasterID and PreviousOrderNumber are not compared.
        /// </summary>
        public bool CompareReorderDetails(LineItemMasterReorderDetails compareDetails)
        {
            var isDifferent = false;

            //compare all elements for a difference
            isDifferent = compareDetails == null;

            if (!isDifferent)
                isDifferent = compareDetails.AdditionalComments != AdditionalComments ||
                              compareDetails.CellPhone != CellPhone ||
                              compareDetails.ContactPerson != ContactPerson ||
                              compareDetails.DefectDescription != DefectDescription ||
                              compareDetails.Email != Email ||
                              compareDetails.OfficePhone != OfficePhone ||
                              compareDetails.PreviousOrderNumber != PreviousOrderNumber ||
                              compareDetails.SerialNumber != SerialNumber ||
                              compareDetails.ReorderLines.Count != ReorderLines.Count;

            // Each line of this instance is searched for in the other list. Equal counts with
            // duplicates can hide a difference: lines A,A here against A,B there finds A both
            // times and reports no difference.
            if (!isDifferent && compareDetails.ReorderLines.Count == ReorderLines.Count)
                //compare each reorder line for a difference
                foreach (var reorderLine in ReorderLines)
                {
                    var lineMatch = false;

                    foreach (var compareReorderLine in compareDetails.ReorderLines)
                    {
                        if (compareReorderLine.PreviousMajorLineNumber == reorderLine.PreviousMajorLineNumber &&
                            compareReorderLine.PreviousMinorLineNumber == reorderLine.PreviousMinorLineNumber &&
                            compareReorderLine.PreviousLineDescription == reorderLine.PreviousLineDescription)
                            lineMatch = true;

                        if (lineMatch)
                            break;
                    }

                    if (!lineMatch)
                    {
                        isDifferent = true;
                        break;
                    }
                }

            return isDifferent;
        }

        public string GetSerialization()
        {
            // A default instance supplies the baseline, and each string field is written only when
            // it differs from its constructor value. For example, an empty SerialNumber is
            // omitted, and on load the missing element leaves the target's SerialNumber unchanged.
            var reorderDetails = new LineItemMasterReorderDetails();

            var xmlOutput = new StringBuilder();
            var xw = XmlWriter.Create(xmlOutput, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("LineItemMasterReorderDetails");

            if (reorderDetails.PreviousOrderNumber != PreviousOrderNumber)
                xw.WriteElementString("PreviousOrderNumber", PreviousOrderNumber);
            if (reorderDetails.SerialNumber != SerialNumber) xw.WriteElementString("SerialNumber", SerialNumber);
            if (reorderDetails.DefectDescription != DefectDescription)
                xw.WriteElementString("DefectDescription", DefectDescription);
            if (reorderDetails.AdditionalComments != AdditionalComments)
                xw.WriteElementString("AdditionalComments", AdditionalComments);
            if (reorderDetails.ContactPerson != ContactPerson) xw.WriteElementString("ContactPerson", ContactPerson);
            if (reorderDetails.OfficePhone != OfficePhone) xw.WriteElementString("OfficePhone", OfficePhone);
            if (reorderDetails.CellPhone != CellPhone) xw.WriteElementString("CellPhone", CellPhone);
            if (reorderDetails.Email != Email) xw.WriteElementString("Email", Email);

            // The lines are always written, as the list's own XML placed unescaped inside a
            // ReorderLines element; LoadSerialization hands that element's inner XML back to the
            // list.
            xw.WriteStartElement("ReorderLines");
            xw.WriteRaw(ReorderLines.GetSerialization());
            xw.WriteEndElement();

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return xmlOutput.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            var xnd = new XmlDocument();
            xnd.LoadXml(serialization);

            LoadSerialization(xnd.DocumentElement);
        }

        /// <summary>
        /// Matches child elements by name. Unknown elements are ignored and missing ones leave the
        /// property as it was, so loading into a used instance can mix old and new values.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode child in node.ChildNodes)
                switch (child.Name)
                {
                    case "PreviousOrderNumber":
                        PreviousOrderNumber = child.InnerText;
                        break;
                    case "SerialNumber":
                        SerialNumber = child.InnerText;
                        break;
                    case "DefectDescription":
                        DefectDescription = child.InnerText;
                        break;
                    case "AdditionalComments":
                        AdditionalComments = child.InnerText;
                        break;
                    case "ContactPerson":
                        ContactPerson = child.InnerText;
                        break;
                    case "OfficePhone":
                        OfficePhone = child.InnerText;
                        break;
                    case "CellPhone":
                        CellPhone = child.InnerText;
                        break;
                    case "Email":
                        Email = child.InnerText;
                        break;
                    case "ReorderLines":
                        // The list's loader adds the parsed lines without clearing, so lines
                        // already present are kept and the loaded ones are appended after them.
                        ReorderLines.LoadSerialization(child.InnerXml);
                        break;
                }
        }

        /// <summary>
        /// The write order here (version, eight strings, then the line list) is exactly the order
        /// LoadBinarySerialization reads in; changing one without the other shifts every later
        /// field.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(PreviousOrderNumber);
            writer.WriteOptimized(SerialNumber);
            writer.WriteOptimized(DefectDescription);
            writer.WriteOptimized(AdditionalComments);
            writer.WriteOptimized(ContactPerson);
            writer.WriteOptimized(OfficePhone);
            writer.WriteOptimized(CellPhone);
            writer.WriteOptimized(Email);
            ReorderLines.GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            PreviousOrderNumber = reader.ReadOptimizedString();
            SerialNumber = reader.ReadOptimizedString();
            DefectDescription = reader.ReadOptimizedString();
            AdditionalComments = reader.ReadOptimizedString();
            ContactPerson = reader.ReadOptimizedString();
            OfficePhone = reader.ReadOptimizedString();
            CellPhone = reader.ReadOptimizedString();
            Email = reader.ReadOptimizedString();
            ReorderLines.LoadBinarySerialization(reader);

            // When a parent object is reading, the parent still needs the reader for its later
            // fields, so only a top-level call closes it.
            if (!CalledFromParent)
                reader.Close();
        }

        #endregion Public Methods
    }
}
