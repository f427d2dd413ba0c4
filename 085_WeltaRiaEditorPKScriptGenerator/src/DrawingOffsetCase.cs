using System;
using System.Data.SqlClient;

using WeltaRiaEditor;
using WeltaRia;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// One drawing offset case is keyed by series, shape, product type, base product type and
    /// configuration. ID stays UNSET_ID (-1) until the case is loaded or assigned.
    /// </summary>
    public class DrawingOffsetCase : ADrawingLogicObject<DrawingOffsetCase>
    {
        /// <summary>
        /// The value -1 marks a case that has no database row yet; real IDs are never negative.
        /// </summary>
        public const Int32 UNSET_ID = (-1);

		private int iID = UNSET_ID;
		private int iSeriesID = 0;
		private ProductTypes oProductType;
		private ProductTypes oBaseProductType;
		private WindowTypes oShape;
		private ProductConfigurations oProductConfiguration;

        /// <summary>
        /// Default constructor
        /// </summary>
        public DrawingOffsetCase()
        {
        }

 #region ICloneable Members

        /// <summary>
        /// Create a shallow clone of this instance
        /// </summary>
        /// <returns></returns>
        public override DrawingOffsetCase Clone()
        {
            // A shallow clone, which here holds the same values as DeepClone because every field
            // is a value type.
            DrawingOffsetCase oClone = new DrawingOffsetCase();
            oClone.Copy(this);
            return oClone;
        }

        /// <summary>
        /// Create a deep clone of this instance
        /// </summary>
        /// <returns>Another object just like this one</returns>
        public override DrawingOffsetCase DeepClone()
        {
            DrawingOffsetCase oClone = new DrawingOffsetCase();
            oClone.DeepCopy(this);
            return oClone;
        }

        #endregion 

        #region IDataObject Members

        /// <summary>
        /// Copy all the properties of another Drawing Offset Case to this Drawing Offset Case
        /// </summary>
        /// <returns>True</returns>
        public override bool Copy(DrawingOffsetCase SourceObject)
        {
            // The base copy runs first so the fields kept by the base class are also copied.
            base.Copy(SourceObject);

            iID = SourceObject.iID;
			iSeriesID = SourceObject.iSeriesID;
			oProductType = SourceObject.oProductType;
			oBaseProductType = SourceObject.oBaseProductType;
			oShape = SourceObject.oShape;
			oProductConfiguration = SourceObject.oProductConfiguration;

            return true;
        }

        /// <summary>
        /// Routine to deep copy a Drawing Offset Case to this Drawing Offset Case
        /// </summary>
        /// <returns>True</returns>
        public override bool DeepCopy(DrawingOffsetCase SourceObject)
        {
            // Every field here is an int or an enum, so a deep copy of them is the same plain
            // assignment used in Copy.
            base.DeepCopy(SourceObject);

            iID = SourceObject.iID;
			iSeriesID = SourceObject.iSeriesID;
			oProductType = SourceObject.oProductType;
			oBaseProductType = SourceObject.oBaseProductType;
			oShape = SourceObject.oShape;
			oProductConfiguration = SourceObject.oProductConfiguration;

            return true;
        }

        #endregion

        #region public properties

        public Int32 ID
        {
            get { return iID; }
            set
            {
                // The inequality check in each setter changes nothing on its own; it leaves space
                // for change tracking to be added without touching the callers.
                if (iID != value)
                {
                    iID = value;
                }
            }
        }

		public Int32 SeriesID
		{
			get { return iSeriesID; }
			set
			{
				if (iSeriesID != value)
				{
					iSeriesID = value;
				}
			}
		}

		public ProductTypes ProductType
		{
			get { return oProductType; }
			set
			{
				if (oProductType != value)
				{
					oProductType = value;
				}
			}
		}

		public ProductTypes BaseProductType
		{
			get { return oBaseProductType; }
			set
			{
				if (oBaseProductType != value)
				{
					oBaseProductType = value;
				}
			}
		}

		public WindowTypes Shape
		{
			get { return oShape; }
			set
			{
				if (oShape != value)
				{
					oShape = value;
				}
			}
		}

		public ProductConfigurations ProductConfiguration
		{
			get { return oProductConfiguration; }
			set
			{
				if (oProductConfiguration != value)
				{
					oProductConfiguration = value;
				}
			}
		}

#endregion

#region Data Access routines

        /// <summary>
        /// Load a single Drawing Offset Case definition from a PP Solution Database
        /// </summary>
        /// <param name="SourceReader"> The reader to retrieve the data from a PP Solution Database</param>
		/// <param name="ConnectionString"> The connection string to the database. Not used, but passed for polymorphic method call support.</param>
        public bool LoadFromReader(SqlDataReader SourceReader, String ConnectionString)
        {
			// Column names must match the query exactly, and GetInt32 throws on DBNull, so every
			// one of these columns has to be non-null.
			ID = SourceReader.GetInt32(SourceReader.GetOrdinal("ID"));
			SeriesID = SourceReader.GetInt32(SourceReader.GetOrdinal("SeriesID"));
			// The integer IDs are cast straight to the enums without a range check, so an unknown
			// ID becomes an undefined enum value rather than an error.
			Shape = (WindowTypes)(SourceReader.GetInt32(SourceReader.GetOrdinal("ShapeID")));
			ProductType = (ProductTypes)(SourceReader.GetInt32(SourceReader.GetOrdinal("ProductTypeID")));
			BaseProductType = (ProductTypes)(SourceReader.GetInt32(SourceReader.GetOrdinal("BaseProductTypeID")));
			ProductConfiguration = (ProductConfigurations)(SourceReader.GetInt32(SourceReader.GetOrdinal("ProductConfigurationID")));
			
			return true;
        }

        #endregion

    }
}
