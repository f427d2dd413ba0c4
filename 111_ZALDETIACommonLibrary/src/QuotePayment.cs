using System;
using System.IO;
using System.Xml;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Defines which type of credit card the QuotePayment is.
    /// </summary>
    public struct CreditCardInfo
    {
        /// <summary>
        /// Gets or sets the type of credit card.
        /// </summary>
        public CreditCardTypes CardType;

        /// <summary>
        /// Gets or sets name on the credit card. This is only used in integration projects.
        /// </summary>
        public string NameOnCard;

        /// <summary>
        /// Gets or sets the card number.
        /// </summary>
        public string CardNumber;

        /// <summary>
        /// Gets or sets the expiration date of the card.
        /// </summary>
        public string ExpirationDate;

        /// <summary>
        /// Gets or sets the verification number of the card.
        /// </summary>
        public string VerificationNumber;

        /// <summary>
        /// Gets or sets the street address.
        /// This is only used in integration projects.
        /// </summary>
        public string StreetAddress;

        /// <summary>
        /// Gets or sets the zip code.
        /// This is only used in integration projects.
        /// </summary>
        public string ZipCode;
        
        /// <summary>
        /// Gets if data exists in the credit card information.
        /// </summary>
        /// <returns>Returns true if at least the number and expiration date is entered.</returns>
        public bool DataExists()
        {
            if (!string.IsNullOrEmpty(CardNumber) &&
                !string.IsNullOrEmpty(ExpirationDate))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Gets the serialized xml representation of this object.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            XmlWriter XMLWriter = XmlWriter.Create(sb, settings);

            XMLWriter.WriteStartElement("CreditCardInfo");

            if (!string.IsNullOrEmpty(NameOnCard))
            {
                XMLWriter.WriteStartElement("NameOnCard");
                XMLWriter.WriteString(NameOnCard);
                XMLWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(CardNumber))
            {
                XMLWriter.WriteStartElement("CreditCardNumber");
                XMLWriter.WriteString(CardNumber);
                XMLWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(ExpirationDate))
            {
                XMLWriter.WriteStartElement("CreditCardExpirationDate");
                XMLWriter.WriteString(ExpirationDate);
                XMLWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(VerificationNumber))
            {
                XMLWriter.WriteStartElement("CreditCardVerificationNumber");
                XMLWriter.WriteString(VerificationNumber);
                XMLWriter.WriteEndElement();
            }

            if (CardType != CreditCardTypes.None)
            {
                XMLWriter.WriteStartElement("CardType");
                XMLWriter.WriteString(Convert.ToInt32(CardType).ToString());
                XMLWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(StreetAddress))
            {
                XMLWriter.WriteStartElement("StreetAddress", null);
                XMLWriter.WriteString(StreetAddress);
                XMLWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(ZipCode))
            {
                XMLWriter.WriteStartElement("ZipCode", null);
                XMLWriter.WriteString(ZipCode);
                XMLWriter.WriteEndElement();
            }

            XMLWriter.WriteEndElement();
            XMLWriter.Flush();
            XMLWriter.Close();

            return sb.ToString();

        }

        /// <summary>
        /// Populates this object from the passed xml serialization.
        /// </summary>
        /// <param name="serialization">This is to be an xml node object.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Populates this object from the passed xml serialization.
        /// </summary>
        /// <param name="node">This is to be an xml node object.</param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode TmpNode = node.SelectSingleNode("NameOnCard");
            if (TmpNode != null)
            {
                this.NameOnCard = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("CreditCardNumber");
            if (TmpNode != null)
            {
                this.CardNumber = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("CreditCardExpirationDate");
            if (TmpNode != null)
            {
                this.ExpirationDate = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("CreditCardVerificationNumber");
            if (TmpNode != null)
            {
                this.VerificationNumber = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("CardType");
            float nType = 0;
            if (TmpNode != null && float.TryParse(TmpNode.InnerText, out nType))
            {
                this.CardType = (CreditCardTypes)nType;
            }

            TmpNode = node.SelectSingleNode("StreetAddress");
            if (TmpNode != null)
            {
                this.StreetAddress = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("ZipCode");
            if (TmpNode != null)
            {
                this.ZipCode = TmpNode.InnerText;
            }
        }
    }
    
    /// <summary>
    /// This class holds information about a payment made for an quote order.
    /// </summary>
    public class QuotePayment : WELLERIABinarySerialization
    {
        #region Member Variables

        /// <summary>
        /// The version of the class for properly serializing.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        private byte[]  m_EncryptionKey = new byte[24]; // Placeholder; supply the real key.
        private byte[]  m_EncryptionIV = new byte[24]; // Placeholder; supply the real IV.

        private CreditCardInfo m_oCreditCardInfo;

        #endregion

        #region Constructors

        public QuotePayment() : this(true)
        {
        }

        /// <summary>
        /// Creates a new QuotePayment object.
        /// </summary>
        public QuotePayment(bool processCashDepositsAsPayments = true)
        {
            this.PaymentID = 0;
            this.Amount = 0.0m;
            this.Date = DateTime.Today;
            this.RefundDate = DateTime.MinValue;
            this.PaymentType = PaymentTypes.Cash;
            this.Description = string.Empty;
            this.CreditCardNumber = string.Empty;
            this.CreditCardExpirationDate = string.Empty;
            this.CreditCardVerificationNumber = string.Empty;
            this.CreditCardType = CreditCardTypes.None;
            this.PaymentStatus = processCashDepositsAsPayments ? TransactionStatuses.Processed : TransactionStatuses.Incomplete;
            this.VoidStatus = TransactionStatuses.None;
            this.PaymentXMLData = string.Empty;
            this.RefundXMLData = string.Empty;
            this.CreditCardStreetAddress = string.Empty;
            this.CreditCardZipCode = string.Empty;
            this.NameOnCard = string.Empty;
            this.RefundedPaymentID = 0;
            this.RefundedPaymentQuoteID = Guid.Empty;
            this.AmountRemainingForRefund = 0.0m;

            this.QuoteID = Guid.Empty;
            this.QuoteNumber = null;
            this.HasRefund = false;
            this.ErrorMessage = string.Empty;
            this.IntegrationID = string.Empty;
        }

        public QuotePayment(QuotePayment QuotePayment) : this()
        {
            this.Amount = QuotePayment.Amount;
            this.PaymentType = QuotePayment.PaymentType;
            this.Description = QuotePayment.Description;
            this.CreditCardNumber = QuotePayment.CreditCardNumber;
            this.CreditCardExpirationDate = QuotePayment.CreditCardExpirationDate;
            this.CreditCardVerificationNumber = QuotePayment.CreditCardVerificationNumber;
            this.CreditCardType = QuotePayment.CreditCardType;
            this.CreditCardStreetAddress = QuotePayment.CreditCardStreetAddress;
            this.CreditCardZipCode = QuotePayment.CreditCardZipCode;
            this.NameOnCard = QuotePayment.NameOnCard;
            this.RefundedPaymentID = QuotePayment.RefundedPaymentID;
            this.RefundedPaymentQuoteID = QuotePayment.RefundedPaymentQuoteID;
            this.AmountRemainingForRefund = QuotePayment.AmountRemainingForRefund;
            this.QuoteID = QuotePayment.QuoteID;
            this.QuoteNumber = QuotePayment.QuoteNumber;
            this.HasRefund = QuotePayment.HasRefund;
            this.IntegrationID = QuotePayment.IntegrationID;
            this.ClientID = QuotePayment.ClientID;
            this.Date = QuotePayment.Date;
            this.ErrorMessage = QuotePayment.ErrorMessage;
            this.RefundDate = QuotePayment.RefundDate;
            this.RefundXMLData = QuotePayment.RefundXMLData;
            this.VoidStatus = QuotePayment.VoidStatus;
            this.PaymentID = QuotePayment.PaymentID;
            this.PaymentStatus = QuotePayment.PaymentStatus;
            this.PaymentTransactionID = QuotePayment.PaymentTransactionID;
            this.PaymentXMLData = QuotePayment.PaymentXMLData;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the payment ID.
        /// </summary>
        public int PaymentID { get; set; }

        /// <summary>
        /// This is used only with the Clone method, and holds the id of the payment that this table was cloned from.
        /// </summary>
        public int SourcePaymentID { get; set; }

        /// <summary>
        /// Gets or sets the amount in this reference payment.
        /// </summary>
        public decimal Amount { get; set; }

        /// <summary>
        /// Gets or sets the payment Date.
        /// </summary>
        public DateTime Date { get; set; }

        /// <summary>
        /// Gets or sets the Refund payment Date.
        /// </summary>
        public DateTime RefundDate { get; set; }

        /// <summary>
        /// Gets or sets the PaymentType in this QuotePayment.
        /// </summary>
        public PaymentTypes PaymentType { get; set; }

        /// <summary>
        /// Gets or sets the description of the payment.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Gets or sets the CreditCardNumber.
        /// </summary>
        public string CreditCardNumber
        {
            get
            {
                return this.m_oCreditCardInfo.CardNumber;
            }
            set
            {
                this.m_oCreditCardInfo.CardNumber = value;
            }
        }

        /// <summary>
        /// Gets or sets the expiration date.
        /// This value is stored as a string in the format of MM/yy.
        /// </summary>
        public string CreditCardExpirationDate
        {
            get
            {
                return this.m_oCreditCardInfo.ExpirationDate;
            }
            set
            {
                this.m_oCreditCardInfo.ExpirationDate = value;
            }
        }

        /// <summary>
        /// Goes to verify the 3 or 4 digit number on a credit card.
        /// </summary>
        public string CreditCardVerificationNumber
        {
            get
            {
                return this.m_oCreditCardInfo.VerificationNumber;
            }
            set
            {
                this.m_oCreditCardInfo.VerificationNumber = value;
            }
        }

        /// <summary>
        /// Gets or sets the card type used for this credit card transaction.
        /// </summary>
        public CreditCardTypes CreditCardType
        {
            get
            {
                return this.m_oCreditCardInfo.CardType;
            }
            set
            {
                this.m_oCreditCardInfo.CardType = value;
            }
        }

        /// <summary>
        /// Gets or sets the name of the cardholder.
        /// </summary>
        public string NameOnCard
        {
            get
            {
                return this.m_oCreditCardInfo.NameOnCard;
            }
            set
            {
                this.m_oCreditCardInfo.NameOnCard = value;
            }
        }

        /// <summary>
        /// Gets or sets the billing address of the cardholder.
        /// </summary>
        public string CreditCardStreetAddress
        {
            get
            {
                return this.m_oCreditCardInfo.StreetAddress;
            }
            set
            {
                this.m_oCreditCardInfo.StreetAddress = value;
            }
        }

        /// <summary>
        /// Gets or sets the ZipCode of the cardholder.
        /// </summary>
        public string CreditCardZipCode
        {
            get
            {
                return this.m_oCreditCardInfo.ZipCode;
            }
            set
            {
                this.m_oCreditCardInfo.ZipCode = value;
            }
        }

        /// <summary>
        /// Gets or sets the CreditCard struct.
        /// </summary>
        public CreditCardInfo CreditCardInfo
        {
            get
            {
                return this.m_oCreditCardInfo;
            }
            set
            {
                this.m_oCreditCardInfo = value;
            }
        }

        /// <summary>
        /// Gets or sets the Payment status.
        /// </summary>
        public TransactionStatuses PaymentStatus { get; set; }

        /// <summary>
        /// Gets or sets the void status.
        /// </summary>
        public TransactionStatuses VoidStatus { get; set; }

        /// <summary>
        /// Gets or sets the Payment transaction ID.
        /// </summary>
        public string PaymentTransactionID { get; set; }

        /// <summary>
        /// Gets or sets the Payment xml data.
        /// The xml data will be the serialization of the request received back from the payment gateway.
        /// This can be used in g/l updates later when needed.
        /// </summary>
        public string PaymentXMLData { get; set; }

        /// <summary>
        /// Gets or sets the Refund xml data.
        /// The xml data will be the serialization of the request received back from the payment gateway.
        /// This can be used in g/l updates later when needed.
        /// </summary>
        public string RefundXMLData { get; set; }

        /// <summary>
        /// Holds the id of the client this order object is for.
        /// </summary>
        public Guid ClientID { get; set; }

        /// <summary>
        /// Gets or sets the payment ID of the payment that this object is a refund for was based off of.
        /// </summary>
        public int RefundedPaymentID { get; set; }

        /// <summary>
        /// Gets or sets the order id of the payment that this object is a refund for was based off of.
        /// </summary>
        public Guid RefundedPaymentQuoteID { get; set; }

        /// <summary>
        /// Gets if this is an refund payment, or a regular payment.
        /// </summary>
        public bool IsRefund
        {
            get
            {
                return this.RefundedPaymentID != 0 && this.RefundedPaymentID != this.PaymentID;
            }
        }

        /// <summary>
        /// Gets or sets the remaining amount for refund.  ie after refunds have been processed, how much can this QuotePayment be refunded?
        /// </summary>
        public decimal AmountRemainingForRefund { get; set; }

        /// <summary>
        /// Gets or sets the quote number of the order this payment belongs to.
        /// </summary>
        public string QuoteNumber { get; set; }

        /// <summary>
        /// Gets or sets the id of the quote this payment belongs to.
        /// </summary>
        public Guid QuoteID { get; set; }

        /// <summary>
        /// Gets or sets if a refund has been recorded for this payment yet.
        /// </summary>
        public bool HasRefund { get; set; }

        /// <summary>
        /// This is not stored in the database, and holds error messages on payment transactions.
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// This will hold the customer ID (specific to the backoffice system their running be it Simply, P2K, or otherwise).
        /// </summary>
        public string IntegrationID { get; set; }

        #endregion

        #region Public Methods

        /// <summary>
        /// Gets a clone of this object.
        /// </summary>
        public QuotePayment Clone()
        {
            QuotePayment newPayment = new QuotePayment(this);
            newPayment.SourcePaymentID = this.PaymentID;
            newPayment.PaymentID = 0;
            return newPayment;
        }

        /// <summary>
        /// This indicates if this payment can have payment completed on it.
        /// </summary>
        public bool CanComplete()
        {
            return (this.PaymentStatus == TransactionStatuses.Incomplete ||
                this.PaymentStatus == TransactionStatuses.Error) &&
                this.VoidStatus == TransactionStatuses.None;
        }

        /// <summary>
        /// This indicates if this payment can have it's status voided.
        /// </summary>
        public bool CanVoid()
        {
            return (this.VoidStatus == TransactionStatuses.None || this.VoidStatus == TransactionStatuses.Error);
        }

        /// <summary>
        /// Gets the serialized XML representation of this object.
        /// </summary>
        public virtual string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            XmlWriter XMLWriter = XmlWriter.Create(sb, settings);

            IFormatProvider culture = CultureInfo.InvariantCulture;

            XMLWriter.WriteStartElement("QuotePayment");

            // Write out the detail and header serialization.
            XMLWriter.WriteStartElement("PaymentID", null);
            XMLWriter.WriteString(this.PaymentID.ToString());
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("Amount", null);
            XMLWriter.WriteString(this.Amount.ToString(culture));
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("Date", null);
            XMLWriter.WriteString(this.Date.ToString(culture));
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("RefundDate", null);
            XMLWriter.WriteString(this.RefundDate.ToString(culture));
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("PaymentType", null);
            XMLWriter.WriteString(this.PaymentType.ToString());
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("Description", null);
            XMLWriter.WriteString(this.Description);
            XMLWriter.WriteEndElement();
            // Write out any credit card info available.
            if (this.CreditCardInfo.DataExists())
            {
                XMLWriter.WriteRaw(this.CreditCardInfo.GetSerialization());
            }
            // Write the PaymentStatus out.
            XMLWriter.WriteStartElement("PaymentStatus", null);
            XMLWriter.WriteString(Convert.ToInt32(this.PaymentStatus).ToString());
            XMLWriter.WriteEndElement();
            // Write out the VoidStatus.
            XMLWriter.WriteStartElement("VoidStatus", null);
            XMLWriter.WriteString(Convert.ToInt32(this.VoidStatus).ToString());
            XMLWriter.WriteEndElement();
            // Write out the Transaction ID.
            XMLWriter.WriteStartElement("PaymentTransactionID", null);
            XMLWriter.WriteString(this.PaymentTransactionID);
            XMLWriter.WriteEndElement();
            // Write out the Payment XML data.
            XMLWriter.WriteStartElement("PaymentXMLData", null);
            XMLWriter.WriteString(this.PaymentXMLData);
            XMLWriter.WriteEndElement();
            // Write out the Refund XML data.
            XMLWriter.WriteStartElement("RefundXMLData", null);
            XMLWriter.WriteString(this.RefundXMLData);
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("RefundedPaymentID", null);
            XMLWriter.WriteString(this.RefundedPaymentID.ToString());
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("RefundedPaymentQuoteID", null);
            XMLWriter.WriteString(this.RefundedPaymentQuoteID.ToString());
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("RemainingAmountForRefund", null);
            XMLWriter.WriteString(this.AmountRemainingForRefund.ToString(culture));
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("QuoteID", null);
            XMLWriter.WriteString(this.QuoteID.ToString());
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("QuoteNumber", null);
            XMLWriter.WriteString(this.QuoteNumber);
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("HasRefund", null);
            XMLWriter.WriteString(this.HasRefund.ToString());
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("ErrorMessage", null);
            XMLWriter.WriteString(this.ErrorMessage);
            XMLWriter.WriteEndElement();
            XMLWriter.WriteStartElement("IntegrationID", null);
            XMLWriter.WriteString(this.IntegrationID);
            XMLWriter.WriteEndElement();

            XMLWriter.WriteEndElement();

            XMLWriter.Flush();
            XMLWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Populates this object from the passed xml serialization.
        /// </summary>
        /// <param name="serialization">This is expected to be an xml node object.</param>
        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Populates this object from the passed xml serialization.
        /// </summary>
        /// <param name="node">This is expected to be an xml node object.</param>
        public virtual void LoadSerialization(XmlNode node)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;

            XmlNode TmpNode = node.SelectSingleNode("PaymentID");
            int nInt = 0;
            if (TmpNode != null && int.TryParse(TmpNode.InnerText, out nInt))
            {
                this.PaymentID = nInt;
            }

            TmpNode = node.SelectSingleNode("Amount");
            decimal nDecimal = 0.0m;
            if (TmpNode != null && decimal.TryParse(TmpNode.InnerText,
                NumberStyles.Float, CultureInfo.InvariantCulture, out nDecimal))
            {
                this.Amount = nDecimal;
            }

            TmpNode = node.SelectSingleNode("Date");
            DateTime nDate = DateTime.Now;
            if (TmpNode != null && DateTime.TryParse(TmpNode.InnerText, culture, DateTimeStyles.None, out nDate))
            {
                this.Date = nDate;
            }

            TmpNode = node.SelectSingleNode("RefundDate");
            DateTime rDate = DateTime.Now;
            if (TmpNode != null && DateTime.TryParse(TmpNode.InnerText, culture, DateTimeStyles.None, out rDate))
            {
                this.RefundDate = rDate;
            }

            TmpNode = node.SelectSingleNode("PaymentType");
            if (TmpNode != null)
            {
                try
                {
                    this.PaymentType = (PaymentTypes)Enum.Parse(typeof(PaymentTypes), TmpNode.InnerText);
                }
                catch
                {
                    if (Int32.TryParse(TmpNode.InnerText, out nInt))
                    {
                        this.PaymentType = (PaymentTypes)nInt;
                    }
                }
            }

            TmpNode = node.SelectSingleNode("Description");
            if (TmpNode != null)
            {
                this.Description = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("RefundedPaymentID");
            if (TmpNode != null && int.TryParse(TmpNode.InnerText, out nInt))
            {
                this.RefundedPaymentID = nInt;
            }

            TmpNode = node.SelectSingleNode("RefundedPaymentQuoteID");
            if (TmpNode != null && !string.IsNullOrEmpty(TmpNode.InnerText))
            {
                this.RefundedPaymentQuoteID = new Guid(TmpNode.InnerText);
            }

            TmpNode = node.SelectSingleNode("RemainingAmountForRefund");
            if (TmpNode != null && decimal.TryParse(TmpNode.InnerText,
                NumberStyles.Float, CultureInfo.InvariantCulture, out nDecimal))
            {
                this.AmountRemainingForRefund = nDecimal;
            }

            TmpNode = node.SelectSingleNode("QuoteNumber");
            if (TmpNode != null)
            {
                this.QuoteNumber = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("QuoteID");
            if (TmpNode != null && !string.IsNullOrEmpty(TmpNode.InnerText))
            {
                this.QuoteID = new Guid(TmpNode.InnerText);
            }

            TmpNode = node.SelectSingleNode("HasRefund");
            bool nBool = false;
            if (TmpNode != null && bool.TryParse(TmpNode.InnerText, out nBool))
            {
                this.HasRefund = nBool;
            }

            TmpNode = node.SelectSingleNode("CreditCardInfo");
            if (TmpNode != null)
            {
                CreditCardInfo oInfo = new CreditCardInfo();
                oInfo.LoadSerialization(TmpNode);
                this.CreditCardInfo = oInfo;
            }
            else
            {
                // Only parse this information if the type reflext it might have been used.
                if (this.PaymentType == PaymentTypes.Credit)
                {
                    TmpNode = node.SelectSingleNode("CreditCardNumber");
                    if (TmpNode != null)
                    {
                        this.CreditCardNumber = EncryptionTripleDES.DeCrypt(TmpNode.InnerText, m_EncryptionKey, m_EncryptionIV);
                    }

                    TmpNode = node.SelectSingleNode("CreditCardExpirationDate");
                    if (TmpNode != null)
                    {
                        this.CreditCardExpirationDate = TmpNode.InnerText;
                    }

                    TmpNode = node.SelectSingleNode("CreditCardType");
                    if (TmpNode != null)
                    {
                        this.CreditCardType = (CreditCardTypes)Enum.Parse(typeof(CreditCardTypes), TmpNode.InnerText);
                    }
                }
            }

            TmpNode = node.SelectSingleNode("PaymentStatus");
            float nFloat = 0.0f;
            if (TmpNode != null && float.TryParse(TmpNode.InnerText, out nFloat))
            {
                this.PaymentStatus = (TransactionStatuses)nFloat;
            }

            TmpNode = node.SelectSingleNode("VoidStatus");
            nFloat = 0.0f;
            if (TmpNode != null && float.TryParse(TmpNode.InnerText, out nFloat))
            {
                this.VoidStatus = (TransactionStatuses)nFloat;
            }

            TmpNode = node.SelectSingleNode("PaymentTransactionID");
            if (TmpNode != null)
            {
                this.PaymentTransactionID = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("PaymentXMLData");
            if (TmpNode != null)
            {
                this.PaymentXMLData = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("RefundXMLData");
            if (TmpNode != null)
            {
                this.RefundXMLData = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("ErrorMessage");
            if (TmpNode != null)
            {
                this.ErrorMessage = TmpNode.InnerText;
            }

            TmpNode = node.SelectSingleNode("IntegrationID");
            if (TmpNode != null)
            {
                this.IntegrationID = TmpNode.InnerText;
            }
        }

        #endregion

        #region WELLERIABinarySerialization Implementations

        protected override byte[] GetBinarySerialization(SerializationWriter writer,
            bool CalledFromParent)
        {
            // The header serialization.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.PaymentID);
            writer.Write(this.Amount);
            writer.WriteOptimized(this.Date);
            writer.WriteOptimized(this.RefundDate);
            writer.WriteOptimized(Convert.ToInt32(this.PaymentType));
            writer.WriteOptimized(this.Description);
            writer.WriteOptimized(Convert.ToInt32(this.CreditCardType));
            writer.WriteOptimized(this.NameOnCard);
            writer.WriteOptimized(this.CreditCardNumber);
            writer.WriteOptimized(this.CreditCardExpirationDate);
            writer.WriteOptimized(this.CreditCardVerificationNumber);
            writer.WriteOptimized(this.CreditCardStreetAddress);
            writer.WriteOptimized(this.CreditCardZipCode);
            writer.WriteOptimized(Convert.ToInt32(this.PaymentStatus));
            writer.WriteOptimized(Convert.ToInt32(this.VoidStatus));
            writer.WriteOptimized(this.PaymentTransactionID);
            writer.WriteOptimized(this.PaymentXMLData);
            writer.WriteOptimized(this.RefundXMLData);
            writer.WriteOptimized(this.ErrorMessage);
            writer.WriteOptimized(this.RefundedPaymentID);
            writer.WriteOptimized(this.RefundedPaymentQuoteID);
            writer.Write(this.AmountRemainingForRefund);
            writer.WriteOptimized(this.QuoteID);
            writer.WriteOptimized(this.QuoteNumber);
            writer.Write(this.HasRefund);
            writer.WriteOptimized(this.IntegrationID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader,
            bool CalledFromParent)
        {
            Int16 nVersion = reader.ReadOptimizedInt16();
            if (nVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            this.PaymentID = reader.ReadOptimizedInt32();
            this.Amount = reader.ReadDecimal();
            this.Date = reader.ReadOptimizedDateTime();
            this.RefundDate = reader.ReadOptimizedDateTime();
            this.PaymentType = (PaymentTypes)reader.ReadOptimizedInt32();
            this.Description = reader.ReadOptimizedString();
            this.CreditCardType = (CreditCardTypes)reader.ReadOptimizedInt32();
            this.NameOnCard = reader.ReadOptimizedString();
            this.CreditCardNumber = reader.ReadOptimizedString();
            this.CreditCardExpirationDate = reader.ReadOptimizedString();
            this.CreditCardVerificationNumber = reader.ReadOptimizedString();
            this.CreditCardStreetAddress = reader.ReadOptimizedString();
            this.CreditCardZipCode = reader.ReadOptimizedString();
            this.PaymentStatus = (TransactionStatuses)reader.ReadOptimizedInt32();
            this.VoidStatus = (TransactionStatuses)reader.ReadOptimizedInt32();
            this.PaymentTransactionID = reader.ReadOptimizedString();
            this.PaymentXMLData = reader.ReadOptimizedString();
            this.RefundXMLData = reader.ReadOptimizedString();
            this.ErrorMessage = reader.ReadOptimizedString();
            this.RefundedPaymentID = reader.ReadOptimizedInt32();
            this.RefundedPaymentQuoteID = reader.ReadOptimizedGuid();
            this.AmountRemainingForRefund = reader.ReadDecimal();
            this.QuoteID = reader.ReadOptimizedGuid();
            this.QuoteNumber = reader.ReadOptimizedString();
            this.HasRefund = reader.ReadBoolean();
            this.IntegrationID = reader.ReadOptimizedString();
            if (!CalledFromParent) reader.Close();
        }

        #endregion
    }

    /// <summary>
    /// This class encapsulates a list (collection) of QuotePayment obejcts.
    /// </summary>
    public class QuotePaymentList : WELLERIABinarySerializationList<QuotePayment>
    {
        #region Member Variables

        /// <summary>
        /// The version of the class for properly serializing.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        #endregion

        #region Public Methods

        /// <summary>
        /// Gets a copy of this quote payment list.
        /// </summary>
        public QuotePaymentList Clone()
        {
            QuotePaymentList newList = new QuotePaymentList();
            foreach (QuotePayment oPayment in this)
            {
                newList.Add(oPayment.Clone());
            }
            return newList;
        }

        /// <summary>
        /// Gets the payment total for this payment list.
        /// </summary>
        /// <param name="quote">The quote which we are calculating the payment total for.</param>
        /// <param name="includeIncomplete">Indicates if only Payment Status of "incomplete" payments should
        /// be included in the total.</param>
        public decimal GetPaymentTotal(clsQuotation quote, bool includeIncomplete)
        {
            decimal total = 0.0m;
            foreach (QuotePayment oPayment in this)
            {
                if (oPayment.CanVoid() &&
                    this.IncludePaymentInTotal(oPayment, includeIncomplete))
                {
                    if (oPayment.IsRefund)
                    {
                        if (oPayment.QuoteID == oPayment.RefundedPaymentQuoteID ||
                            quote.ChildType == ChildQuoteTypes.Return && quote.ParentQuotes.Count > 0 && ((QuoteRelationShip)quote.ParentQuotes[0]).ParentID == oPayment.RefundedPaymentQuoteID)
                        {
                            // If the Refund is on a Return QuoteNumber from a sales order we add the refund to the payment Total
                            total += -1 * oPayment.Amount;
                        }
                    }
                    else
                    {
                        total += oPayment.Amount;
                    }
                }
            }
            return total;
        }

        private bool IncludePaymentInTotal(QuotePayment payment, bool includeIncomplete)
        {
            switch (payment.PaymentStatus)
            {
                case TransactionStatuses.Processed:
                    return true;
                case TransactionStatuses.Incomplete:
                    if (includeIncomplete) return true;
                    return false;
                case TransactionStatuses.Error:
                    return false;
                default:
                    return true;
            }
        }

        /// <summary>
        /// Gets the serialized XML representation for this collection.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            XmlWriter XMLWriter = XmlWriter.Create(sb, settings);

            XMLWriter.WriteStartElement("QuotePaymentList");
            foreach (QuotePayment oPayment in this)
            {
                XMLWriter.WriteRaw(oPayment.GetSerialization());
            }
            XMLWriter.WriteEndElement();

            XMLWriter.Flush();
            XMLWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Populates this collection from the passed xml serialization.
        /// </summary>
        /// <param name="sXML">This is expected to be an xml node object.</param>
        public void LoadSerialization(string sXML)
        {
            if (!string.IsNullOrEmpty(sXML))
            {
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(sXML);

                foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
                {
                    QuotePayment newPayment = new QuotePayment();
                    newPayment.LoadSerialization(node);
                    this.Add(newPayment);
                }
            }
        }

        #endregion

        #region Accessors and Private Methods

        /// <summary>
        /// The version of the serialization.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Indicates the type of object the collection contains.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(QuotePayment); }
        }

        #endregion
    }
}
