namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// Holds one client extra-data column. Captions loaded from XML already end with a colon.
    /// </summary>
    public class ClientExtraData
    {
        /// <summary>
        /// Creates a new instance of type ClientExtraData.
        /// </summary>
        /// <param name="lengthLimit">
        /// The length limit for the extra data column.
        /// </param>
        /// <param name="caption">
        /// The caption title.
        /// </param>
        /// <param name="fieldIndex">
        /// The mapped field index.
        /// </param>
        public ClientExtraData(int lengthLimit, string caption, int fieldIndex)
        {
            LengthLimit = lengthLimit;
            Caption = caption;
            FieldIndex = fieldIndex;
        }

        /// <summary>
        /// The length limit for the extra data column.
        /// </summary>
        public int LengthLimit { get; private set; }
        /// <summary>
        /// The caption title.
        /// </summary>
        public string Caption { get; private set; }
        /// <summary>
        /// The mapped field index.
        /// </summary>
        public int FieldIndex { get; private set; }

        public override string ToString()
        {
            return Caption;
        }
    }
}
