/*
 * Writes quotation data as XML, either as a report file or as an XML fragment held in a field. The
 * PackageQuote and PackageQuotes overloads that take report options or an application object store
 * them in fields only when they are non-null, then forward to other overloads. The four-argument
 * overloads record the user and data access object and choose the drawing resolution. They call
 * SetupInvoiceCreator for each quote before WriteQuote streams it into the report file, then call
 * DisposeQuote. SetupNewQuoteQuestions flattens question/answer XML into elements named by each
 * question key, stored in NewQuoteQuestionsXML. WriteSignatures emits a Signatures element whose
 * children are numbered per signature type.
 */
using System;
using System.IO;
using System.Globalization;
using System.Xml;
using System.Collections.Generic;
using System.Text;
using System.Linq;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
    {
        /// <summary>
        /// Generates Xml elements for answers to new quote/construction questions.
        /// </summary>
        /// <param name="QuoteData"></param>
        protected virtual void SetupNewQuoteQuestions (clsQuotation QuoteData)
        {
            //Creates the Xml elements for the NewQuoteQuestionValues.
            string q_values = QuoteData.NewQuoteQuestionValues;

            //No construction details means no questions or answers.
            if (q_values.Length == 0)
            {
                // An empty NewQuoteQuestionsXML means there are no questions; q_values must not be
                // null, since its Length is read before this check.
                NewQuoteQuestionsXML = string.Empty;
                return;
            }

            //
            //Open the question-answer xml file and alter it into individual elements
            //
            XmlDocument q_xdoc = new XmlDocument();
            // LoadXml throws an XmlException if the string is not well-formed; only direct
            // "Question" children of the root element are read below.
            q_xdoc.LoadXml(q_values);	//Load XML from the string into the q_xdoc object.
            XmlElement q_xetop = q_xdoc.DocumentElement;

            //Building a string malformed xml elements into correctly formed ones.
            StringBuilder sb = new StringBuilder(q_values.Length);
            // WriteStartDocument is never called, so no XML declaration is written and the output
            // is a run of sibling elements with no enclosing root.
            using (XmlTextWriter q_writer = new XmlTextWriter((TextWriter)new StringWriter(sb)))
            {
                q_writer.Formatting = Formatting.Indented;
                // For example, a Question with Key "Roof Pitch" and Answer "30" becomes
                // <RoofPitch>30</RoofPitch>; questions without a Key are skipped.
                foreach (XmlNode q_one in q_xetop.SelectNodes("Question"))	
                {
                    //Modifies any Xml elements that may be malformed due to incorrectly written question text.
                    XmlNode q_key = q_one.SelectSingleNode("Key");
                    if (q_key != null)
                    {
                        // Spaces are removed before encoding, so "Roof Pitch" and "RoofPitch" give
                        // the same tag, and repeated keys produce repeated elements.
                        string q_key_str = XmlConvert.EncodeLocalName(q_key.InnerText.Replace(" ", ""));	//Beginning of Element tag name.
                        // Keys containing only spaces become empty here and are skipped, since an
                        // empty string cannot be an element name. Other characters that are
                        // illegal in a name are escaped, so WriteStartElement accepts such a
                        // key.
                        if (q_key_str.Length != 0)
                        {
                            //Start key element.		
                            q_writer.WriteStartElement(q_key_str);
                            //Add the recorded question answer.
                            XmlNode q_val = q_one.SelectSingleNode("Answer");
                            // A Question with no Answer still gets an empty element; WriteString
                            // escapes any markup characters in the answer text.
                            if (q_val != null)
                            {
                                q_writer.WriteString(q_val.InnerText);
                            }
                            q_writer.WriteEndElement();	//End key element.
                        }
                    }
                }
                // Flushing and closing before reading sb ensures all buffered output has reached
                // the StringBuilder.
                q_writer.Flush();
                q_writer.Close();

                //Create a string with the question elements.
                NewQuoteQuestionsXML = sb.ToString();
            }
        }
        /// <summary>
        /// A null AvailableReportOptions leaves the report options already held in m_oReportOptions
        /// in place.
        /// </summary>
        public void PackageQuote(string Path, clsQuotation QuoteData, User.clsUser oUser, ZALDETIA.IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions)
        {
            if (AvailableReportOptions != null)
            {
                m_oReportOptions = AvailableReportOptions;
            }

            this.PackageQuote(Path, QuoteData, oUser, oDA, oConfig);
        }

        /// <summary>
        /// A null oAppObject keeps the current m_oAppObject; the call then goes through the
        /// report-options overload, which forwards again.
        /// </summary>
        public void PackageQuote(string Path, clsQuotation QuoteData, User.clsUser oUser, ZALDETIA.IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions, ApplicationObject.clsApplicationObject oAppObject)
        {
            if (oAppObject != null)
            {
                m_oAppObject = oAppObject;
            }

            this.PackageQuote(Path, QuoteData, oUser, oDA, oConfig, AvailableReportOptions);
        }

        /// <summary>
        /// Same as the single-quote variant: a non-null application object is stored, then the call
        /// forwards to the report-options overload.
        /// </summary>
        public void PackageQuotes(string Path, List<clsQuotation> Quotes, User.clsUser oUser, ZALDETIA.IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions, ApplicationObject.clsApplicationObject oAppObject)
        {

            if (oAppObject != null)
            {
                m_oAppObject = oAppObject;
            }

            this.PackageQuotes(Path, Quotes, oUser, oDA, oConfig, AvailableReportOptions);
        }
        /// <summary>
        /// Stores non-null report options before forwarding, so the later writing code reads them
        /// from m_oReportOptions.
        /// </summary>
        public void PackageQuotes(string Path, List<clsQuotation> Quotes, User.clsUser oUser, ZALDETIA.IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions)
        {
            if (AvailableReportOptions != null)
                m_oReportOptions = AvailableReportOptions;

            this.PackageQuotes(Path, Quotes, oUser, oDA, oConfig);
        }
        /// <summary>
        /// Report options are stored here because the forwarded overload has no parameter for them.
        /// </summary>
        public virtual void PackageQuote(string Path, clsQuotation QuoteData, User.clsUser User, ZALDETIA.IDataAccess.IDataAccess DA, int ResWidth, int ResHeight, ReportOptions AvailableReportOptions)
        {
            if (AvailableReportOptions != null)
            {
                m_oReportOptions = AvailableReportOptions;
            }

            this.PackageQuote(Path, QuoteData, User, DA, ResWidth, ResHeight);
        }
        /// <summary>
        /// Same pattern for several quotes at an explicit resolution.
        /// </summary>
        public virtual void PackageQuotes(string Path, List<clsQuotation> Quotes, User.clsUser User, ZALDETIA.IDataAccess.IDataAccess DA, int ResWidth, int ResHeight, ReportOptions AvailableReportOptions)
        {
            if (AvailableReportOptions != null)
            {
                m_oReportOptions = AvailableReportOptions;
            }
            this.PackageQuotes(Path, Quotes, User, DA, ResWidth, ResHeight);
        }
        /// <summary>
        /// Writes one quote as a complete XML document to the file at Path.
        /// </summary>
        public void PackageQuote(string Path, clsQuotation QuoteData, User.clsUser oUser, ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            this.UserObject = oUser;
            this.DataAccessObject = oDA;

            // A -1 in either dimension keeps both current m_iResWidth and m_iResHeight; for
            // example 1920 by -1 changes neither.
            if (oUser.ApplicationPreferences.ResolutionWidth != -1
                && oUser.ApplicationPreferences.ResolutionHeight != -1)
            {
                this.m_iResWidth = oUser.ApplicationPreferences.ResolutionWidth;
                this.m_iResHeight = oUser.ApplicationPreferences.ResolutionHeight;
            }

            this.AdditionalDrawingWidth = m_iResWidth;
            this.AdditionalDrawingHeight = m_iResHeight;

            // m_bShowCost follows the user's DisplayUnitCost security right.
            if (oUser != null)
                this.m_bShowCost = oUser.ValidateSecurity("DisplayUnitCost");

            // Must run before WriteQuote so the creator's state is prepared for this quote.
            SetupInvoiceCreator(QuoteData, this.UserObject, this.DataAccessObject);

            // The stream is disposed when the using block ends, even if WriteQuote throws.
            using (Stream _reportStream = ZALDETIA.IInvoiceCreator.InvoiceCreatorHelper.GetReportSaveToFileStream(new FileInfo(Path)))
            {
                XmlWriter myXmlTextWriter = XmlWriter.Create(_reportStream, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
                
                myXmlTextWriter.WriteStartDocument();
                // For a single quote the report options XML goes into WriteQuote; the multi-quote
                // path passes null and appends the options once instead.
                this.WriteQuote(QuoteData, new CommonLibrary.XmlWriterValidationWrapper(myXmlTextWriter), m_oReportOptions.ReportOptionsXml);
                myXmlTextWriter.WriteEndDocument();
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();


            }

            // Runs only after the file stream is closed, and is not reached if writing throws.
            this.DisposeQuote();

        }

        /// <summary>
        /// Writes all quotes into one document under a "Quotes" root element.
        /// </summary>
        public void PackageQuotes(string Path, List<clsQuotation> Quotes, User.clsUser oUser, ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            this.UserObject = oUser;
            this.DataAccessObject = oDA;

            if (oUser.ApplicationPreferences.ResolutionWidth != -1
                && oUser.ApplicationPreferences.ResolutionHeight != -1)
            {
                this.m_iResWidth = oUser.ApplicationPreferences.ResolutionWidth;
                this.m_iResHeight = oUser.ApplicationPreferences.ResolutionHeight;
            }

            this.AdditionalDrawingWidth = m_iResWidth;
            this.AdditionalDrawingHeight = m_iResHeight;


            using (Stream _reportStream = ZALDETIA.IInvoiceCreator.InvoiceCreatorHelper.GetReportSaveToFileStream(new FileInfo(Path)))
            {

                XmlWriter myXmlTextWriter = XmlWriter.Create(_reportStream, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

                myXmlTextWriter.WriteStartDocument();

                myXmlTextWriter.WriteStartElement("Quotes");

                try
                {
                    // The culture name records how numbers and dates in the quotes were formatted;
                    // any failure here is ignored and the attribute is left out.
                    myXmlTextWriter.WriteAttributeString("CultureInfo", System.Globalization.CultureInfo.CurrentCulture.Name);

                }
                catch { }
                // A null or empty list yields only the root element and any report options.
                if (Quotes != null && Quotes.Count > 0)
                {
                    foreach (clsQuotation thisQuote in Quotes)
                    {
                        // Setup runs per quote so the shared creator state reflects the quote
                        // being written.
                        SetupInvoiceCreator(thisQuote, this.UserObject, this.DataAccessObject);
                        StringBuilder quoteBuilder = new StringBuilder();
                        // Each quote is rendered to its own string and then inserted with
                        // WriteRaw, which does not check that the text is well-formed.
                        using (XmlWriter quoteWriter = XmlWriter.Create(quoteBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings()))
                        {

                            this.WriteQuote(thisQuote, new CommonLibrary.XmlWriterValidationWrapper(quoteWriter), null);

                            quoteWriter.Flush();
                            quoteWriter.Close();
                        }
                        myXmlTextWriter.WriteRaw(quoteBuilder.ToString());
                    }
                }


                // The options XML is appended once, after all quotes and still inside the Quotes
                // element.
                if (!String.IsNullOrEmpty(this.m_oReportOptions.ReportOptionsXml))
                {
                    myXmlTextWriter.WriteRaw(this.m_oReportOptions.ReportOptionsXml);
                }

                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndDocument();
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();


            }

            // DisposeQuote is called once, after every quote has been written.
            this.DisposeQuote();

        }

        /// <summary>
        /// The Signatures element is always written, and it is empty when there are no signatures.
        /// </summary>
        private void WriteSignatures(ZALDETIA.CommonLibrary.XmlWriterValidationWrapper myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("Signatures");
            if (Signatures != null && Signatures.Count > 0)
            {
                // Counts signatures per type so each child element gets a numbered name; two
                // signatures of type T and one of type U give T1, T2 and U1.
                Dictionary<WBCSignatureType, int> sigCounts = new Dictionary<WBCSignatureType, int>();
                foreach (var sig in Signatures)
                {
                    int ct;
                    if (!sigCounts.TryGetValue(sig.SignatureType, out ct))
                    {
                        ct = 0;
                    }
                    ct++;
                    sigCounts[sig.SignatureType] = ct;
                    myXmlTextWriter.WriteStartElement(sig.SignatureType.ToString() + ct.ToString());
                    myXmlTextWriter.WriteElementString("Name", sig.Name);
                    myXmlTextWriter.WriteElementString("Width", sig.width.ToString());
                    myXmlTextWriter.WriteElementString("Height", sig.height.ToString());

                    // The image bytes are written as Base64 text.
                    myXmlTextWriter.WriteElementString("Image", Convert.ToBase64String(sig.image));
                    // The invariant culture and fixed pattern keep the date text the same on every
                    // machine, for example 2000-01-31 14:05:00.
                    myXmlTextWriter.WriteElementString("Date", sig.SignatureDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                    myXmlTextWriter.WriteEndElement();
                }
            }
            myXmlTextWriter.WriteEndElement();
        }
    }
}
