/*
 * Plain data holder for a bill of materials template row: its Guid, name, product type, XML body,
 * description and line item description, which DataAccess fills and saves. A new instance has no
 * product type, and SaveBOMTemplate reads ProductType.ID, so one must be assigned before saving.
 */
namespace ZALDETIA.LineItemConfigurator.UI
{
    using System;
    using System.Data.SqlClient;

    public class BOMTemplate
    {
        private Guid gID;
        private string sName;
        private ProductType oProductType;
        private string sTemplateXML;
        private string sDescription;
        private string sLineItemDescription;

        public BOMTemplate()
        {
            this.gID = Guid.Empty;
            this.sName = string.Empty;
            this.oProductType = null;
            this.sTemplateXML = string.Empty;
            this.sDescription = string.Empty;
            this.sLineItemDescription = string.Empty;
        }

        public Guid ID
        {
            get { return this.gID; }
            set { this.gID = value; }
        }

        public string Name
        {
            get { return this.sName; }
            set { this.sName = value; }
        }

        public ProductType ProductType
        {
            get { return this.oProductType; }
            set { this.oProductType = value; }
        }

        public string TemplateXML
        {
            get { return this.sTemplateXML; }
            set { this.sTemplateXML = value; }
        }
        
        public string Description
        {
            get { return this.sDescription; }
            set { this.sDescription = value; }
        }

        /// <summary>
        /// Starts null. DataAccess sets it only when the compressed column holds data, and saves it
        /// as DBNull when it is null or empty.
        /// </summary>
        public string LineItemDescription { get; set; }
    }
}
