/*
 * Builds the XML message sent back when a quote fails during server processing, along with a
 * plain-text account of the exception chain. The quote-level overload writes a ZALDETIAMessage
 * element. It holds a message for the user, values for updating the database (quote id, reset
 * status, error code and detailed text) and flags that mark the message as background processing
 * and as shown to the user. The detailed text comes from the recursive overload, which follows
 * InnerException links and shares its depth counter by ref so it stops after MaxErrorDepth levels.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Log;
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.HelperClasses
{
  public static class ServerProcessingHelper
  {
    #region MessageHelpers

    public static string CreateErrorMessage(string sQuoteName, string sUserQuoteNumber, QuoteStatus qs, Exception e, Guid QuoteID, QuoteErrors qe)
    {
      StringBuilder errmessage = new StringBuilder();
      // The writer fills the StringBuilder, and the XML is only complete once Flush and Close have
      // run at the end.
      XmlWriter xmlWriter = XmlWriter.Create(errmessage, XmlSettingHelper.GetSettings());
      xmlWriter.WriteStartElement("ZALDETIAMessage");
      xmlWriter.WriteAttributeString("type", "errormessage");
      xmlWriter.WriteStartElement("messagedata");
      xmlWriter.WriteStartElement("usermessage");
      //USE PO FOR USER FRIENDLY QUOTE NAME
      xmlWriter.WriteString("Quote " + (string.IsNullOrEmpty(sUserQuoteNumber) ? sQuoteName : sUserQuoteNumber) + " has generated an error while processing on the server. " + Environment.NewLine + LogUtility.GetMessageFromException(e));
      xmlWriter.WriteEndElement();
      xmlWriter.WriteStartElement("updatedatabase");
      xmlWriter.WriteStartElement("quote");
      xmlWriter.WriteStartElement("quoteid");
      xmlWriter.WriteString(QuoteID.ToString());
      xmlWriter.WriteEndElement();
      xmlWriter.WriteStartElement("status");
      //a quote pending its PO stays so; any other status (preprocess, reorder ...) is set back to open (None)
      xmlWriter.WriteString(Convert.ToInt32(qs == QuoteStatus.POPending ? QuoteStatus.POPending : QuoteStatus.None).ToString());
      xmlWriter.WriteEndElement();
      xmlWriter.WriteStartElement("errorstatus");
      xmlWriter.WriteString(Convert.ToInt32(qe).ToString());
      xmlWriter.WriteEndElement();
      xmlWriter.WriteStartElement("errorstatusmessage");
      int i = 0;
      // Starting at depth zero, at most five exceptions are described: the outer one plus up to
      // four inner ones.
      xmlWriter.WriteString(CreateErrorMessage(e, ref i));
      xmlWriter.WriteEndElement();
      xmlWriter.WriteEndElement();
      xmlWriter.WriteEndElement();
      xmlWriter.WriteEndElement();
      // backgroundprocessing and displaymessagetouser are siblings of messagedata inside
      // ZALDETIAMessage.
      xmlWriter.WriteStartElement("backgroundprocessing");
      xmlWriter.WriteString("true");
      xmlWriter.WriteEndElement();
      xmlWriter.WriteStartElement("displaymessagetouser");
      xmlWriter.WriteString("true");
      xmlWriter.WriteEndElement();
      xmlWriter.WriteEndElement();
      xmlWriter.Flush();
      xmlWriter.Close();
      return errmessage.ToString();
    }

    public static string CreateErrorMessage(Exception Error)
    {
      int i = 0;
      return CreateErrorMessage(Error, ref i);
    }

    /// <summary>
    /// Recursion ends when Error is null or the depth reaches MaxErrorDepth, and the ref counter
    /// tells the caller how many levels were written. For example, an exception with two nested
    /// inner exceptions is written at depths 0, 1 and 2, then the null at depth 3 stops it, leaving
    /// CurrentDepth at 3.
    /// </summary>
    public static string CreateErrorMessage(Exception Error, ref int CurrentDepth)
    {
      StringBuilder stringBuilder = new StringBuilder();
      if (Error != null && CurrentDepth < MaxErrorDepth)
      {
        stringBuilder.Append("Error Message : " + Error.Message);
        stringBuilder.Append(Environment.NewLine);
        stringBuilder.Append("Error Source : " + Error.Source);
        stringBuilder.Append(Environment.NewLine);
        stringBuilder.Append("Error Stack Trace : " + Error.StackTrace);
        stringBuilder.Append(Environment.NewLine);
        stringBuilder.Append(Environment.NewLine);
        ++CurrentDepth;
        stringBuilder.Append(CreateErrorMessage(Error.InnerException, ref CurrentDepth));
      }
      return stringBuilder.ToString();
    }

    private static int MaxErrorDepth = 5;

    #endregion MessageHelpers
  }
}
