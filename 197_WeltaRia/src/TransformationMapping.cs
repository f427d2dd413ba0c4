namespace WeltaRia
{
	/// <summary>
	/// A class for representing a single row in the Transformation Mapping table .
	/// </summary>
	public class TransformationMapping
	{
        #region Properties 

        /// <summary>
        /// Gets or sets the Source World Space ID 
        /// </summary>
        public int SourceWSID
        {
            // Plain row holder with no checks; IDs default to 0 until set.
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the Target Brand ID 
        /// </summary>
        public int TargetBrandID
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the Target World Space ID 
        /// </summary>
        public int TargetWSID
        {
            get;
            set;
        }

        #endregion // Properties
    }
}
