/*
 * Reads a line item master's unit configuration from SQL Server through stored procedures and
 * returns it as native zipped bytes or as XML. ObtainUnitConfiguration calls
 * LoadLineItemMasterUnitConfiguration and uses a stored compressed column or XML column directly.
 * When the row carries only a hash code, the data comes from LoadUnitConfigHash and goes to
 * UnitConfigurationHelper for fixing and conversion. If the master has no loaded line items, the
 * parent/child ID tree is first rebuilt from AcquireLineItemIDTableForLineItemMaster. The main
 * read uses a non-enlisting connection string derived when DatabaseLocation is set, and nothing is
 * read when running on the remote server.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary
{
    public class RemoteUnitConfigurationDataAccess : IUnitConfigurationDataAccess
    {
        const string sLines = "Lines";
        const string sDirectorySufix = "-D";
        const string sUnitConfigDirectory = "UnitConfigurations";
        const string cPassword = "UNIT_CONFIG_ZIP_PASSWORD_PLACEHOLDER";
        /// <summary>
        /// Command timeout in seconds (1800 s = 30 minutes), applied to every stored procedure call
        /// in this class.
        /// </summary>
        const int DEFAULT_TIMEOUT = 1800;

        string m_sConnectionString;
        /// <summary>
        /// Copy of m_sConnectionString with Enlist=false, so the configuration read does not join
        /// an ambient transaction. Only ObtainUnitConfiguration uses it; the hash and ID lookups
        /// use the original string.
        /// </summary>
        string m_sConnectionStringNoEnlist;
        int m_iSchemaVersion;
        /// <summary>
        /// When true, ObtainUnitConfiguration and LoadUnitConfigHash skip the database and return
        /// empty results.
        /// </summary>
        private bool m_bRunningOnRemoteServer;

        public int SchemaVersion { get { return m_iSchemaVersion; } set { m_iSchemaVersion = value; } }
        public string DatabaseLocation
        {
            get { return m_sConnectionString; }
            set
            {
                m_sConnectionString = value;
                // m_sConnectionString is assigned before parsing. If the builder rejects the
                // value, the exception leaves the new string stored and the no-enlist copy as it
                // was.
                System.Data.SqlClient.SqlConnectionStringBuilder oConnStrBuilder = new SqlConnectionStringBuilder(value);
                oConnStrBuilder.Enlist = false;
                m_sConnectionStringNoEnlist = oConnStrBuilder.ConnectionString;
            }
        }

        public bool EnablePOFunctionality { get; set; }


        public RemoteUnitConfigurationDataAccess()
            : this(false)
        {
        }

        /// <summary>
        /// The no-enlist string is left null here, so reads return empty results until
        /// DatabaseLocation is assigned.
        /// </summary>
        public RemoteUnitConfigurationDataAccess(bool RunningOnRemoteServer)
        {
            m_sConnectionString = "";
            m_bRunningOnRemoteServer = RunningOnRemoteServer;
        }

        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig)
        {
            return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, false);
        }

        public byte[] UnitConfigurationNative(clsLineItemMaster LineItemMaster, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            return (byte[])ObtainUnitConfiguration(LineItemMaster, true, FixUnitConfigIfAppropriate, out NeedFixUnitConfig, LoadForCanceledLines);
        }

        public string UnitConfiguration(clsLineItemMaster LineItemMaster)
        {
            bool bNeedsFix;
            // The XML overload always requests the fix and ignores whether one was needed.
            return (string)ObtainUnitConfiguration(LineItemMaster, false, true, out bNeedsFix, false);
        }

        private object ObtainUnitConfiguration(clsLineItemMaster LineItemMaster, bool AsZipped, bool FixUnitConfigIfAppropriate, out bool NeedFixUnitConfig, bool LoadForCanceledLines)
        {
            // set initial default state...
            string sUnitConfigXML = string.Empty;
            byte[] btUnitConfigNative = null;
            NeedFixUnitConfig = false;

            // Both conditions must hold; otherwise the defaults (null bytes, empty string) are
            // returned.
            if (!(string.IsNullOrEmpty(m_sConnectionStringNoEnlist)) && !m_bRunningOnRemoteServer)
            {
                using (SqlConnection oConn = new SqlConnection(m_sConnectionStringNoEnlist))
                {
                    oConn.Open();
                    using (SqlCommand oCmd = new SqlCommand("LoadLineItemMasterUnitConfiguration", oConn))
                    {
                        oCmd.CommandTimeout = DEFAULT_TIMEOUT;
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.Parameters.AddWithValue("@LineItemMasterID", LineItemMaster.LineItemMasterID);
                        using (SqlDataReader oDR = oCmd.ExecuteReader())
                        {
                            string sUnitConfigHashCode = "";
                            // -1 marks an absent or unparsable check digit and is still passed to
                            // LoadUnitConfigHash as is.
                            int iUnitConfigHashCodeCheckDigit = -1;
                            if (oDR.Read())
                            {
                                if (oDR["UnitConfigHashCode"] != DBNull.Value)
                                {
                                    sUnitConfigHashCode = (string)oDR["UnitConfigHashCode"];
                                }
                                // TryParse sets the value to 0 when it fails, so it is reset to -1
                                // here; a DBNull column keeps -1. For example a stored 7 gives 7,
                                // while a non-numeric value gives -1.
                                if ((oDR["UnitConfigHashCodeCheckDigit"] != DBNull.Value) && !(int.TryParse(oDR["UnitConfigHashCodeCheckDigit"].ToString(), out iUnitConfigHashCodeCheckDigit)))
                                {
                                    iUnitConfigHashCodeCheckDigit = -1;
                                }
                                // The hash path runs only when both stored columns are DBNull.
                                // Otherwise the compressed column takes precedence over the XML
                                // column, and neither stored form is passed through the fix, so
                                // NeedFixUnitConfig stays false.
                                if ((oDR["UnitConfigurationComp"] == DBNull.Value) && (oDR["UnitConfiguration"] == DBNull.Value))
                                {
                                    if (!(string.IsNullOrEmpty(sUnitConfigHashCode)))
                                    {
                                        // A hash with no matching row yields null, and the helper
                                        // then leaves both outputs empty.
                                        byte[] btData = LoadUnitConfigHash(sUnitConfigHashCode, iUnitConfigHashCodeCheckDigit);

                                        // When the line item master has no loaded line items, pull the line item IDs from the database
                                        // so the unit configuration can be matched against them.
                                        LineItemIDList oLIDList = null;

                                        // When line items are already loaded, oLIDList stays null
                                        // and the helper checks the fix against the master itself.
                                        if (LineItemMaster.LineItems.Count == 0)
                                        {
                                            oLIDList = AcquireLineItemIDListForLineItemMaster(LineItemMaster);
                                        }

                                        UnitConfigurationHelper.LoadUnitConfigurationFromBinaryData(btData, LineItemMaster, oLIDList, (AsZipped ? DesiredUnitConfigurationFormat.Native : DesiredUnitConfigurationFormat.XML), FixUnitConfigIfAppropriate, out sUnitConfigXML, out btUnitConfigNative, this.EnablePOFunctionality, LoadForCanceledLines);
                                        // True only when fixing was not requested and some data
                                        // came back; with FixUnitConfigIfAppropriate set it stays
                                        // false.
                                        NeedFixUnitConfig = (!FixUnitConfigIfAppropriate && ((btUnitConfigNative != null && btUnitConfigNative.Length > 0) || !string.IsNullOrEmpty(sUnitConfigXML)));
                                    }
                                }
                                else if (oDR["UnitConfigurationComp"] != DBNull.Value)
                                {
                                    btUnitConfigNative = (byte[])oDR["UnitConfigurationComp"];
                                }
                                else if (oDR["UnitConfiguration"] != DBNull.Value)
                                {
                                    sUnitConfigXML = (string)oDR["UnitConfiguration"];
                                }
                            }
                            // Stored data is converted to the requested form here: XML is zipped
                            // for a native request and native bytes are unzipped for an XML
                            // request. The helper has already done this for the hash path, so
                            // these checks find nothing left to fill there.
                            if (AsZipped)
                            {
                                if (((btUnitConfigNative == null) || (btUnitConfigNative.Length == 0)) && !string.IsNullOrEmpty(sUnitConfigXML))
                                {
                                    btUnitConfigNative = Zip.ZipData(sUnitConfigXML);
                                }
                            }
                            else if (string.IsNullOrEmpty(sUnitConfigXML) && (btUnitConfigNative != null) && (btUnitConfigNative.Length > 0))
                            {
                                sUnitConfigXML = Zip.UnZipData(btUnitConfigNative);
                            }
                        }
                    }
                }
            }
            if (AsZipped)
            {
                return btUnitConfigNative;
            }
            else
            {
                return sUnitConfigXML;
            }
        }

        /// <summary>
        /// Fetches the stored binary for a hash code and check digit, with HashCode sent as SQL
        /// char, over the enlisting connection string. Returns null when running on the remote
        /// server or when no row matches. A DBNull first column makes the byte[] cast throw.
        /// </summary>
        private byte[] LoadUnitConfigHash(string HashCode, int CheckDigit)
        {
            byte[] btHash = null;
            if (m_bRunningOnRemoteServer)
            {
                return null;
            }
            using (SqlConnection oConn = new SqlConnection(m_sConnectionString))
            {
                oConn.Open();
                using (SqlCommand oCmd = new SqlCommand("LoadUnitConfigHash", oConn))
                {
                    oCmd.CommandTimeout = DEFAULT_TIMEOUT;
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.AddWithValue("@CheckDigit", CheckDigit);
                    oCmd.Parameters.Add(new SqlParameter("@HashCode", HashCode) { SqlDbType = SqlDbType.Char });
                    using (SqlDataReader oDR = oCmd.ExecuteReader())
                    {
                        if (oDR.Read())
                        {
                            btHash = (byte[])oDR[0];
                        }
                    }
                }
            }
            return btHash;
        }

        /// <summary>
        /// Builds a tree of LineItemID nodes. The master's direct children become the top-level
        /// entries, and AddChildren fills in each entry's descendants. Returns an empty list when
        /// there are no rows or the master has no direct children. Example: rows (M,A), (A,B),
        /// (M,C) give top-level A with child B, then C.
        /// </summary>
        private LineItemIDList AcquireLineItemIDListForLineItemMaster(clsLineItemMaster LineItemMaster)
        {
            // initialize outgoing variables to default
            LineItemIDList oNewLineItemIDList = new LineItemIDList();

            // get a table of all line item IDs in the gicen line item master
            Dictionary<Guid, List<Guid>> oLineItemIDDictionary = AcquireLineItemIDsForLineItemMaster(LineItemMaster);

            // are there any line items?
            if (oLineItemIDDictionary.Keys.Count > 0)
            {
                // are there direct children of the line item master?
                if (oLineItemIDDictionary.ContainsKey(LineItemMaster.LineItemMasterID))
                {
                    // for each child create a new line item ID and add it to the collection
                    foreach (Guid oChildID in oLineItemIDDictionary[LineItemMaster.LineItemMasterID])
                    {
                        // first create the line ID
                        LineItemID oLineItemID = new LineItemID();
                        oLineItemID.ParentLineItemID = oChildID;
                        // then add it's children
                        AddChildren(oLineItemID, oLineItemIDDictionary);
                        // add the line to the line ID list
                        oNewLineItemIDList.Add(oLineItemID);
                    }
                }
            }

            return oNewLineItemIDList;
        }

        /// <summary>
        /// Fills oLID.ChildIDs depth-first from the mapping, and a node with no entry is a leaf.
        /// The parent/child rows must not form a cycle, since every child is expanded recursively
        /// without a visited check.
        /// </summary>
        private void AddChildren(LineItemID oLID, Dictionary<Guid, List<Guid>> ParentToChildMapping)
        {
            // are there any children for the passed in line ID in the dictionary?
            if (!ParentToChildMapping.ContainsKey(oLID.ParentLineItemID))
            {
                return;
            }

            // for each child create a new line item ID and add it to the collection
            foreach (Guid oChildID in ParentToChildMapping[oLID.ParentLineItemID])
            {
                // first create the line ID
                LineItemID oLineItemID = new LineItemID();
                oLineItemID.ParentLineItemID = oChildID;
                // then add it's children
                AddChildren(oLineItemID, ParentToChildMapping);
                // add the line to the line ID list
                oLID.ChildIDs.Add(oLineItemID);
            }
        }

        /// <summary>
        /// Groups the ParentID/ChildID rows into a parent-to-children map, dropping repeated
        /// children under a parent and keeping first-seen order. Each column is parsed through
        /// ToString into a Guid, so a DBNull or non-GUID value throws FormatException.
        /// </summary>
        private Dictionary<Guid, List<Guid>> AcquireLineItemIDsForLineItemMaster(clsLineItemMaster LineItemMaster)
        {
            // initialize outgoing variables to default
            Dictionary<Guid, List<Guid>> oLineItemIDs = new Dictionary<Guid, List<Guid>>();

            using (SqlConnection oConn = new SqlConnection(m_sConnectionString))
            {
                oConn.Open();
                using (SqlCommand oCmd = new SqlCommand("AcquireLineItemIDTableForLineItemMaster", oConn))
                {
                    oCmd.CommandTimeout = DEFAULT_TIMEOUT;
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.AddWithValue("@LineItemMasterID", LineItemMaster.LineItemMasterID);
                    using (SqlDataReader oDR = oCmd.ExecuteReader())
                    {
                        // we are expecting a table with 2 columns (ParentID (guid) and ChildID (guid)
                        Guid oParentID = Guid.Empty;
                        Guid oChildID = Guid.Empty;
                        List<Guid> oChildList = null;
                        while (oDR.Read())
                        {
                            oParentID = new Guid((string)oDR["ParentID"].ToString());
                            oChildID = new Guid((string)oDR["ChildID"].ToString());

                            // The list is removed and re-added under the same key; it is the same
                            // list object, so the net effect is appending to the parent's list.
                            if (oLineItemIDs.ContainsKey(oParentID))
                            {
                                oChildList = oLineItemIDs[oParentID];
                                oLineItemIDs.Remove(oParentID);
                            }
                            else
                            {
                                oChildList = new List<Guid>();
                            }

                            if (!oChildList.Contains(oChildID))
                            {
                                oChildList.Add(oChildID);
                            }

                            oLineItemIDs.Add(oParentID, oChildList);
                        }
                    }
                }
            }

            return oLineItemIDs;
        }
    }
}
