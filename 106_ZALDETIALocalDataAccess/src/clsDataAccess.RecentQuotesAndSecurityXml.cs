// The IDataAccess members of the local clsDataAccess that its other pieces do not hold, the SQL data access's versions
// on the local database; the quote save (UpdateUserRecentQuotesTable), the quote tree (GetQuoteChildren), the client
// security and the configurator lookups of the other pieces call them.
using System;
using System.Data;
using System.Data.Common;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess
    {
        /// <summary>
        /// Puts the quote at the top of the user's recent quotes (OpenForManufacturer 1, LastUpdate now), adding the
        /// row when the user has none for it.
        /// </summary>
        public bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID)
        {
            lock (m_oLockObject)
            {
                using (DbConnection conn = GetDBConnection())
                    return UpdateUserRecentQuotesTable(gQuoteID, gUserID, conn, null);
            }
        }

        /// <summary>
        /// On the caller's connection and transaction: the quote save keeps the quote and its recent-quotes row in one.
        /// </summary>
        private bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID, DbConnection conn, DbTransaction trans)
        {
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE UserRecentQuotes SET LastUpdate = @LastUpdate, OpenForManufacturer = 1 WHERE QuotationID = @QuotationID AND UserID = @UserID", conn, trans);
            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@LastUpdate", DateTime.Now));
            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@QuotationID", gQuoteID));
            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", gUserID));
            if (cmd.ExecuteNonQuery() == 0)
            {
                cmd.CommandText = "INSERT INTO UserRecentQuotes (LastUpdate, OpenForManufacturer, QuotationID, UserID) VALUES (@LastUpdate, 1, @QuotationID, @UserID)";
                cmd.ExecuteNonQuery();
            }
            return true;
        }

        /// <summary>
        /// The number of viewable quotes with an error status.
        /// </summary>
        public int GetQuoteErrorCount()
        {
            return GetErroredQuotes().Count;
        }

        /// <summary>
        /// The quotes that QuotesToQuotes lists under the quote, each with its own children.
        /// </summary>
        public IDataAccess.QuoteLimitedInfoList GetQuoteChildren(Guid QuoteID)
        {
            IDataAccess.QuoteLimitedInfoList children = new IDataAccess.QuoteLimitedInfoList();
            foreach (Guid childID in GetQuoteChildIDS(QuoteID))
                children.Add(GetQuoteLimitedInfo(childID, true));
            return children;
        }

        /// <summary>
        /// DateTime.MinValue when the quote has no book date, so the caller can default it to the quote's date.
        /// </summary>
        public DateTime GetQuoteBookDate(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                using (DbConnection conn = GetDBConnection())
                {
                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT BookDate FROM Quotes WHERE QuoteID = @QuoteID", conn);
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@QuoteID", QuoteID));
                    object value = cmd.ExecuteScalar();
                    return value == null || value == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(value);
                }
            }
        }

        public LineItemMasterHashCodeList GetHashCodesForLineItemMasters(Guid QuoteID)
        {
            LineItemMasterHashCodeList list = new LineItemMasterHashCodeList();
            lock (m_oLockObject)
            {
                using (DbConnection conn = GetDBConnection())
                {
                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT LineItemMasterID, HashCode, HashCodeNoLineItemNumbers, HashCodeLineItemNumbers FROM LineItemMaster WHERE QuoteID = @QuoteID", conn);
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@QuoteID", QuoteID));
                    using (DbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            LineItemMasterHashCode hashCode = new LineItemMasterHashCode();
                            hashCode.LineItemMasterID = DBFactory.GetGUID(m_eCenterpointDBType, reader[0]);
                            if (!reader.IsDBNull(1))
                                hashCode.HashCode = reader.GetString(1);
                            if (!reader.IsDBNull(2))
                                hashCode.HashCodeNoLineItemNumbers = reader.GetString(2);
                            if (!reader.IsDBNull(3))
                                hashCode.HashCodeLineNumbers = reader.GetString(3);
                            list.Add(hashCode);
                        }
                    }
                }
            }
            return list;
        }

        /// <summary>
        /// The name of the user's group; empty when the user or the group is not found.
        /// </summary>
        public string GetGroupNameForUser(Guid UserID)
        {
            return GetScalarString("SELECT Groups.GroupName FROM Users INNER JOIN Groups ON Users.GroupID = Groups.GroupID WHERE Users.UserID = @ID", UserID);
        }

        /// <summary>
        /// The group's name; empty when no group has the ID.
        /// </summary>
        public string GetGroupName(Guid GroupID)
        {
            return GetScalarString("SELECT GroupName FROM Groups WHERE GroupID = @ID", GroupID);
        }

        private string GetScalarString(string sql, Guid id)
        {
            lock (m_oLockObject)
            {
                using (DbConnection conn = GetDBConnection())
                {
                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn);
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ID", id));
                    object value = cmd.ExecuteScalar();
                    return value == null || value == DBNull.Value ? string.Empty : value.ToString();
                }
            }
        }

        public Guid GetConfiguratorID(ConfiguratorTypes type)
        {
            lock (m_oLockObject)
            {
                using (DbConnection conn = GetDBConnection())
                    return GetConfiguratorID(type, conn);
            }
        }

        /// <summary>
        /// The ID of the configurator of the type; Guid.Empty when there is none.
        /// </summary>
        private Guid GetConfiguratorID(ConfiguratorTypes type, DbConnection conn)
        {
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT ConfiguratorID FROM Configurators WHERE ConfiguratorType = @ConfiguratorType", conn);
            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfiguratorType", Convert.ToInt32(type)));
            object value = cmd.ExecuteScalar();
            return value == null || value == DBNull.Value ? Guid.Empty : DBFactory.GetGUID(m_eCenterpointDBType, value);
        }

        /// <summary>
        /// The parent client's security merged with the client's (the child's over the parent's).
        /// </summary>
        public string GetClientSecurityXML(Guid ParentClientID, Guid ClientID)
        {
            lock (m_oLockObject)
            {
                using (DbConnection conn = GetDBConnection())
                {
                    string parentSecurity = ParentClientID == Guid.Empty ? string.Empty : GetClientSecurityXML(ParentClientID, conn);
                    string childSecurity = ClientID == Guid.Empty ? string.Empty : GetClientSecurityXML(ClientID, conn);
                    return new XMLMerger(parentSecurity, childSecurity).MergeXML();
                }
            }
        }

        /// <summary>
        /// Fills a quote tree node from a row of the project tree's query (clsDataAccess.Tree.cs): the fixed quote
        /// columns, and the display values of the optional field types that the metadata holds.
        /// </summary>
        private void LoadProjectGridDisplayQuoteInfoReader(DisplayFieldMetaDataList metaData, ProjectGridDisplayQuoteInfo info, DbDataReader reader)
        {
            info.QuoteID = DBFactory.GetGUID(m_eCenterpointDBType, reader["QuoteID"]);
            if (reader["ParentQuoteID"] != DBNull.Value)
                info.ParentQuoteID = DBFactory.GetGUID(m_eCenterpointDBType, reader["ParentQuoteID"]);
            if (reader["HasChildQuotes"] != DBNull.Value)
                info.HasChildQuotes = Convert.ToBoolean(reader["HasChildQuotes"]);
            info.QuoteStatus = (QuoteStatus)Convert.ToInt32(reader["Status"]);
            if (reader["ManufacturingStatus"] != DBNull.Value)
                info.ManufacturingStatus = (ScheduledStatus)Convert.ToInt32(reader["ManufacturingStatus"]);
            if (reader["QuoteName"] != DBNull.Value)
                info.QuoteName = (string)reader["QuoteName"];
            if (reader["ProjectName"] != DBNull.Value)
                info.ProjectName = (string)reader["ProjectName"];
            if (reader["QuoteNumber"] != DBNull.Value)
                info.QuoteNumber = (string)reader["QuoteNumber"];
            if (reader["ErrorStatus"] != DBNull.Value)
                info.QuoteError = (QuoteErrors)Convert.ToInt16(reader["ErrorStatus"]);
            if (reader["FlagStatus"] != DBNull.Value)
                info.QuoteFlag = (QuoteFlags)Convert.ToInt32(reader["FlagStatus"]);
            if (reader["Dirty"] != DBNull.Value)
                info.Dirty = Convert.ToInt32(reader["Dirty"]);
            if (reader["ReadOnly"] != DBNull.Value)
                info.ReadOnly = Convert.ToBoolean(Convert.ToInt32(reader["ReadOnly"]));
            if (reader["HasLinesThatHaveNotBeenOrdered"] != DBNull.Value)
                info.HasLinesThatHaveNotBeenOrdered = Convert.ToBoolean(reader["HasLinesThatHaveNotBeenOrdered"]);
            if (reader["HasNoManufacturerLines"] != DBNull.Value)
                info.HasNoManufacturerLines = Convert.ToBoolean(reader["HasNoManufacturerLines"]);
            if (reader["ChildType"] != DBNull.Value)
                info.ChildType = (ChildQuoteTypes)Convert.ToInt32(reader["ChildType"]);
            if (reader["IsInvoiced"] != DBNull.Value)
                info.IsInvoiced = Convert.ToBoolean(Convert.ToInt32(reader["IsInvoiced"]));
            if (reader["EarliestLRD"] != DBNull.Value)
                info.EarliestLRD = Convert.ToDateTime(reader["EarliestLRD"]);
            if (reader["AllLinesPastLRD"] != DBNull.Value)
                info.AllLinesPastLRD = Convert.ToBoolean(reader["AllLinesPastLRD"]);

            // The optional columns that the tree's query adds for each field type of the metadata.
            AddDisplayValue(metaData, info, reader, ProjectTreeFieldType.ClientName, "ClientName");
            AddDisplayValue(metaData, info, reader, ProjectTreeFieldType.ClientIntegrationID, "IntegrationID");
            AddDisplayValue(metaData, info, reader, ProjectTreeFieldType.ContactName, "ShipName");
            AddDisplayValue(metaData, info, reader, ProjectTreeFieldType.CreationDate, "CreationDate");
            AddDisplayValue(metaData, info, reader, ProjectTreeFieldType.PONumber, "PONumber");
        }

        private static void AddDisplayValue(DisplayFieldMetaDataList metaData, ProjectGridDisplayQuoteInfo info, DbDataReader reader, ProjectTreeFieldType fieldType, string column)
        {
            if (metaData.ContainsType(fieldType) && reader[column] != DBNull.Value)
                info.OtherDisplayValues.AddNew(fieldType, reader[column]);
        }

        /// <summary>
        /// The current user's own security XML (Users.SecurityXML); the empty root element when there is none, as
        /// GetGroupSecurityXML gives for the group.
        /// </summary>
        private string GetUserSecurityXML(DbConnection Connection)
        {
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT SecurityXML FROM Users WHERE UserID = @UserID", Connection);
            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", gUserID));
            object value = cmd.ExecuteScalar();
            string security = value == null || value == DBNull.Value ? string.Empty : value.ToString();
            return security == string.Empty ? "<ZALDETIASecurity />" : security;
        }

        /// <summary>
        /// The client's security XML; the empty root element when the client has none, empty when there is no such client.
        /// </summary>
        private string GetClientSecurityXML(Guid ClientID, DbConnection conn)
        {
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT ClientSecurityXML FROM Clients WHERE ClientID = @ClientID", conn);
            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", ClientID));
            using (DbDataReader reader = cmd.ExecuteReader())
            {
                if (!reader.Read())
                    return string.Empty;
                string security = reader.IsDBNull(0) ? string.Empty : reader.GetString(0);
                return security.Trim() == string.Empty ? "<ZALDETIASecurity />" : security;
            }
        }
    }
}
