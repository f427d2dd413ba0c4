using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    /// <summary>
    /// This class extract the quote information from purchase order
    /// </summary>
	public class DealerQuoteInfo
	{
        /// <summary>
        /// All fields start as String.Empty, so a quote that was never filled in still returns
        /// empty strings rather than null. A setter can still store null, because no property
        /// checks its value.
        /// </summary>
        private string m_sQuoteNumber = String.Empty;
        private string m_sQuoteName = String.Empty;
        private string m_sProjectName = String.Empty;
        private string m_sClientName = String.Empty;
        private string m_sClientTerms = String.Empty;
        private string m_sSalesPerson = String.Empty;
		
		/// <summary>
		/// This is a plain holder with no logic of its own. Callers fill each value through its
		/// property.
		/// </summary>
		public DealerQuoteInfo()
		{

		}
        /// <summary>
        ///Get/Set the value for Quote Number
        /// </summary>
        public string QuoteNumber
        {
            get { return m_sQuoteNumber; }
            set { m_sQuoteNumber = value; }
        }
        /// <summary>
        /// Get/Set the value for Quote Name
        /// </summary>
        public string QuoteName
        {
            get { return m_sQuoteName; }
            set { m_sQuoteName = value; }
        }
        /// <summary>
        /// Get/Set the Project Name
        /// </summary>
        public string ProjectName
        {
            get { return m_sProjectName; }
            set { m_sProjectName = value; }
        }
        /// <summary>
        /// Get/Set the client Name
        /// </summary>
        public string ClientName
        {
            get { return m_sClientName; }
            set { m_sClientName = value; }
        }
        /// <summary>
        /// Gte/Set the Client Term
        /// </summary>
        public string ClientTerms
        {
            get { return m_sClientTerms; }
            set { m_sClientTerms = value; }
        }

        /// <summary>
        /// Get/Set the Sales Person
        /// </summary>
        public string SalesPerson
        {
            get { return m_sSalesPerson; }
            set { m_sSalesPerson = value; }
        }
	}
}
