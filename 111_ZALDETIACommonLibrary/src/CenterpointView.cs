using System;
using System.Collections.Generic;
using System.Data.OleDb;
using WeltaRia.WebCommon;
using CommonLibraryResources;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class represents a Centerpoint view with its list of fields.
    /// </summary>
    public class CenterpointView : CenterpointViewDB
    {
        #region Constant Declarations


        #endregion

        #region Private Declarations


        public CenterpointView()
        {
            // Fields starts empty but never null, so ConvertToCenterpointView and the merge can
            // add to it without a check.
            this.Fields = new ACenterpointViewFieldList();

        }
        #endregion

        #region Public Attributes / Properties

        /// <summary>
        /// The List of View Fields.
        /// </summary>
        public ACenterpointViewFieldList Fields
        {
            get;
            set;
        }
        #endregion



        #region Public Methods

        /// <summary>
        /// This method is used to Copy saved settings into a system view.
        /// </summary>
        /// <param name="savedView"></param>
        public void MergeSavedSettings(CenterpointView savedView)
        {
            // Fields are matched by Name, which for project-grid fields is the localized display
            // name of the field type.
            List<ACenterpointViewField> oMatches = new List<ACenterpointViewField>();
            // First pass: system fields that exist in the saved view take on its settings and are
            // placed in the saved view's order. Saved fields with no matching system field are
            // dropped.
            foreach (ACenterpointViewField saveField in savedView.Fields)
            {
                foreach (ACenterpointViewField existingField in this.Fields)
                {
                    if (existingField.Name == saveField.Name)
                    {
                        existingField.MergeSavedData(saveField);
                        oMatches.Add(existingField);
                        break;
                    }
                }
            }

            //we need to loop throgh and find any left overs
            foreach (ACenterpointViewField existingField in this.Fields)
            {
                bool found = false;
                foreach (ACenterpointViewField saveField in savedView.Fields)
                {
                    if (existingField.Name == saveField.Name)
                    {
                        found = true;
                    }
                }
                if (!found)
                {
                    oMatches.Add(existingField);
                }
            }
           
            // The list is rebuilt from oMatches, so the final order is the merged one. Every
            // system field appears exactly once, provided names are unique.
            this.Fields.Clear();
            this.Fields.AddRange(oMatches);
        }

        /// <summary>
        /// DefinitionXML is regenerated from the current Fields, not copied from the stored string,
        /// so changes made to fields are persisted.
        /// </summary>
        public CenterpointViewDB ConvertToCenterpointViewDB(bool forPreferences, bool saveSorting)
        {
            return new CenterpointViewDB()
            {
                CenterpointViewType = this.CenterpointViewType,
                DefinitionXML = this.Fields.GetSerialization(forPreferences, saveSorting),
                Description = this.Description,
                IsDefault = this.IsDefault,
                Name = this.Name,
                GroupChildren = this.GroupChildren,
                ViewID = this.ViewID,
            };
        }
        public override string ToString()
        {
            return Name;
        }

        /// <summary>
        /// This method is used to get the list of  dispaly fields.
        /// </summary>
        /// <returns></returns>
        public DisplayFieldMetaDataList GetDisplayFieldMetaData()
        {
            DisplayFieldMetaDataList oReturn = new DisplayFieldMetaDataList();
            foreach (ACenterpointViewField oField in this.Fields)
            {
                // The cast assumes every field is a CenterPointViewFieldProjectGrid; a field of
                // any other type throws InvalidCastException here.
                DisplayFieldMetaData oMetaData = ((CenterPointViewFieldProjectGrid)oField).GetDisplayFieldMetaData();
                if (oMetaData != null)
                {
                    oReturn.Add(oMetaData);
                }
            }
            return oReturn;
        }


        #endregion
        #region Private and Static Methods


        /// <summary>
        /// This method is used to create the default view.
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        public static CenterpointView CreateDefaultView(CenterpointViewTypes type)
        {
            CenterpointView oView = new CenterpointView();
            // ViewID -1 marks a view built in code rather than loaded from storage.
            oView.ViewID = -1;
            oView.Name = "Default View";
            oView.IsDefault = true;
            oView.Description = "Default View";
            oView.GroupChildren = true;
            // Only ProjectGrid gets columns; any other type returns a default view with no fields.
            if (type == CenterpointViewTypes.ProjectGrid)
            {
                ACenterpointViewField oField = new CenterPointViewFieldProjectGrid(CenterpointProjectGridFields.ProjectName);
                oField.ColumnWidth = 60;
                oField.IsGroup = true;
                // ProjectName is the only column with a sort index, so the default view groups and
                // sorts ascending by project name.
                oField.DefaultSortIndex = 1;
                oField.DefaultSortOrder = ACenterpointViewField.SortOrder.Ascending;
                oView.Fields.Add(oField);

                oField = new CenterPointViewFieldProjectGrid(CenterpointProjectGridFields.QuoteStatus);
                oField.ColumnWidth = 30;
                oView.Fields.Add(oField);

                oField = new CenterPointViewFieldProjectGrid(CenterpointProjectGridFields.QuoteNumber);
                oField.ColumnWidth = 90;
                oView.Fields.Add(oField);

                oField = new CenterPointViewFieldProjectGrid(CenterpointProjectGridFields.QuoteName);
                oField.ColumnWidth = 90;
                oView.Fields.Add(oField);
  
                oField = new CenterPointViewFieldProjectGrid(CenterpointProjectGridFields.CreationDate);
                oField.ColumnWidth = 90;
                oView.Fields.Add(oField);
           

            }


            return oView;
        }
        #endregion
    }

    public class CenterpointViewList : WELLERIABinarySerializationList<CenterpointView>
    {
        #region Constant Declarations


        #endregion

        #region Private Attributes


        //This is the serialization version used for the custom binary serialization. 
        //If any changes are ever made to the Property collection, 
        //this version number needs to be increased (preferably incremented by one ). 
        //This will prevent a user from getting old binary data when they install a new version of the product
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Public Methods / Properties




        #endregion

        #region Private Methods and Structures

        protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }


        ///<summary>
        /// Returns the type of the objects in this list
        /// </summary>
        protected override Type ChildObjectType { get { return typeof(CenterpointView); } }


        #endregion
    }
}
