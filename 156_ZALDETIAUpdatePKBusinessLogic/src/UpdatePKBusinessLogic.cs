/*
 * Turns the outcome of a PK refresh of a quote line item into a result object that can be shown or
 * passed on. UpdatePKBusinessLogic gathers the pieces. It deserializes limitations from each line
 * item and parses error entries from an XML string, adjusting the line item's StopType as it goes.
 * It also compares old and new unit and assessment configurations to find attribute changes.
 * UpdatePKChange, UpdatePKError, UpdatePKPromotionsChange and the UpdatePKResult that holds lists
 * of them each write themselves to a binary writer and to XML, and read back from either. Each
 * reader expects fields in exactly the order its writer emits them, so both sides must change
 * together.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia;
using PKConversionErrorLevels = WeltaRia.PKConversionErrorLevels;
using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Resources;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using System.Linq;


namespace ZALDETIA.UpdatePKBusinessLogic
{
    /// <summary>
    /// Static helpers that keep no data between calls, though GetResultErrors with a line item
    /// master writes to that item's StopType.
    /// </summary>
    public class UpdatePKBusinessLogic
    {

        #region Limitations


        /// <summary>
        /// Concatenates the limitations deserialized from each line item's Limitations string, in
        /// enumeration order. Items whose string is null or empty add nothing, so a master without
        /// any limitations yields an empty list, not null.
        /// </summary>
        public static List<LimitationForUpdatePK> GetResultLimitations(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            //Create a list to hold returned limitations
            List<LimitationForUpdatePK> LimList = new List<LimitationForUpdatePK>();

            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in lim)
            {

                if (!string.IsNullOrEmpty(li.Limitations))
                {
                    // AddRange appends every limitation decoded from this item's string, keeping
                    // their order after those of earlier items.
                    LimList.AddRange(LimitationForUpdatePK.LoadSerialization(li.Limitations));
                }
            }
            return LimList;
        }

        /// <summary>
        /// Builds the error list for a refreshed line item and may raise lim.StopType as a side
        /// effect. A warning lifts a StopType of None to Stop. When
        /// PKConversionWarningsAreErrors is on, any entry at all forces HardStop.
        /// </summary>
        public static List<UpdatePKError> GetResultErrors(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim, string errorXML, bool success, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, string productGroupFailureMessage)
        {
            List<UpdatePKError> lErrorList = new List<UpdatePKError>();


            // The product-group check runs only when product group dates are in use, the quote was
            // never booked and FirstOrderDate still holds DateTime.MinValue. Example: a booked
            // quote skips this block even when its permission is NotValidForProductGroup.
            if (appConfig.UseProductGroupDates && !quote.WasBooked && quote.FirstOrderDate == DateTime.MinValue)
            {
                if (lim.UseablePermission == UseablePermissions.NotValidForProductGroup || lim.UseablePermission == UseablePermissions.PricingNotValid || lim.UseablePermission == UseablePermissions.NotValidForStartStopDate)
                {
                    string sMessage = string.Empty;

                    // Only the NotValidForProductGroup message can be replaced by the caller's
                    // text; a null, empty or whitespace productGroupFailureMessage falls back to
                    // the resource string. The other two cases always use their resource strings.
                    switch (lim.UseablePermission)
                    {
                        case UseablePermissions.NotValidForProductGroup:
                            sMessage = string.IsNullOrWhiteSpace(productGroupFailureMessage) ? ZALDETIA.UpdatePKBusinessLogic.resources.Strings.NotValidForProductGroup : productGroupFailureMessage;
                            break;
                        case UseablePermissions.PricingNotValid:
                            sMessage = ZALDETIA.UpdatePKBusinessLogic.resources.Strings.PricingNotValid;
                            break;
                        case UseablePermissions.NotValidForStartStopDate:
                            sMessage = ZALDETIA.UpdatePKBusinessLogic.resources.Strings.NotValidForStartStopDate;
                            break;

                    }
                    // These entries are Information level, so they never lift StopType to Stop,
                    // but they still count toward the HardStop rule further down.
                    UpdatePKError err = new UpdatePKError(sMessage, PKConversionErrorLevels.Information);
                    lErrorList.Add(err);
                }
            }





            //Check for error string
            if (!string.IsNullOrEmpty(errorXML))
            {
                //Check for warnings
                if (!success || appConfig.DisplayWarningsOnPKUpdate)
                {
                    // The XML is parsed only when the refresh failed or warnings are to be shown.
                    // Example: with success true and DisplayWarningsOnPKUpdate false, a non-empty
                    // errorXML is ignored and adds nothing.
                    try
                    {
                        // Parsing completes before the loop starts, so malformed input throws here
                        // before any entry is added or any StopType is changed.
                        List<UpdatePKError> errorList = UpdatePKBusinessLogic.GetResultErrors(errorXML);
                        foreach (UpdatePKError error in errorList)
                        {
                            if (error.ErrorLevel == PKConversionErrorLevels.Warning)
                            {
                                // Only an item that is not already stopped is lifted to
                                // Stop, so an existing stop type is never lowered.
                                if (lim.StopType == StopTypeEnum.None)
                                {
                                    lim.StopType = StopTypeEnum.Stop;
                                }
                            }
                            // Every parsed entry is kept whatever its level; only the Warning
                            // level affects StopType.
                            lErrorList.Add(error);
                        }
                    }
                    catch
                    {
                        // Any exception while parsing turns the raw errorXML into one Information
                        // entry, so the text still reaches the user when it is not valid XML or
                        // carries a non-numeric ErrorLevel.
                        lErrorList.Add(new UpdatePKError(errorXML, PKConversionErrorLevels.Information));
                    }
                }
            }
            else if (!success)
            {
                //This means that an error was expected, but PK did not return an error.
                lErrorList.Add(new UpdatePKError(resources.Strings.UnitCouldNotBeUpdated, PKConversionErrorLevels.Information));
            }

            //The user wants warnings and errors to be changed to a stop type of error.
            if (lErrorList.Count > 0 && appConfig.PKConversionWarningsAreErrors)
            {
                // Runs after all entries are collected, so Info-level entries count as well, and
                // it overrides any Stop set above.
                lim.StopType = StopTypeEnum.HardStop;

            }



            // Product-group entries come first, followed by the parsed entries in document order
            // or the single fallback entry.
            return lErrorList;
        }

        /// <summary>
        /// Parses XML whose document element holds one child per entry, optionally keeping only
        /// entries of one level; the default null means no filter. A null or whitespace string
        /// returns an empty list, while invalid XML lets LoadXml throw XmlException to the caller.
        /// Example: a child with ErrorLevel="2", Value="A" and text B becomes message A, a newline,
        /// then B, with the level cast from 2. If errorLevel names any other level, that child is
        /// skipped.
        /// </summary>
        public static List<UpdatePKError> GetResultErrors(string errorXML, PKConversionErrorLevels? errorLevel = default(PKConversionErrorLevels?))
        {
            List<UpdatePKError> errorList = new List<UpdatePKError>();


            if (string.IsNullOrWhiteSpace(errorXML))
            {
                return errorList;
            }

            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(errorXML);


            // Every child node of the root becomes one entry unless the filter drops it.
            foreach (XmlNode node in xmlDocument.DocumentElement.ChildNodes)
            {
                string sMessage = string.Empty;
                // Nodes without an ErrorLevel attribute default to Information, and the filter
                // below compares against that default.
                PKConversionErrorLevels errorLev = PKConversionErrorLevels.Information;
                //Get error levelif it is already set
                if (node.Attributes["ErrorLevel"] != null)
                {
                    // The attribute must hold an integer string or Convert.ToInt32 throws
                    // FormatException; an integer outside the enum's defined values is still cast
                    // without complaint.
                    errorLev = (PKConversionErrorLevels)Convert.ToInt32(node.Attributes["ErrorLevel"].Value);
                }

                //make sure that we include the node only if there is no filter, or the nodes level matches the filter
                if (!errorLevel.HasValue || errorLevel.Value == errorLev)
                {
                    if (node.Attributes["Value"] != null)
                    {
                        sMessage = node.Attributes["Value"].Value;
                    }

                    // InnerText is appended after a newline even when Value was absent, so a node
                    // with only text yields a message that starts with a newline.
                    if (!string.IsNullOrEmpty(node.InnerText))
                    {
                        sMessage = sMessage + "\n" + node.InnerText;
                    }

                    errorList.Add(new UpdatePKError(sMessage, errorLev));
                }
            }


            return errorList;
        }
        #endregion
        /// <summary>
        /// Merges two comparisons into one dictionary keyed by attribute. Unit configurations are
        /// compared when neither side has an assessment without configuration and both hold
        /// non-empty native configuration data. The two TouchQuotes' assessment unit configurations
        /// are compared when both have one. If neither condition holds the result is empty;
        /// matchOnIndex goes to UnitConfigurationComparisonHelper unchanged.
        /// </summary>
        public static Dictionary<string, List<AttributeChange>> GetAttributeChanges(clsLineItemMaster oldLIM, clsLineItemMaster newLIM, bool matchOnIndex)
        {
            var dicAttributes = new Dictionary<string, List<AttributeChange>>();
            //Need to check for configuration first
            if (!oldLIM.HasAssessmentWithoutConfiguration() && !newLIM.HasAssessmentWithoutConfiguration())
            {
                // The length checks keep the comparison from running when either side has no
                // native configuration data.
                if (oldLIM.UnitConfigurationNative != null && oldLIM.UnitConfigurationNative.Length > 0 && newLIM.UnitConfigurationNative != null && newLIM.UnitConfigurationNative.Length > 0)
                {

                    //Checking configuration
                    Dictionary<string, List<AttributeChange>> confChanges = UnitConfigurationComparisonHelper.GetAttributeChanges(
                       oldLIM.UnitConfiguration,
                      newLIM.UnitConfiguration, matchOnIndex);

                    foreach (var confChange in confChanges)
                    {
                        // Dictionary.Add throws ArgumentException on a key already present, so the
                        // two comparisons must produce distinct keys for the merge to finish.
                        dicAttributes.Add(confChange.Key, confChange.Value);
                    }

                }
            }

            // This check is independent of the one above, so both sets of changes can land in the
            // same dictionary.
            if (oldLIM.TouchQuote.HasAssessmentUnitConfiguration() && newLIM.TouchQuote.HasAssessmentUnitConfiguration())
            {
                //We need to do the same thing for the Assessment.
                Dictionary<string, List<AttributeChange>> confChanges = UnitConfigurationComparisonHelper.GetAttributeChanges(
                     oldLIM.TouchQuote.GetUncompressedAssessmentUnitConfiguration(),
                     newLIM.TouchQuote.GetUncompressedAssessmentUnitConfiguration(), matchOnIndex);

                foreach (var confChange in confChanges)
                {
                    dicAttributes.Add(confChange.Key, confChange.Value);
                }

            }
            return dicAttributes;
        }
    }

    /// <summary>
    /// Holds one promotion change as a ready-made message. After construction only the text is
    /// kept, not the name, action or value, and only the text is serialized.
    /// </summary>
    public class UpdatePKPromotionsChange : WELLERIABinarySerialization
    {
        public enum ActionTypes
        {
            Added = 0,
            Removed = 1,
            ValueChanged = 2
        }


        public string Message { get; private set; }
        /// <summary>
        /// Formats the name and the absolute value as currency in the current culture. A value of
        /// -5 and a value of 5 both show as 5 in local currency format, for example $5.00 under
        /// en-US. An action outside the three cases leaves Message null.
        /// </summary>
        public UpdatePKPromotionsChange(string name, ActionTypes action, double value)
        {
            switch (action)
            {
                case ActionTypes.Added:
                    Message = string.Format(resources.Strings.PromotionAddedMessage.ToString(), name, Math.Abs(value).ToString("c"));
                    break;
                case ActionTypes.Removed:
                    Message = string.Format(resources.Strings.PromotionRemovedMessage.ToString(), name, Math.Abs(value).ToString("c"));
                    break;
                case ActionTypes.ValueChanged:
                    Message = string.Format(resources.Strings.PromotionValueChangedMessage.ToString(), name, Math.Abs(value).ToString("c"));
                    break;
            }
        }
        /// <summary>
        /// Writes only Message, the single string LoadBinarySerialization reads back.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter Writer, bool CalledFromParent)
        {
            Writer.Write(this.Message);
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(Writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader Reader, bool CalledFromParent)
        {
            this.Message = Reader.ReadString();
        }

        /// <summary>
        /// A null or empty Message yields an element with no children, and loading that leaves
        /// Message at whatever the constructor set.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder buf = new StringBuilder();
            using (System.Xml.XmlWriter wtr = System.Xml.XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {

                wtr.WriteStartElement("UpdatePKPromotionsChange");

                if (!string.IsNullOrEmpty(this.Message))
                {
                    wtr.WriteStartElement("Message");
                    wtr.WriteString(this.Message);
                    wtr.WriteEndElement();
                }
                wtr.WriteEndElement();

            }



            return buf.ToString();
        }

        /// <summary>
        /// Only a Message child is read and other elements are ignored. Callers construct with
        /// placeholder arguments first, so without a Message element the placeholder's formatted
        /// text remains.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xml);

            foreach (XmlNode node in xmlDocument.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "Message":
                            this.Message = node.InnerText;
                            break;
                    }
                }
            }

        }


    }

    /// <summary>
    /// A named before-and-after value pair with an optional price difference and price type, used
    /// both for pricing changes and for the customer pricing summary.
    /// </summary>
    public class UpdatePKChange : AttributeChange
    {
        public string PriceDifference { get; set; }

        public PriceType? PriceType { get; set; }

        /// <summary>
        /// Do not use, used for serialization
        /// </summary>
        public UpdatePKChange()
        {
            Name = string.Empty;
            OldValue = string.Empty;
            NewValue = string.Empty;
            PriceDifference = string.Empty;
            PriceType = null;
        }

        /// <summary>
        /// With no price data, PriceDifference becomes NA and PriceType stays null, so the XML form
        /// writes PriceDifference but omits PriceType.
        /// </summary>
        public UpdatePKChange(string name, string oldValue, string newValue)
        {
            Name = name;
            OldValue = oldValue;
            NewValue = newValue;
            this.PriceDifference = "NA";
            PriceType = null;
        }
        public UpdatePKChange(string name, string oldValue, string newValue, string priceDifference, PriceType priceType)
        {
            Name = name;
            OldValue = oldValue;
            NewValue = newValue;
            PriceDifference = priceDifference;
            this.PriceType = priceType;
        }
        /// <summary>
        /// Field order is Name, NewValue, OldValue, PriceDifference, then PriceType as a nullable
        /// int. LoadBinarySerialization reads the same order, so reordering one side alone misreads
        /// every field that follows.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter Writer, bool calledFromParent)
        {
            Writer.Write(Name);
            Writer.Write(NewValue);
            Writer.Write(OldValue);
            Writer.Write(PriceDifference);
            Writer.WriteNullable((int?)PriceType);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(Writer, calledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool calledFromParent)
        {
            Name = reader.ReadString();
            NewValue = reader.ReadString();
            OldValue = reader.ReadString();
            PriceDifference = reader.ReadString();
            int? type = reader.ReadNullableInt32();
            // A null in the stream restores a null PriceType rather than the enum's zero value.
            this.PriceType = type.HasValue ? (PriceType)type : new PriceType?();
        }


        /// <summary>
        /// Null or empty strings and a null PriceType are left out; PriceType is written as its
        /// integer value.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder buf = new StringBuilder();
            using (System.Xml.XmlWriter wtr = System.Xml.XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {
                wtr.WriteStartElement("UpdatePKChange");
                if (!string.IsNullOrEmpty(this.Name))
                {
                    wtr.WriteStartElement("Name");
                    wtr.WriteString(this.Name);
                    wtr.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(this.NewValue))
                {
                    wtr.WriteStartElement("NewValue");
                    wtr.WriteString(this.NewValue);
                    wtr.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(this.OldValue))
                {
                    wtr.WriteStartElement("OldValue");
                    wtr.WriteString(this.OldValue);
                    wtr.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(this.PriceDifference))
                {
                    wtr.WriteStartElement("PriceDifference");
                    wtr.WriteString(this.PriceDifference);
                    wtr.WriteEndElement();
                }
                if (this.PriceType.HasValue)
                {
                    wtr.WriteStartElement("PriceType");
                    wtr.WriteString(((int)this.PriceType).ToString());
                    wtr.WriteEndElement();
                }

                wtr.WriteEndElement();
            }


            return buf.ToString();

        }

        /// <summary>
        /// Elements absent from the XML keep their current values, which for an object from the
        /// parameterless constructor are empty strings and a null PriceType. PriceType must be an
        /// integer string or Convert.ToInt32 throws.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xml);
            foreach (XmlNode node in xmlDocument.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "Name":
                            this.Name = node.InnerText;
                            break;
                        case "NewValue":
                            this.NewValue = node.InnerText;
                            break;
                        case "OldValue":
                            this.OldValue = node.InnerText;
                            break;
                        case "PriceDifference":
                            this.PriceDifference = node.InnerText;
                            break;
                        case "PriceType":
                            this.PriceType = (PriceType)Convert.ToInt32(node.InnerText);
                            break;
                    }
                }
            }

        }




    }




    /// <summary>
    /// One message with its level; UpdatePKResult.HasFatalErrors looks only for the Error level
    /// among these.
    /// </summary>
    public class UpdatePKError : WELLERIABinarySerialization
    {
        public string Message { get; set; }
        public PKConversionErrorLevels ErrorLevel { get; set; }


        public UpdatePKError()
        {
            Message = string.Empty;
            ErrorLevel = PKConversionErrorLevels.Information;
        }

        public UpdatePKError(string message, PKConversionErrorLevels errorLevel)
        {
            this.Message = message;
            this.ErrorLevel = errorLevel;
        }
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter Writer, bool CalledFromParent)
        {
            // The level is written as its enum name, not its number, and read back with
            // Enum.Parse, so a name no longer defined in the enum makes loading throw
            // ArgumentException.
            Writer.Write(this.ErrorLevel.ToString());
            Writer.Write(this.Message);
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(Writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader Reader, bool CalledFromParent)
        {
            this.ErrorLevel = (PKConversionErrorLevels)Enum.Parse(typeof(PKConversionErrorLevels), Reader.ReadString());
            this.Message = Reader.ReadString();
        }

        /// <summary>
        /// ErrorLevel is always written by name and Message only when non-empty. Loading such XML
        /// into a new object therefore leaves Message as an empty string.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder buf = new StringBuilder();
            using (System.Xml.XmlWriter wtr = System.Xml.XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {
                wtr.WriteStartElement("UpdatePKError");
                if (!string.IsNullOrEmpty(this.Message))
                {
                    wtr.WriteStartElement("Message");
                    wtr.WriteString(this.Message);
                    wtr.WriteEndElement();
                }
                wtr.WriteStartElement("ErrorLevel");
                wtr.WriteString(this.ErrorLevel.ToString());
                wtr.WriteEndElement();
                wtr.WriteEndElement();
            }
            return buf.ToString();
        }

        public void LoadSerialization(string xml)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xml);

            foreach (XmlNode node in xmlDocument.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "Message":
                            this.Message = node.InnerText;
                            break;
                        case "ErrorLevel":
                            // Enum.Parse accepts the enum names and also numeric strings.
                            this.ErrorLevel = (PKConversionErrorLevels)Enum.Parse(typeof(PKConversionErrorLevels), node.InnerText);
                            break;
                    }
                }
            }

        }


    }
    /// <summary>
    /// Collects everything one PK update produced and carries it as binary or XML. The constructor
    /// creates every collection and the summary, so the getters return non-null objects unless a
    /// setter replaced them.
    /// </summary>
    public class UpdatePKResult : ZALDETIA.CommonLibrary.WELLERIABinarySerialization
    {
        private Dictionary<string, List<ZALDETIA.CommonLibrary.AttributeChange>> m_dicAttributeChanges;
        private List<UpdatePKChange> m_lPricingChanges;
        private List<WeltaRia.LimitationForUpdatePK> m_lLimitations;
        private List<UpdatePKError> m_lErrors;
        private List<UpdatePKPromotionsChange> m_lPromotionChanges;
        /// <summary>
        /// Unlike the collections, the binary form writes and reads this unconditionally, with no
        /// count before it.
        /// </summary>
        private UpdatePKChange m_oCustomerPricingSummary;

        public UpdatePKResult()
        {
            m_dicAttributeChanges = new Dictionary<string, List<ZALDETIA.CommonLibrary.AttributeChange>>();
            m_lPricingChanges = new List<UpdatePKChange>();
            m_lLimitations = new List<WeltaRia.LimitationForUpdatePK>();
            m_lErrors = new List<UpdatePKError>();
            m_lPromotionChanges = new List<UpdatePKPromotionsChange>();
            m_oCustomerPricingSummary = new UpdatePKChange();

        }

        public List<UpdatePKChange> PricingChanges
        {
            get { return m_lPricingChanges; }
            set { m_lPricingChanges = value; }
        }
        public UpdatePKChange CustomerPricingSummary
        {
            get { return m_oCustomerPricingSummary; }
            set { m_oCustomerPricingSummary = value; }
        }

        public List<WeltaRia.LimitationForUpdatePK> Limitations
        {
            get { return m_lLimitations; }
            set { m_lLimitations = value; }
        }
        public List<UpdatePKError> Errors
        {
            get { return m_lErrors; }
            set { m_lErrors = value; }
        }

        public Dictionary<string, List<ZALDETIA.CommonLibrary.AttributeChange>> AttributeChanges
        {
            get { return m_dicAttributeChanges; }
            set { m_dicAttributeChanges = value; }
        }

        public List<UpdatePKPromotionsChange> PromotionChanges
        {
            get { return m_lPromotionChanges; }
            set { m_lPromotionChanges = value; }

        }



        /// <summary>
        /// True when any of the five collections has an entry; CustomerPricingSummary plays no
        /// part.
        /// </summary>
        public bool HasChanges
        {
            get
            {
                return (this.AttributeChanges.Count > 0 ||
                    this.PricingChanges.Count > 0 ||
                    this.Limitations.Count > 0 ||
                    this.Errors.Count > 0 ||
                    this.PromotionChanges.Count > 0);

            }
        }

        /// <summary>
        /// Scans Errors and returns true at the first Error-level entry. Warning and Information
        /// entries alone give false, as does an empty list.
        /// </summary>
        public bool HasFatalErrors
        {
            get
            {
                bool success = false;

                foreach (UpdatePKError error in this.Errors)
                {
                    if (error.ErrorLevel == PKConversionErrorLevels.Error)
                    {
                        success = true;
                        break;
                    }
                }


                return success;
            }
        }

        /// <summary>
        /// Adds an Error-level entry, which makes HasFatalErrors true from then on.
        /// </summary>
        public void AddFatalError(string errorMessage)
        {
            UpdatePKError error = new UpdatePKError(errorMessage, PKConversionErrorLevels.Error);
            this.Errors.Add(error);

        }

        /// <summary>
        /// Starts with the update or import completion text, then appends one resource fragment per
        /// non-empty category: attributes, pricing, limitations, errors. Pricing and promotion
        /// changes share one fragment, appended once. Example: an import with only two errors gives
        /// ImportComplete followed by ErrorsMessage.
        /// </summary>
        public string GenerateMessage(bool forImport)
        {
            StringBuilder strSuccessMessage = new StringBuilder();

            if (!forImport)
            {
                strSuccessMessage.Append(resources.Strings.UpdateComplete);
            }
            else
            {
                strSuccessMessage.Append(resources.Strings.ImportComplete);
            }

            if (this.m_dicAttributeChanges.Count > 0)
            {
                strSuccessMessage.Append(resources.Strings.AttributeChangesMessage);
            }
            if (this.m_lPricingChanges.Count > 0 || this.m_lPromotionChanges.Count > 0)
            {
                strSuccessMessage.Append(resources.Strings.PricingChangesMessage);
            }

            if (this.m_lLimitations.Count > 0)
            {
                strSuccessMessage.Append(resources.Strings.LimitationsMessage);
            }

            if (this.m_lErrors.Count > 0)
            {
                strSuccessMessage.Append(resources.Strings.ErrorsMessage);
            }

            return strSuccessMessage.ToString();



        }

        /// <summary>
        /// Layout: the attribute key count, then for each key the key, its change count and the
        /// changes; next the summary with no count. Then come a count and the items for errors,
        /// limitations, pricing changes and promotion changes. LoadBinarySerialization reads in
        /// exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter Writer, bool CalledFromParent)
        {
            Writer.Write(this.AttributeChanges.Count);
            foreach (KeyValuePair<string, List<AttributeChange>> kvp in this.AttributeChanges)
            {
                Writer.Write(kvp.Key);
                Writer.Write(kvp.Value.Count);
                foreach (AttributeChange change in kvp.Value)
                {
                    change.GetBinarySerialization(Writer);
                }
            }
           
            // The summary is written with no null check, so it must not be null when serializing.
            this.CustomerPricingSummary.GetBinarySerialization(Writer);

            Writer.Write(this.Errors.Count);
            foreach (UpdatePKError err in this.Errors)
            {
                err.GetBinarySerialization(Writer);
            }
            Writer.Write(this.Limitations.Count);
            foreach (WeltaRia.LimitationForUpdatePK lim in this.Limitations)
            {
                lim.GetBinarySerialization(Writer);
            }
            Writer.Write(this.PricingChanges.Count);
            foreach (UpdatePKChange change in this.PricingChanges)
            {
                change.GetBinarySerialization(Writer);
            }
            Writer.Write(this.PromotionChanges.Count);
            foreach (UpdatePKPromotionsChange change in this.PromotionChanges)
            {
                change.GetBinarySerialization(Writer);
            }

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(Writer, CalledFromParent);
        }

        /// <summary>
        /// Appends to the existing collections rather than replacing them, so it makes an exact
        /// copy only on a newly constructed result. On a populated one, a repeated attribute key
        /// makes Dictionary.Add throw.
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader Reader, bool CalledFromParent)
        {
            int count = Reader.ReadInt32();
            for (int i=0; i< count; i++)
            {

                string sKey = Reader.ReadString();
                int valCount = Reader.ReadInt32();
                List<AttributeChange> lList = new List<AttributeChange>();

                for (int iCount = 0; iCount < valCount; iCount++)
                {
                    // Each entry is rebuilt as a plain AttributeChange, whatever type was written
                    // for it.
                    ZALDETIA.CommonLibrary.AttributeChange oChange = new ZALDETIA.CommonLibrary.AttributeChange();

                    oChange.LoadBinarySerialization(Reader);
                    lList.Add(oChange);

                }
                this.AttributeChanges.Add(sKey, lList);
            }
            this.CustomerPricingSummary.LoadBinarySerialization(Reader);


            count = Reader.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                UpdatePKError err = new UpdatePKError();
                err.LoadBinarySerialization(Reader);
                this.Errors.Add(err);
            }
            count = Reader.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                WeltaRia.LimitationForUpdatePK lim = new WeltaRia.LimitationForUpdatePK();
                lim.LoadBinarySerialization(Reader);
                this.Limitations.Add(lim);

            }
            count = Reader.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                UpdatePKChange pricingChange = new UpdatePKChange();
                pricingChange.LoadBinarySerialization(Reader);
                this.PricingChanges.Add(pricingChange);
            }
            count = Reader.ReadInt32();
            for (int i = 0; i < count; i++)
            {
                // The constructor arguments are placeholders; LoadBinarySerialization then
                // replaces Message with the stored text.
                UpdatePKPromotionsChange pricingChange = new UpdatePKPromotionsChange("", UpdatePKPromotionsChange.ActionTypes.Added, 0);
                pricingChange.LoadBinarySerialization(Reader);
                this.PromotionChanges.Add(pricingChange);
            }
          
            
        }

        /// <summary>
        /// Null or empty collections are omitted entirely, while a non-null summary is always
        /// written. Child objects go in through WriteRaw, so their XML is inserted unescaped and
        /// must be well-formed for the result to parse.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder buf = new StringBuilder();
            using (System.Xml.XmlWriter wtr = System.Xml.XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {
                wtr.WriteStartElement("UpdatePKResult");

                if (this.AttributeChanges != null && this.AttributeChanges.Count > 0)
                {
                    wtr.WriteStartElement("Attributes");
                    foreach (KeyValuePair<string, List<AttributeChange>> entry in this.AttributeChanges)
                    {
                        wtr.WriteStartElement("Attribute");
                        // The dictionary key travels as the name attribute of each Attribute
                        // element, and LoadSerialization reads it back from there.
                        wtr.WriteAttributeString("name", entry.Key);
                        foreach (var value in entry.Value)
                        {
                            wtr.WriteRaw(value.GetSerialization());
                        }
                        wtr.WriteEndElement();

                    }

                    wtr.WriteEndElement();
                }

                if (this.CustomerPricingSummary != null)
                {
                    wtr.WriteStartElement("CustomerPricingSummary");
                    wtr.WriteRaw(this.CustomerPricingSummary.GetSerialization());
                    wtr.WriteEndElement();
                }


                if (this.Errors != null && this.Errors.Count > 0)
                {
                    wtr.WriteStartElement("Errors");
                    foreach (UpdatePKError err in this.Errors)
                    {
                        wtr.WriteRaw(err.GetSerialization());
                    }
                    wtr.WriteEndElement();
                }
                if (this.Limitations != null && this.Limitations.Count > 0)
                {
                    wtr.WriteStartElement("Limitations");
                    foreach (LimitationForUpdatePK lim in this.Limitations)
                    {
                        wtr.WriteRaw(lim.GetSerialization());
                    }
                    wtr.WriteEndElement();
                }
                if (this.PricingChanges != null && this.PricingChanges.Count > 0)
                {
                    wtr.WriteStartElement("PricingChanges");
                    foreach (UpdatePKChange change in this.PricingChanges)
                    {
                        wtr.WriteRaw(change.GetSerialization());
                    }
                    wtr.WriteEndElement();
                }
                if (this.PromotionChanges != null && this.PromotionChanges.Count > 0)
                {
                    wtr.WriteStartElement("PromotionChanges");
                    foreach (UpdatePKPromotionsChange change in this.PromotionChanges)
                    {
                        wtr.WriteRaw(change.GetSerialization());
                    }
                    wtr.WriteEndElement();
                }


                wtr.WriteEndElement();
            }
            return buf.ToString();
        }

        /// <summary>
        /// Reads only the element children of the root and ignores unknown names; like the binary
        /// loader, it appends to the existing collections. Limitations are read one element at a
        /// time with LoadSerializationSingle, unlike GetResultLimitations, which decodes a list per
        /// string.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xml);

            foreach (XmlNode node in xmlDocument.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "Attributes":
                            foreach (XmlNode entry in node.ChildNodes)
                            {
                                // Each child of Attributes is treated as one key, and each of its
                                // children is parsed from its own outer XML as one change.
                                string key = entry.Attributes["name"].Value;
                                List<AttributeChange> changes = new List<AttributeChange>();
                                foreach (XmlNode value in entry.ChildNodes)
                                {
                                    AttributeChange item = new AttributeChange();

                                    item.LoadSerialization(value.OuterXml);
                                    changes.Add(item);



                                }
                                this.AttributeChanges.Add(key, changes);
                            }
                            break;
                        case "CustomerPricingSummary":
                            this.CustomerPricingSummary = new UpdatePKChange();
                            // InnerXml strips the wrapper element, leaving the UpdatePKChange
                            // element that GetSerialization wrote inside it. A fresh summary
                            // replaces the one made by the constructor.
                            this.CustomerPricingSummary.LoadSerialization(node.InnerXml);
                            break;
                        case "Errors":
                            foreach (XmlNode err in node.ChildNodes)
                            {
                                UpdatePKError error = new UpdatePKError();
                                error.LoadSerialization(err.OuterXml);
                                this.Errors.Add(error);
                            }
                            break;
                        case "Limitations":

                            foreach (XmlNode lim in node.ChildNodes)
                            {
                                LimitationForUpdatePK limitation = new LimitationForUpdatePK();
                                limitation.LoadSerializationSingle(lim.OuterXml);
                                this.Limitations.Add(limitation);

                            }
                            break;
                        case "PricingChanges":

                            foreach (XmlNode change in node.ChildNodes)
                            {
                                UpdatePKChange pricingChange = new UpdatePKChange();

                                pricingChange.LoadSerialization(change.OuterXml);
                                this.PricingChanges.Add(pricingChange);

                            }

                            break;
                        case "PromotionChanges":
                            foreach (XmlNode change in node.ChildNodes)
                            {
                                // Placeholder arguments; when a Message element is present, the
                                // stored text overwrites the formatted placeholder.
                                UpdatePKPromotionsChange pricingChange = new UpdatePKPromotionsChange("", UpdatePKPromotionsChange.ActionTypes.Removed, 0);
                                pricingChange.LoadSerialization(change.OuterXml);
                                this.PromotionChanges.Add(pricingChange);
                            }
                            break;

                    }
                }
            }
        }
    }

    /// <summary>
    /// A price code with a discount and a custom flag as public fields. ToString returns the code
    /// so lists display it directly, and returns null when the code is unset.
    /// </summary>
    public class PriceCode
    {
        public string sPriceCode;
        public float fDiscount;
        public bool bCustom;

        public override string ToString()
        {
            return sPriceCode;
        }





    }

}
