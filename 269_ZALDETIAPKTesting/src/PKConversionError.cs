using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// One problem found during conversion, with its severity, a message and the value involved.
    /// </summary>
    public class PKConversionError
    {
        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        /// <value>The value.</value>
        public string Value { get; set; }
        /// <summary>
        /// Gets or sets the message.
        /// </summary>
        /// <value>The message.</value>
        public string Message { get; set; }
        /// <summary>
        /// Gets or sets the level.
        /// </summary>
        /// <value>The level.</value>
        public PKConversionErrorLevels Level { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="PKConversionError"/> class.
        /// </summary>
        public PKConversionError()
        {
            // The default constructor sets Level to Medium with empty texts. The parameterized
            // constructor skips this and stores exactly what it is given, nulls included.
            Initialize();
        }

        public PKConversionError(PKConversionErrorLevels eLevel, string sMessage, string sValue)
        {
            Level = eLevel;
            Message = sMessage;
            Value = sValue;
        }

        private void Initialize()
        {
            Level = PKConversionErrorLevels.Medium;
            Message = string.Empty;
            Value = string.Empty;
        }
    }
}
