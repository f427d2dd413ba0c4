/*
 * Holds the before and after state of a client change on a quote for a programming point: client
 * and parent client IDs, new-quote question-answer XML and customer price item lists. Beside these
 * pairs it offers five untyped slots for handler data, a setup-charge callback and an
 * UpdateQuoteHeader flag. Every member is a plain get/set over its field, so nothing is validated
 * or checked. The constructor only forwards the application object and quote to the base class and
 * clears the callback.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;

namespace WeltaRia.ProgrammingPoints
{
    public class ClientChangeInfo : BaseQuoteProgrammingPointParams
    {
        #region declare new
        /// <summary>
        /// Guid fields default to Guid.Empty until set, so an unset before or after ID reads as the
        /// empty GUID rather than null.
        /// </summary>
        private Guid m_gBeforeClientID;
        private Guid m_gAfterClientID;
        private Guid m_gBeforeParentClientID;
        private Guid m_gAfterParentClientID;
        /// <summary>
        /// The XML strings and price lists default to null; nothing in this class builds or parses
        /// them.
        /// </summary>
        private string m_sBeforeNewQuoteQuestionAnswersXML;
        private string m_sAfterNewQuoteQuestionAnswersXML;
        private CustomerPriceItemList m_oBeforeCustomerPriceItems;
        private CustomerPriceItemList m_oAfterCustomerPriceItems;
        /// <summary>
        /// Five untyped slots with no meaning of their own in this class; whatever a caller stores
        /// is returned unchanged by the matching ExtraData property.
        /// </summary>
        private object m_oExtraData1;
        private object m_oExtraData2;
        private object m_oExtraData3;
        private object m_oExtraData4;
        private object m_oExtraData5;
        private OnCalculateSetupCharges m_dCalculateSetupCharges;

        public ClientChangeInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
            // Null until a caller assigns one, so code invoking CalculateSetupCharges has to check
            // for null first.
            m_dCalculateSetupCharges = null;
        }
        #endregion

        #region Declare properties

        public delegate object ClientChangeCallBackFunction(object Param);

        public Guid BeforeClientID
        {
            get { return m_gBeforeClientID; }
            set { m_gBeforeClientID = value; }
        }

        public Guid AfterClientID
        {
            get { return m_gAfterClientID; }
            set { m_gAfterClientID = value; }
        }

        public Guid BeforeParentClientID
        {
            get { return m_gBeforeParentClientID; }
            set { m_gBeforeParentClientID = value; }
        }

        public Guid AfterParentClientID
        {
            get { return m_gAfterParentClientID; }
            set { m_gAfterParentClientID = value; }
        }

        public string AfterNewQuoteQuestionAnswersXML
        {
            get { return m_sAfterNewQuoteQuestionAnswersXML; }
            set { m_sAfterNewQuoteQuestionAnswersXML = value; }
        }

        public string BeforeNewQuoteQuestionAnswersXML
        {
            get { return m_sBeforeNewQuoteQuestionAnswersXML; }
            set { m_sBeforeNewQuoteQuestionAnswersXML = value; }
        }

        public CustomerPriceItemList BeforeCustomerPriceItems
        {
            get { return m_oBeforeCustomerPriceItems; }
            set { m_oBeforeCustomerPriceItems = value; }
        }

        public CustomerPriceItemList AfterCustomerPriceItems
        {
            get { return m_oAfterCustomerPriceItems; }
            set { m_oAfterCustomerPriceItems = value; }
        }

        public object ExtraData1
        {
            get { return m_oExtraData1; }
            set { m_oExtraData1 = value; }
        }

        public object ExtraData2
        {
            get { return m_oExtraData2; }
            set { m_oExtraData2 = value; }
        }

        public object ExtraData3
        {
            get { return m_oExtraData3; }
            set { m_oExtraData3 = value; }
        }

        public object ExtraData4
        {
            get { return m_oExtraData4; }
            set { m_oExtraData4 = value; }
        }

        public object ExtraData5
        {
            get { return m_oExtraData5; }
            set { m_oExtraData5 = value; }
        }

        public OnCalculateSetupCharges CalculateSetupCharges
        {
            get { return m_dCalculateSetupCharges; }
            set { m_dCalculateSetupCharges = value; }
        }
        /// <summary>
        /// Auto-property the constructor leaves alone, so it starts false.
        /// </summary>
        public bool UpdateQuoteHeader { get; set; }
        #endregion
    }
}
