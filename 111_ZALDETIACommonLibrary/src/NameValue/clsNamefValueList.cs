/*
 * Keeps a list of clsNamefValue items with lookup by name and a per-item deep copy. XML
 * persistence writes a clsnamefvalues root holding one clsnamefvalue element per item, and loading
 * appends one item per child of that root. For binary serialization the list only supplies the
 * base class with a version number and the item type.
 */
using System;
using System.Xml;
using System.Collections;
using System.Text;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using System.IO;


namespace ZALDETIA.CommonLibrary.NameValue
{
    /// <summary>
    /// Description: This object is a generic key/value pair that persist
    /// </summary>
    public class clsNamefValueList : ZALDETIAArrayList
    {
        #region Class level serialization variables
        /// <summary>
        /// This is declared int but returned through a short property, and the value 1 fits in
        /// either.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;		// if this is ever changed it's likel i should change the binary serialize/deserialize code
        //DO NOT DELETE THIS CONSTANT or you'll be hosed and fucked as hell because the serializations will no longer work.
        private const int SerializationVersion = 1;
        #endregion

        #region Constructors
        public clsNamefValueList()
        {
        }
        public clsNamefValueList(int capacity)
            : base(capacity)
        {
        }
        public clsNamefValueList(ICollection collection)
            : base(collection)
        {
        }
        #endregion

        #region Class Properties
        public new clsNamefValue this[int indexin]
        {
            // If the slot holds an object that is not a clsNamefValue, this cast throws
            // InvalidCastException.
            get { return (clsNamefValue)base[indexin]; }
            set { base[indexin] = value; }
        }

        /// <summary>
        /// Names are matched with ordinal string equality. The get returns the first match, or null
        /// when none matches. The set replaces every matching item, not just the first, and adds
        /// nothing when no item matches.
        /// </summary>
        public clsNamefValue this[string name]
        {
            get
            {
                foreach (clsNamefValue thisNameFValue in this)
                {
                    if (thisNameFValue.Name == name)
                        return thisNameFValue;
                }

                return null;
            }
            set
            {
                for (int i = 0; i < this.Count; ++i)
                {
                    // The set only replaces items, so Count stays fixed across the loop.
                    if (this[i].Name == name)
                        this[i] = value;
                }
            }
        }
        #endregion

        #region XmlSerialization
        public string GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            XmlWriter myWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings());

            myWriter.WriteStartElement("clsnamefvalues");
            foreach (clsNamefValue n in this)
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

            // Items are appended to whatever the list already holds. Call this on an empty list to
            // get only the loaded items.
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                clsNamefValue currentIn = new clsNamefValue();
                currentIn.LoadSerialization(node);
                this.Add(currentIn);
            }
        }
        #endregion

        #region Custom Public Methods
        /// <summary>
        /// Each item goes through its own Clone, which for clsNamefValue builds a new object, so
        /// edits to the copied items do not reach this list. Capacity is preset to the current
        /// count. An override of Clone must return a clsNamefValue, or the cast throws.
        /// </summary>
        public clsNamefValueList CloneMe()
        {
            clsNamefValueList toReturn = new clsNamefValueList(this.Count);

            foreach (clsNamefValue namef in this)
            {
                toReturn.Add((clsNamefValue)namef.Clone());
            }

            return toReturn;
        }
        #endregion

        #region Binary Serialization Version and Type overrides
        protected override short BinarySerializeVersion
        {
            // The base class gets the version number from here, so changing it changes which
            // stored binary lists are accepted.
            get { return clsNamefValueList.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            // This tells the base class which type to create for each stored item when reading
            // binary data.
            get { return typeof(clsNamefValue); }
        }
        #endregion
    }
}
