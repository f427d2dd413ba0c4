/*
 * Implements the project-grid field, whose identity is the FieldType enum and not a stored name.
 * Name is produced from FieldType as a localized resource string, so assigning Name does nothing
 * and the saved FieldType element restores identity on load. The custom serialization hooks write
 * and read that enum as an integer. MergeSavedData copies a user's saved layout onto this field.
 * GetDisplayFieldMetaData maps some field types to project-tree display metadata.
 */
using System;
using CommonLibraryResources;
using ZALDETIA.CommonLibrary.Quotation;
using System.Xml;


namespace ZALDETIA.CommonLibrary
{
    public class CenterPointViewFieldProjectGrid : ACenterpointViewField
    {
        /// <summary>
        /// The list loader uses this constructor; QuoteNumber stays only when the XML has no
        /// FieldType element.
        /// </summary>
        public CenterPointViewFieldProjectGrid()
            : this(CenterpointProjectGridFields.QuoteNumber)
        {

        }

        public CenterPointViewFieldProjectGrid(CenterpointProjectGridFields fieldType)
        {
            this.FieldType = fieldType;
            // ViewType returns this value, and it is written as the Field element's Type
            // attribute.
            m_eViewType = CenterpointViewTypes.ProjectGrid;
        }


        #region Public Attributes / Properties


        /// <summary>
        /// The primary key for the field.
        /// </summary>
        public CenterpointProjectGridFields FieldType
        {
            get;
            set;
        }

        #endregion


        #region Protected & Private Attributes and Properties

        CenterpointViewTypes m_eViewType;
        public override CenterpointViewTypes ViewType
        {
            get { return m_eViewType; }
        }

        public override string Name
        {
            get
            {
                
                // Name comparisons between fields therefore compare localized text taken from the
                // resource manager.
                return EnumUIStaticLibrary.GetLocalizedName(this.FieldType, CommonLibraryResources.Strings.ResourceManager);
            }
            // Because the value is discarded, the base loader's FieldName assignment has no
            // effect.
            set
            {
                //Name is part of this object's key, so can't be set.
            }

        }
        #endregion

        #region Public Methods and Structures

        /// <summary>
        /// This is a linear scan that returns the first field whose FieldType matches, or null. The
        /// foreach casts every element to this class.
        /// </summary>
        public static CenterPointViewFieldProjectGrid GetField(ACenterpointViewFieldList fields, CenterpointProjectGridFields key)
        {
            foreach (CenterPointViewFieldProjectGrid oField in fields)
            {
                if (oField.FieldType == key)
                {
                    return oField;
                }
            }
            return null;
        }

        public override void MergeSavedData(ACenterpointViewField savedField)
        {
            // A hidden saved field changes only Visible. A visible one also gives its width and,
            // when SaveSorting is set and its index is above -1, its sort index and order. For
            // example, saved width 120, index 2, SaveSorting true gives width 120 and index 2
            // here.
            if (savedField.Visible)
            {
                this.ColumnWidth = savedField.ColumnWidth;
                if (savedField.SaveSorting)
                {
                    if (savedField.DefaultSortIndex > -1)
                    {
                        this.DefaultSortIndex = savedField.DefaultSortIndex;
                        this.DefaultSortOrder = savedField.DefaultSortOrder;
                    }
                }
            }
            this.Visible = savedField.Visible;
        }

        public DisplayFieldMetaData GetDisplayFieldMetaData()
        {
            DisplayFieldMetaData oReturn = null;
            // Only six field types map to project-tree fields, and each gets a fixed English
            // FieldName.
            switch (this.FieldType)
            {
                case CenterpointProjectGridFields.ClientName:
                    oReturn = new DisplayFieldMetaData();
                    oReturn.FieldName = "Client Name";
                    oReturn.FieldType = ProjectTreeFieldType.ClientName;
                    break;
                case CenterpointProjectGridFields.ClientNumber:
                    oReturn = new DisplayFieldMetaData();
                    oReturn.FieldName = "Client Number";
                    oReturn.FieldType = ProjectTreeFieldType.ClientNumber;
                    break;
                case CenterpointProjectGridFields.ContactName:
                    oReturn = new DisplayFieldMetaData();
                    oReturn.FieldName = "Contact Name";
                    oReturn.FieldType = ProjectTreeFieldType.ContactName;
                    break;
                case CenterpointProjectGridFields.CreationDate:
                    oReturn = new DisplayFieldMetaData();
                    oReturn.FieldName = "Creation Date";
                    oReturn.FieldType = ProjectTreeFieldType.CreationDate;
                    break;
                case CenterpointProjectGridFields.LastModified:
                    oReturn = new DisplayFieldMetaData();
                    oReturn.FieldName = "Last Modified";
                    oReturn.FieldType = ProjectTreeFieldType.LastModified;
                    break;
                case CenterpointProjectGridFields.PONumber:
                    oReturn = new DisplayFieldMetaData();
                    oReturn.FieldName = "PO Number";
                    oReturn.FieldType = ProjectTreeFieldType.PONumber;
                    break;

                // A null return lets callers skip fields that have no project-tree counterpart.
                default:
                    //This is a field that isn't displayed in the ProjectTree
                    return null;

            }

            return oReturn;
        }


        /// <summary>
        /// Loads an object from an Serialization
        /// </summary>
        /// <param name="rootNode">The root Node</param>
        protected override void LoadCustomSerialization(XmlNode rootNode)
        {
            XmlNode valueNode = null;
            valueNode = rootNode.SelectSingleNode("FieldType");
            if (valueNode != null)
            {
                // A non-numeric value makes int.Parse throw; a missing element keeps the
                // constructor's FieldType.
                this.FieldType = (CenterpointProjectGridFields)int.Parse(valueNode.InnerText);
            }
        }

        protected override void GetCustomSerialization(XmlWriter writer)
        {

            writer.WriteStartElement("FieldType");
            // This is the integer that LoadCustomSerialization parses back.
            writer.WriteString(Convert.ToInt32(this.FieldType).ToString());
            writer.WriteEndElement();
        }


        #endregion

        #region Private Methods and Structures


        #endregion


    }
}
