/*
 * Holds one payment's details and converts them to and from two stored forms. Serialize writes XML
 * that always has the date and has only the other fields that differ from a freshly built
 * instance, with the card number Triple DES encrypted and Base64 encoded. The string constructor
 * parses XML, decrypting the card number with the same key and IV. The binary form writes a
 * version number and then every field in a fixed order, and LoadBinarySerialization reads them
 * back in that order through the property setters. Rounding settings passed to the constructors
 * shape the Amount and DiscountPercentage setters.
 */
using System;
using System.Xml;
using System.Text;
using System.Security.Cryptography;
using System.IO;              // Memory stream

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Every constructor starts the fields at neutral defaults: empty strings, None enums and zero
	/// numbers. Serialize relies on this by comparing each field against a new default instance.
	/// </summary>
	public class PaymentInformation: WELLERIABinarySerialization
	{
		#region Private variables
		/// <summary>
		/// Written first in the binary form and checked first on load. Any change to the order or
		/// set of binary fields needs a new number, because a mismatch makes
		/// LoadBinarySerialization throw.
		/// </summary>
		private const short	m_iBinarySerializeVersion = 1;
		private DateTime		m_dtPaymentDate;
		private PaymentMethodEnum	m_ePaymentMethod;
		private float	m_fAmount;
		private float	m_fDiscountPercentage;
		private string  m_sCheckNumber;
		private string  m_sCreditCardNumber;
		private string  m_sExpirationDate;
		private string  m_sTaxExemptNumber;
		private string  m_sPaymentNotes; 
		private string  m_sAuthorizationNumber;
        private string  m_sAccountNumber;
        /// <summary>
        /// Only the Amount setter reads this, so values assigned straight to m_fAmount, as the XML
        /// constructor does, are never rounded.
        /// </summary>
        private bool    m_RoundPricesBeforeStoring = false;
        /// <summary>
        /// -1 means the DiscountPercentage setter keeps values as given. Any other value is passed
        /// to Math.Round as the digit count, which accepts only 0 to 15.
        /// </summary>
        private int     m_iPercentRoundingPrecision = -1;
		private CreditCardTypes m_eCreditCardType;
		//The key and initialization vector are used to encrypt the credit card number.
		//They should NEVER be stored on the server.
		private byte[] m_EncryptionKey = 
			{1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24};
		/// <summary>
		/// Serialize encrypts and the string constructor decrypts with this same key and IV pair,
		/// so changing either leaves card numbers already stored in XML undecryptable.
		/// </summary>
		private byte[] m_EncryptionIV =
			{1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24};
        private string m_sSubscriptionId;
		#endregion

		#region Constructors
		/// <summary>
		/// Chains to the two-argument constructor with rounding turned off: no Amount rounding and
		/// a precision of -1.
		/// </summary>
		public PaymentInformation()
            : this(false, -1)
		{
		}
        public PaymentInformation(bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
		{
			m_dtPaymentDate		= DateTime.Today;
			m_ePaymentMethod	= PaymentMethodEnum.None;
			m_fAmount			= 0.0F;
			m_fDiscountPercentage	= 0.0F;
			m_sCheckNumber		= "";
			m_sCreditCardNumber = "";
			m_sExpirationDate	= "";
			m_sTaxExemptNumber	= "";
			m_sPaymentNotes		= ""; 
			m_sAuthorizationNumber = "";
            m_sAccountNumber    = "";
			m_eCreditCardType	= CreditCardTypes.None;
            m_sSubscriptionId = "";
            m_RoundPricesBeforeStoring = RoundPricesBeforeStoring;
            m_iPercentRoundingPrecision = PercentRoundingPrecision;
		}
        /// <summary>
        /// Fields are given the same defaults as the two-argument constructor, and only elements
        /// found in the XML replace them. Values are assigned to the fields directly, so the
        /// rounding settings stored here do not apply to loaded values.
        /// </summary>
        public PaymentInformation(string sSerialization, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
		{
            m_dtPaymentDate = DateTime.Today;
            m_ePaymentMethod = PaymentMethodEnum.None;
            m_fAmount = 0.0F;
            m_fDiscountPercentage = 0.0F;
            m_sCheckNumber = "";
            m_sCreditCardNumber = "";
            m_sExpirationDate = "";
            m_sTaxExemptNumber = "";
            m_sPaymentNotes = "";
            m_sAuthorizationNumber = "";
            m_sAccountNumber    = "";
            m_eCreditCardType = CreditCardTypes.None;
            m_sSubscriptionId = "";
            //=== Figure out what the serialization was ===
            bool bNewVersioning = false;
            System.Globalization.CultureInfo oCultureInfo;

            // Invariant culture matches the way Serialize formats numbers and dates; a CultureInfo
            // attribute on the root element overrides it for every parse below.
            oCultureInfo = System.Globalization.CultureInfo.InvariantCulture;     
            m_RoundPricesBeforeStoring = RoundPricesBeforeStoring;
            m_iPercentRoundingPrecision = PercentRoundingPrecision;

			XmlDocument xDoc = new XmlDocument();
			// Malformed XML makes LoadXml throw, and the exception leaves the constructor.
			xDoc.LoadXml(sSerialization);
			XmlNode xNode = xDoc.DocumentElement;
            XmlNode xPItem = null;

			if (xNode != null)
			{
                if (xNode.Attributes != null)
                {
                
                    xPItem = xNode.Attributes.GetNamedItem("CultureInfo");
                    if (xPItem != null)
                    {
                        oCultureInfo = new System.Globalization.CultureInfo(xPItem.Value, true);
                    }

                    // Only the presence of the attribute matters; its value is ignored. Serialize
                    // always writes it, which selects the exact date pattern below.
                    xPItem = xNode.Attributes.GetNamedItem("NewDateFormat");
                    if (xPItem != null)
                    {
                        bNewVersioning = true;
                    }
                }
				

				// The field elements are looked up as children of the root's first child node, not
				// of the root itself.
				xNode = xNode.FirstChild;	
				if (xNode != null)
				{
					xPItem = xNode.SelectSingleNode("PaymentDate");
					if (xPItem != null)
					{
                        if (bNewVersioning)
                        {
                            // ParseExact throws if the text does not match the pattern exactly,
                            // for example "2001-02-03 04:05:06" parses but "2001-02-03" does not,
                            // and the exception is not caught.
                            m_dtPaymentDate = DateTime.ParseExact(this.GetAttrValue(xPItem, 0),
                                  "yyyy-MM-dd HH:mm:ss", oCultureInfo);
                        }
                        else
                        {
                            // Without the NewDateFormat marker, the date is parsed loosely, and a
                            // parse failure is swallowed so the date stays at today.
                            try
                            {
                                m_dtPaymentDate = DateTime.Parse(this.GetAttrValue(xPItem, 0), oCultureInfo);
                            }
                            catch
                            {
                            }
                        }
					}

					// A missing Value attribute gives null, and Convert.ToInt32 turns null into 0
					// before the cast.
					xPItem = xNode.SelectSingleNode("PaymentMethod");
					if (xPItem != null)
						m_ePaymentMethod = (PaymentMethodEnum)Convert.ToInt32(this.GetAttrValue(xPItem, 0));

					// Single.Parse throws on null or text that does not fit the culture's number
					// format, unlike the enum reads above.
					xPItem = xNode.SelectSingleNode("Amount");
					if (xPItem != null)
						m_fAmount = Single.Parse(this.GetAttrValue(xPItem, 0), oCultureInfo);

					xPItem = xNode.SelectSingleNode("DiscountPercentage");
					if (xPItem != null)
						m_fDiscountPercentage = Single.Parse(this.GetAttrValue(xPItem, 0), oCultureInfo);

					xPItem = xNode.SelectSingleNode("CheckNumber");
					if (xPItem != null)
                        m_sCheckNumber = this.GetAttrValue(xPItem, 0);

					xPItem = xNode.SelectSingleNode("CreditCardType");
					if (xPItem != null)
						m_eCreditCardType = (CreditCardTypes)Convert.ToInt32(this.GetAttrValue(xPItem, 0));

					xPItem = xNode.SelectSingleNode("CreditCardNumber");
					// The card number is read from the element's text, not from a Value attribute.
					// An empty or whitespace-only element is skipped, leaving the number as "".
					if (xPItem != null && xPItem.InnerText.Trim().Length > 0)
					{
						byte[] Message = Convert.FromBase64String(xPItem.InnerText);
					
						TripleDESCryptoServiceProvider DES = new TripleDESCryptoServiceProvider();
						MemoryStream MemStream = new MemoryStream();
						CryptoStream DecStream = new CryptoStream(MemStream, 
							DES.CreateDecryptor(m_EncryptionKey, m_EncryptionIV),
							CryptoStreamMode.Write);
						//Now take the bytes from the DB and run them through the stream.
						for (int i=0; i<(Message.GetLength(0)); i++)
							DecStream.WriteByte(Message[i]);
						// FlushFinalBlock decrypts the last block and removes its padding. Data
						// that does not decrypt to valid padding makes it throw here.
						DecStream.FlushFinalBlock();
						//Get the bytes out of the stream.
						byte[] MessageArray = null;
						MessageArray = MemStream.ToArray();

						//Translate the bytes from the array to a display format.
						StringBuilder MessageBuilder =
							new StringBuilder(MessageArray.Length);
						// Each decrypted byte becomes one char, reversing the per-char
						// Convert.ToByte in Serialize; for example, byte 52 becomes '4'.
						for (int i=0; i<MessageArray.Length; i++)
							MessageBuilder.Append(Convert.ToChar(MessageArray[i]));

						m_sCreditCardNumber = MessageBuilder.ToString();

						MemStream.Flush();
						DecStream.Close();
					}

					xPItem = xNode.SelectSingleNode("ExpirationDate");
					if (xPItem != null)
						m_sExpirationDate = this.GetAttrValue(xPItem, 0);

					xPItem = xNode.SelectSingleNode("TaxExemptNumber");
					if (xPItem != null)
						m_sTaxExemptNumber = this.GetAttrValue(xPItem, 0);

					xPItem = xNode.SelectSingleNode("PaymentNotes");
					if (xPItem != null)
						m_sPaymentNotes = this.GetAttrValue(xPItem, 0);

					xPItem = xNode.SelectSingleNode("AuthorizationNumber");
					if (xPItem != null)
						m_sAuthorizationNumber = this.GetAttrValue(xPItem, 0);

                    // For an element with no attributes GetAttrValue returns null, so the field
                    // becomes null; this is how Serialize records a null string.
                    xPItem = xNode.SelectSingleNode("AccountNumber");
                    if (xPItem != null)
                        m_sAccountNumber = this.GetAttrValue(xPItem, 0);
                    xPItem = xNode.SelectSingleNode("SubscriptionId");
                    if (xPItem != null)
                        m_sSubscriptionId = this.GetAttrValue(xPItem, 0);


				}	

			}	
		}
		/// <summary>
		/// Chains to the default constructor, so the copy gets no rounding settings from master.
		/// Values are copied into the fields directly, so nothing is rounded again. A null master
		/// leaves all defaults.
		/// </summary>
		public PaymentInformation(PaymentInformation master):this()
		{
			if(master!=null)
			{
				this.m_sAccountNumber=master.AccountNumber;
				this.m_fAmount=master.Amount;
				this.m_sAuthorizationNumber=master.AuthorizationNumber;
				this.m_sCheckNumber=master.CheckNumber;
				this.m_sCreditCardNumber=master.CreditCardNumber;
				this.m_eCreditCardType=master.CreditCardType;
				this.m_fDiscountPercentage=master.DiscountPercentage;
				this.m_sExpirationDate=master.ExpirationDate;
				this.m_dtPaymentDate=master.PaymentDate;
				this.m_ePaymentMethod=master.PaymentMethod;
				this.m_sPaymentNotes=master.PaymentNotes;
				this.m_sTaxExemptNumber=master.TaxExemptNumber;
                this.m_sSubscriptionId = master.SubscriptionId;
			}
		}
		#endregion

		#region Public methods
		/// <summary>
		/// Resets the payment fields but not the rounding settings. PaymentDate becomes
		/// DateTime.MinValue, not the today value the constructors set.
		/// </summary>
		public void Clear()
		{
			m_dtPaymentDate		= DateTime.MinValue;
			m_ePaymentMethod	= PaymentMethodEnum.None;
			m_fAmount			= 0.0F;
			m_fDiscountPercentage	= 0.0F;
			m_sCheckNumber		= "";
			m_sCreditCardNumber = "";
			m_sExpirationDate	= "";
			m_sTaxExemptNumber	= "";
			m_sPaymentNotes		= ""; 
			m_sAuthorizationNumber = "";
			m_sAccountNumber = "";
			m_eCreditCardType	= CreditCardTypes.None;
            m_sSubscriptionId = "";
		}
		#endregion
		#region Public Properties
		public DateTime PaymentDate
		{
			get
			{
				return m_dtPaymentDate;
			}
			set
			{
				m_dtPaymentDate = value;
			}
		}

		public PaymentMethodEnum PaymentMethod
		{
			get
			{
				return m_ePaymentMethod;
			}
			set
			{
				m_ePaymentMethod = value;
			}
		}
		public float Amount
		{
			get
			{
				return m_fAmount;
			}
			set
			{
                // Rounds to cents with halves going away from zero; for example, 7.126 is stored
                // as 7.13. The float is widened to double for Math.Round and narrowed back.
                if (this.m_RoundPricesBeforeStoring)
                {
                    m_fAmount = (float)Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    m_fAmount = value;
                }
			}
		}

		public float DiscountPercentage
		{
            get
            {
                return m_fDiscountPercentage;
            }
            set
            {
                // For example, with a precision of 1, 12.34 is stored as 12.3; with -1, 12.34 is
                // stored unchanged.
                if (this.m_iPercentRoundingPrecision != -1)
                {
                    m_fDiscountPercentage = (float)Math.Round(value, this.m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
                }
                else
                {
                    m_fDiscountPercentage = value;
                }
            }
		}

		public string CheckNumber 
		{
			get 
			{
				return m_sCheckNumber;
			}
			set
			{
				m_sCheckNumber = value;
			}
		}

		public string CreditCardNumber 
		{
			get 
			{
				return m_sCreditCardNumber;
			}
			set
			{
				m_sCreditCardNumber = value;
			}
		}

		public string ExpirationDate 
		{
			get 
			{
				return m_sExpirationDate;
			}
			set
			{
				m_sExpirationDate = value;
			}
		}

		public string TaxExemptNumber
		{
			get 
			{
				return m_sTaxExemptNumber;
			}
			set
			{
				m_sTaxExemptNumber = value;
			}
		}

		public string PaymentNotes
		{
			get 
			{
				return m_sPaymentNotes;
			}
			set
			{
				m_sPaymentNotes = value;
			}
		}

		public string AuthorizationNumber
		{
			get 
			{
				return m_sAuthorizationNumber;
			}
			set
			{
				m_sAuthorizationNumber = value;
			}
		}

		public string AccountNumber
		{
			get 
			{
				return m_sAccountNumber;
			}
			set
			{
				m_sAccountNumber = value;
			}
		}

        public string SubscriptionId
        {
            get
            {
                return m_sSubscriptionId;
            }
            set
            {
                m_sSubscriptionId = value;
            }
        }
		
		public CreditCardTypes CreditCardType
		{
			get 
			{
				return m_eCreditCardType;
			}
			set
			{
				m_eCreditCardType = value;
			}
		}
		#endregion
		#region Serialization
		/// <summary>
		/// Each optional field is written only when it differs from a default instance, and each
		/// value goes in a Value attribute except the card number. The root carries NewDateFormat
		/// so the string constructor parses the date with the exact pattern used here.
		/// </summary>
		public string Serialize()
		{
			StringBuilder SerializeBuilder  = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(SerializeBuilder, XmlSettingHelper.GetSettings());

			writer.WriteStartElement("PaymentInformation");
            writer.WriteAttributeString("NewDateFormat", bool.TrueString);
			// A fresh default instance supplies the comparison values for every field below.
			PaymentInformation oRef = new PaymentInformation();
			// The date is always written: the reference default is today's date, so a payment
			// dated on the day it is saved would otherwise reload as the day it is opened.
			writer.WriteStartElement("PaymentDate");
			writer.WriteAttributeString("Value", this.m_dtPaymentDate.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture));
			writer.WriteEndElement();
			if (oRef.PaymentMethod != this.PaymentMethod)
			{
				writer.WriteStartElement("PaymentMethod");
				writer.WriteAttributeString("Value", ((int)m_ePaymentMethod).ToString());
				writer.WriteEndElement();
			}
			// An exact float comparison, so any non-zero amount is written, including a negative
			// one.
			if (oRef.Amount != this.Amount)
			{
				writer.WriteStartElement("Amount");
				writer.WriteAttributeString("Value", m_fAmount.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}
			if (oRef.DiscountPercentage != this.DiscountPercentage)
			{
				writer.WriteStartElement("DiscountPercentage");
				writer.WriteAttributeString("Value", m_fDiscountPercentage.ToString(System.Globalization.CultureInfo.InvariantCulture));
				writer.WriteEndElement();
			}
			// Null differs from the default "", so a null check number still writes the element,
			// just without a Value attribute; reading it back yields null.
			if (oRef.CheckNumber != this.CheckNumber)
			{
				writer.WriteStartElement("CheckNumber");
                if (m_sCheckNumber != null)
                {
                    writer.WriteAttributeString("Value", m_sCheckNumber);
                }
				writer.WriteEndElement();
			}
			if (oRef.CreditCardType != this.CreditCardType)
			{
				writer.WriteStartElement("CreditCardType");
				writer.WriteAttributeString("Value", ((int)m_eCreditCardType).ToString());
				writer.WriteEndElement();
			}
			if (oRef.CreditCardNumber != this.CreditCardNumber)
			{
				writer.WriteStartElement("CreditCardNumber");
                // A null card number also differs from "", but only an empty element is written,
                // which the string constructor skips, so null reloads as "".
                if (m_sCreditCardNumber != null && m_sCreditCardNumber.Length > 0)
				{
                
					TripleDESCryptoServiceProvider DES = new TripleDESCryptoServiceProvider();
					// Convert.ToByte throws OverflowException for chars above U+00FF, so only
					// one-byte characters can be stored here.
					char[] CardArray = m_sCreditCardNumber.ToCharArray();
					MemoryStream MemStream = new MemoryStream();
					CryptoStream EncStream = new CryptoStream(MemStream, 
						DES.CreateEncryptor(m_EncryptionKey, m_EncryptionIV),
						CryptoStreamMode.Write);
					//First we turn the string of numbers into an array.
					//Then we turn the array into a stream.
					//We encrypt the stream and then read the encrypted
					//stream back into an array.
					for (int i=0; i<(m_sCreditCardNumber.Length); i++)
						EncStream.WriteByte(Convert.ToByte(CardArray[i]));
					EncStream.FlushFinalBlock();
					//Get the bytes out of the stream.
					byte[] MessageArray = null;
					MessageArray = MemStream.ToArray();

					// The ciphertext is written as Base64 element content, which the string
					// constructor reads from InnerText.
					writer.WriteBase64(MessageArray, 0, MessageArray.GetLength(0));

					MemStream.Flush();
					EncStream.Close();

				}
				writer.WriteEndElement();
			}
			if (oRef.ExpirationDate != this.ExpirationDate)
			{
				writer.WriteStartElement("ExpirationDate");
                if (m_sExpirationDate != null)
                {
                    writer.WriteAttributeString("Value", m_sExpirationDate);
                }
				writer.WriteEndElement();
			}
			if (oRef.TaxExemptNumber != this.TaxExemptNumber)
			{
				writer.WriteStartElement("TaxExemptNumber");
                if (m_sTaxExemptNumber != null)
                {
                    writer.WriteAttributeString("Value", m_sTaxExemptNumber);
                }
				writer.WriteEndElement();
			}
			if (oRef.PaymentNotes != this.PaymentNotes)
			{
				writer.WriteStartElement("PaymentNotes");
                if (m_sPaymentNotes != null)
                {
                    writer.WriteAttributeString("Value", m_sPaymentNotes);
                }
				writer.WriteEndElement();
			}
			if (oRef.AuthorizationNumber != this.AuthorizationNumber)
			{
				writer.WriteStartElement("AuthorizationNumber");
                if (m_sAuthorizationNumber != null)
                {
                    writer.WriteAttributeString("Value", m_sAuthorizationNumber);
                }
				writer.WriteEndElement();
			}
			if (oRef.AccountNumber != this.AccountNumber)
			{
				writer.WriteStartElement("AccountNumber");
                if (m_sAccountNumber != null)
                {
                    writer.WriteAttributeString("Value", m_sAccountNumber.ToString());
                }
				writer.WriteEndElement();
			}
            if (oRef.SubscriptionId != this.SubscriptionId)
            {
                writer.WriteStartElement("SubscriptionId");
                if (m_sSubscriptionId != null)
                {
                    writer.WriteAttributeString("Value", m_sSubscriptionId.ToString());
                }
                writer.WriteEndElement();
            }
			writer.WriteEndElement();

			writer.Flush();
			// Closing the writer before reading the builder ensures all buffered output and end
			// tags are in the string.
			writer.Close();
			return SerializeBuilder.ToString();
		}
        #region == Serialization helpers ==
        /// <summary>
        /// Returns true as soon as any field holds something: non-blank text, a positive amount or
        /// discount, or an enum other than None. PaymentDate is not considered, and whitespace-only
        /// strings and negative numbers count as empty.
        /// </summary>
        public bool HaveData()
        {
            bool bReturnValue = false;
            if (this.AccountNumber != null && this.AccountNumber.Trim().Length > 0)
                return true;
            if (this.Amount > 0)
                return true;
            if (this.AuthorizationNumber != null && this.AuthorizationNumber.Trim().Length > 0)
                return true;
            if (this.CheckNumber != null && this.CheckNumber.Trim().Length > 0)
                return true;
            if (this.CreditCardNumber != null && this.CreditCardNumber.Trim().Length > 0)
                return true;
            if (this.CreditCardType != CreditCardTypes.None)
                return true;
            if (this.DiscountPercentage > 0)
                return true;
            if (this.ExpirationDate != null && this.ExpirationDate.Trim().Length > 0)
                return true;
            if (this.PaymentMethod != PaymentMethodEnum.None)
                return true;
            if (this.PaymentNotes != null && this.PaymentNotes.Trim().Length > 0)
                return true;
            if (this.TaxExemptNumber != null && this.TaxExemptNumber.Trim().Length > 0)
                return true;
            if (this.SubscriptionId != null && this.SubscriptionId.Trim().Length > 0)
                return true;
            

            return bReturnValue;
        }
        /// <summary>
        /// Returns the attribute at position Count whatever its name, or null when the node has no
        /// attributes. All calls in this class pass 0, the Value attribute Serialize writes.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap oAttributes = node.Attributes;
            if (oAttributes.Count > 0)
                return oAttributes.Item(Count).Value;
            return null;
        }
        #endregion
        #region== Binary Serialization Code ==
        /// <summary>
        /// Writes the version and then every field except the rounding settings. The order here
        /// must match LoadBinarySerialization exactly, because the reader has no field names to go
        /// by.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(PaymentInformation.m_iBinarySerializeVersion);
            writer.Write(m_sAccountNumber);
            writer.Write(m_fAmount);
            writer.Write(m_sAuthorizationNumber);
            writer.Write(m_sCheckNumber);
            writer.Write(m_sCreditCardNumber);
            // Enums are stored as their int values and cast back on load.
            writer.WriteOptimized(System.Convert.ToInt32(m_eCreditCardType));
            writer.Write(m_fDiscountPercentage);
            writer.Write(m_sExpirationDate);
            writer.Write(m_dtPaymentDate);
            writer.WriteOptimized(System.Convert.ToInt32(m_ePaymentMethod));
            writer.Write(m_sPaymentNotes);
            writer.Write(m_sTaxExemptNumber);
            writer.Write(m_sSubscriptionId);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads fields in the same order GetBinarySerialization wrote them, after rejecting any
        /// other version number.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != PaymentInformation.m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            AccountNumber = reader.ReadString();
            // Assigning through the setter applies this instance's rounding, so a stored 7.126
            // loads as 7.13 when rounding is on.
            Amount = reader.ReadSingle();
            AuthorizationNumber = reader.ReadString();
            CheckNumber = reader.ReadString();
            CreditCardNumber = reader.ReadString();
            CreditCardType = (CreditCardTypes)reader.ReadOptimizedInt32();
            // Likewise re-rounded if this instance has a precision other than -1.
            DiscountPercentage = reader.ReadSingle();
            ExpirationDate = reader.ReadString();
            PaymentDate = reader.ReadDateTime();
            PaymentMethod = (PaymentMethodEnum)reader.ReadOptimizedInt32();
            PaymentNotes = reader.ReadString();
            TaxExemptNumber = reader.ReadString();
            SubscriptionId = reader.ReadString();
            // When called from a parent, the parent keeps using the shared reader, so it is closed
            // only for a standalone load.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
        #endregion
    }
}
