using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// This class is used for serializing and loading data the quote package discount codes retrieved from database.
    /// </summary>
    public class UserDiscountCodesInputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "UserDiscountCodesInputParams";

        /// <summary>
        /// Serialization version number
        /// </summary>
        public const int SerializationVersion = 1;

        #region Properties

        /// <summary>
        /// UserID of the current user
        /// </summary>
        public Guid UserID { get; set; }

        /// <summary>
        /// The list of discount codes to persist.
        /// </summary>
        public DiscountCodeList DiscountCodes { get; set; }

        /// <summary>
        /// Gets or sets the discount context.
        /// If this is a class UserDefinedDiscountCodes then the list of discount codes is for user's defined discount codes.
        /// If this is a class SelectedDiscountCodes then the list of discount codes is for a quote's default discount code.
        /// </summary>
        public DiscountCodesContext DiscountCodeContext { get; set; }

        #endregion

        /// <summary>
        /// Class constructor
        /// </summary>
        public UserDiscountCodesInputParams()
        {
            // The parameterless constructor creates the list so that loading can fill it in place;
            // the other constructor stores whatever list it is given, null included.
            this.DiscountCodes = new DiscountCodeList();
        }

        /// <summary>
        /// Constructor to initialize class with properties
        /// </summary>
        /// <param name="userID">The user's ID</param>
        /// <param name="discountCodes">The discount codes to be associated with the current user.</param>
        /// <param name="discountContext">The context of discount codes.</param>
        public UserDiscountCodesInputParams(Guid userID, DiscountCodeList discountCodes, DiscountCodesContext discountContext)
        {
            this.UserID = userID;
            // The caller's list is stored by reference, not copied.
            this.DiscountCodes = discountCodes;
            this.DiscountCodeContext = discountContext;
        }


        #region Serialization

        /// <summary>
        /// This method serializes this object in XML format.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();

            StringBuilder sb = new StringBuilder();
            using (System.Xml.XmlWriter myXmlWriter = System.Xml.XmlWriter.Create(sb, settings))
            {
                NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;
                myXmlWriter.WriteStartElement(SerializationName);
                //set the root element 
                myXmlWriter.WriteAttributeString("version", SerializationVersion.ToString());

                myXmlWriter.WriteStartElement("UserID");
                myXmlWriter.WriteString(this.UserID.ToString());
                myXmlWriter.WriteEndElement();

                // DiscountCodes
                this.DiscountCodes.GetSerialization(myXmlWriter, true);

                // DiscountCodeContext
                myXmlWriter.WriteStartElement("DiscountCodeContext");
                // The context is sent as its integer value, so both ends must agree on the
                // DiscountCodesContext numbering.
                myXmlWriter.WriteString(((int)this.DiscountCodeContext).ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteEndElement();

                myXmlWriter.Flush();
            }

            return sb.ToString();
        }


        /// <summary>
        /// This method deserializes this object (it only contains primitive members).
        /// </summary>
        /// <param name="xml"></param>
        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// This method deserializes this object from an XML node
        /// (it only contains primitive members).
        /// </summary>
        /// <param name="rootNode">
        /// The node to deserialize from.
        /// </param>
        /// <remarks>
        /// Use this method when you want to deserialize only this object from the
        /// XML.  If other information is in the same XML as this object's
        /// serialization and you wish to deserialize that other information too,
        /// then use the LoadSerialization(string xml) method because it handles
        /// deserializing the other info.
        /// </remarks>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;

            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType != XmlNodeType.Element)
                    continue;
                switch (childNode.Name)
                {
                    case "UserID":
                        this.UserID = new Guid(childNode.InnerText);
                        break;
                    case "DiscountCodeList":
                        // The child node is passed straight through, so the list parses its own
                        // structure and fills the existing instance.
                        this.DiscountCodes.LoadSerialization(childNode);
                        break;
                    case "DiscountCodeContext":
                        // Convert.ToInt32 throws on empty or non-numeric text; the cast accepts
                        // any integer, whether or not it names a defined context.
                        this.DiscountCodeContext = (DiscountCodesContext)Convert.ToInt32(childNode.InnerText);
                        break;
                }
            }
        }
        #endregion Serialization
    }
}
