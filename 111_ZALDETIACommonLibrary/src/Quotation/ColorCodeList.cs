namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// This class describes a list of ColorCodes.
    /// </summary>
    public class ColorCodeList : WELLERIABinarySerializationList<ColorCode>
    {
        /// <summary>
        /// Version for the list header only; each ColorCode carries its own version too.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Tells OptimizedSerialize() which version of binary serialization to use.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Tells OptimizedSerialize() which object type we're dealing with so
        /// it can create these objects with its special reflection.
        /// </summary>
        protected override System.Type ChildObjectType
        {
            // Lets the base list create ColorCode items while reading the binary form.
            get { return typeof(ColorCode); }
        }
    }
}
