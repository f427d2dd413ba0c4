using System;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Contains the results of the processing results from the client against a particular test case
    /// during a test session.
    /// </summary>
    public class PKTestSessionClientResult : WELLERIABinarySerialization
    {
        #region Variable Declarations
        /// <summary>
        /// 1 - initial
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;
        #endregion
        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        public PKTestSessionClientResult()
        {
            // Both lists start empty so serialization can call them without null checks.
            PriceMods = new PKTestPriceModList();
            Attributes = new PKTestAttributeList();
            // The message starts empty rather than null.
            Message = String.Empty;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Gets or sets the client result ID.
        /// </summary>
        /// <value>The client result ID.</value>
        public int ClientResultID { get; set; }

        /// <summary>
        /// Gets or sets the session ID.
        /// </summary>
        /// <value>The session ID.</value>
        public int SessionID { get; set; }

        /// <summary>
        /// Gets or sets the test case ID.
        /// </summary>
        /// <value>The test case ID.</value>
        public int TestCaseID { get; set; }

        /// <summary>
        /// Gets or sets the client ID.
        /// </summary>
        /// <value>The client ID.</value>
        public Guid ClientID { get; set; }

        /// <summary>
        /// Gets or sets the price.
        /// </summary>
        /// <value>The price.</value>
        public Nullable<Decimal> Price { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is available.
        /// </summary>
        /// <value><c>true</c> if this instance is available; otherwise, <c>false</c>.</value>
        public bool IsAvailable { get; set; }

        /// <summary>
        /// Gets or sets the price mods.
        /// </summary>
        /// <value>The price mods.</value>
        public PKTestPriceModList PriceMods { get; set; }

        /// <summary>
        /// Gets or sets the attributes.
        /// </summary>
        /// <value>The attributes.</value>
        public PKTestAttributeList Attributes { get; set; }

        /// <summary>
        /// Gets or sets the message.
        /// </summary>
        /// <value>The message.</value>
        public String Message { get; set; }

        #endregion

        #region Methods

        #region Serialization

        /// <summary>
        /// Gets the binary serialization byte array.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="CalledFromParent">TRUE if the root object of this object is calling to get a byte array.
        /// FALSE if discreet object calls to get a byte array.</param>
        /// <returns></returns>
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The optimized writes must be read with the matching optimized reads; a plain read
            // here would misalign every later field.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            
            writer.WriteOptimized(this.ClientResultID);
            writer.WriteOptimized(this.SessionID);
            writer.WriteOptimized(this.TestCaseID);
            writer.WriteOptimized(this.ClientID);
            // Nullable keeps "no price" apart from a price of 0.
            writer.WriteNullable(this.Price);
            writer.Write(this.IsAvailable);
            writer.WriteOptimized(this.Message);

            // The lists go last and inline, so they are read in this same position on load.
            this.PriceMods.GetBinarySerialization(writer);
            this.Attributes.GetBinarySerialization(writer);

            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads the binary serialization.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="CalledFromParent">TRUE if the object calling this function is the parent.
        /// FALSE if this object is called outside the assembly.</param>
        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            Int16 iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            this.ClientResultID = reader.ReadOptimizedInt32();
            this.SessionID = reader.ReadOptimizedInt32();
            this.TestCaseID = reader.ReadOptimizedInt32();
            this.ClientID = reader.ReadOptimizedGuid();
            this.Price = reader.ReadNullableDecimal();
            this.IsAvailable = reader.ReadBoolean();
            this.Message = reader.ReadOptimizedString();

            // The lists load into the instances the constructor made, so PriceMods and Attributes
            // must not be null.
            this.PriceMods.LoadBinarySerialization(reader);
            this.Attributes.LoadBinarySerialization(reader);

            if (CalledFromParent == false)
            { reader.Close(); }
        }

        #endregion
        #endregion
    }
}
