/*
 * Carries a quote's ID and number together with line item, master, client and user IDs as bare
 * public fields.
 */
using System;
using System.Data.SqlClient;
using System.Xml.Serialization;

namespace ZALDETIA.CommonLibrary
{
    public class SpecialOrderLineData
    {
        public Guid QuoteID;
        public string QuoteNumber;
        public Guid LineItemID;
        public Guid LineItemMasterID;
        public Guid ClientID;
        public Guid UserID;
    }
}
