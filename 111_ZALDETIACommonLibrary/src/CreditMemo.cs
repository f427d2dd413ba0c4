/*
 * Holds one credit memo as a plain data object: IDs for the memo, its client, quote and type, and
 * for the user who entered it, plus the entry date, amount, description and status. Each field is
 * exposed through a get/set property with no checks or side effects.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;


    public class CreditMemo
    {

        private Guid gCreditMemoID;
        private Guid gClientID;
        private Guid gQuoteID;
        private Guid gCreditMemoTypeID;
        private DateTime dtDateEntered;
        private double dAmount;
        private string sDescription;
        private Guid gEnteredBy;
        private CreditMemoStatus m_eStatus;

        /// <summary>
        /// Gives each field an empty marker: Guid.Empty for every ID, DateTime.MinValue for the
        /// date, 0 for the amount, an empty string for the description (so it never starts as null)
        /// and CreditMemoStatus.None, so callers can test for these to see what has not been set.
        /// </summary>
        public CreditMemo()
        {
            gCreditMemoTypeID = Guid.Empty;
            gCreditMemoID = Guid.Empty;
            gClientID = Guid.Empty;
            gQuoteID = Guid.Empty;
            dtDateEntered = DateTime.MinValue;
            dAmount = 0;
            sDescription = "";
            gEnteredBy = Guid.Empty;
            m_eStatus = CreditMemoStatus.None;
        }

        public Guid CreditMemoTypeID
        {
            get { return gCreditMemoTypeID; }
            set { gCreditMemoTypeID = value; }
        }

        public Guid CreditMemoID
        {
            get { return gCreditMemoID; }
            set { gCreditMemoID = value; }
        }

        public Guid ClientID
        {
            get { return gClientID; }
            set { gClientID = value; }
        }

        public Guid QuoteID
        {
            get { return gQuoteID; }
            set { gQuoteID = value; }
        }

        public DateTime DateEntered
        {
            get { return dtDateEntered; }
            set { dtDateEntered = value; }
        }

        public double Amount
        {
            get { return dAmount; }
            set { dAmount = value; }
        }

        public string Description
        {
            get { return sDescription; }
            set { sDescription = value; }
        }

        public Guid EnteredBy
        {
            get { return gEnteredBy; }
            set { gEnteredBy = value; }
        }

        public CreditMemoStatus Status
        {
            get { return m_eStatus; }
            set { m_eStatus = value; }
        }
    }
}
