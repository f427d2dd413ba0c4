/*
 * Keeps one ConditionTypes per rule criterion: twelve matching criteria plus three target
 * conditions. The twelve criteria are stored in the SimpleRuleConditions table under an integer
 * ID. GetDefault and IsDefault treat Equal everywhere as the default state. GetFromDatabase builds
 * an object from one row through LoadFromReader. SaveToDatabase updates the row for ID, inserts a
 * new row when none was updated and takes the generated identity as ID, and RemoveFromDatabase
 * deletes the row and resets ID. The three target conditions never reach the table; they are only
 * defaulted, compared and copied.
 */
using System;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class SimpleRuleConditionDesignations
    {
        /// <summary>
        /// These twelve fields have no initializer, so a plain constructor leaves them at the
        /// enum's zero value, while the three target fields further down start at Equal. Use
        /// GetDefault when every criterion must start at Equal.
        /// </summary>
        private ConditionTypes oSeriesCondition;
        private ConditionTypes oProductTypeCondition;
        private ConditionTypes oShapeCondition;
        private ConditionTypes oBaseProductTypeCondition;
        private ConditionTypes oSubUnitTypeCondition;
        private ConditionTypes oProductConfigurationCondition;
        private ConditionTypes oWindowLocationCondition;
        private ConditionTypes oShapeGroupCondition;
        private ConditionTypes oCustomSizingCondition;
        private ConditionTypes oCustomConditionCondition;
        private ConditionTypes oSubUnitNameCondition;
        private ConditionTypes oSourceQuestionCondition;

        /// <summary>
        /// Sets each of the twelve criteria to Equal. The target conditions already start at Equal
        /// and ID stays UNSET_ID, so the result reports IsDefault as true and a later save goes the
        /// insert way unless the table holds a row with ID -1.
        /// </summary>
        public static SimpleRuleConditionDesignations GetDefault()
        {
            SimpleRuleConditionDesignations Result = new SimpleRuleConditionDesignations();
            Result.SeriesCondition = ConditionTypes.Equal;
            Result.ProductTypeCondition = ConditionTypes.Equal;
            Result.ShapeCondition = ConditionTypes.Equal;
            Result.BaseProductTypeCondition = ConditionTypes.Equal;
            Result.SubUnitTypeCondition = ConditionTypes.Equal;
            Result.ProductConfigurationCondition = ConditionTypes.Equal;
            Result.WindowLocationCondition = ConditionTypes.Equal;
            Result.ShapeGroupCondition = ConditionTypes.Equal;
            Result.CustomSizingCondition = ConditionTypes.Equal;
            Result.CustomConditionCondition = ConditionTypes.Equal;
            Result.SubUnitNameCondition = ConditionTypes.Equal;
            Result.SourceQuestionCondition = ConditionTypes.Equal;
            return Result;
        }

        /// <summary>
        /// Returns null when opening the connection or running the query fails, because Result is
        /// still unset then. A failure while columns are being read returns the object partly
        /// filled, with ID and the conditions read so far.
        /// </summary>
        public static SimpleRuleConditionDesignations GetFromDatabase(string ConnectionString, int TargetID)
        {
            SimpleRuleConditionDesignations Result = null;
            try
            {
                // The using block disposes the connection when it ends, also when an exception
                // leaves it.
                using (SqlConnection PPlusConnection = new SqlConnection(ConnectionString))
                {
                    PPlusConnection.Open();
                    SqlCommand cmdSelect = new SqlCommand("SELECT * FROM SimpleRuleConditions WHERE ID = " + TargetID.ToString(), PPlusConnection);
                    // SingleRow tells the provider that at most one row is wanted, which is all
                    // LoadFromReader reads.
                    SqlDataReader r = cmdSelect.ExecuteReader(System.Data.CommandBehavior.SingleRow);
                    // The result of Read is not checked; when no row has this ID, the following
                    // GetInt32 calls throw and the method returns the new object, still at its
                    // defaults, since Result is set before the load.
                    r.Read();
                    Result = new SimpleRuleConditionDesignations();
                    // LoadFromReader fills ID and the twelve criteria from the current row; the
                    // target conditions keep their initial Equal.
                    Result.LoadFromReader(r);
                }
            }
            catch
            {
                // ignored
            }

            return Result;
        }
        /// <summary>
        /// UNSET_ID marks an object with no stored row. Saving with this ID updates nothing, unless
        /// a row with ID -1 exists, and so inserts. RemoveFromDatabase writes -1 back after a
        /// delete.
        /// </summary>
        public const int UNSET_ID = -1;
        private int iID = UNSET_ID;
        /// <summary>
        /// The target conditions start at Equal and live only in memory; LoadFromReader,
        /// SaveToDatabase and GetFromDatabase never read or write them.
        /// </summary>
        private ConditionTypes oTargetPartCondition = ConditionTypes.Equal;
        private ConditionTypes oTargetAssemblyCondition = ConditionTypes.Equal;
        private ConditionTypes oTargetBaseUnitCondition = ConditionTypes.Equal;

        public SimpleRuleConditionDesignations()
        {

        }

        /// <summary>
        /// Identity of the table row; it is UNSET_ID until a load or a successful insert sets it.
        /// </summary>
        public int ID
        {
            get
            {
                return iID;
            }
            set
            {
                if (iID != value)
                {
                    iID = value;
                }
            }
        }

        /// <summary>
        /// Each condition property stores its value as given, with no range check. A number cast
        /// into ConditionTypes from the table is kept even if it matches no named value.
        /// </summary>
        public ConditionTypes SeriesCondition
        {
            get
            {
                return oSeriesCondition;
            }
            set
            {
                if (oSeriesCondition != value)
                {
                    oSeriesCondition = value;
                }
            }
        }

        public ConditionTypes ProductTypeCondition
        {
            get
            {
                return oProductTypeCondition;
            }
            set
            {
                if (oProductTypeCondition != value)
                {
                    oProductTypeCondition = value;
                }
            }
        }

        public ConditionTypes ShapeCondition
        {
            get
            {
                return oShapeCondition;
            }
            set
            {
                if (oShapeCondition != value)
                {
                    oShapeCondition = value;
                }
            }
        }

        public ConditionTypes BaseProductTypeCondition
        {
            get
            {
                return oBaseProductTypeCondition;
            }
            set
            {

                if (oBaseProductTypeCondition != value)
                {
                    oBaseProductTypeCondition = value;
                }

            }
        }

        public ConditionTypes SubUnitTypeCondition
        {
            get
            {
                return oSubUnitTypeCondition;
            }
            set
            {
                if (oSubUnitTypeCondition != value)
                {
                    oSubUnitTypeCondition = value;
                }
            }
        }

        public ConditionTypes ProductConfigurationCondition
        {
            get
            {
                return oProductConfigurationCondition;
            }
            set
            {
                if (oProductConfigurationCondition != value)
                {
                    oProductConfigurationCondition = value;
                }
            }
        }

        public ConditionTypes WindowLocationCondition
        {
            get
            {
                return oWindowLocationCondition;
            }
            set
            {
                if (oWindowLocationCondition != value)
                {
                    oWindowLocationCondition = value;
                }
            }
        }

        public ConditionTypes ShapeGroupCondition
        {
            get
            {
                return oShapeGroupCondition;
            }
            set
            {
                if (oShapeGroupCondition != value)
                {
                    oShapeGroupCondition = value;
                }
            }
        }

        public ConditionTypes CustomSizingCondition
        {
            get
            {
                return oCustomSizingCondition;
            }
            set
            {
                if (oCustomSizingCondition != value)
                {
                    oCustomSizingCondition = value;
                }
            }
        }

        public ConditionTypes CustomConditionCondition
        {
            get
            {
                return oCustomConditionCondition;
            }
            set
            {
                if (oCustomConditionCondition != value)
                {
                    oCustomConditionCondition = value;
                }
            }
        }

        public ConditionTypes SubUnitNameCondition
        {
            get
            {
                return oSubUnitNameCondition;
            }
            set
            {
                if (oSubUnitNameCondition != value)
                {
                    oSubUnitNameCondition = value;
                }
            }
        }

        public ConditionTypes SourceQuestionCondition
        {
            get
            {
                return oSourceQuestionCondition;
            }
            set
            {
                if (oSourceQuestionCondition != value)
                {
                    oSourceQuestionCondition = value;
                }
            }
        }

        public ConditionTypes TargetPartCondition
        {
            get
            {
                return oTargetPartCondition;
            }
            set
            {
                if (oTargetPartCondition != value)
                {
                    oTargetPartCondition = value;
                }
            }
        }

        public ConditionTypes TargetAssemblyCondition
        {
            get
            {
                return oTargetAssemblyCondition;
            }
            set
            {
                if (oTargetAssemblyCondition != value)
                {
                    oTargetAssemblyCondition = value;
                }
            }
        }

        public ConditionTypes TargetBaseUnitCondition
        {
            get
            {
                return oTargetBaseUnitCondition;
            }
            set
            {
                if (oTargetBaseUnitCondition != value)
                {
                    oTargetBaseUnitCondition = value;
                }
            }
        }

        /// <summary>
        /// True only when all fifteen conditions, the twelve criteria and the three targets, are
        /// Equal. ID is not looked at, so a stored row and an unsaved object can both be default.
        /// Checking stops at the first condition that differs.
        /// </summary>
        public bool IsDefault
        {
            get
            {
                if (SeriesCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (ProductTypeCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (ShapeCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (BaseProductTypeCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (ProductConfigurationCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (SubUnitTypeCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (WindowLocationCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (ShapeGroupCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (CustomSizingCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (CustomConditionCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (SubUnitNameCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (SourceQuestionCondition != ConditionTypes.Equal)
                {
                    return false;
                }                
                if (TargetAssemblyCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (TargetPartCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                if (TargetBaseUnitCondition != ConditionTypes.Equal)
                {
                    return false;
                }
                return true;
            }
        }

        /// <summary>
        /// Reads the reader's current row, so Read must already have returned true. Each column is
        /// looked up by name, read as an int and cast to ConditionTypes without checking that it
        /// names a value. A missing column or a NULL makes the call throw, leaving earlier
        /// properties set and later ones unchanged; it never returns false.
        /// </summary>
        public bool LoadFromReader(SqlDataReader SourceReader)
        {
            this.ID = SourceReader.GetInt32(SourceReader.GetOrdinal("ID"));
            this.SeriesCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("SeriesCondition"));
            this.ProductTypeCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("ProductTypeCondition"));
            this.ShapeCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("ShapeCondition"));
            this.BaseProductTypeCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("BaseProductTypeCondition"));
            this.SubUnitTypeCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("SubUnitTypeCondition"));
            this.ProductConfigurationCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("ProductConfigurationCondition"));
            this.WindowLocationCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("WindowLocationCondition"));
            this.ShapeGroupCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("ShapeGroupCondition"));
            this.CustomSizingCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("CustomSizingCondition"));
            this.CustomConditionCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("CustomConditionCondition"));
            this.SubUnitNameCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("SubUnitNameCondition"));
            this.SourceQuestionCondition = (ConditionTypes)SourceReader.GetInt32(SourceReader.GetOrdinal("SourceQuestionCondition"));
            return true;
        }

        /// <summary>
        /// Writes the conditions to the database.  Will return True if successfull and False if a problem occurs.  
        /// </summary>
        public bool SaveToDatabase(string ConnectionString)
        {
            // Stays true unless the insert yields a negative ID or any step throws.
            bool Result = true;

            try
            {
                SqlConnection PPlusConnection = new SqlConnection(ConnectionString);
                PPlusConnection.Open();

                // Writes the twelve criteria as their integer values into the row whose ID equals
                // this.ID; the target conditions are not stored.
                SqlCommand cmdUpdate = new SqlCommand(
                    "UPDATE SimpleRuleConditions SET SeriesCondition = " + Convert.ToInt32(SeriesCondition).ToString() +
                    ", ProductTypeCondition = " + Convert.ToInt32(ProductTypeCondition).ToString() +
                    ", ShapeCondition = " + Convert.ToInt32(ShapeCondition).ToString()  +
                    ", BaseProductTypeCondition = " + Convert.ToInt32(BaseProductTypeCondition).ToString() +
                    ", SubUnitTypeCondition = " + Convert.ToInt32(SubUnitTypeCondition).ToString() +
                    ", ProductConfigurationCondition = " + Convert.ToInt32(ProductConfigurationCondition).ToString() +
                    ", WindowLocationCondition = " + Convert.ToInt32(WindowLocationCondition).ToString() +
                    ", ShapeGroupCondition = " + Convert.ToInt32(ShapeGroupCondition).ToString() +
                    ", CustomSizingCondition = " + Convert.ToInt32(CustomSizingCondition).ToString() +
                    ", CustomConditionCondition = " + Convert.ToInt32(CustomConditionCondition).ToString() +
                    ", SubUnitNameCondition = " + Convert.ToInt32(SubUnitNameCondition).ToString() +
                    ", SourceQuestionCondition = " + Convert.ToInt32(SourceQuestionCondition).ToString() +
                    " WHERE ID = " + this.ID.ToString(),
                    PPlusConnection);

                // No updated row means no row has this ID, which is the usual case for UNSET_ID,
                // so the conditions are inserted as a new row instead. Example: a fresh object
                // with ID -1 updates 0 rows, inserts, and takes the returned identity, say 57, as
                // its ID.
                if (cmdUpdate.ExecuteNonQuery() <= 0)
                {
                    // The insert leaves the ID to the table. The SELECT after it returns
                    // scope_identity, the identity created in this batch, as an int for
                    // ExecuteScalar.
                    cmdUpdate = new SqlCommand(
                        "INSERT INTO SimpleRuleConditions (SeriesCondition, ProductTypeCondition, ShapeCondition, BaseProductTypeCondition, SubUnitTypeCondition, ProductConfigurationCondition, WindowLocationCondition, ShapeGroupCondition, CustomSizingCondition, CustomConditionCondition, SubUnitNameCondition, SourceQuestionCondition) VALUES (" +
                        Convert.ToInt32(SeriesCondition).ToString() + ", " +
                        Convert.ToInt32(ProductTypeCondition).ToString() + ", " +
                        Convert.ToInt32(ShapeCondition).ToString() + ", " +
                        Convert.ToInt32(BaseProductTypeCondition).ToString() + ", " +
                        Convert.ToInt32(SubUnitTypeCondition).ToString() + ", " +
                        Convert.ToInt32(ProductConfigurationCondition).ToString() + ", " +
                        Convert.ToInt32(WindowLocationCondition).ToString() + ", " +
                        Convert.ToInt32(ShapeGroupCondition).ToString() + ", " +
                        Convert.ToInt32(CustomSizingCondition).ToString() + ", " +
                        Convert.ToInt32(CustomConditionCondition).ToString() + ", " +
                        Convert.ToInt32(SubUnitNameCondition).ToString() + ", " +
                        Convert.ToInt32(SourceQuestionCondition).ToString() +
                        "); SELECT CAST(scope_identity() AS int);",
                        PPlusConnection);

                    // If the batch yields no identity, ExecuteScalar returns DBNull, the int cast
                    // throws, and the catch turns the result into false.
                    int NewID = (int)cmdUpdate.ExecuteScalar();
                    // Only a non-negative identity is taken as the new ID; otherwise ID keeps its
                    // old value and the method reports false.
                    if (NewID >= 0)
                    {
                        this.ID = NewID;
                    }
                    else
                    {
                        Result = false;
                    }
                }

                PPlusConnection.Close();

            }
            catch
            {
                // Any exception, from opening the connection to reading the identity, ends here.
                // ID is only changed after the insert has returned, so a failure before that point
                // leaves ID as it was.
                Result = false;
            }
            return Result;
        }

        /// <summary>
        /// Deletes the row whose ID equals this.ID. Success needs at least one deleted row, and
        /// afterwards ID is set back to -1, the UNSET_ID value, so a later SaveToDatabase inserts a
        /// fresh row. With ID already -1, normally nothing is deleted and false is returned, as it
        /// is for any exception.
        /// </summary>
        public bool RemoveFromDatabase(string ConnectionString)
        {
            bool Result = true;

            try
            {
                SqlConnection PPlusConnection = new SqlConnection(ConnectionString);
                PPlusConnection.Open();

                SqlCommand cmdDelete = new SqlCommand(
                "DELETE FROM SimpleRuleConditions WHERE ID = " + this.ID.ToString(), PPlusConnection);

                // ExecuteNonQuery gives the number of rows deleted; 0 means no row had this ID.
                int RowsAdded = cmdDelete.ExecuteNonQuery();

                if (RowsAdded <= 0)
                {
                    Result = false;
                }
                else
                {
                    ID = -1;
                }

                PPlusConnection.Close();
            }
            catch
            {
                // Any exception also reports false, and ID is left unchanged.
                Result = false;
            }

            return Result;
        }

        /// <summary>
        /// Compares all fifteen conditions and ignores ID, so two objects loaded from different
        /// rows match when their conditions agree. A null argument never matches.
        /// </summary>
        public bool SameCondition(SimpleRuleConditionDesignations compare)
        {

            if (compare == null)
                return false;

            if (this.SeriesCondition != compare.SeriesCondition)
                return false;
            if (this.ProductTypeCondition != compare.ProductTypeCondition)
                return false;
            if (this.ShapeCondition != compare.ShapeCondition)
                return false;
            if (this.BaseProductTypeCondition != compare.BaseProductTypeCondition)
                return false;
            if (this.SubUnitTypeCondition != compare.SubUnitTypeCondition)
                return false;
            if (this.ProductConfigurationCondition != compare.ProductConfigurationCondition)
                return false;
            if (this.WindowLocationCondition != compare.WindowLocationCondition)
                return false;
            if (this.ShapeGroupCondition != compare.ShapeGroupCondition)
                return false;
            if (this.CustomSizingCondition != compare.CustomSizingCondition)
                return false;
            if (this.CustomConditionCondition != compare.CustomConditionCondition)
                return false;
            if (this.SubUnitNameCondition != compare.SubUnitNameCondition)
                return false;
            if (this.SourceQuestionCondition != compare.SourceQuestionCondition)
                return false;
            if (this.TargetAssemblyCondition != compare.TargetAssemblyCondition)
                return false;
            if (this.TargetBaseUnitCondition != compare.TargetBaseUnitCondition)
                return false;
            if (this.TargetPartCondition != compare.TargetPartCondition)
                return false;

            return true;
        }

        /// <summary>
        /// Overwrites ID and all fifteen conditions with the source's values, writing the fields
        /// directly rather than through the properties. A null source throws on its first read.
        /// </summary>
        public void Copy(SimpleRuleConditionDesignations SourceObject)
        {
            this.iID = SourceObject.iID;
            this.oSeriesCondition = SourceObject.oSeriesCondition;
            this.oProductTypeCondition = SourceObject.oProductTypeCondition;
            this.oShapeCondition = SourceObject.oShapeCondition;
            this.oBaseProductTypeCondition = SourceObject.oBaseProductTypeCondition;
            this.oSubUnitTypeCondition = SourceObject.oSubUnitTypeCondition;
            this.oProductConfigurationCondition = SourceObject.oProductConfigurationCondition;
            this.oWindowLocationCondition = SourceObject.oWindowLocationCondition;
            this.oShapeGroupCondition = SourceObject.oShapeGroupCondition;
            this.oCustomSizingCondition = SourceObject.oCustomSizingCondition;
            this.oCustomConditionCondition = SourceObject.oCustomConditionCondition;
            this.oSubUnitNameCondition = SourceObject.oSubUnitNameCondition;
            this.oSourceQuestionCondition = SourceObject.oSourceQuestionCondition;
            this.oTargetAssemblyCondition = SourceObject.oTargetAssemblyCondition;
            this.oTargetBaseUnitCondition = SourceObject.oTargetBaseUnitCondition;
            this.oTargetPartCondition = SourceObject.oTargetPartCondition;
        }

        /// <summary>
        /// Copies the same sixteen fields as Copy. Every field is an int or a ConditionTypes value,
        /// so there is nothing referenced to duplicate, and the two methods give the same result.
        /// </summary>
        public void DeepCopy(SimpleRuleConditionDesignations SourceObject)
        {
            this.iID = SourceObject.iID;
            this.oSeriesCondition = SourceObject.oSeriesCondition;
            this.oProductTypeCondition = SourceObject.oProductTypeCondition;
            this.oShapeCondition = SourceObject.oShapeCondition;
            this.oBaseProductTypeCondition = SourceObject.oBaseProductTypeCondition;
            this.oSubUnitTypeCondition = SourceObject.oSubUnitTypeCondition;
            this.oProductConfigurationCondition = SourceObject.oProductConfigurationCondition;
            this.oWindowLocationCondition = SourceObject.oWindowLocationCondition;
            this.oShapeGroupCondition = SourceObject.oShapeGroupCondition;
            this.oCustomSizingCondition = SourceObject.oCustomSizingCondition;
            this.oCustomConditionCondition = SourceObject.oCustomConditionCondition;
            this.oSubUnitNameCondition = SourceObject.oSubUnitNameCondition;
            this.oSourceQuestionCondition = SourceObject.oSourceQuestionCondition;
            this.oTargetAssemblyCondition = SourceObject.oTargetAssemblyCondition;
            this.oTargetBaseUnitCondition = SourceObject.oTargetBaseUnitCondition;
            this.oTargetPartCondition = SourceObject.oTargetPartCondition;
        }
    }



    
}
