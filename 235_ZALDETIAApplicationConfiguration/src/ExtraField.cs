using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// Defines a field in nCP that will be stored in the extra data table.
    /// </summary>
    public class ExtraField : System.IEquatable<ExtraField>
    {
        /// <summary>
        /// The field that this is shown in when viewing key details.
        /// </summary>
        public string Caption { get; private set; }
        /// <summary>
        /// The key of this field.  This key is used to call into the API for use of this field.
        /// </summary>
        public string Key { get; private set; }

        /// <summary>
        /// The maximum length the input may be.
        /// </summary>
        public int MaxLength { get; private set; }

        
        /// <summary>
        /// An enumerable list of security points which multiple may be defined.  If the user has any one of the security points in
        /// the list, they will be allowed to modify this extra field.
        /// </summary>
        public IReadOnlyList<string> SecurityPoints { get { return m_lSecurityPoints; } }
        private List<string> m_lSecurityPoints;

        /// <summary>
        /// Construcor for specifying Caption, Key and MaxLength explicitly.
        /// </summary>
        /// <param name="Caption">The label name</param>
        /// <param name="Key">The key that is used referring to this field via API</param>
        /// <param name="MaxLength">Maximum length of the user input</param>
        public ExtraField(string Caption, string Key, int MaxLength)
        {
            this.Caption = Caption;
            this.Key = Key;
            this.MaxLength = MaxLength;
            m_lSecurityPoints = new List<string>();
        }

        /// <summary>
        /// Default constructor.  This constructor has a default
        /// max length of 50 characters.
        /// </summary>
        public ExtraField()
        {
            this.Caption = "";
            this.Key = "";
            this.MaxLength = 50;
            m_lSecurityPoints = new List<string>();
        }

        internal ExtraField(XmlNode node) : this()
        {
            foreach (XmlNode m in node.ChildNodes)
            {
                switch (m.Name)
                {
                    case "Caption":
                        // InnerXml keeps markup and entity escapes, so "&amp;" stays escaped in
                        // the Caption and Key.
                        Caption = m.InnerXml;
                        break;
                    case "Key":
                        Key = m.InnerXml;
                        break;
                    case "MaxLength":
                        try
                        {
                            // A MaxLength that cannot be parsed keeps the default of 50.
                            MaxLength = int.Parse(m.InnerXml);
                        }
                        catch
                        {
                        }
                        break;
                    case "SecurityPoints":
                        //Could have multiple security point nodes
                        foreach (XmlNode security in m)
                        {
                            // Every child node is added, including comment and whitespace nodes if
                            // the document keeps them.
                            m_lSecurityPoints.Add(security.InnerText);
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// <para>
        /// Shows just the Caption/Label for the extra data column.
        /// This is used for display on the results screen.
        /// </para>
        /// </summary>
        /// <returns>The value for ExtraField.Caption</returns>
        public override string ToString()
        {
            return Caption;
        }

        /// <summary>
        /// Determines if two ExtraFields have the same key for the purpose of indexing.
        /// </summary>
        /// <param name="obj">The object being compared.</param>
        /// <returns>A bool on the equality of the Keys</returns>
        public override bool Equals(object obj)
        {
            // Equality uses only Key, so fields with different captions, lengths or security
            // points are equal when their keys match.
            if (!(obj is ExtraField))
                return false;

            return ((ExtraField)obj).Key == this.Key;
        }

        /// <summary>
        /// Get the hashcode of ExtraField, based on its Key so that it agrees with Equals.
        /// </summary>
        /// <returns>The hashed value of the class.</returns>
        public override int GetHashCode()
        {
            // The hash uses Key to match Equals. A null Key hashes to 0.
            return Key != null ? Key.GetHashCode() : 0;
        }

        /// <summary>
        /// Compare the keys of two different types.  The passed in type is 
        /// just another ExtraField.
        /// </summary>
        /// <param name="other">Type to compare caption keys to against</param>
        /// <returns>Boolean value which if True indicates that the fields are the same.</returns>
        public bool Equals(ExtraField other)
        {
            //Strongly typed value too
            return other != null && other.Key == this.Key;
        }
    }
}
