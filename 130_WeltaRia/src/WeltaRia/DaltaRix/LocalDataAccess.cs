/*
 * Applies quote, line item and message changes to a local store behind a clsDataAccess instance,
 * and exposes them through IMessagesDataAccess. Every public method except the constructor and
 * Dispose takes one per-instance lock before touching the store, so calls through one instance run
 * one at a time. UpdateQuoteFields is the main path. Under the lock it loads a quote without line
 * information and walks the quote XML by element name, handing a lineitemmasters element to
 * UpdateLineItemMasters, which loads missing masters on demand and passes each lineitems element
 * to UpdateLineItems. It then saves the quote once and, when the quote cache is on, marks it for
 * upload. UpdateLeadTime follows the same load, change, save and mark order for lead times only,
 * and the private helpers take no lock of their own, relying on their locked callers.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace WeltaRia.DaltaRix
{
    /// <summary>
    /// All XML handlers compare element names after ToLower, so tag case does not matter, and
    /// elements with no matching case are ignored without error.
    /// </summary>
    public class LocalDataAccess : IMessagesDataAccess
    {
        /// <summary>
        /// The store every call is forwarded to. It is assigned only in the constructor, so it is
        /// null only if null was passed in.
        /// </summary>
        private clsDataAccess oLDA;
        /// <summary>
        /// Private per-instance lock. It serializes calls made through this wrapper only, so code
        /// using the same clsDataAccess directly is not held back by it.
        /// </summary>
        private object m_oLockObject = new object();

        /// <summary>
        /// Stores the given store without a null check; a null argument shows up only as a
        /// NullReferenceException on the first forwarded call.
        /// </summary>
        public LocalDataAccess(clsDataAccess localDA)
        {
            oLDA = localDA;
        }

        /// <summary>
        /// Does nothing. The clsDataAccess given to the constructor is not disposed here, and the
        /// wrapper stays usable after this call.
        /// </summary>
        public void Dispose()
        {
        }

        #region IMessagesDataAccess Members

        /// <summary>
        /// Forwards the whole list under the lock and returns the store's result unchanged.
        /// </summary>
        public bool SaveMessages(List<Message> alMessages)
        {
            lock (m_oLockObject)
            {
                return oLDA.SaveMessages(alMessages);
            }
        }

        /// <summary>
        /// Which messages match the code is decided by the store; this wrapper only adds the lock.
        /// </summary>
        public void DeleteLocalMessagesWithReasonCode(int iCodeForMessagesToDelete)
        {
            lock (m_oLockObject)
            {
                oLDA.DeleteLocalMessagesWithReasonCode(iCodeForMessagesToDelete);
            }
        }

        /// <summary>
        /// Forwards under the lock so the count is not read while another call through this
        /// instance is changing messages.
        /// </summary>
        public int GetUnreadMessageCount()
        {
            lock (m_oLockObject)
            {
                return oLDA.GetUnreadMessageCount();
            }
        }

        /// <summary>
        /// Reads the status straight from the store under the lock, without loading the full quote.
        /// </summary>
        public QuoteStatus GetQuoteStatus(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                return oLDA.GetQuoteStatus(QuoteID);
            }
        }

        /// <summary>
        /// The lock covers the whole load, edit, save and dirty-bit sequence in UpdateQuoteXML, so
        /// no other call through this instance can run between loading and saving the quote. The
        /// result is always true, and failures surface as exceptions.
        /// </summary>
        public bool UpdateQuoteFields(XmlNode quoteNode, Guid QuoteID, IFormatProvider format)
        {
            lock (m_oLockObject)
            {
                return UpdateQuoteXML(quoteNode, QuoteID, format);
            }
        }

        /// <summary>
        /// Applies one lineitems element to a line item master in memory only; saving happens later
        /// in UpdateQuoteXML. Each child is matched to a line item by the Guid in its first
        /// attribute, and a child whose id the master does not hold is skipped.
        /// </summary>
        private void UpdateLineItems(clsLineItemMaster oLIM, XmlNode LineItemsNode, IFormatProvider format)
        {
            clsLineItem oLI;
            foreach (XmlNode lineItemNode in LineItemsNode.ChildNodes)
            {
                // The id is taken from the first attribute by position, not by name, so attribute
                // order matters. Text that is not a Guid throws FormatException and abandons the
                // whole quote update.
                Guid uLineItemID = new Guid(lineItemNode.Attributes[0].Value);
                oLI = oLIM.GetLineItem(uLineItemID);

                if (oLI != null)
                {
                    foreach (XmlNode child in lineItemNode.ChildNodes)
                    {
                        string ElementName = child.Name;
                        string ElementValue = child.InnerText;

                        switch (ElementName.ToLower())
                        {
                            case "productionstatus":
                                // The number is cast to the enum with no range check, so a value
                                // with no matching member is stored as it is.
                                oLI.productionStatus = (ProductionStatus)int.Parse(ElementValue);
                                // This only promotes: a Produced line still marked
                                // NotYetManufactured becomes Manufactured. Any other combination,
                                // including a move away from Produced, leaves ManufacturingStatus
                                // alone.
                                if (oLI.productionStatus == ProductionStatus.Produced &&
                                    oLI.ManufacturingStatus == (int)ManufacturingStatus.NotYetManufactured)
                                    oLI.ManufacturingStatus = (int)ManufacturingStatus.Manufactured;
                                break;
                            case "field1":
                                // Only the first two extra fields can be set for a line item.
                                oLI.ExtraFields[0] = ElementValue;
                                break;
                            case "field2":
                                oLI.ExtraFields[1] = ElementValue;
                                break;
                            case "bookdate":
                                DateTime dt = DateTime.MinValue;
                                try
                                {
                                    // Tries the exact "yyyy-MM-dd HH:mm" form first, with no
                                    // seconds. Anything else, including a value with seconds, goes
                                    // to the general Parse with the same provider. If that also
                                    // fails, the exception leaves this method and EditQuote in
                                    // UpdateQuoteXML is never reached.
                                    dt = DateTime.ParseExact(ElementValue, "yyyy-MM-dd HH:mm", format);
                                }
                                catch
                                {
                                    dt = DateTime.Parse(ElementValue, format);
                                }
                                // The parsed date is dropped when the line item has no POLineItem.
                                if (oLI.POLineItem != null)
                                    oLI.POLineItem.BookDate = dt;
                                break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Update one or more line item masters in the parent quote object.
        /// </summary>
        /// <param name="oQuote">Local quote object</param>
        /// <param name="LineItemMasterNodes">Node containing line item master XML</param>
        /// <param name="format">Format info for parsing numbers and dates</param>
        private void UpdateLineItemMasters(clsQuotation oQuote, XmlNode LineItemMasterNodes, IFormatProvider format)
        {
            clsLineItemMaster oLIM;
            // Each child is one master, identified by the Guid in its first attribute. A master
            // not already on the quote is loaded from the store and attached, which is needed
            // because UpdateQuoteXML loads the quote without line information. A master the store
            // also lacks is skipped along with its whole subtree.
            foreach (XmlNode lineItemMasterNode in LineItemMasterNodes.ChildNodes)
            {
                // Reset for each master; it becomes true only when this master's XML contains a
                // lineitems element.
                bool sendAcknowledgement = false;
                Guid lineItemMasterID = new Guid(lineItemMasterNode.Attributes[0].Value);
                oLIM = oQuote.GetLineItemMaster(lineItemMasterID);
                if (oLIM == null)
                {
                    oLIM = oLDA.LoadLineItemMaster(lineItemMasterID, oQuote.QuotationID);
                    if (oLIM != null)
                        oQuote.AddLineItemMaster(oLIM);
                }
                if (oLIM != null)
                {
                    foreach (XmlNode child in lineItemMasterNode.ChildNodes)
                    {
                        string ElementName = child.Name;
                        string ElementValue = child.InnerText;
                        switch (ElementName.ToLower())
                        {
                            case "lineitems":
                                UpdateLineItems(oLIM, child, format);
                                sendAcknowledgement = true;
                                break;
                            case "unitconfiguration":
                                oLIM.UnitConfiguration = ElementValue;
                                break;
                            case "quantity":
                                // float.Parse honours format here. The int.Parse calls for
                                // leadtime, linenumber and purchasingleadtime use the current
                                // culture instead.
                                oLIM.Quantity = float.Parse(ElementValue, format);
                                break;
                            case "mastername":
                                oLIM.LineItemMasterName = ElementValue;
                                break;
                            case "leadtime":
                                oLIM.LeadTime = int.Parse(ElementValue);
                                break;
                            case "configuratorid":
                                // new Guid throws FormatException on malformed text. There is no
                                // fallback, so the rest of the update is abandoned.
                                oLIM.ConfiguratorID = new Guid(ElementValue);
                                break;
                            case "configuratorversion":
                                oLIM.ConfiguratorVersion = new Guid(ElementValue);
                                break;
                            case "description":
                                oLIM.Description = ElementValue;
                                break;
                            case "room":
                                oLIM.Room = ElementValue;
                                break;
                            case "linenumber":
                                oLIM.Number = int.Parse(ElementValue);
                                break;
                            case "purchasingleadtime":
                                oLIM.PurchasingLeadTime = int.Parse(ElementValue);
                                break;
                            case "hashcode":
                                oLIM.HashCode = ElementValue;
                                break;
                            case "quantitycanhavedecimal":
                                // Boolean.Parse accepts only the words true and false, in any
                                // letter case and with surrounding whitespace; "1" or "0" throws
                                // FormatException.
                                oLIM.QuantityCanHaveDecimal = Boolean.Parse(ElementValue);
                                break;
                            case "hashcodenolineitemnumbers":
                                oLIM.HashCodeNoLineNumbers = ElementValue;
                                break;
                            case "hashcodelineitemnumbers":
                                oLIM.HashCodeLineItemNumbers = ElementValue;
                                break;

                        }
                    }

                    // Runs after all children are applied, so the regenerated hash codes reflect
                    // this master's new field values and line items. A master whose XML had no
                    // lineitems element keeps its hash codes as they are, including any set from
                    // the hashcode elements above.
                    if (sendAcknowledgement)
                        oLIM.GenerateStandardHashCodes(oLIM.GetSerialization(true, true), oQuote.HashCodeTypeVersion);
                }
            }
        }

        /// <summary>
        /// Loads the quote without line details, copies each recognised child element into it, then
        /// saves once. If the store has no quote with this id, nothing is changed and the method
        /// still returns true, so callers cannot tell a missing quote from a successful update. Any
        /// parse exception thrown during the walk means EditQuote is not called.
        /// </summary>
        private bool UpdateQuoteXML(XmlNode quoteNode, Guid QuoteID, IFormatProvider format)
        {
            string ElementValue;
            DateTime dtTemp;
            clsQuotation oQuote = oLDA.LoadQuoteWithoutLineInformation(QuoteID);
            if (oQuote != null)
            {
                // Enumerating an XmlNode yields its child nodes, the same set ChildNodes gives
                // elsewhere in this file.
                foreach (XmlNode child in quoteNode)
                {
                    string ElementName = child.Name;
                    ElementValue = child.InnerText;
                    switch (ElementName.ToLower())
                    {
                        case "lastserverupdate":
                            try
                            {
                                // Timestamps use the exact "yyyy-MM-dd HH:mm:ss" form and plain
                                // dates below use "yyyy-MM-dd". Every date case falls back to the
                                // general Parse with the same provider, and a value neither
                                // accepts throws.
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd HH:mm:ss", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.LastServerUpdate = dtTemp;
                            break;
                        case "firstorderdate":
                            try
                            {
                                // The fallback also accepts a full timestamp sent for a date-only
                                // field, and keeps its time part rather than dropping it.
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.FirstOrderDate = dtTemp;
                            break;
                        case "additionalfields":
                            oQuote.AdditionalFields = ElementValue;
                            break;
                        case "clientid":
                            oQuote.ClientID = new Guid(ElementValue);
                            break;
                        case "creationdate":
                            try
                            {
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.CreationDate = dtTemp;
                            break;
                        case "daterequested":
                            try
                            {
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.DateRequested = dtTemp;
                            break;
                        case "errorstatus":
                            // Numeric codes are cast to their enums without range checks, here and
                            // for flagstatus, location and quoteverificationstatus.
                            oQuote.QuoteError = (QuoteErrors)int.Parse(ElementValue);
                            break;
                        case "errorstatusmessage":
                            oQuote.QuoteErrorMessage = ElementValue;
                            break;
                        case "flagstatus":
                            oQuote.QuoteFlag = (QuoteFlags)int.Parse(ElementValue);
                            break;
                        case "flagmessage":
                            oQuote.QuoteFlagMessage = ElementValue;
                            break;
                        case "expirationdate":
                            try
                            {
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.ExpirationDate = dtTemp;
                            break;
                        case "field1":
                            // field1 through field10 map to ExtraFields indexes 0 to 9; for
                            // example, field7 is written to ExtraFields[6].
                            oQuote.ExtraFields[0] = ElementValue;
                            break;
                        case "field2":
                            oQuote.ExtraFields[1] = ElementValue;
                            break;
                        case "field3":
                            oQuote.ExtraFields[2] = ElementValue;
                            break;
                        case "field4":
                            oQuote.ExtraFields[3] = ElementValue;
                            break;
                        case "field5":
                            oQuote.ExtraFields[4] = ElementValue;
                            break;
                        case "field6":
                            oQuote.ExtraFields[5] = ElementValue;
                            break;
                        case "field7":
                            oQuote.ExtraFields[6] = ElementValue;
                            break;
                        case "field8":
                            oQuote.ExtraFields[7] = ElementValue;
                            break;
                        case "field9":
                            oQuote.ExtraFields[8] = ElementValue;
                            break;
                        case "field10":
                            oQuote.ExtraFields[9] = ElementValue;
                            break;
                        case "location":
                            oQuote.Location = (QuoteLocations)int.Parse(ElementValue);
                            break;
                        case "orderdate":
                            try
                            {
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.OrderDate = dtTemp;
                            break;
                        case "ponumber":
                            oQuote.PONumber = ElementValue;
                            break;
                        case "projectname":
                            oQuote.ProjectName = ElementValue;
                            break;
                        case "quotationname":
                            oQuote.QuotationName = ElementValue;
                            break;
                        case "quotedataversion":
                            oQuote.QuoteDataVersion = int.Parse(ElementValue);
                            break;
                        case "quoteheader":
                            // Replaces the header with a new object built only from the element's
                            // inner text, so nothing from the previous header carries over.
                            clsQuoteHeader oQH = new clsQuoteHeader();
                            oQH.QuoteHeaderXML = ElementValue;
                            oQuote.QuoteHeader = oQH;
                            break;
                        case "shipdate":
                            try
                            {
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.ShipDate = dtTemp;
                            break;
                        case "status":
                            // An unparsable status falls back to None instead of aborting the
                            // update. Note that a number with no matching enum member is cast
                            // through unchanged and does not fall back.
                            try
                            {
                                oQuote.Status = (QuoteStatus)int.Parse(ElementValue);
                            }
                            catch
                            {
                                oQuote.Status = QuoteStatus.None;
                            }
                            break;
                        case "totalfreightcharges":
                            // The double is parsed with format, so a provider that uses a comma as
                            // decimal separator reads "12,5" as 12.5.
                            oQuote.TotalFreightCharges = double.Parse(ElementValue, format);
                            break;
                        case "totalsalestax":
                            oQuote.TotalSalesTax = double.Parse(ElementValue, format);
                            break;
                        case "trackingnumber":
                            oQuote.TrackingNumber = ElementValue;
                            break;
                        case "quotenumber":
                            oQuote.UserQuoteNumber = ElementValue;
                            break;
                        case "orderack":
                            oQuote.XMLAcknowledgement = ElementValue;
                            break;
                        case "certification":
                            oQuote.XMLCertificate = ElementValue;
                            break;
                        case "lineitemmasters":
                            // Masters are matched, or loaded and attached, on this same quote
                            // object before the EditQuote call below.
                            UpdateLineItemMasters(oQuote, child, format);
                            break;
                        case "bookdate":
                            try
                            {
                                dtTemp = DateTime.ParseExact(ElementValue, "yyyy-MM-dd HH:mm:ss", format);
                            }
                            catch
                            {
                                dtTemp = DateTime.Parse(ElementValue, format);
                            }
                            oQuote.BookDate = dtTemp;
                            break;
                        case "wasbooked":
                            // Same Boolean.Parse rule as quantitycanhavedecimal: only true or
                            // false text is accepted.
                            oQuote.WasBooked = Boolean.Parse(ElementValue);
                            break;
                        case "wascertified":
                            oQuote.WasCertified = int.Parse(ElementValue);
                            break;
                        case "haslinesthathavenotbeenordered":
                            // Only a true value is applied. A false value leaves the loaded value
                            // as it was, so this update can raise the flag but never clear it,
                            // though text that is not a Boolean still throws.
                            Boolean hasLinesThatHaveNotBeenOrdered = Boolean.Parse(ElementValue);
                            if(hasLinesThatHaveNotBeenOrdered)
                            {
                                oQuote.HasLinesThatHaveNotBeenOrdered = hasLinesThatHaveNotBeenOrdered;
                            }
                            break;
                        case "changeordernumber":
                            oQuote.ChangeOrderNumber = Int32.Parse(ElementValue);
                            break;
                        case "revisionnumber":
                            oQuote.RevisionNumber = Int32.Parse(ElementValue);
                            break;
                        case "quoteverificationstatus":
                            oQuote.QuoteVerificationStatus = (QuoteVerificationStatuses)Int32.Parse(ElementValue);
                            break;
                        case "quoteverificationcompleteduserid":
                            oQuote.QuoteVerificationCompletedUserID = new Guid(ElementValue);
                            break;
                        case "quoteverificationstatusmodifieduserid":
                            oQuote.QuoteVerificationStatusModifiedUserID = new Guid(ElementValue);
                            break;
                        case "earliestlrd":
                            DateTime tempEarliestLastRevisionDateFromServer;
                            // Unlike the other dates, this uses TryParse with the invariant
                            // culture instead of format, so unparsable text is ignored and the
                            // loaded value stays.
                            if (DateTime.TryParse(ElementValue, CultureInfo.InvariantCulture, DateTimeStyles.None, out tempEarliestLastRevisionDateFromServer))
                            {
                                oQuote.EarliestLastRevisionDateFromServer = tempEarliestLastRevisionDateFromServer;
                            }
                            break;
                        case "integrationid":
                            oQuote.IntegrationID = ElementValue;
                            break;
                    }
                }
                oLDA.EditQuote(oQuote, false);
                // Runs only after EditQuote has already used oLDA, so the null test here cannot
                // skip a save. The quote is flagged UploadToCache only when the quote cache is
                // enabled. With the cache off, the edit is saved but no dirty bit is written.
                if (oLDA != null && oLDA.QuoteCacheOptions.Enabled)
                    oLDA.UpdateQuoteDirtyBit(oQuote.QuotationID, LocalQuoteDirtyBit.UploadToCache);
            }
            // Reached both after a save and when no quote was found.
            return true;
        }

        /// <summary>
        /// Forwards under the lock; filtering by quote is done by the store.
        /// </summary>
        public List<Message> GetMessagesForQuote(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                return oLDA.GetMessagesForQuote(QuoteID);
            }
        }

        /// <summary>
        /// Which message counts as next is decided by the store; the lock keeps two callers on this
        /// instance from running the call at the same time.
        /// </summary>
        public Message GetNextMessage()
        {
            lock (m_oLockObject)
            {
                return oLDA.GetNextMessage();
            }
        }

        /// <summary>
        /// Applies new lead times from XML to a fully loaded quote, line items included. The XML is
        /// read three levels deep: each child of LineItemMasters, each of its children, and each of
        /// theirs, which is one line item carrying id, lead time and purchasing lead time as its
        /// first, second and third attributes. Every line item element triggers a scan of all
        /// masters in the quote, and an id that matches nothing is ignored.
        /// </summary>
        public bool UpdateLeadTime(Guid QuoteID, XmlNode LineItemMasters)
        {
            lock (m_oLockObject)
            {
                Guid lineItemID; 
                // These starting zeros are always overwritten before use; a failed conversion
                // throws instead of leaving them.
                int iLeadTime = 0;
                int iPurchasingLeadTime = 0;
                var oQuote = oLDA.LoadQuote(QuoteID);
                if (oQuote != null)
                {
                    foreach (var oNode in LineItemMasters)
                    { 
                        foreach (object oNode1 in (oNode as XmlNode))
                        {
                            //Iterate through the Line items
                            foreach (XmlNode oCh in (oNode1 as XmlNode).ChildNodes)
                            {
                                //Extract the data from the nodes
                                lineItemID = new Guid(GetAttrValue(oCh, 0));
                                // Convert.ToInt32 on a string uses the current culture. Text that
                                // is not an integer throws before EditQuote is reached, so none of
                                // the lead times in this call are saved.
                                iLeadTime = Convert.ToInt32(GetAttrValue(oCh, 1));
                                iPurchasingLeadTime = Convert.ToInt32(GetAttrValue(oCh, 2));
                                //Find the line items and update them with the new calculated data
                                foreach (var oLIM in oQuote)
                                {
                                    // The cast assumes every item the quote enumerates is a
                                    // clsLineItemMaster. The break ends the search only inside the
                                    // current master, so the remaining masters are still scanned.
                                    // For example, 3 masters of 4 line items each and 5 line item
                                    // elements make up to 60 id comparisons.
                                    foreach (clsLineItem oLI in (oLIM as clsLineItemMaster).LineItems)
                                    { 
                                        if (oLI.LineItemID == lineItemID)
                                        {
                                            oLI.LeadTime = iLeadTime;
                                            oLI.PurchasingLeadTime = iPurchasingLeadTime;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                    //Save the quote back to the local DB
                    oLDA.EditQuote(oQuote);
                    // Same rule as UpdateQuoteXML: after the save, the dirty bit is written only
                    // when the quote cache is enabled.
                    if (oLDA.QuoteCacheOptions.Enabled)
                        oLDA.UpdateQuoteDirtyBit(oQuote.QuotationID, LocalQuoteDirtyBit.UploadToCache);
                }
                // Also true when LoadQuote returned null and nothing was changed.
                return true;
            }
        }

        /// <summary>
        /// Reads an attribute by position. XmlNamedNodeMap.Item returns null for an index past the
        /// end, so an element with too few attributes fails here with NullReferenceException.
        /// Attributes is null for non-element nodes such as comments, which fails the same way.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        /// <summary>
        /// Forwards under the lock and returns the store's list object as it is.
        /// </summary>
        public MessageList GetDisplayMessages()
        {
            lock (m_oLockObject)
            {
                return oLDA.GetDisplayMessages();
            }
        }

        /// <summary>
        /// Deletes through the store under the lock and passes its success flag back unchanged.
        /// </summary>
        public bool DeleteAllMessages()
        {
            lock (m_oLockObject)
            {
                return oLDA.DeleteAllMessages();
            }
        }

        /// <summary>
        /// Deletes one message by id; what happens for an unknown id is decided by the store.
        /// </summary>
        public bool DeleteMessage(Guid MessageID)
        {
            lock (m_oLockObject)
            {
                return oLDA.DeleteMessage(MessageID);
            }
        }

        /// <summary>
        /// Public form of the dirty-bit update for outside callers. The internal update paths call
        /// the store directly, since they already hold this lock.
        /// </summary>
        public void UpdateQuoteDirtyBit(Guid QuoteID, LocalQuoteDirtyBit DirtyBit)
        {
            lock (m_oLockObject)
            {
                oLDA.UpdateQuoteDirtyBit(QuoteID, DirtyBit);
            }
        }

        /// <summary>
        /// Forwards the message object under the lock and returns the store's result unchanged.
        /// </summary>
        public bool UpdateMessage(Message m)
        {
            lock (m_oLockObject)
            {
                return oLDA.UpdateMessage(m);
            }
        }

        #endregion

    }
}
