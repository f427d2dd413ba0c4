using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Thispara meter class is for the programming point to bring the configuratble filter values from the custom filter method.
    /// </summary>
    public class GetConfigurableFilterValuesForProductBuilderParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// This is the backing field for FilterOption1; the value starts null.
        /// </summary>
        string m_filterOption1;
        /// <summary>
        /// Gets or sets the string value of the custom value for the option 1
        /// </summary>
        public string FilterOption1
        {
            // Both accessors only read or write the field. A null value means the hook supplied no
            // value for option 1.
            get { return m_filterOption1; }
            set { m_filterOption1 = value; }
        }

        /// <summary>
        /// This is the backing field for FilterOption2; the value starts null.
        /// </summary>
        string m_filterOption2;
        /// <summary>
        /// Gets or sets the string value of the custom value for the option 2
        /// </summary>
        public string FilterOption2
        {
            get { return m_filterOption2; }
            set { m_filterOption2 = value; }
        }

        /// <summary>
        /// This is the backing field for FilterOption3; the value starts null.
        /// </summary>
        string m_filterOption3;
        /// <summary>
        /// Gets or sets the string value of the custom value for the option 3
        /// </summary>
        public string FilterOption3
        {
            get { return m_filterOption3; }
            set { m_filterOption3 = value; }
        }

        /// <summary>
        /// This is the backing field for FilterOption4; the value starts null.
        /// </summary>
        string m_filterOption4;
        /// <summary>
        /// Gets or sets the string value of the custom value for the option 4
        /// </summary>
        public string FilterOption4
        {
            get { return m_filterOption4; }
            set { m_filterOption4 = value; }
        }
        /// <summary>
        /// Constructor to get the clsApplicationObject and clsQuotation.
        /// </summary>
        /// <param name="appObject">clsApplicationObject object</param>
        /// <param name="quote">clsQuotation object</param>
        public GetConfigurableFilterValuesForProductBuilderParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject,quote)
        { }
    }
}
