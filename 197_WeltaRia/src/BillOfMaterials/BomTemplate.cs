/*
 * Holds one bill-of-materials template record whose values are set once by the constructor; every
 * property has a private setter, and nothing else in the class changes them afterwards.
 */
namespace WeltaRia.BillOfMaterials
{
    public class BomTemplate
    {
        public BomTemplate(int id, int? shortDescriptionTypeID, string shortDescription, int? seriesID, int? productTypeID, int? shapeID, int? baseProductTypeID, int? productConfigurationID, int? subUnitTypeID)
        {
            this.ID = id;
            this.ShortDescriptionTypeID = shortDescriptionTypeID;
            // The description is stored exactly as passed and is not checked, so it may be null or
            // empty.
            this.ShortDescription = shortDescription;
            this.SeriesID = seriesID;
            this.ProductTypeID = productTypeID;
            this.ShapeID = shapeID;
            this.BaseProductTypeID = baseProductTypeID;
            this.ProductConfigurationID = productConfigurationID;
            this.SubUnitTypeID = subUnitTypeID;
            
        }

        public int ID { get; private set; }
        /// <summary>
        /// Every reference ID apart from ID is nullable, so readers must handle null; ID is a plain
        /// int and always has a value.
        /// </summary>
        public int? ShortDescriptionTypeID { get; private set; }
        public string ShortDescription { get; private set; }
        public int? SeriesID { get; private set; }
        public int? ProductTypeID { get; private set; }
        public int? ShapeID { get; private set; }
        public int? BaseProductTypeID { get; private set; }
        public int? ProductConfigurationID { get; private set; }
        public int? SubUnitTypeID { get; private set; }
    }
}
