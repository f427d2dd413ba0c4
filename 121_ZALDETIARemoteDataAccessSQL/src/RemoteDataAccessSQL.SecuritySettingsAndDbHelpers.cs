/*
 * Maintains the security XML stored on users, groups and clients, and the security setting rows,
 * in SQL Server. It also answers a few lookups by name, ID or flag and provides small command and
 * transaction helpers. Most public methods pass a delegate to m_oRetry.ExecuteWithRetry, which
 * supplies the connection, and for writes a transaction, so every statement in one call shares
 * them. Renaming or deleting a setting first rewrites the XML on Users, Groups and Clients and
 * then changes or deletes the setting itself; the cleanup method rewrites the same three columns
 * to drop repeated entries. Further loading and saving is delegated to LoadGroup, LoadLineItem,
 * UpdateSecuritySettings and UpdateGroupSecuritys.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Renames, redescribes or deletes one security setting, and an empty settingName does
        /// nothing. A non-empty newName renames the setting in every stored security XML and on the
        /// setting row. Passing all three optional arguments as null deletes the setting. Any other
        /// mix only changes the non-empty descriptions: ("A", null, "short", null) updates the
        /// short description, while ("A", "", null, null) passes the unchanged setting to
        /// UpdateSecuritySettings.
        /// </summary>
        public override void UpdateSecuritySettings(
            string settingName,
            string newName = null,
            string newShortDescription = null,
            string newLongDescription = null)
        {
            if (settingName == string.Empty)
            {
                return;
            }

            bool updateSettingName = !string.IsNullOrEmpty(newName);
            // An empty newName does not count as a rename, and it also blocks deletion, because
            // deletion needs all three arguments to be null rather than empty.
            bool deleteSetting = (newName == null) && (newShortDescription == null) && (newLongDescription == null);

            // Every read and write below uses the one connection and transaction handed to this
            // delegate. The XML rewrites, the delete procedure and the row update therefore go
            // through the same transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // If updating the name of the setting or removing the setting, this code block updates the setting and/or removes it from all users, groups, and clients.
                if (updateSettingName | deleteSetting)
                {
                    // New XML is collected per ID and written only after all three readers have
                    // closed. Another command cannot run on the connection while a reader is open
                    // on it, unless the connection allows multiple active result sets.
                    Dictionary<Guid, string> userSecurityXml = new Dictionary<Guid, string>();
                    Dictionary<Guid, string> groupSecurityXml = new Dictionary<Guid, string>();
                    Dictionary<Guid, string> clientSecurityXml = new Dictionary<Guid, string>();

                    using (SqlCommand getUserSecurityXmlCommand = new SqlCommand("SELECT UserID, SecurityXML FROM Users", conn, trans))
                    {
                        using (SqlDataReader rd = getUserSecurityXmlCommand.ExecuteReader())
                        {
                            while (rd.Read())
                            {
                                if (rd["SecurityXML"] != DBNull.Value)
                                {
                                    // Any exception while parsing or rewriting a row skips only
                                    // that row and leaves its stored XML as it was. This covers
                                    // malformed XML and an ID that Guid.Parse rejects.
                                    try
                                    {
                                        XmlDocument xmlDoc = new XmlDocument();
                                        xmlDoc.LoadXml(rd["SecurityXML"].ToString());

                                        // The setting is found as a child element named
                                        // settingName under the document's first child node, so
                                        // settingName is used as an XPath name step. A row without
                                        // that element is left out of the dictionary and is not
                                        // rewritten.
                                        XmlNode node = xmlDoc.FirstChild.SelectSingleNode(settingName);
                                        if (node != null)
                                        {
                                            if (updateSettingName)
                                            {
                                                // A rename builds a new element named newName,
                                                // carries over only the first attribute of the old
                                                // element and appends the element at the end of the
                                                // root. Any further attributes are lost and the
                                                // entry moves to the last position. Example: <R><A
                                                // value="1" /><B value="0" /></R> with A renamed to
                                                // C becomes <R><B value="0" /><C value="1" /></R>.
                                                XmlNode newNode = xmlDoc.CreateElement(newName);
                                                newNode.Attributes.Append(node.Attributes[0]);

                                                xmlDoc.FirstChild.AppendChild(newNode);
                                            }

                                            // Removing the old node serves both cases: on a rename
                                            // it drops the original after its copy was appended,
                                            // and on a delete it is the whole change.
                                            xmlDoc.FirstChild.RemoveChild(node);

                                            Guid userID = Guid.Parse(rd["UserID"].ToString());
                                            StringBuilder stringBuilder = new StringBuilder();
                                            // The document content is written into a string using
                                            // the shared XmlSettingHelper settings, and that
                                            // string replaces the column value during the update
                                            // phase.
                                            using (XmlWriter xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings()))
                                            {
                                                xmlDoc.WriteContentTo(xmlWriter);
                                                xmlWriter.Flush();
                                                userSecurityXml.Add(userID, stringBuilder.ToString());
                                            }
                                        }
                                    }
                                    catch
                                    {
                                        // ignored
                                    }
                                }
                            }
                        }
                    }

                    // Groups are handled exactly like users, keyed by GroupID; only groups whose
                    // XML really changed enter groupSecurityXml, which the sync step below relies
                    // on.
                    using (SqlCommand getGroupSecurityXmlCommand = new SqlCommand("SELECT GroupID, GroupSecurityXML FROM Groups", conn, trans))
                    {
                        using (SqlDataReader rd = getGroupSecurityXmlCommand.ExecuteReader())
                        {
                            while (rd.Read())
                            {
                                if (rd["GroupSecurityXML"] != DBNull.Value)
                                {
                                    try
                                    {
                                        XmlDocument xmlDoc = new XmlDocument();
                                        xmlDoc.LoadXml(rd["GroupSecurityXML"].ToString());

                                        XmlNode node = xmlDoc.FirstChild.SelectSingleNode(settingName);
                                        if (node != null)
                                        {
                                            if (updateSettingName)
                                            {
                                                XmlNode newNode = xmlDoc.CreateElement(newName);
                                                newNode.Attributes.Append(node.Attributes[0]);

                                                xmlDoc.FirstChild.AppendChild(newNode);
                                            }

                                            xmlDoc.FirstChild.RemoveChild(node);

                                            Guid groupID = Guid.Parse(rd["GroupID"].ToString());
                                            StringBuilder stringBuilder = new StringBuilder();
                                            using (XmlWriter xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings()))
                                            {
                                                xmlDoc.WriteContentTo(xmlWriter);
                                                xmlWriter.Flush();
                                                groupSecurityXml.Add(groupID, stringBuilder.ToString());
                                            }
                                        }
                                    }
                                    catch
                                    {
                                        // ignored
                                    }
                                }
                            }
                        }
                    }

                    // Clients are handled exactly like users, keyed by ClientID.
                    using (SqlCommand getClientSecurityXmlCommand = new SqlCommand("SELECT ClientID, ClientSecurityXML FROM Clients", conn, trans))
                    {
                        using (SqlDataReader rd = getClientSecurityXmlCommand.ExecuteReader())
                        {
                            while (rd.Read())
                            {
                                if (rd["ClientSecurityXML"] != DBNull.Value)
                                {
                                    try
                                    {
                                        XmlDocument xmlDoc = new XmlDocument();
                                        xmlDoc.LoadXml(rd["ClientSecurityXML"].ToString());

                                        XmlNode node = xmlDoc.FirstChild.SelectSingleNode(settingName);
                                        if (node != null)
                                        {
                                            if (updateSettingName)
                                            {
                                                XmlNode newNode = xmlDoc.CreateElement(newName);
                                                newNode.Attributes.Append(node.Attributes[0]);

                                                xmlDoc.FirstChild.AppendChild(newNode);
                                            }

                                            xmlDoc.FirstChild.RemoveChild(node);

                                            Guid clientID = Guid.Parse(rd["ClientID"].ToString());
                                            StringBuilder stringBuilder = new StringBuilder();
                                            using (XmlWriter xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings()))
                                            {
                                                xmlDoc.WriteContentTo(xmlWriter);
                                                xmlWriter.Flush();
                                                clientSecurityXml.Add(clientID, stringBuilder.ToString());
                                            }
                                        }
                                    }
                                    catch
                                    {
                                        // ignored
                                    }
                                }
                            }
                        }
                    }

                    // Each update command is built once with typed parameters and re-executed per
                    // changed row with new values. The Count check skips building it when no row
                    // changed.
                    if (userSecurityXml.Count > 0)
                    {
                        // User and client rewrites also stamp LastUpdated with the server time,
                        // while the group update below leaves other columns alone.
                        using (SqlCommand updateUserSecurityCommand = new SqlCommand("UPDATE Users SET SecurityXML = @SecurityXML, LastUpdated = GETDATE() WHERE UserID = @UserID", conn, trans))
                        {
                            updateUserSecurityCommand.Parameters.Add(new SqlParameter("@SecurityXML", SqlDbType.Text));
                            updateUserSecurityCommand.Parameters.Add(new SqlParameter("@UserID", SqlDbType.UniqueIdentifier));
                            foreach (KeyValuePair<Guid, string> kvp in userSecurityXml)
                            {
                                updateUserSecurityCommand.Parameters["@SecurityXML"].Value = kvp.Value;
                                updateUserSecurityCommand.Parameters["@UserID"].Value = kvp.Key;
                                updateUserSecurityCommand.ExecuteNonQuery();
                            }
                        }
                    }

                    if (groupSecurityXml.Count > 0)
                    {
                        using (SqlCommand updateGroupSecurityCommand = new SqlCommand("UPDATE Groups SET GroupSecurityXML = @SecurityXML WHERE GroupID = @GroupID", conn, trans))
                        {
                            updateGroupSecurityCommand.Parameters.Add(new SqlParameter("@SecurityXML", SqlDbType.Text));
                            updateGroupSecurityCommand.Parameters.Add(new SqlParameter("@GroupID", SqlDbType.UniqueIdentifier));
                            foreach (KeyValuePair<Guid, string> kvp in groupSecurityXml)
                            {
                                updateGroupSecurityCommand.Parameters["@SecurityXML"].Value = kvp.Value;
                                updateGroupSecurityCommand.Parameters["@GroupID"].Value = kvp.Key;
                                updateGroupSecurityCommand.ExecuteNonQuery();
                            }
                        }
                    }

                    if (clientSecurityXml.Count > 0)
                    {
                        using (SqlCommand updateClientSecurityCommand = new SqlCommand("UPDATE Clients SET ClientSecurityXML = @SecurityXML, LastUpdated = GETDATE() WHERE ClientID = @ClientID", conn, trans))
                        {
                            updateClientSecurityCommand.Parameters.Add(new SqlParameter("@SecurityXML", SqlDbType.Text));
                            updateClientSecurityCommand.Parameters.Add(new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier));
                            foreach (KeyValuePair<Guid, string> kvp in clientSecurityXml)
                            {
                                updateClientSecurityCommand.Parameters["@SecurityXML"].Value = kvp.Value;
                                updateClientSecurityCommand.Parameters["@ClientID"].Value = kvp.Key;
                                updateClientSecurityCommand.ExecuteNonQuery();
                            }
                        }
                    }

                    // The delete procedure receives the original settingName and runs after the
                    // XML rewrites, inside the same transaction.
                    if (deleteSetting)
                    {
                        using (SqlCommand deleteSecuritySettingCommand = new SqlCommand("dbo.DeleteSecuritySettings", conn, trans))
                        {
                            deleteSecuritySettingCommand.CommandType = CommandType.StoredProcedure;
                            deleteSecuritySettingCommand.Parameters.AddWithValue("@SecSetting", settingName);
                            deleteSecuritySettingCommand.ExecuteNonQuery();
                        }

                        // With this sync option on, each group whose XML was rewritten is reloaded
                        // inside the transaction and sent through SendGroupUpdate, and then the
                        // deleted permission name is sent. Groups skipped by the catch are not
                        // sent, and users and clients are not sent at all.
                        if (AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
                        {
                            foreach (Guid groupID in groupSecurityXml.Keys)
                            {
                                // A null result from LoadGroup skips that group.
                                GroupSecuritys group = LoadGroup(groupID, conn, trans);
                                if (group != null)
                                {
                                    SendGroupUpdate(group);
                                }
                            }

                            SendSecurityPermissionDelete(settingName);
                        }
                    }
                }

                // Updates the setting
                if (!deleteSetting)
                {
                    // The setting row is looked up by its old name, because the row itself has not
                    // been renamed yet at this point. Arguments that are null or empty keep the
                    // current values.
                    SecuritySettings securitySetting = GetSecuritySetting(settingName, conn, trans);
                    if (!(string.IsNullOrEmpty(newName)))
                    {
                        securitySetting.SecurityName = newName;
                    }

                    if (!(string.IsNullOrEmpty(newShortDescription)))
                    {
                        securitySetting.ShortDescription = newShortDescription;
                    }

                    if (!(string.IsNullOrEmpty(newLongDescription)))
                    {
                        securitySetting.LongDescription = newLongDescription;
                    }
                    // Saves through the overload that takes the connection and transaction, so the
                    // row change commits or fails together with the XML rewrites above.
                    UpdateSecuritySettings(conn, securitySetting, true, trans);
                }
            });
        }

        /// <summary>
        /// For Users, Groups and Clients in turn, rewrites every row's security XML so that
        /// repeated child entries appear once, keeping the order of first occurrence. A NULL or
        /// empty column becomes an empty root element, and every row is written back even when
        /// nothing changed. Repeats are found by comparing full outer XML text, so &lt;A value="1"
        /// /&gt; and &lt;A value="0" /&gt; both survive. Malformed XML in any row throws from
        /// ParseSecuritySettingNames and ends the whole call.
        /// </summary>
        public override void CleanUpDuplicateSecuritySettings()
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Fill reads all rows into memory and closes its reader, so the per-row UPDATE
                // commands below can run on the same connection.
                SqlDataAdapter da = new SqlDataAdapter(new SqlCommand("SELECT UserID, SecurityXML FROM Users ", conn, trans));
                DataTable dt = new DataTable();

                da.Fill(dt);

                foreach (DataRow row in dt.Rows)
                {
                    if (row["SecurityXML"] != DBNull.Value)
                    {
                        // Example: <R><A value="1" /><A value="1" /><B value="0" /></R> yields the
                        // entries <A value="1" /> and <B value="0" />. The rebuilt column holds
                        // the fixed root wrapping those two entries. A root with no children
                        // yields the self-closing fixed root.
                        string secXml = Convert.ToString(row["SecurityXML"]);
                        ArrayList allsetting = new ArrayList();
                        allsetting = ParseSecuritySettingNames(secXml);
                        // The rebuilt root is always named ZALDETIASecurity, whatever the stored
                        // root was called. Attributes on the original root are not carried over.
                        secXml = "<ZALDETIASecurity />";
                        if (allsetting.Count > 0)
                        {
                            secXml = "<ZALDETIASecurity>";
                            foreach (string s in allsetting)
                            {
                                secXml += s;
                            }
                            secXml += "</ZALDETIASecurity>";
                        }
                        row["SecurityXML"] = secXml;
                    }
                    else
                    {
                        row["SecurityXML"] = "<ZALDETIASecurity />";
                    }

                    SqlCommand sqlCommand = new SqlCommand("UPDATE Users SET SecurityXML = @SecurityXML WHERE UserID = @UserID", conn, trans);
                    // The parameter is NVarChar when the I18N check reports it enabled for
                    // ConnectionString, otherwise Text, in both cases with size Int32.MaxValue.
                    // The check is repeated for every row.
                    sqlCommand.Parameters.Add(new SqlParameter(
                        "@SecurityXML",
                        ParadigmPlus.DetermineI18NStatus.I18NEnabled(ConnectionString) ? SqlDbType.NVarChar : SqlDbType.Text,
                        Int32.MaxValue
                        )).Value = Convert.ToString(row["SecurityXML"]);
                    sqlCommand.Parameters.Add(new SqlParameter("@UserID", SqlDbType.UniqueIdentifier)).Value = row["UserID"];
                    sqlCommand.ExecuteNonQuery();
                }

                #region  Security Settings for groups

                // Groups get the same rebuild as users, with the same fixed root name.
                SqlDataAdapter dag = new SqlDataAdapter(new SqlCommand("SELECT GroupID, GroupSecurityXML FROM Groups ", conn, trans));
                DataTable dag1 = new DataTable();

                dag.Fill(dag1);

                foreach (DataRow row in dag1.Rows)
                {
                    if (row["GroupSecurityXML"] != DBNull.Value)
                    {
                        string secXml = Convert.ToString(row["GroupSecurityXML"]);
                        ArrayList allsetting = new ArrayList();
                        allsetting = ParseSecuritySettingNames(secXml);
                        secXml = "<ZALDETIASecurity />";
                        if (allsetting.Count > 0)
                        {
                            secXml = "<ZALDETIASecurity>";
                            foreach (string s in allsetting)
                            {
                                secXml += s;
                            }
                            secXml += "</ZALDETIASecurity>";
                        }
                        row["GroupSecurityXML"] = secXml;
                    }
                    else
                    {
                        row["GroupSecurityXML"] = "<ZALDETIASecurity />";
                    }

                    SqlCommand sqlCommand = new SqlCommand("UPDATE Groups SET GroupSecurityXML = @GroupSecurityXML WHERE GroupID = @GroupID", conn, trans);
                    sqlCommand.Parameters.Add(new SqlParameter(
                        "@GroupSecurityXML",
                        ParadigmPlus.DetermineI18NStatus.I18NEnabled(ConnectionString) ? SqlDbType.NVarChar : SqlDbType.Text,
                        Int32.MaxValue
                        )).Value = Convert.ToString(row["GroupSecurityXML"]);
                    sqlCommand.Parameters.Add(new SqlParameter("@GroupID", SqlDbType.UniqueIdentifier)).Value = row["GroupID"];
                    sqlCommand.ExecuteNonQuery();
                }

                #endregion


                #region  Security Settings for Clientss

                // Clients get the same rebuild as users, with the same fixed root name.
                SqlDataAdapter dac = new SqlDataAdapter(new SqlCommand("SELECT ClientID, ClientSecurityXML FROM Clients ", conn, trans));
                DataTable dac1 = new DataTable();

                dac.Fill(dac1);

                foreach (DataRow row in dac1.Rows)
                {
                    if (row["ClientSecurityXML"] != DBNull.Value)
                    {
                        string secXml = Convert.ToString(row["ClientSecurityXML"]);
                        ArrayList allsetting = new ArrayList();
                        allsetting = ParseSecuritySettingNames(secXml);
                        secXml = "<ZALDETIASecurity />";
                        if (allsetting.Count > 0)
                        {
                            secXml = "<ZALDETIASecurity>";
                            foreach (string s in allsetting)
                            {
                                secXml += s;
                            }
                            secXml += "</ZALDETIASecurity>";
                        }
                        row["ClientSecurityXML"] = secXml;
                    }
                    else
                    {
                        row["ClientSecurityXML"] = "<ZALDETIASecurity />";
                    }

                    SqlCommand sqlCommand = new SqlCommand("UPDATE Clients SET ClientSecurityXML = @ClientSecurityXML WHERE ClientID = @ClientID", conn, trans);
                    sqlCommand.Parameters.Add(new SqlParameter(
                        "@ClientSecurityXML",
                        ParadigmPlus.DetermineI18NStatus.I18NEnabled(ConnectionString) ? SqlDbType.NVarChar : SqlDbType.Text,
                        Int32.MaxValue
                        )).Value = Convert.ToString(row["ClientSecurityXML"]);
                    sqlCommand.Parameters.Add(new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier)).Value = row["ClientID"];
                    sqlCommand.ExecuteNonQuery();
                }

                #endregion
            });
        }

        /// <summary>
        /// Returns the outer XML of each child node of the root in document order, dropping entries
        /// whose text exactly matches an earlier one. An empty string returns an empty list without
        /// parsing. Comments and text nodes under the root are children too, so they are kept as
        /// entries of their own. Contains scans the whole list, so the cost grows with the square
        /// of the entry count.
        /// </summary>
        private ArrayList ParseSecuritySettingNames(string xml)
        {
            ArrayList arr = new ArrayList();

            if (xml != string.Empty)
            {
                XmlDocument xdoc = new XmlDocument();
                xdoc.LoadXml(xml);

                foreach (XmlNode node in xdoc.DocumentElement)
                {
                    if (!arr.Contains(node.OuterXml))
                    {
                        arr.Add(node.OuterXml);
                    }
                }
            }

            return arr;
        }

        /// <summary>
        /// Runs the static overload with the connection and transaction supplied by m_oRetry.
        /// </summary>
        public override void UpdateEngineerFlagOnUsers(Guid GroupID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                UpdateEngineerFlagOnUsers(conn, GroupID, trans);
            });
        }

        /// <summary>
        /// Sets Users.Engineer for the members of one group from the group's own Engineer entry,
        /// with a user's explicit opposite entry taking precedence. Example: if the group holds
        /// &lt;Engineer value="1" /&gt;, its users get Engineer=1 unless their XML contains
        /// &lt;Engineer value="0" /&gt;. If the group lacks that text, its users get 0 unless their
        /// XML contains value 1.
        /// </summary>
        private static void UpdateEngineerFlagOnUsers(SqlConnection conn, Guid GroupID, SqlTransaction trans)
        {
            int rows;

            // LIKE tests exact text, so the entry matches only when written exactly as <Engineer
            // value="1" /> with a space before the slash; any other spelling counts as absent. The
            // count is 1 when the group exists and matches, and 0 otherwise.
            string strSQL = "SELECT Count(*) FROM Groups WHERE groupSecurityXML like '%<Engineer value=\"1\" />%' AND GroupId=@GroupID";
            using (SqlCommand command = new SqlCommand(strSQL, conn, trans))
            {
                command.CommandTimeout = CommandTimeOut;
                command.Parameters.AddWithValue("@GroupID", GroupID);
                rows = (int)command.ExecuteScalar();
            }

            // Users whose SecurityXML is NULL fail NOT LIKE in SQL, so both branches leave their
            // current flag unchanged.
            if (rows == 1)
            {
                // Setting Engineer Flag to True on All users whose security xml does not have Engineer flag = 0
                strSQL = "UPDATE Users SET Engineer=1 WHERE GroupId=@GroupID AND SecurityXML Not Like '%<Engineer value=\"0\" />%'";
            }
            else
            {
                // Setting Engineer Flag to False on all users whose security xml does not have Engineer flag = 1
                strSQL = "UPDATE Users SET Engineer=0 WHERE GroupId=@GroupID AND SecurityXML Not Like '%<Engineer value=\"1\" />%'";
            }

            using (SqlCommand command = new SqlCommand(strSQL, conn, trans))
            {
                command.Parameters.AddWithValue("@GroupID", GroupID);
                command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Replaces a group's permission mappings in one transaction. It deletes all
        /// GroupsToSecuritySettings rows for the group, saves each newSettings entry, inserts one
        /// mapping per checkedSettings entry and finally saves the group. Holding m_oLockObject
        /// serializes this with other code that locks the same object.
        /// </summary>
        public override void UpdateGroupSecurityAndSecurityPermissions(GroupSecuritys group, SecuritySettingsList newSettings, SecuritySettingsList checkedSettings)
        {
            Guid groupID = group.GroupID;

            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    // Deleting first means the inserts below rebuild the complete set, so a
                    // setting absent from checkedSettings ends up with no mapping for this group.
                    using (SqlCommand dcmd = new SqlCommand("Delete GroupsToSecuritySettings where GroupId=@GroupID", conn, trans))
                    {
                        dcmd.CommandTimeout = CommandTimeOut;
                        dcmd.Parameters.AddWithValue("@GroupID", groupID);
                        dcmd.ExecuteNonQuery();
                    }

                    // New settings are saved before the inserts, so a setting created here is
                    // written before any mapping that refers to its ID.
                    foreach (SecuritySettings setting in newSettings)
                    {
                        UpdateSecuritySettings(conn, setting, false, trans);
                    }

                    foreach (SecuritySettings setting in checkedSettings)
                    {
                        short permissionValue;
                        // A Value that does not parse as a 16-bit integer leaves permissionValue
                        // at 0. For example, "1" stores 1, while "abc" or "70000" store 0.
                        short.TryParse(setting.Value, out permissionValue);
                        using (SqlCommand icmd = new SqlCommand("Insert GroupsToSecuritySettings(GroupId,SecuritySettingID,GroupValue) Values(@GroupID,@SecuritySettingID,@GroupValue)", conn, trans))
                        {
                            icmd.CommandTimeout = CommandTimeOut;
                            icmd.Parameters.AddWithValue("@GroupID", groupID);
                            icmd.Parameters.AddWithValue("@SecuritySettingID", setting.SecuritySettingID);
                            icmd.Parameters.AddWithValue("@GroupValue", Convert.ToInt32(permissionValue));
                            icmd.ExecuteNonQuery();
                        }
                    }
                    // The group row is saved last, inside the same transaction as the mapping
                    // changes.
                    UpdateGroupSecuritys(conn, group, true, trans);
                });
            }
        }

        /// <summary>
        /// Returns true when a security setting named sName already exists. A non-empty
        /// SecuritySettingID excludes that setting, so keeping a setting's own current name is not
        /// reported. Guid.Empty compares against all settings, as for a new one. The query runs
        /// without a transaction.
        /// </summary>
        public override bool ValidateSecuritySettings(string sName, Guid SecuritySettingID)
        {
            bool bExists = false;
            string cmdText = string.Empty;

            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                cmdText = "SELECT Name FROM SecuritySettings WHERE Name = @Name";
                if (SecuritySettingID != Guid.Empty)
                {
                    cmdText += " and SecuritySettingID <> @SettingID";
                }

                using (SqlCommand comm = new SqlCommand(cmdText, conn))
                {
                    comm.Parameters.AddWithValue("@Name", sName);

                    if (SecuritySettingID != Guid.Empty)
                    {
                        comm.Parameters.AddWithValue("@SettingID", SecuritySettingID);
                    }

                    using (SqlDataReader dr = comm.ExecuteReader())
                    {
                        // One row is enough to prove the name is taken.
                        while (dr.Read())
                        {
                            bExists = true;
                            break;
                        }
                    }
                }

                return bExists;
            });
        }

        /// <summary>
        /// Returns true when any group has this name; whether case matters depends on the column's
        /// collation.
        /// </summary>
        public override bool ValidateGroups(string sName)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                bool bExists = false;
                using (SqlCommand comm = new SqlCommand("SELECT GroupName FROM Groups WHERE GroupName=@GroupName", conn))
                {
                    comm.Parameters.AddWithValue("@GroupName", sName);
                    using (SqlDataReader dr = comm.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            bExists = true;
                        }
                    }
                }
                return bExists;
            });
        }

        /// <summary>
        /// Collects, sorted by name, the groups sharing integrationID, excluding groupID unless it
        /// is Guid.Empty, and returns true if at least one was found. Example: if groups X and Y
        /// share ID "42" and groupID is X's, the result is true with ["Y"]. Names are gathered
        /// outside the delegate and handed to the out parameter after it returns.
        /// </summary>
        public override bool DuplicateGroupIntegrationID(Guid groupID, string integrationID, out List<String> duplicateGroupNames)
        {
            List<String> duplicateGroupNamesTemp = new List<String>();

            bool found = m_oRetry.ExecuteWithRetry((conn) =>
            {
                bool bExists = false;

                SqlCommand comm;

                if (groupID.Equals(Guid.Empty))
                {
                    comm = new SqlCommand("SELECT groupname from groups where integrationid = @IntegrationID order by groupname", conn);
                    comm.Parameters.AddWithValue("@IntegrationID", integrationID);
                }
                else
                {
                    comm = new SqlCommand("SELECT groupname from groups where integrationid = @integrationID and groupid <> @GroupID order by groupname", conn);
                    comm.Parameters.AddWithValue("@IntegrationID", integrationID);
                    comm.Parameters.AddWithValue("@GroupID", groupID);
                }
                using (SqlDataReader dr = comm.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        bExists = true;
                        duplicateGroupNamesTemp.Add(dr.GetString(0));
                    }
                }

                return bExists;
            });
            duplicateGroupNames = duplicateGroupNamesTemp;
            return found;
        }

        /// <summary>
        /// Returns QuoteHeaderComp and QuoteID for the given quote IDs, writing each ID into the
        /// SQL as quoted text. Starting from WHERE 1=0 lets the IN clause attach with OR, and an
        /// empty list returns an empty table that still has both columns. Example: IDs g1 and g2
        /// give "... WHERE 1=0 OR QuoteID IN ('g1','g2')".
        /// </summary>
        public override System.Data.DataTable GetAllQuote(List<Guid> QuoteID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    System.Data.DataTable dtt;

                    string sqlCmdString = null;
                    // The command is created without text and receives it once the query string is
                    // complete.
                    SqlCommand cmd = new SqlCommand(sqlCmdString, conn);
                    sqlCmdString = " Select QuoteHeaderComp, QuoteID From Quotes Where 1=0 ";

                    if (QuoteID.Count > 0)
                    {
                        sqlCmdString += " OR QuoteID IN ('" + QuoteID[0].ToString() + "'";

                        for (int i = 1; i < QuoteID.Count; i++)
                        {
                            sqlCmdString = sqlCmdString + ",'" + QuoteID[i].ToString() + "'";
                        }
                        sqlCmdString += ") ";
                    }

                    cmd.CommandText = sqlCmdString;
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    dtt = new System.Data.DataTable();
                    da.Fill(dtt);

                    return dtt;
                });
            }
        }

        /// <summary>
        /// Returns true when the client's PrepayStatus is non-zero, so 1 or -1 give true and 0
        /// gives false. An unknown client or a NULL value returns false. GetInt16 needs the column
        /// to hold a 16-bit integer.
        /// </summary>
        public override bool GetPrepayStatus(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                bool bStatus = false;

                using (SqlCommand command = new SqlCommand("select PrepayStatus from clients where clientid = @ClientID", conn))
                {
                    command.Parameters.AddWithValue("@ClientID", ClientID);
                    using (SqlDataReader dr = command.ExecuteReader())
                    {
                        if (dr.Read() && !(dr.IsDBNull(0)))
                        {
                            bStatus = Convert.ToBoolean(dr.GetInt16(0));
                        }
                    }
                }

                return bStatus;
            });
        }
        /// <summary>
        /// Sets a fixed 60 second timeout, which CreateCommand applies to every command it builds.
        /// </summary>
        protected void SetCommandTimeOut(ref SqlCommand oSqlCommand)
        {
            oSqlCommand.CommandTimeout = 60;
        }

        /// <summary>
        /// The Close helpers share one pattern: they dispose the object when it is present and set
        /// the caller's variable to null through ref. Calling one again, or with null, therefore
        /// does nothing.
        /// </summary>
        private void CloseCommand(ref SqlCommand oSqlCommand)
        {
            if ((oSqlCommand != null))
            {
                oSqlCommand.Dispose();
                oSqlCommand = null;
            }
        }

        private void CloseTransaction(ref SqlTransaction oSqlTransaction)
        {
            if ((oSqlTransaction != null))
            {
                oSqlTransaction.Dispose();
                oSqlTransaction = null;
            }
        }

        /// <summary>
        /// Commits without disposing or clearing the variable; releasing the transaction is left to
        /// CloseTransaction.
        /// </summary>
        private void TransactionCommit(ref SqlTransaction oSqlTransaction)
        {
            if ((oSqlTransaction != null))
            {
                oSqlTransaction.Commit();
            }
        }

        /// <summary>
        /// Rolls back without disposing or clearing the variable; a null transaction does nothing.
        /// </summary>
        private void TransactionRollback(ref SqlTransaction oSqlTransaction)
        {
            if ((oSqlTransaction != null))
            {
                oSqlTransaction.Rollback();
            }
        }

        /// <summary>
        /// Overwrites the caller's variable with a new transaction without looking at any
        /// transaction it already held.
        /// </summary>
        private void BeginTransaction(SqlConnection oSqlConnection, ref SqlTransaction oSqlTransaction)
        {
            oSqlTransaction = oSqlConnection.BeginTransaction();
        }

        /// <summary>
        /// Builds a command bound to the connection with a 60 second timeout, enlisting it in the
        /// transaction only when one is given. The caller still sets the text and parameters.
        /// </summary>
        private void CreateCommand(ref SqlCommand oSqlCommand, SqlConnection oSqlConnection, SqlTransaction oSqlTransaction)
        {
            oSqlCommand = new SqlCommand();
            SetCommandTimeOut(ref oSqlCommand);
            oSqlCommand.Connection = oSqlConnection;

            if ((oSqlTransaction != null))
            {
                oSqlCommand.Transaction = oSqlTransaction;
            }
        }

        private void CloseDataAdapter(ref SqlDataAdapter oSqlDataAdapter)
        {
            if ((oSqlDataAdapter != null))
            {
                oSqlDataAdapter.Dispose();
                oSqlDataAdapter = null;
            }
        }

        private void CloseCommandBuilder(ref SqlCommandBuilder oSqlCommandBuilder)
        {
            if ((oSqlCommandBuilder != null))
            {
                oSqlCommandBuilder.Dispose();
                oSqlCommandBuilder = null;
            }
        }

        /// <summary>
        /// Readers are closed rather than disposed, then cleared like the other objects.
        /// </summary>
        private void CloseDataReader(ref SqlDataReader oSqlDataReader)
        {
            if ((oSqlDataReader != null))
            {
                oSqlDataReader.Close();
                oSqlDataReader = null;
            }
        }

        private void CloseDataTable(ref DataTable oDataTable)
        {
            if ((oDataTable != null))
            {
                oDataTable.Dispose();
                oDataTable = null;
            }
        }

        private void CloseDataSet(ref DataSet oDataSet)
        {
            if ((oDataSet != null))
            {
                oDataSet.Dispose();
                oDataSet = null;
            }
        }

        /// <summary>
        /// Adds a typed parameter by name, then assigns its value through a lookup by the same
        /// name.
        /// </summary>
        private void CreateParams(SqlCommand Command, string PropertyName, System.Data.SqlDbType Type, object Value)
        {
            Command.Parameters.Add(PropertyName, Type);
            Command.Parameters[PropertyName].Value = Value;
        }

        #region Dictionary
        /// <summary>
        /// Updates the parent ID of the line item with the provided line item id.
        /// </summary>
        /// <param name="lineItemID">Id of the line item to update the parent</param>
        /// <param name="parentID">Id of the new parent</param>
        /// <remarks></remarks>
        private void UpdateLineItemParentID(Guid lineItemID, Guid parentID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Runs the stored procedure on the caller's connection and transaction, outside any
            // m_oRetry wrapper.
            using (SqlCommand command = new SqlCommand("dbo.UpdateLineItemParentID", pplusConn, trans))
            {
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@LineItemID", lineItemID);
                command.Parameters.AddWithValue("@ParentID", parentID);
                command.ExecuteNonQuery();
            }
        }
        #endregion

        /// <summary>
        /// Returns lineitemmasterid for the line item, or Guid.Empty when no row matches. A NULL
        /// stored value makes GetGuid throw.
        /// </summary>
        public override Guid GetLineItemMasterID(Guid lineItemID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                Guid lineItemMasterID = Guid.Empty;
                using (SqlCommand cmd = new SqlCommand("select lineitemmasterid from lineitems where lineitemid = @LineItemID", conn))
                {
                    SqlParameter param = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
                    param.Value = lineItemID;
                    cmd.Parameters.Add(param);
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            lineItemMasterID = dr.GetGuid(0);
                        }
                    }
                }
                return lineItemMasterID;
            });
        }

        #region LoadLineItem
        //ALL CHILD LINE ITEM RETRIEVAL IS VIA RECURSION REGARDLESS OF WHERE THE CALL ORIGINATED
        private ZALDETIA.CommonLibrary.Quotation.LineItemList LoadChildLineItems(
            Guid lineItemID,
            ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions quoteRowSchemaVersion,
            SqlConnection pplusConn,
            LineItemTables lineItemTablesInUse,
            LineLoadingOptions loadingOptions)
        {
            // Child IDs are gathered, and the reader closed, before any child is loaded, because
            // each LoadLineItem call receives this same connection. Children keep the order the
            // procedure returns them in, and no transaction is used.
            List<Guid> childLineItemIDs = new List<Guid>();
            using (SqlCommand command = new SqlCommand("dbo.LoadChildLineItems", pplusConn))
            {
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@LineItemID", lineItemID);
                using (SqlDataReader dr = command.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        childLineItemIDs.Add(dr.GetGuid(0));
                    }
                }
            }
            var childItems = new LineItemList();
            foreach (Guid childID in childLineItemIDs)
            {
                // Load the child and add it to the parent's child collection                
                clsLineItem oItem = LoadLineItem(childID,
                                                quoteRowSchemaVersion,
                                                pplusConn,
                                                lineItemTablesInUse,
                                                loadingOptions);
                childItems.Add(oItem);
            }
            return childItems;
        }
        #endregion

        #region ChildItems Recursion
        /// <summary>
        /// Returns the IDs of all descendants in depth-first pre-order, excluding lineItem itself.
        /// Example: if A has children B (with child D) and C, the result is [B, D, C]. A leaf
        /// yields an empty list.
        /// </summary>
        private List<Guid> ProcessChild(clsLineItem lineItem)
        {
            List<Guid> childLineItemIDs = new List<Guid>();
            foreach (clsLineItem child in lineItem.LineItems)
            {
                childLineItemIDs.Add(child.LineItemID);
                childLineItemIDs.AddRange(ProcessChild(child));
            }
            return childLineItemIDs;
        }
        #endregion
    }
}
