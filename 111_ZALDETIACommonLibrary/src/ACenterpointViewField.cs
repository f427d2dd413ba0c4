/*
 * Provides an XML-serializable list of view fields, an abstract field that holds column layout and
 * default-sort settings, and comparers for ordering fields. The list's GetSerialization puts each
 * field's own XML inside a CenterpointViewFields root. Its LoadSerialization reads each child's
 * Type attribute and builds a concrete field. That field reads the shared elements, then passes
 * the node to its subclass through LoadCustomSerialization. Because the forPreferences and
 * saveSorting flags decide which elements are written, the loader treats DefaultSortIndex,
 * DefaultSortOrder, IsGroup, Visible and SaveSorting as optional. ComplexFieldComparer chains
 * comparers for multi-key sorting.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Collections;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class ACenterpointViewFieldList : List<ACenterpointViewField>
    {
        public string GetSerialization(bool forPreferences, bool saveSorting)
        {
            string sXML = "";
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oXMLWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            oXMLWriter.WriteStartElement("CenterpointViewFields");
            foreach (ACenterpointViewField oField in this)
            {
                // WriteRaw inserts the field's finished element text as-is, so that markup is not
                // escaped or re-checked by this writer.
                oXMLWriter.WriteRaw(oField.GetSerialization(forPreferences, saveSorting));
            }
            oXMLWriter.WriteEndElement();

            oXMLWriter.Flush();
            oXMLWriter.Close();
            sXML = oStringBuilder.ToString();
            oStringBuilder = null;
            oXMLWriter = null;
            return sXML;
        }

        public void LoadSerialization(string sXML)
        {
            // Null or empty input leaves the list unchanged, and the list is never cleared first,
            // so loading into a non-empty list appends to it.
            if (sXML != null && sXML.Length > 0)
            {
                XmlDocument oXMLDoc = new XmlDocument();
                oXMLDoc.LoadXml(sXML);
                XmlNode XMLRoot = oXMLDoc.DocumentElement;
                foreach (XmlNode oNode in XMLRoot.ChildNodes)
                {
                    // Children that have no attributes, or no Type attribute, are skipped without
                    // error.
                    if (oNode.Attributes.Count > 0)
                    {
                        XmlAttribute attr = oNode.Attributes["Type"];
                        if (attr != null)
                        {
                            // Type holds the integer value of the view type written by the field's
                            // GetSerialization; non-numeric text makes int.Parse throw.
                            CenterpointViewTypes oType = (CenterpointViewTypes)int.Parse(attr.Value);
                            if (oType == CenterpointViewTypes.ProjectGrid)
                            {
                                CenterPointViewFieldProjectGrid oField = new CenterPointViewFieldProjectGrid();
                                oField.LoadSerialization(oNode);
                                this.Add(oField);
                            }
                            else
                            {
                                // Any other type stops the load, and fields already added stay in
                                // the list.
                                throw new Exception("Unable to create object of type : " + oType.ToString());
                            }
                        }
                    }
                }


            }
        }
    }

    public abstract class ACenterpointViewField
    {
        /// <summary>
        /// A DefaultSortIndex of -1 means the field takes no part in default sorting; SaveSorting
        /// keeps the bool default of false.
        /// </summary>
        public ACenterpointViewField()
        {
            this.ColumnWidth = 60;
            this.DefaultSortIndex = -1;
            this.DefaultSortOrder = SortOrder.None;
            this.IsGroup = false;
            this.Visible = true;
        }
        public bool IsGroup
        {
            get;
            set;
        }

        public bool Visible
        {
            get;
            set;
        }

        public int ColumnWidth
        {
            get;
            set;
        }

        public int DefaultSortIndex
        {
            get;
            set;
        }

        public SortOrder DefaultSortOrder
        {
            get;
            set;
        }


        /// <summary>
        /// This is read back only when the element was written, which GetSerialization does only if
        /// saveSorting is true and DefaultSortIndex is above -1.
        /// </summary>
        public bool SaveSorting
        {
            get;
            set;
        }

        public abstract void MergeSavedData(ACenterpointViewField savedField);
        public abstract CenterpointViewTypes ViewType { get; }
        public abstract string Name { get; set; }

        /// <summary>
        /// The document element is expected to be a single Field element of the shape
        /// GetSerialization writes.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument oXMLDoc = new XmlDocument();
            oXMLDoc.LoadXml(sXML);
            XmlNode oNode = oXMLDoc.DocumentElement;
            this.LoadSerialization(oNode);
        }

        public void LoadSerialization(XmlNode Node)
        {

            // FieldName and ColumnWidth are required: SelectSingleNode returns null when they are
            // missing, and reading InnerText then throws. Subclasses may ignore the Name
            // assignment.
            this.Name = Node.SelectSingleNode("FieldName").InnerText;
            this.ColumnWidth = System.Convert.ToInt32(Node.SelectSingleNode("ColumnWidth").InnerText);

            XmlNode valueNode = null;

            // Each optional element that is absent leaves the value set by the constructor.
            valueNode = Node.SelectSingleNode("DefaultSortIndex");
            if (valueNode != null)
            {
                this.DefaultSortIndex = Convert.ToInt32(valueNode.InnerText);
            }

            valueNode = Node.SelectSingleNode("DefaultSortOrder");
            if (valueNode != null)
            {
                // The order is stored as its enum integer (0 None, 1 Ascending, 2 Descending).
                this.DefaultSortOrder = (SortOrder)Convert.ToInt32(valueNode.InnerText);
            }


            valueNode = Node.SelectSingleNode("IsGroup");
            if (valueNode != null)
            {
                // Convert.ToBoolean accepts the "True"/"False" text that bool.ToString writes,
                // ignoring case.
                this.IsGroup = Convert.ToBoolean(valueNode.InnerText);
            }

            valueNode = Node.SelectSingleNode("Visible");
            if (valueNode != null)
            {
                this.Visible = bool.Parse(valueNode.InnerText);
            }

            valueNode = Node.SelectSingleNode("SaveSorting");
            if (valueNode != null)
            {
                this.SaveSorting = bool.Parse(valueNode.InnerText);
            }

            // The subclass reads its own elements last, so it can overwrite anything set above.
            this.LoadCustomSerialization(Node);



        }


        #region Private Methods

        protected abstract void LoadCustomSerialization(XmlNode rootNode);

        protected abstract void GetCustomSerialization(XmlWriter writer);

        public string GetSerialization(bool forPreferences, bool saveSorting)
        {
            string sXML = "";
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oXMLWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());
            // For example, saveSorting true with DefaultSortIndex 1 gives true; with index -1 it
            // gives false even though saveSorting is true.
            bool defaultSort = saveSorting && this.DefaultSortIndex > -1;
            oXMLWriter.WriteStartElement("Field");
            // The list's LoadSerialization uses this integer to choose which concrete class to
            // create.
            oXMLWriter.WriteAttributeString("Type", Convert.ToInt32(this.ViewType).ToString());
            
            oXMLWriter.WriteStartElement("FieldName");
            oXMLWriter.WriteString(this.Name);
            oXMLWriter.WriteEndElement();

            if (defaultSort)
            {
                oXMLWriter.WriteStartElement("SaveSorting");
                // This always writes "True", because defaultSort can only be true when saveSorting
                // is.
                oXMLWriter.WriteString(saveSorting.ToString());
                oXMLWriter.WriteEndElement();
            }

            oXMLWriter.WriteStartElement("ColumnWidth");
            oXMLWriter.WriteString(this.ColumnWidth.ToString());
            oXMLWriter.WriteEndElement();

            
            // The non-short-circuit | gives the same result as || here. Full output always carries
            // the sort index and order. Preferences output carries them only when defaultSort is
            // true, so with forPreferences true and saveSorting false they are dropped and reload
            // to -1 and None.
            if (!forPreferences | defaultSort)
            {
                oXMLWriter.WriteStartElement("DefaultSortIndex");
                oXMLWriter.WriteString(this.DefaultSortIndex.ToString());
                oXMLWriter.WriteEndElement();
            }

            if (!forPreferences | defaultSort)
            {
                oXMLWriter.WriteStartElement("DefaultSortOrder");
                oXMLWriter.WriteString(((int)this.DefaultSortOrder).ToString());
                oXMLWriter.WriteEndElement();
            }

            // IsGroup is left out of preferences output, so a reload keeps the constructor's
            // false.
            if (!forPreferences)
            {
                oXMLWriter.WriteStartElement("IsGroup");
                oXMLWriter.WriteString(this.IsGroup.ToString());
                oXMLWriter.WriteEndElement();
            }

            oXMLWriter.WriteStartElement("Visible");
            oXMLWriter.WriteString(this.Visible.ToString());
            oXMLWriter.WriteEndElement();
           

            // The subclass writes its elements inside the still-open Field element, which is
            // closed just after.
            this.GetCustomSerialization(oXMLWriter);

            oXMLWriter.WriteEndElement();
            oXMLWriter.Flush();
            oXMLWriter.Close();
            sXML = oStringBuilder.ToString();
            oStringBuilder = null;
            oXMLWriter = null;
            return sXML;
        }

        public override string ToString()
        {
            return Name;
        }

        #endregion
        #region Nested Interfaces, Structures, and Classes

        /// <summary>
        /// Adds a typed Comparison beside the non-generic IComparer.Compare.
        /// </summary>
        public interface IFieldComparer : IComparer
        {
            int Comparison(ACenterpointViewField a, ACenterpointViewField b);
        }

        public abstract class AFieldComparer : IFieldComparer
        {
            #region IComparer Members

            public abstract int Comparison(ACenterpointViewField a, ACenterpointViewField b);
            /// <summary>
            /// When either argument is not a field, including null, the pair is reported as equal
            /// instead of throwing.
            /// </summary>
            public int Compare(object a, object b)
            {
                if (a is ACenterpointViewField && b is ACenterpointViewField)
                {
                    ACenterpointViewField fieldA = (ACenterpointViewField)a;
                    ACenterpointViewField fieldB = (ACenterpointViewField)b;
                    return (Comparison(fieldA, fieldB));

                }
                else
                {
                    return 0;
                }
            }
            #endregion

            #region IComparer Members

            #endregion
        }

        public class FieldComparerByName : AFieldComparer
        {
            public override int Comparison(ACenterpointViewField a, ACenterpointViewField b)
            {
                // string.CompareTo is culture-sensitive, and a null Name on the first field
                // throws.
                return a.Name.CompareTo(b.Name);
            }
        }

        public class ComplexFieldComparer : AFieldComparer
        {
            private IFieldComparer m_oPrimaryComparison = null;
            private IFieldComparer[] m_oComparisons = null;

            public ComplexFieldComparer(IFieldComparer primaryComparison, params IFieldComparer[] comparisons)
            {
                this.m_oPrimaryComparison = primaryComparison;
                this.m_oComparisons = comparisons;
            }

            #region IFieldComparer Members

            /// <summary>
            /// Secondary comparers run in the given order, only while the primary result is 0, and
            /// stop at the first non-zero result. A null primary throws.
            /// </summary>
            public override int Comparison(ACenterpointViewField a, ACenterpointViewField b)
            {
                int result = m_oPrimaryComparison.Comparison(a, b);
                if (result == 0)
                {
                    if (this.m_oComparisons != null && m_oComparisons.Length > 0)
                    {
                        foreach (IFieldComparer oComparison in this.m_oComparisons)
                        {
                            result = oComparison.Comparison(a, b);
                            if (result != 0)
                            {
                                break;
                            }
                        }

                    }
                }
                return result;

            }

            #endregion
        }


        public class FieldComparerBySortIndex : AFieldComparer
        {
            #region FieldComparerBySortIndex Members

            /// <summary>
            /// Fields with a non-negative index come first, in ascending index order; two fields
            /// without one compare equal. For example, 2 against -1 gives -1, so the indexed field
            /// sorts first.
            /// </summary>
            public override int Comparison(ACenterpointViewField a, ACenterpointViewField b)
            {
                if (a.DefaultSortIndex >= 0 && b.DefaultSortIndex >= 0)
                {
                    return a.DefaultSortIndex.CompareTo(b.DefaultSortIndex);
                }
                else if(a.DefaultSortIndex >= 0)
                {
                    return -1;
                }
                else if(b.DefaultSortIndex >= 0)
                {
                    return 1;
                }
                return 0;
            }
            #endregion
        }

        public class FieldComparerByGroup : AFieldComparer
        {
            #region FieldComparerByGroup Members

            public override int Comparison(ACenterpointViewField a, ACenterpointViewField b)
            {
                // For example, a grouped and b not: true.CompareTo(false) is 1, times -1 gives -1,
                // so a sorts first. Two grouped fields give 0.
                if (a.IsGroup || b.IsGroup)
                {
                    //We want True first for grouping.
                    return a.IsGroup.CompareTo(b.IsGroup) * -1;
                }
               
                return 0;
            }
            #endregion
        }

        /// <summary>
        /// The integer values are what gets persisted, so changing them alters the meaning of saved
        /// XML.
        /// </summary>
        public enum SortOrder
        {
            None = 0,
            Ascending = 1,
            Descending = 2
        }

        #endregion
    }
}
