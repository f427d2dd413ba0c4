/*
 * Looks up single purchasing, vendor, client and invoice values, lists all vendors, and loads the
 * centralized product filter rule sets for a brand. Each lookup runs a parameterized query inside
 * a retry wrapper. Lookups that find no row or a NULL column fall back to a default (Guid.Empty,
 * an empty string or 0) rather than throwing. Several lookups also lock on m_oLockObject, which
 * serializes them with every other block that locks that object. Rule sets are loaded in two
 * steps: the unfiltered loader reads the rules XML for the chosen version of each brand, and the
 * public overload narrows those rules to the given client, its groupings and the effective date.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Implementation of the RemoteDataAccess class.
    /// It encapsulates remote SQL calls against the database
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Purchase Order Methods
        /// <summary>
        /// Get the vendorID of the vendor who owns this PO
        /// </summary>
        /// <param name="POID"></param>
        /// <returns></returns>
        public override Guid GetVendorID(Guid POID, string schedulerDataBaseLocation)
        {
            // The lock is held for the whole retry call, including any repeated attempts, so a
            // slow or retried query blocks every other caller that locks m_oLockObject.
            lock (m_oLockObject)
            {
                // The retry helper is built from the supplied scheduler database location rather
                // than taken from the shared m_oRetry. The result variable is declared inside the
                // lambda, so each retried attempt starts again from Guid.Empty.
                return CreateSqlServerRetry(schedulerDataBaseLocation).ExecuteWithRetry(conn =>
                {
                    var oVendorID = Guid.Empty;
                    using (var cmd = new SqlCommand("SELECT VendorID FROM PurchaseOrder WHERE PurchaseOrderID = @PurchaseOrderID", conn))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.AddWithValue("@PurchaseOrderID", POID);
                        using (var oReader = cmd.ExecuteReader())
                        {
                            // Only the first row is read. If the purchase order does not exist or
                            // its VendorID is NULL, the method returns Guid.Empty, so callers must
                            // treat Guid.Empty as "not found".
                            if (oReader.Read())
                            {
                                if (oReader["VendorID"] != DBNull.Value)
                                {
                                    // The direct cast requires the column to come back as a
                                    // uniqueidentifier; any other type raises
                                    // InvalidCastException.
                                    oVendorID = (Guid)oReader["VendorID"];
                                }
                            }
                        }
                    }
                    return oVendorID;
                });
            }
        }

        /// <summary>
        /// Same pattern as GetVendorID, but against the inventory database named by
        /// invDataBaseLocation. An unknown vendor and a NULL Email both return "", so the caller
        /// cannot tell the two cases apart.
        /// </summary>
        public override string GetVendorEmail(Guid VendorID, string invDataBaseLocation)
        {
            lock (m_oLockObject)
            {
                return CreateSqlServerRetry(invDataBaseLocation).ExecuteWithRetry(conn =>
                {
                    string Email = "";
                    using (var cmd = new SqlCommand("SELECT Email FROM Vendor WHERE VendorID = @VendorID", conn))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.AddWithValue("@VendorID", VendorID);
                        using (var oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                if (oReader["Email"] != DBNull.Value)
                                {
                                    // The cast assumes a character column; a non-string value
                                    // would throw InvalidCastException.
                                    Email = (string)oReader["Email"];
                                }
                            }
                        }
                    }
                    return Email;
                });
            }
        }

        /// <summary>
        /// Mirrors GetVendorEmail for the Fax column: it returns "" when the vendor row is missing
        /// or Fax is NULL.
        /// </summary>
        public override string GetVendorFaxNumber(Guid VendorID, string invDataBaseLocation)
        {
            lock (m_oLockObject)
            {
                return CreateSqlServerRetry(invDataBaseLocation).ExecuteWithRetry(conn =>
                {
                    var sFaxNumber = "";
                    using (var cmd = new SqlCommand("SELECT Fax FROM Vendor WHERE VendorID = @VendorID", conn))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.AddWithValue("@VendorID", VendorID);
                        using (var oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                if (oReader["Fax"] != DBNull.Value)
                                {
                                    sFaxNumber = (string)oReader["Fax"];
                                }
                            }
                        }
                    }
                    return sFaxNumber;
                });
            }
        }
        #endregion

        /// <summary>
        /// Reads every vendor row. There is no WHERE or ORDER BY, so the list order is whatever the
        /// server returns. This method takes no lock and uses the shared retry helper in its
        /// transaction form.
        /// </summary>
        public override VendorLimitedInfoList GetAllVendorsLimitedInfo()
        {
            // The list is recreated at the start of each attempt, so a retry after a partial read
            // does not append rows onto the earlier attempt's list.
            VendorLimitedInfoList oVendors = null;
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                oVendors = new VendorLimitedInfoList();
                var stbCommand = new System.Text.StringBuilder();
                stbCommand.Append("SELECT VendorID");
                stbCommand.Append(", VendorNumber");
                stbCommand.Append(", Name");
                // SQL Server's CONCAT treats NULL as an empty string. VendorNumber "V1" with Name
                // "Supplies" yields "V1 - Supplies", and a NULL Name yields "V1 - ".
                stbCommand.Append(", Concat(VendorNumber,' - ',Name) as ListDisplay");
                stbCommand.Append(" FROM Vendor");
                using (var cmd = new SqlCommand(stbCommand.ToString(), conn, trans))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using (var oReader = cmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            var oVendor = new VendorLimitedInfo();
                            // The VendorID goes through its string form and Guid.Parse. A DBNull
                            // converts to an empty string, which Guid.Parse rejects with a
                            // FormatException.
                            oVendor.VendorID = Guid.Parse(oReader["VendorID"].ToString());
                            // DBNull.ToString() returns an empty string, so NULL Name and
                            // VendorNumber values become "" rather than null.
                            oVendor.Name = oReader["Name"].ToString();
                            oVendor.VendorNumber = oReader["VendorNumber"].ToString();
                            oVendor.ListDisplay = oReader["ListDisplay"].ToString();

                            oVendors.Add(oVendor);
                        }
                    }
                }
                return oVendors;
            });
        }

        #region CentralizedProductFilterRuleSets

        /// <summary>
        ///     Uses the partial sort model, building on the brand and producing the subset of
        ///     filter rules that apply to the clients current brand filter rule version.
        /// </summary>
        public override CentralizedProductFilterRuleSets LoadCentralizedProductFilterSets(Guid? clientID,
            ClientGroupingList clientGroupings, int? brandID)
        {
            // The effective date defaults to DateTime.Today, the local machine's current date.
            return LoadCentralizedProductFilterSets(clientID, clientGroupings, brandID, DateTime.Today);
        }

        /// <summary>
        ///     Uses the partial sort model, building on the brand and producing the subset of
        ///     filter rules that apply to the clients current brand filter rule version.
        /// </summary>
        public CentralizedProductFilterRuleSets LoadCentralizedProductFilterSets(Guid? clientID, ClientGroupingList clientGroupings, int? brandID, DateTime effectiveDate)
        {           
            // Dropping the time part means a call made at 14:30 on a rule's end day compares as
            // midnight, so it still falls inside a window whose EndDate is stored as that day's
            // midnight.
            effectiveDate = effectiveDate.Date;
            // With no client, the loader's sets are returned as they are. No client or date
            // filtering happens in C#, and this path skips the BuildFilterRulesHashTable call made
            // at the end of the filtered path.
            if (!clientID.HasValue)
                return LoadCentralizedProductFilterSetsUnfiltered(brandID, effectiveDate);

            // get the unfiltered set
            CentralizedProductFilterRuleSets oUnfilteredSets = LoadCentralizedProductFilterSetsUnfiltered(brandID, effectiveDate);

            // now loop through the rules in the sets and filter it per the clientID, groupingIDs and effective date.
            CentralizedProductFilterRuleSets oWorkingSet = new CentralizedProductFilterRuleSets();
            // Each brand's set is copied into a new set that keeps its BrandId and VersionNumber
            // but holds only the rules that pass both the client check and the date check.
            foreach (var oSet in oUnfilteredSets.Values)
            {
                CentralizedProductFilterRuleSet oFilteredRuleSet = new CentralizedProductFilterRuleSet();
                oFilteredRuleSet.BrandId = oSet.BrandId;
                oFilteredRuleSet.VersionNumber = oSet.VersionNumber;

                foreach (CentralizedProductFilterRule oRule in oSet)
                {
                    bool bClientMatch = false;
                    bool bDateMatch = false;
                    // A rule flagged AllClients matches without consulting the grouping or client
                    // lists.
                    if (oRule.AllClients)
                    {
                        bClientMatch = true; // this rule applies to all clients, no need to check further.
                    }
                    else
                    {
                        // Groupings are checked only when the list is non-null and both its Count
                        // and its HashedIDList are non-empty. One shared grouping ID between the
                        // rule and the client is enough to match.
                        if (clientGroupings != null 
                            && clientGroupings.Count > 0 
                            && clientGroupings.HashedIDList != null 
                            && clientGroupings.HashedIDList.Count > 0)
                        {
                            foreach (Guid gGroupId in oRule.ClientGroupingIds)
                            {
                                if (clientGroupings.HashedIDList.Contains(gGroupId))
                                {
                                    bClientMatch = true;
                                    break;
                                }
                            }
                        }
                        // If no grouping matched, the rule's explicit client list is searched for
                        // the exact client ID.
                        if (!bClientMatch && clientID.HasValue)
                        {
                            foreach (Guid gClientId in oRule.ClientIds)
                            {
                                if (gClientId == clientID)
                                {
                                    bClientMatch = true;
                                    break;
                                }
                            }
                        }
                    }

                    /* Exclude rules where they are not within effective date */
                    bDateMatch = oRule.EffectiveDate <= effectiveDate && effectiveDate <= oRule.EndDate;
                    // The date window is inclusive at both ends, so a rule whose EffectiveDate and
                    // EndDate both equal the query day is kept. Both conditions must hold; the
                    // non-short-circuit & evaluates both flags, which are already computed.
                    if (bClientMatch & bDateMatch)
                    {
                        oFilteredRuleSet.Add(oRule);
                    }
                }

                // A brand is added even when none of its rules passed, so the result can contain
                // empty sets. Because the loader keys by BrandId, each brand appears once here.
                if (!oWorkingSet.ContainsKey(oFilteredRuleSet.BrandId))
                    oWorkingSet.Add(oFilteredRuleSet.BrandId, oFilteredRuleSet);
            }

            var returnSet = oWorkingSet;
            // The lookup table is built only after every filtered set has been added; building it
            // earlier would leave later brands out.
            returnSet.BuildFilterRulesHashTable();
            return returnSet;
        }

        /// <summary>
        /// Returns one rule set per brand, keyed by the BrandId read from the rules XML. The query
        /// shape depends on AppConfig.EnableProductFilterVersionFilteringRules, and a null
        /// AppConfig selects the plain latest-version query.
        /// </summary>
        private CentralizedProductFilterRuleSets LoadCentralizedProductFilterSetsUnfiltered(int? brandID, DateTime effectiveDate)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var oAllRuleSets = new CentralizedProductFilterRuleSets();
                System.Text.StringBuilder stbSelect = new System.Text.StringBuilder();

                // Version filtering takes the highest BrandVersion among RuleType 1 rows whose
                // StartDate..EndDate window contains the effective date, then fetches that
                // version's RulesXML. For example, if versions 3 and 5 are both recorded but
                // version 5's window ended yesterday, version 3 is loaded.
                if (this.AppConfig != null && this.AppConfig.EnableProductFilterVersionFilteringRules)
                {
                    stbSelect.AppendLine(" SELECT BV.BrandID, MAX(BV.BrandVersion) AS MaxVersion, ");
                    stbSelect.AppendLine(" ( ");
                    stbSelect.AppendLine(" SELECT CentralizedProductFilterRuleVersions.rulesxml ");
                    stbSelect.AppendLine(" FROM CentralizedProductFilterRuleVersions ");
                    stbSelect.AppendLine(" WHERE BrandID = BV.BrandID ");
                    stbSelect.AppendLine(" And ");
                    stbSelect.AppendLine(" VersionNumber = MAX(BV.BrandVersion)) ");
                    stbSelect.AppendLine(" AS RulesXML  ");
                    stbSelect.AppendLine(" FROM BrandVersionFilteringRules BV ");
                    stbSelect.AppendLine(" WHERE BV.RuleType = 1 ");
                    if (brandID.HasValue)
                    {
                        stbSelect.AppendLine(" AND BV.brandid = @BrandID");
                    }
                    stbSelect.AppendLine(" AND BV.StartDate <= @EffectiveDate ");
                    stbSelect.AppendLine(" AND BV.EndDate >= @EffectiveDate ");
                    stbSelect.AppendLine(" GROUP BY BV.BrandID ");
                    stbSelect.AppendLine(" ORDER BY BV.BrandID ");
                }
                else
                {
                    // Without version filtering, the highest VersionNumber per brand is used
                    // regardless of any date.
                    stbSelect.AppendLine("SELECT DISTINCT CPFRV.brandid, ");
                    stbSelect.AppendLine("MAX(CPFRV.VersionNumber) AS maxversion, ");
                    stbSelect.AppendLine("( ");
                    stbSelect.AppendLine("SELECT CentralizedProductFilterRuleVersions.rulesxml ");
                    stbSelect.AppendLine("FROM CentralizedProductFilterRuleVersions ");
                    stbSelect.AppendLine("WHERE BrandID = CPFRV.brandid ");
                    stbSelect.AppendLine("\tAnd ");
                    stbSelect.AppendLine("\tVersionNumber = MAX(CPFRV.VersionNumber) ");
                    stbSelect.AppendLine(") AS RulesXML ");
                    stbSelect.AppendLine("FROM CentralizedProductFilterRuleVersions CPFRV  ");
                    if (brandID.HasValue)
                    {
                        stbSelect.AppendLine(" where CPFRV.brandid = @BrandID");
                    }
                    stbSelect.AppendLine("GROUP BY CPFRV.brandid  ");
                    stbSelect.AppendLine("ORDER BY CPFRV.brandid ");
                }

                // This command sets no CommandTimeout, so SqlCommand's default applies instead of
                // CommandTimeOut.
                using (var cmd = new SqlCommand(stbSelect.ToString(), conn))
                {
                    // This condition must match the one that appended the @BrandID clause. A
                    // clause without its parameter makes SQL Server reject the undeclared
                    // variable.
                    if (brandID.HasValue)
                    {
                        cmd.Parameters.AddWithValue("@BrandID", brandID.Value);
                    }

                    // @EffectiveDate is referenced only by the version-filtering query, so it is
                    // added under the same configuration test that built that query.
                    if (this.AppConfig != null && this.AppConfig.EnableProductFilterVersionFilteringRules)
                    {
                        cmd.Parameters.AddWithValue("@EffectiveDate", effectiveDate);
                    }

                    using (var oReader = cmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            int nBrandID = oReader["brandid"] != DBNull.Value ? Int32.Parse(oReader["brandid"].ToString()) : -1;
                            int nMaxVersion = oReader["maxversion"] != DBNull.Value ? Int32.Parse(oReader["maxversion"].ToString()) : -1;
                            // Rows without rules XML, for example when no version row matches the
                            // maximum, are skipped and produce no set for that brand.
                            if (oReader["RulesXML"] != DBNull.Value)
                            {
                                XmlDocument oRulesXmlDoc = new XmlDocument();
                                // Malformed XML makes LoadXml throw, which aborts the whole load
                                // rather than skipping just that brand.
                                oRulesXmlDoc.LoadXml((string)oReader["RulesXML"]);
                                CentralizedProductFilterRuleSet oRuleSet = new CentralizedProductFilterRuleSet();

                                // The set's BrandId comes from the deserialized XML, not from the
                                // row's brandid column. Sets with a negative BrandId are dropped,
                                // and for a repeated BrandId the first row read wins.
                                oRuleSet.LoadSerialization((XmlNode)oRulesXmlDoc.DocumentElement);
                                if (oRuleSet.BrandId >= 0 && !oAllRuleSets.Keys.Contains(oRuleSet.BrandId))
                                    oAllRuleSets.Add(oRuleSet.BrandId, oRuleSet);
                            }
                        }
                    }
                }
                return oAllRuleSets;
            });
        }
        #endregion

        /// <summary>
        /// Returns the invoice's client, or Guid.Empty when the invoice is missing or its ClientID
        /// is NULL. The query runs under the instance lock through the shared retry helper.
        /// </summary>
        public override Guid GetClientIDForInvoice(Guid InvoiceID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(conn =>
                {
                    var ClientID = Guid.Empty;
                    using (var cmd = new SqlCommand("SELECT ClientID FROM Invoices WHERE InvoiceId = @InvoiceId", conn))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.AddWithValue("@InvoiceId", InvoiceID);
                        using (var oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                if (oReader["ClientID"] != DBNull.Value)
                                {
                                    ClientID = (Guid)oReader["ClientID"];
                                }
                            }
                        }
                    }
                    return ClientID;
                });
            }
        }

        /// <summary>
        /// Returns 0 when the client is missing or InvoiceMethod is NULL. The cast requires the
        /// column to arrive as a 32-bit int.
        /// </summary>
        public override int GetInvoiceMethod(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(conn =>
                {
                    var nInvoiceMethod = 0;
                    using (var cmd = new SqlCommand("SELECT InvoiceMethod FROM clients WHERE clientid = @ClientID", conn))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.AddWithValue("@ClientID", ClientID);
                        using (var oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                if (oReader["InvoiceMethod"] != DBNull.Value)
                                {
                                    nInvoiceMethod = (int)oReader["InvoiceMethod"];
                                }
                            }
                        }
                    }
                    return nInvoiceMethod;
                });
            }
        }

        /// <summary>
        /// Only the first row is used. With several pay-term rows for one client and no ORDER BY,
        /// which pay term comes back is not fixed. This method takes no lock.
        /// </summary>
        public override Guid GetDefaultPayTerms(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var DefaultPayTerms = Guid.Empty;
                using (
                    var cmd =
                        new SqlCommand(
                            "SELECT PayTermsID FROM ClientsToPayTerms WHERE ClientID = @ClientID", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);
                    using (var oReader = cmd.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            if (oReader["PayTermsID"] != DBNull.Value)
                            {
                                DefaultPayTerms = (Guid)oReader["PayTermsID"];
                            }
                        }
                    }
                }
                return DefaultPayTerms;
            });
        }        
        
        /// <summary>
        ///  Function to get the Shipping Method Name For A Given ID
        /// </summary>
        /// <param name="shippingMethodID"></param>
        /// <param name="conn"></param>
        /// <param name="trans"></param>
        /// <returns></returns>
        public override string GetShippingMethodName(Guid shippingMethodID, SqlConnection conn, SqlTransaction trans)
        {
            // This overload runs on the caller's connection and transaction, with no retry and no
            // lock, so the caller owns the connection's lifetime. It returns an empty string when
            // the procedure yields no row.
            var shippingMethodName = string.Empty;

            using (var cmd = new SqlCommand(@"GetShippingMethodName", conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@ID", shippingMethodID);
                using (var sdrReader = cmd.ExecuteReader())
                {
                    if (sdrReader.Read())
                    {
                        // GetString requires a non-null string in the first column; a NULL value
                        // throws instead of returning an empty name.
                        shippingMethodName = sdrReader.GetString(0);
                    }
                }
            } // end using-command

            return shippingMethodName;
        } // end GetShippingMethodName

        /// <summary>
        ///  Function to get the Shipping Method Name For A Given ID
        /// </summary>
        /// <param name="shippingMethodID"></param>
        /// <returns></returns>
        public override string GetShippingMethodName(Guid shippingMethodID)
        {
            // Wraps the connection overload in the shared retry helper's connection and
            // transaction, for callers that do not already hold a connection.
            return m_oRetry.ExecuteWithRetry((conn, trans) => GetShippingMethodName(shippingMethodID, conn, trans));
        } // end GetShippingMethodName

        /// <summary>
        /// Follows the client through its ship addresses to their shipping methods and takes the
        /// first row's ShippingMethodID. There is no ORDER BY, so with several addresses or methods
        /// the chosen one is not fixed. The method returns Guid.Empty when there are none, and the
        /// selected ClientID column is never read.
        /// </summary>
        public override Guid GetDefaultShippingMethods(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var ShipMethod = Guid.Empty;
                using (
                    var cmd = new
                        SqlCommand(
                            "SELECT SM.ShippingMethodID, Clients.ClientID FROM Clients INNER JOIN ClientsShipAddresses CSA ON Clients.ClientID = CSA.ClientID INNER JOIN ClientShippingAddrToShipMethod CSM ON CSA.ID = CSM.ClientShipAddrID INNER JOIN ShippingMethods SM ON CSM.ShippingMethodID = SM.ShippingMethodID WHERE Clients.ClientID = @ClientID",
                            conn))
                {
                    // No CommandTimeout is set here, so SqlCommand's default timeout applies
                    // rather than CommandTimeOut.
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);

                    using (var oReader = cmd.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            if (!oReader.IsDBNull(0))
                            {
                                ShipMethod = oReader.GetGuid(0);
                            }
                        }
                    }
                }
                return ShipMethod;
            });
        }
    } // end public class RemoteDataAccessSQL
}
