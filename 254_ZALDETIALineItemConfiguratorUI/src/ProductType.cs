/*
 * Plain data holder for a product type's Guid and display name. DataAccess reads, saves and
 * deletes these, and each BOMTemplate references one.
 */
namespace ZALDETIA.LineItemConfigurator.UI
{
    using System;
    using System.Data.SqlClient;

    public class ProductType
    {
        private Guid gID;
        private string sProductType;

        public ProductType()
        {
            this.gID = Guid.Empty;
            this.sProductType = string.Empty;
        }

        public Guid ID
        {
            get { return this.gID; }
            set { this.gID = value; }
        }

        public string ProductTypeName
        {
            get { return this.sProductType; }
            set { this.sProductType = value; }
        }
    }
}
