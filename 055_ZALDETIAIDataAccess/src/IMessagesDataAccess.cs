/*
 * Declares a contract for messages and for quote fields and status keyed by a quote Guid, with
 * most writes reporting success as bool; Dispose is an ordinary member, not inherited from
 * IDisposable, so a using block will not call it.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Xml;

namespace ZALDETIA.IDataAccess
{
    public interface IMessagesDataAccess 
    {
        void Dispose();
        bool SaveMessages(List<Message> alMessages);
        Message GetNextMessage();
        bool DeleteMessage(Guid MessageID);
        bool DeleteAllMessages();
        bool UpdateMessage(Message m);
        MessageList GetDisplayMessages();
        bool UpdateLeadTime(Guid QuoteID, XmlNode LineItemMasters);
        QuoteStatus GetQuoteStatus(Guid QuoteID);
        /// <summary>
        /// The format provider is passed in so culture-dependent values read from the XML node can
        /// be parsed consistently.
        /// </summary>
        bool UpdateQuoteFields(System.Xml.XmlNode quoteNode, Guid QuoteID, IFormatProvider format);
        int GetUnreadMessageCount();
        void UpdateQuoteDirtyBit(Guid QuoteID, LocalQuoteDirtyBit DirtyBit);
        List<Message> GetMessagesForQuote(Guid QuoteID);


    }
}
