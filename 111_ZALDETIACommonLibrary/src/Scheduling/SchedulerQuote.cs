using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// This object represents all of the minimal information that is required to
    /// display asynchronous quotes placed into the backfill of the scheduling board.
    /// </summary>
    public class SchedulerQuote
    {
        #region Private Members

        /// <summary>
        /// GUID that is the ID for this quote
        /// </summary>
        private Guid m_gQuoteID;
        /// <summary>
        /// Quote Number
        /// </summary>
        private string m_sQuoteNumber;
        /// <summary>
        /// Status of the quote. The constructor sets it to new Status(), so it starts as that
        /// default value rather than unset.
        /// </summary>
        private Quotation.QuoteStatus m_eStatus;
        /// <summary>
        /// The date requested
        /// </summary>
        private DateTime m_dtRequestedDate;
        /// <summary>
        /// Who asked for this quote to be made
        /// </summary>
        private string m_sSubmittedBy;
        /// <summary>
        /// GUID that represents this items Customer ID
        /// </summary>
        private Guid m_gCustomerID;
        /// <summary>
        /// Name of the customer
        /// </summary>
        private string m_sCustomerName;
        /// <summary>
        /// Shipping Address 1
        /// </summary>
        private string m_sShipAddress1;
        /// <summary>
        /// Shipping Address 2
        /// </summary>
        private string m_sShipAddress2;
        /// <summary>
        /// Shipping Address 3
        /// </summary>
        private string m_sShipAddress3;
        /// <summary>
        /// Shipping City
        /// </summary>
        private string m_sShipCity;
        /// <summary>
        /// Shipping State
        /// </summary>
        private string m_sShipState;
        /// <summary>
        /// Shipping Zip
        /// </summary>
        private string m_sShipZip;
        /// <summary>
        /// Shipping Phone
        /// </summary>
        private string m_sShipPhone;
        /// <summary>
        /// Shipping Fax
        /// </summary>
        private string m_sShipFax;
        #endregion

        #region Constructor
        /// <summary>
        /// Creates a new instance of the Scheduler Quote class
        /// </summary>
        public SchedulerQuote()
        {
            // Guid.Empty and "None" mark a quote whose ID and number are not assigned yet. Compare
            // against these values, not null, to detect an unfilled quote.
            m_gQuoteID = Guid.Empty;
            m_sQuoteNumber = "None";
            m_eStatus = new Quotation.QuoteStatus();
            // DateTime.Today is read once, at construction, so the default is midnight of the day
            // the object was created.
            m_dtRequestedDate = DateTime.Today;
            m_sSubmittedBy = "None";
            // The customer name and shipping fields are not initialised and stay null until set.
            // Callers must handle null there, unlike QuoteNumber and SubmittedBy, which start as
            // "None".
            m_gCustomerID = Guid.Empty;
        }
        #endregion

        #region Public Poperties

        /// <summary>
        /// Gets or Sets the Quote ID associated with the scheduler quote entry
        /// </summary>
        public Guid QuoteID
        {
            get
            {
                return m_gQuoteID;
            }
            set
            {
                m_gQuoteID = value;
            }
        }

        /// <summary>
        /// Gets or Sets the Quote Number associated with the scheduler quote entry
        /// </summary>
        public string QuoteNumber
        {
            get
            {
                return m_sQuoteNumber;
            }
            set
            {
                // No validation is done, so null or an empty string replaces the "None" default as
                // given.
                m_sQuoteNumber = value;
            }
        }

        /// <summary>
        /// Gets or Sets the status of the Scheduler Quote
        /// </summary>
        public Quotation.QuoteStatus Status
        {
            get
            {
                return m_eStatus;
            }
            set
            {
                m_eStatus = value;
            }
        }

        /// <summary>
        /// Gets or Sets the date this Quote is requested by to complete.
        /// </summary>
        public DateTime RequestedDate
        {
            get
            {
                return m_dtRequestedDate;
            }
            set
            {
                m_dtRequestedDate = value;
            }
        }

        /// <summary>
        /// Gets or Sets the user that requested this Quote
        /// </summary>
        public string SubmittedBy
        {
            get
            {
                return m_sSubmittedBy;
            }
            set
            {
                m_sSubmittedBy = value;
            }
        }

        /// <summary>
        /// GUID that represents the QuoteID associated with this Quote object
        /// </summary>
        public Guid CustomerID
        {
            // Holds the customer GUID. It is Guid.Empty until a customer is assigned.
            get
            {
                return m_gCustomerID;
            }
            set
            {
                m_gCustomerID = value;
            }
        }

        /// <summary>
        /// Gets or Sets the customer name associated with this Quote object
        /// </summary>
        public string CustomerName
        {
            get
            {
                return m_sCustomerName;
            }
            set
            {
                m_sCustomerName = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping Address1 associated with this Quote object
        /// </summary>
        public string ShipAddress1
        {
            get
            {
                return m_sShipAddress1;
            }
            set
            {
                m_sShipAddress1 = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping Address2 associated with this Quote object
        /// </summary>
        public string ShipAddress2
        {
            get
            {
                return m_sShipAddress2;
            }
            set
            {
                m_sShipAddress2 = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping Address3 associated with this Quote object
        /// </summary>
        public string ShipAddress3
        {
            get
            {
                return m_sShipAddress3;
            }
            set
            {
                m_sShipAddress3 = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping City associated with this Quote object
        /// </summary>
        public string ShipCity
        {
            get
            {
                return m_sShipCity;
            }
            set
            {
                m_sShipCity = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping State associated with this Quote object
        /// </summary>
        public string ShipState
        {
            get
            {
                return m_sShipState;
            }
            set
            {
                m_sShipState = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping Zip associated with this Quote object
        /// </summary>
        public string ShipZip
        {
            get
            {
                return m_sShipZip;
            }
            set
            {
                m_sShipZip = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping Phone associated with this Quote object
        /// </summary>
        public string ShipPhone
        {
            get
            {
                return m_sShipPhone;
            }
            set
            {
                m_sShipPhone = value;
            }
        }

        /// <summary>
        /// Gets or Sets the shipping Fax associated with this Quote object
        /// </summary>
        public string ShipFax
        {
            get
            {
                return m_sShipFax;
            }
            set
            {
                m_sShipFax = value;
            }
        }

        #endregion
    }
}
