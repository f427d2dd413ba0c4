/*
 * Reads rating records and call-size grid settings from a database through the IDb interfaces,
 * with branches for OleDb and SQLite connections. The rating lookup first works out which table
 * layout to query and loads the identifier lookup tables into a mapping object. The caller holds
 * that object and passes it back by ref, so the probing and loading run only once. It then turns
 * each requested field into a parameterized WHERE condition, runs one SELECT, and converts the
 * rows into answer objects while deciding whether the matches are ambiguous. The three call-size
 * grid methods query only when the schema version is at least StandardSizeGrid, and otherwise
 * return an empty or false result.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.Text;
using Microsoft.Win32.SafeHandles;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using System.Globalization;
using System.Runtime.Caching;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Returns the answer rows that match the fields in dFields. It returns null when an input
        /// cannot be parsed or resolved, when a field names an output column, when no row matches,
        /// or when rows conflict and ReturnAmbiguousEntriesLimit is zero or less. It throws for a
        /// mapped column of an unrecognised form. Ambiguous reports whether differing rows were
        /// seen, and with a positive limit at most that many rows come back.
        /// NFRCRatingsDynamicColumns is filled on first use and is meant to be passed back on later
        /// calls.
        /// </summary>
        internal static List<NFRCAnswerValues> GetNFRCRatingsValuesFromDatabase(IDbConnection connection, Dictionary<NFRCFields, NFRCFieldInfo> dFields, ref NFRCRatingsDynamicTableColumnMappings NFRCRatingsDynamicColumns, bool RemoteMode, int ReturnAmbiguousEntriesLimit, out bool Ambiguous, int pkVersion)
        {
            // Set before any early return, as the out parameter requires.
            Ambiguous = false;
            List<NFRCAnswerValues> retval = null;
            // Each taken row fills this one answer object. Between rows it still holds the
            // previous row's outputs, and the ambiguity check compares the next row against them.
            NFRCAnswerValues values = new NFRCAnswerValues();
            // A limit of zero or below means an ambiguous result is rejected outright with null,
            // instead of being returned in part.
            bool ReturnLimitedAmbiguousEntries = ReturnAmbiguousEntriesLimit > 0;
            // The table layout is resolved only when the caller has none cached. Because the
            // parameter is by ref, the resolved mappings stay with the caller for later calls.
            if (NFRCRatingsDynamicColumns == null)
            {
                // OleDb connections skip the table probing and use the parameterless mappings.
                if (connection is System.Data.OleDb.OleDbConnection)
                {
                    NFRCRatingsDynamicColumns = new NFRCRatingsDynamicTableColumnMappings();
                }
                else
                {
                    // In local mode an existing release table is used even if it is empty. In
                    // remote mode a negative pkVersion selects the staging table and any other
                    // version selects the release table, each only when it exists and holds rows.
                    // Otherwise the parameterless mappings are used. For example, remote mode with
                    // pkVersion -1 and an empty staging table falls through to the default even
                    // when the release table has data.
                    bool beUseRelease = RemoteMode && pkVersion < 0;
                    bool releaseTableExists = DoesTableExist(connection, "dbo", "NFRCRatingsRelease");
                    bool releaseTableHasData = false;
                    bool stagingTableExists = false;
                    bool stagingTableHasData = false;
                    // Row checks run only on tables that exist, so a missing table is never
                    // queried.
                    if (releaseTableExists)
                    {
                        releaseTableHasData = TableHasData(connection, "dbo", "NFRCRatingsRelease");
                    }
                    stagingTableExists = DoesTableExist(connection, "dbo", "NFRCRatingsStaging");
                    if (stagingTableExists)
                    {
                        stagingTableHasData = TableHasData(connection, "dbo", "NFRCRatingsStaging");
                    }


                    if (!RemoteMode && releaseTableExists)
                    {
                        NFRCRatingsDynamicColumns = new NFRCRatingsDynamicTableColumnMappings(DataAccessStatic.GetTableColumns(connection, "dbo", "NFRCRatingsRelease"), NFRCRatingsTableTypes.NFRCRatingsRelease);
                    }
                    else if (beUseRelease && stagingTableExists && stagingTableHasData)
                    {
                        NFRCRatingsDynamicColumns = new NFRCRatingsDynamicTableColumnMappings(DataAccessStatic.GetTableColumns(connection, "dbo", "NFRCRatingsStaging"), NFRCRatingsTableTypes.NFRCRatingsStaging);
                    }
                    else if (!beUseRelease && releaseTableExists && releaseTableHasData)
                    {
                        NFRCRatingsDynamicColumns = new NFRCRatingsDynamicTableColumnMappings(DataAccessStatic.GetTableColumns(connection, "dbo", "NFRCRatingsRelease"), NFRCRatingsTableTypes.NFRCRatingsRelease);
                    }
                    else
                    {
                        // Local mode also ends here when no release table exists. In that case
                        // beUseRelease is false and the release-table check fails.
                        NFRCRatingsDynamicColumns = new NFRCRatingsDynamicTableColumnMappings();
                    }
                }

                // Only the release and staging layouts store manufacturer identifiers and IA codes
                // as integer IDs, so only they need these two lookups. Both directions are kept so
                // that an input can name a value either by its text or by its ID.
                if (NFRCRatingsDynamicColumns.NFRCRatingsTableType == NFRCRatingsTableTypes.NFRCRatingsRelease || NFRCRatingsDynamicColumns.NFRCRatingsTableType ==
                    NFRCRatingsTableTypes.NFRCRatingsStaging)
                {
                    NFRCRatingsDynamicColumns.CPDManufacturerIdentifierMapping = new Dictionary<string, int>();
                    NFRCRatingsDynamicColumns.CPDManufacturerIdentifierReverseMapping = new Dictionary<int, string>();
                    const string CPDManufacturerIdentifierQuery = "SELECT CPDManufacturerIdentifier,ID FROM NFRCRatingsUniqueCPDManufacturerIdentifier";
                    using (IDbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = CPDManufacturerIdentifierQuery;
                        using (IDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                string spdnCPDManufacturerIdentifier = reader[0].ToString();
                                int nCPDManufacturerIdentifierID = Convert.ToInt32(reader[1]);
                                // Assigning through the indexer means a repeated text or ID in the
                                // lookup table overwrites the earlier entry instead of throwing.
                                NFRCRatingsDynamicColumns.CPDManufacturerIdentifierMapping[spdnCPDManufacturerIdentifier] = nCPDManufacturerIdentifierID;
                                NFRCRatingsDynamicColumns.CPDManufacturerIdentifierReverseMapping[nCPDManufacturerIdentifierID] = spdnCPDManufacturerIdentifier;
                            }
                        }
                    }

                    NFRCRatingsDynamicColumns.CPDIACodeMapping = new Dictionary<string, int>();
                    NFRCRatingsDynamicColumns.CPDIACodeReverseMapping = new Dictionary<int, string>();
                    const string CPDIACodeQuery = "SELECT CPDIACode,ID FROM NFRCRatingsUniqueCPDIACode";
                    using (IDbCommand command = connection.CreateCommand())
                    {
                        command.CommandText = CPDIACodeQuery;
                        using (IDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                string spdnCPDIACode = reader[0].ToString();
                                int nCPDIACodeID = Convert.ToInt32(reader[1]);
                                NFRCRatingsDynamicColumns.CPDIACodeMapping[spdnCPDIACode] = nCPDIACodeID;
                                NFRCRatingsDynamicColumns.CPDIACodeReverseMapping[nCPDIACodeID] = spdnCPDIACode;
                            }
                        }
                    }
                }
            }

            // Any layout other than the flat NFRCRatings table is treated as normalized. Its
            // filters go against integer-coded columns under the alias NR.
            NFRCRatingsTableTypes nfrcTableType = NFRCRatingsDynamicColumns.NFRCRatingsTableType;
            bool IsNormalized = nfrcTableType != NFRCRatingsTableTypes.NFRCRatings;

            StringBuilder select = new StringBuilder();
            List<string> whereparams = new List<string>();
            List<string> fromtables = new List<string>();
            // These record what the inputs have already fixed: the manufacturer identifier and the
            // IA code, each as text and as an ID. Whatever is still unknown after the field loop
            // is selected from joined lookup tables instead.
            bool NeedCPDMI = false, NeedCPDIAC = false, NeedCPDMIID = false, NeedCPDIACID = false;
            string cpdnCPDManufactuerIdentifier = string.Empty;
            string cpdnCPDIACode = string.Empty;
            int nCPDManufacturerIdentifier = 0;
            int nCPDIACode = 0;

            // One command collects every parameter while the loop builds the filter text, so the
            // parameters and the WHERE fragments stay in step.
            using (IDbCommand comm = connection.CreateCommand())
            {
                if (IsNormalized)
                {
                    // The enum name of the table type doubles as the table name.
                    string tablename = nfrcTableType.ToString();
                    fromtables.Add("FROM " + tablename + " NR");

                    foreach (KeyValuePair<NFRCFields, NFRCFieldInfo> kvp in dFields)
                    {
                        NFRCFields field = kvp.Key;
                        NFRCFieldInfo info = kvp.Value;
                        string ID = info.ID;
                        int IDint = 0;
                        // A non-empty ID that is not an integer rejects the whole request. An
                        // empty ID leaves IDint at 0, which the later cases treat as no ID given.
                        if (!string.IsNullOrEmpty(ID) && !int.TryParse(ID, out IDint)) return null;
                        string value = info.Value;
                        switch (field)
                        {
                            case NFRCFields.CPDNumber:
                                #region Parse CPDNumber
                                string[] CPDField = value.Split('-');
                                if (CPDField.Length < 4 || CPDField.Length > 5) return null;

                                int nCPDProductLineNumber;
                                if (!int.TryParse(CPDField[2], out nCPDProductLineNumber)) return null;
                                int nCPDProductNumber;
                                if (!int.TryParse(CPDField[3], out nCPDProductNumber)) return null;
                                int nCPDProductIndex = 0;
                                // The index part is optional: with four parts it stays 0, and a
                                // fifth part must be an integer.
                                if (CPDField.Length == 5 && !int.TryParse(CPDField[4], out nCPDProductIndex)) return null;

                                string MI = CPDField[0];
                                // The first CPD-related field to supply a manufacturer identifier
                                // sets it. A later field with different text, compared ordinally
                                // and case-sensitively, rejects the request, so conflicting inputs
                                // never reach the query.
                                if (string.IsNullOrEmpty(cpdnCPDManufactuerIdentifier)) cpdnCPDManufactuerIdentifier = MI;
                                else if (!string.Equals(MI, cpdnCPDManufactuerIdentifier)) return null;
                                // The text must exist in the lookup loaded earlier, because
                                // otherwise there is no ID to filter on and the request is
                                // rejected.
                                if (!NFRCRatingsDynamicColumns.CPDManufacturerIdentifierMapping.TryGetValue(cpdnCPDManufactuerIdentifier, out nCPDManufacturerIdentifier)) return null;
                                string AC = CPDField[1];
                                if (string.IsNullOrEmpty(cpdnCPDIACode)) cpdnCPDIACode = AC;
                                else if (!string.Equals(AC, cpdnCPDIACode)) return null;
                                if (!NFRCRatingsDynamicColumns.CPDIACodeMapping.TryGetValue(cpdnCPDIACode, out nCPDIACode)) return null;


                                // These parameter names carry a CPDNumber prefix so they cannot
                                // collide with the parameters added for the separate CPD part
                                // fields in the same command.
                                var CPDMIParameter = comm.CreateParameter();
                                CPDMIParameter.ParameterName = "@CPDNumberCPDManufacturerIdentifierID";
                                CPDMIParameter.Value = nCPDManufacturerIdentifier;
                                comm.Parameters.Add(CPDMIParameter);
                                var CPDIACodeParameter = comm.CreateParameter();
                                CPDIACodeParameter.ParameterName = "@CPDNumberCPDIACodeID";
                                CPDIACodeParameter.Value = nCPDIACode;
                                comm.Parameters.Add(CPDIACodeParameter);
                                var productlineparameter = comm.CreateParameter();
                                productlineparameter.ParameterName = "@CPDNumberCPDProductLineNumber";
                                productlineparameter.Value = nCPDProductLineNumber;
                                comm.Parameters.Add(productlineparameter);
                                var productnumberparameter = comm.CreateParameter();
                                productnumberparameter.ParameterName = "@CPDNumberCPDProductNumber";
                                productnumberparameter.Value = nCPDProductNumber;
                                comm.Parameters.Add(productnumberparameter);
                                var productindexparameter = comm.CreateParameter();
                                productindexparameter.ParameterName = "@CPDNumberCPDProductIndex";
                                productindexparameter.Value = nCPDProductIndex;
                                comm.Parameters.Add(productindexparameter);

                                // All five parts must match, so this condition pins down one CPD,
                                // though several rows may still share it.
                                whereparams.Add("(NR.CPDManufacturerIdentifierID = @CPDNumberCPDManufacturerIdentifierID AND NR.CPDIACodeID = @CPDNumberCPDIACodeID AND NR.CPDProductLineNumber = @CPDNumberCPDProductLineNumber AND NR.CPDProductNumber = @CPDNumberCPDProductNumber AND NR.CPDProductIndex = @CPDNumberCPDProductIndex)");
                                #endregion
                                break;
                            case NFRCFields.CPDProductLine:
                                #region Parse CPDProductLine
                                // The product line form is MI-AC-line with exactly three parts.
                                // Only the line is matched, so every product in that line
                                // qualifies.
                                string[] CPDProductLineField = value.Split('-');
                                if (CPDProductLineField.Length != 3) return null;

                                int nPLCPDProductLineNumber;
                                if (!int.TryParse(CPDProductLineField[2], out nPLCPDProductLineNumber)) return null;

                                string PLMI = CPDProductLineField[0];
                                if (string.IsNullOrEmpty(cpdnCPDManufactuerIdentifier)) cpdnCPDManufactuerIdentifier = PLMI;
                                else if (!string.Equals(PLMI, cpdnCPDManufactuerIdentifier)) return null;
                                if (!NFRCRatingsDynamicColumns.CPDManufacturerIdentifierMapping.TryGetValue(cpdnCPDManufactuerIdentifier, out nCPDManufacturerIdentifier)) return null;
                                string PLAC = CPDProductLineField[1];
                                if (string.IsNullOrEmpty(cpdnCPDIACode)) cpdnCPDIACode = PLAC;
                                else if (!string.Equals(PLAC, cpdnCPDIACode)) return null;
                                if (!NFRCRatingsDynamicColumns.CPDIACodeMapping.TryGetValue(cpdnCPDIACode, out nCPDIACode)) return null;


                                var PLCPDMIParameter = comm.CreateParameter();
                                PLCPDMIParameter.ParameterName = "@CPDProductLineCPDManufacturerIdentifierID";
                                PLCPDMIParameter.Value = nCPDManufacturerIdentifier;
                                comm.Parameters.Add(PLCPDMIParameter);
                                var PLCPDIACodeParameter = comm.CreateParameter();
                                PLCPDIACodeParameter.ParameterName = "@CPDProductLineCPDIACodeID";
                                PLCPDIACodeParameter.Value = nCPDIACode;
                                comm.Parameters.Add(PLCPDIACodeParameter);
                                var PLproductlineparameter = comm.CreateParameter();
                                PLproductlineparameter.ParameterName = "@CPDProductLineCPDProductLineNumber";
                                PLproductlineparameter.Value = nPLCPDProductLineNumber;
                                comm.Parameters.Add(PLproductlineparameter);

                                whereparams.Add("(NR.CPDManufacturerIdentifierID = @CPDProductLineCPDManufacturerIdentifierID AND NR.CPDIACodeID = @CPDProductLineCPDIACodeID AND NR.CPDProductLineNumber = @CPDProductLineCPDProductLineNumber)");
                                #endregion
                                break;
                            case NFRCFields.CPDManufacturerIdentifier:
                                #region Parse CPDManufacturerIdentifier
                                string getCPDManufactuerIdentifier;

                                // A positive ID takes precedence over the text and is used
                                // directly. The reverse lookup then only supplies the text, which
                                // is needed for the agreement check and for the CPD string built
                                // from each row.
                                if (IDint > 0)
                                {
                                    nCPDManufacturerIdentifier = IDint;
                                    if (!NFRCRatingsDynamicColumns.CPDManufacturerIdentifierReverseMapping.TryGetValue(IDint, out getCPDManufactuerIdentifier))
                                        return null;
                                }
                                else
                                {
                                    if (!NFRCRatingsDynamicColumns.CPDManufacturerIdentifierMapping.TryGetValue(value, out nCPDManufacturerIdentifier))
                                        return null;
                                    getCPDManufactuerIdentifier = value;
                                }

                                // Text obtained here goes through the same set-once agreement
                                // check as the CPD number fields.
                                if (string.IsNullOrEmpty(cpdnCPDManufactuerIdentifier)) cpdnCPDManufactuerIdentifier = getCPDManufactuerIdentifier;
                                else if (!string.Equals(cpdnCPDManufactuerIdentifier, getCPDManufactuerIdentifier)) return null;

                                var CPDManufacturerIdentifierParameter = comm.CreateParameter();
                                CPDManufacturerIdentifierParameter.ParameterName = "@CPDManufacturerIdentifierID";
                                CPDManufacturerIdentifierParameter.Value = nCPDManufacturerIdentifier;
                                comm.Parameters.Add(CPDManufacturerIdentifierParameter);


                                whereparams.Add("(NR.CPDManufacturerIdentifierID = @CPDManufacturerIdentifierID)");
                                #endregion
                                break;
                            case NFRCFields.CPDIACode:
                               #region Parse CPDIACode
                                string getCPDIACode;
                                // Handles the IA code the same way as the manufacturer identifier:
                                // a positive ID first, otherwise a text lookup, then the agreement
                                // check.
                                if (IDint > 0)
                                {
                                    nCPDIACode = IDint;
                                    if (!NFRCRatingsDynamicColumns.CPDIACodeReverseMapping.TryGetValue(IDint, out getCPDIACode))
                                        return null;
                                }
                                else
                                {
                                    if (!NFRCRatingsDynamicColumns.CPDIACodeMapping.TryGetValue(value, out nCPDIACode))
                                        return null;
                                    getCPDIACode = value;
                                }

                                if (string.IsNullOrEmpty(cpdnCPDIACode)) cpdnCPDIACode = getCPDIACode;
                                else if (!string.Equals(cpdnCPDIACode, getCPDIACode)) return null; 
                                
                                var CPDIACodeParameter2 = comm.CreateParameter();
                                CPDIACodeParameter2.ParameterName = "@CPDIACodeID";
                                CPDIACodeParameter2.Value = nCPDIACode;
                                comm.Parameters.Add(CPDIACodeParameter2);


                                whereparams.Add("(NR.CPDIACodeID = @CPDIACodeID)");
                                #endregion
                                break;
                            case NFRCFields.CPDProductLineNumber:
                                #region Parse CPDProductLineNumber
                                int nIPLCPDProductLineNumber;
                                // Bare numeric parts each filter one column and leave the
                                // manufacturer and IA code state untouched. Text that does not
                                // parse rejects the request.
                                if (!int.TryParse(value, out nIPLCPDProductLineNumber)) return null;


                                var IPLproductlineparameter = comm.CreateParameter();
                                IPLproductlineparameter.ParameterName = "@CPDProductLineNumber";
                                IPLproductlineparameter.Value = nIPLCPDProductLineNumber;
                                comm.Parameters.Add(IPLproductlineparameter);

                                whereparams.Add("(NR.CPDProductLineNumber = @CPDProductLineNumber)");
                                #endregion
                                break;
                            case NFRCFields.CPDProductNumber:
                                #region Parse CPDProductNumber
                                int nIPCPDProductNumber;
                                if (!int.TryParse(value, out nIPCPDProductNumber)) return null;


                                var IPproductlineparameter = comm.CreateParameter();
                                IPproductlineparameter.ParameterName = "@CPDProductNumber";
                                IPproductlineparameter.Value = nIPCPDProductNumber;
                                comm.Parameters.Add(IPproductlineparameter);

                                whereparams.Add("(NR.CPDProductNumber = @CPDProductNumber)");
                                #endregion
                                break;
                            case NFRCFields.CPDProductIndex:
                                #region Parse CPDProductIndex
                                int nCPDPI;
                                if (!int.TryParse(value, out nCPDPI)) return null;

                                var IPIproductlineparameter = comm.CreateParameter();
                                IPIproductlineparameter.ParameterName = "@CPDProductIndex";
                                IPIproductlineparameter.Value = nCPDPI;
                                comm.Parameters.Add(IPIproductlineparameter);

                                whereparams.Add("(NR.CPDProductIndex = @CPDProductIndex)");
                                #endregion
                                break;
                            case NFRCFields.GRPID:
                                #region Parse GRPID
                                int nGRPID;
                                if (!int.TryParse(value, out nGRPID)) return null;

                                var GRPIDParameter = comm.CreateParameter();
                                GRPIDParameter.ParameterName = "@GRPID";
                                GRPIDParameter.Value = nGRPID;
                                comm.Parameters.Add(GRPIDParameter);

                                whereparams.Add("(NR.GRPID = @GRPID)");
                                #endregion
                                break;
                            // Any other field is resolved through the column-name mapping, and the
                            // prefix or suffix of the column name decides how its value is
                            // matched. A field with no mapped column is ignored when it carries
                            // neither value nor ID, and rejects the request otherwise.
                            default:
                                string fieldName;
                                if (NFRCRatingsDynamicColumns.TypeToNameMapping.TryGetValue(field, out fieldName))
                                {
                                    // Output columns cannot be used as filters, so asking for one
                                    // rejects the request. A field with both ID and value null
                                    // matches rows where that column is NULL.
                                    if (fieldName.StartsWith("OUTPUT")) return null;
                                    else if (ID == null && value == null)
                                    {
                                        whereparams.Add("(NR." + fieldName + " IS NULL)");
                                    }
                                    else if (fieldName.EndsWith("DEC"))
                                    {
                                        // DEC columns hold values scaled by 100000000 and stored
                                        // as integers. For example, "0.35" is parsed with the
                                        // invariant culture, becomes 35000000 and is compared
                                        // exactly. A product too large for a long makes Convert
                                        // throw, and the request is then rejected.
                                        decimal DecimalValue;
                                        if (decimal.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out DecimalValue))
                                        {
                                            var decParam = comm.CreateParameter();
                                            decParam.ParameterName = "@" + fieldName;
                                            long lVal;
                                            try { lVal = Convert.ToInt64(DecimalValue * 100000000); }
                                            catch { return null; }
                                            decParam.Value = lVal;
                                            comm.Parameters.Add(decParam);
                                            whereparams.Add("(NR." + fieldName + " = @" + fieldName + ")");
                                        }
                                        else return null;
                                    }
                                    else if (fieldName.EndsWith("ID"))
                                    {
                                        // An ID column is compared directly when a positive ID was
                                        // given. Otherwise its text value is matched through a
                                        // joined lookup table.
                                        if (IDint > 0)
                                        {
                                            var ptypeParam = comm.CreateParameter();
                                            ptypeParam.ParameterName = "@" + fieldName;
                                            ptypeParam.Value = IDint;
                                            comm.Parameters.Add(ptypeParam);
                                            whereparams.Add("(NR." + fieldName + " = @" + fieldName + ")");
                                        }
                                        else
                                        {
                                            // The lookup table name drops the trailing ID and,
                                            // unless the column starts with EXTRACODE, any
                                            // trailing digits, so numbered columns share one
                                            // table. For example, column "ABC2ID" gives
                                            // fieldNameNoId "ABC2", joins NFRCRatingsUniqueABC
                                            // under the alias UnqABC2, and compares UnqABC2.ABC
                                            // with @ABC2. The per-column alias keeps two numbered
                                            // columns from clashing.
                                            string fieldNameNoId = fieldName.Substring(0, fieldName.Length - 2);
                                            string UniqueValueColumnname = fieldNameNoId;
                                            if (!UniqueValueColumnname.StartsWith("EXTRACODE"))
                                            {
                                                while (char.IsDigit(UniqueValueColumnname[UniqueValueColumnname.Length - 1]))
                                                {
                                                    UniqueValueColumnname = UniqueValueColumnname.Substring(0, UniqueValueColumnname.Length - 1);
                                                }
                                            }
                                            string UniqueValuesTablename = "Unq" + fieldNameNoId;
                                            fromtables.Add("INNER JOIN NFRCRatingsUnique" + UniqueValueColumnname + " " + UniqueValuesTablename + " ON NR." + fieldName + " = " + UniqueValuesTablename + ".ID");
                                            var ptypeParam = comm.CreateParameter();
                                            ptypeParam.ParameterName = "@" + fieldNameNoId;
                                            ptypeParam.Value = value;
                                            comm.Parameters.Add(ptypeParam);
                                            whereparams.Add("(" + UniqueValuesTablename + "." + UniqueValueColumnname + " = @" + fieldNameNoId + ")");
                                        }
                                    }
                                    else if (fieldName.StartsWith("PANE") && fieldName.Length == 5)
                                    {
                                        // Only five-character PANE columns are integer filters.
                                        // Any other mapped column shape ends in an exception
                                        // instead of an unknown condition.
                                        int nValue;
                                        if (!int.TryParse(value, out nValue)) return null;

                                        var paneParam = comm.CreateParameter();
                                        paneParam.ParameterName = "@" + fieldName;
                                        paneParam.Value = nValue;
                                        comm.Parameters.Add(paneParam);
                                        whereparams.Add("(NR." + fieldName + " = @" + fieldName + ")");
                                    }
                                    else
                                        throw new Exception("Invalid NFRC column");
                                }
                                else if (value != null || ID != null)
                                    return null;
                                break;
                        }
                    }
                    // Text the request did not supply must be read from the lookup tables, and an
                    // ID still at zero means none was resolved. For example, a request with only
                    // GRPID needs all four, so both joins are added and both texts and both IDs
                    // are selected.
                    NeedCPDMI = string.IsNullOrEmpty(cpdnCPDManufactuerIdentifier);
                    NeedCPDMIID = nCPDManufacturerIdentifier <= 0;
                    NeedCPDIAC = string.IsNullOrEmpty(cpdnCPDIACode);
                    NeedCPDIACID = nCPDIACode <= 0;

                    // One join provides both the text and the ID, so it is added when either one
                    // is missing.
                    if (NeedCPDMI || NeedCPDMIID) fromtables.Add("INNER JOIN NFRCRatingsUniqueCPDManufacturerIdentifier CPDMI ON NR.CPDManufacturerIdentifierID = CPDMI.ID");
                    if (NeedCPDIAC || NeedCPDIACID) fromtables.Add("INNER JOIN NFRCRatingsUniqueCPDIACode CPDIAC ON NR.CPDIACodeID = CPDIAC.ID");
                }
                else
                {
                    // The flat table stores readable values directly, so each field becomes a
                    // plain column comparison with no joins.
                    fromtables.Add("FROM NFRCRatings");

                    foreach (KeyValuePair<NFRCFields, NFRCFieldInfo> dfield in dFields)
                    {
                        NFRCFields field = dfield.Key;
                        NFRCFieldInfo info = dfield.Value;
                        // Relies on the enum's numeric order: the 18 values starting at
                        // CPDManufacturerIdentifier are skipped, so they are never used as filters
                        // against this table.
                        if (field >= NFRCFields.CPDManufacturerIdentifier && field <= NFRCFields.CPDManufacturerIdentifier + 17) continue;

                        // The enum name serves as both the column name and the parameter name, and
                        // the raw text value is passed without conversion.
                        string fieldname = field.ToString();
                        whereparams.Add("(" + fieldname + " = @" + fieldname + ")");

                        var param = comm.CreateParameter();
                        param.ParameterName = fieldname;
                        param.Value = info.Value;
                        comm.Parameters.Add(param);
                    }
                }

                if (IsNormalized)
                {
                    // The column order here fixes the reader indexes used below: optional MI text,
                    // optional IA code text, line, product, index, GRPID, the four outputs,
                    // optional extra fields, then the optional MI ID and IA code ID. Any change
                    // here must be matched in the row loop.
                    StringBuilder sb = new StringBuilder();
                    sb.Append("SELECT ");
                    if (NeedCPDMI) sb.Append("CPDMI.CPDManufacturerIdentifier,");
                    if (NeedCPDIAC) sb.Append("CPDIAC.CPDIACode,");
                    sb.Append("NR.CPDProductLineNumber,NR.CPDProductNumber,NR.CPDProductIndex,NR.GRPID,NR.OutputUFactorDec,NR.OutputCR,NR.OutputSHGCDec,NR.OutputVTDec");
                    // Extra fields are selected only when the layout maps them, and the row loop
                    // checks the same condition before reading them.
                    if (NFRCRatingsDynamicColumns.TypeToNameMapping.ContainsKey(NFRCFields.ExtraFields))
                        sb.Append(",NR.OutputExtraFields");
                    // AppendLine only adds line breaks, which SQL treats as whitespace.
                    if (NeedCPDMIID) sb.AppendLine(",CPDMI.ID");
                    if (NeedCPDIACID) sb.AppendLine(",CPDIAC.ID");
                    select = sb;
                }
                else select.Append("SELECT UFactor, CR, SHGC, VT, ExtraFields, CPDNumber");

                // FROM and JOIN fragments are joined with spaces and all conditions with AND. With
                // no conditions, the query returns every row of the table.
                string query = select.ToString() + " " + string.Join(" ", fromtables.ToArray());
                if (whereparams.Count > 0) query += " WHERE " + string.Join(" AND ", whereparams.ToArray());
                comm.CommandText = query;
                // resultcount numbers the rows from 1, and firstcpd remembers the first row's CPD
                // for the ambiguity test.
                int resultcount = 0;
                string firstcpd = string.Empty;
                Ambiguous = false;
                using (IDataReader reader = comm.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        resultcount++;
                        if (IsNormalized)
                        {
                            int indx = 0;
                            // Read from the row and uppercased when the input did not fix them.
                            // Otherwise the request's own text is reused as given.
                            if (NeedCPDMI) cpdnCPDManufactuerIdentifier = reader[indx++].ToString().ToUpper();
                            if (NeedCPDIAC) cpdnCPDIACode = reader[indx++].ToString().ToUpper();
                            int nrowCPDProductLineNumber = Convert.ToInt32(reader[indx++]);
                            int nrowCPDProductNumber = Convert.ToInt32(reader[indx++]);
                            string strrowCPDProductNumber = nrowCPDProductNumber.ToString().PadLeft(5, '0');
                            StringBuilder cpd = new StringBuilder();
                            cpd.Append(cpdnCPDManufactuerIdentifier);
                            cpd.Append("-");
                            cpd.Append(cpdnCPDIACode);
                            cpd.Append("-");
                            cpd.Append(nrowCPDProductLineNumber);
                            cpd.Append("-");
                            cpd.Append(strrowCPDProductNumber);
                            int nrowCPDProductIndex = Convert.ToInt32(reader[indx++]);
                            if (nrowCPDProductIndex > 0)
                            {
                                cpd.Append("-");
                                cpd.Append(nrowCPDProductIndex.ToString().PadLeft(5, '0'));
                            }
                            string cpdstring = cpd.ToString();
                            int rowGRPID = Convert.ToInt32(reader[indx++]);
                            bool get = false, limit = false, ambig = false;

                            #region Sort results
                            // The first row is always taken. A later row whose CPD differs from
                            // the first marks the result ambiguous. From then on, with a limit,
                            // rows are taken up to the limit and reading stops there; without a
                            // limit the call returns null. For example, with limit 3 and CPDs A,
                            // B, C, D, rows 1 to 3 are taken and the method returns right after
                            // row 3.
                            if (resultcount == 1)
                            {
                                get = true;
                                retval = new List<NFRCAnswerValues>();
                                firstcpd = cpdstring;
                            }
                            else
                            {
                                // Once set, Ambiguous stays true, so later rows that repeat the
                                // first CPD still count toward the limit.
                                if (!Ambiguous)
                                    Ambiguous = !firstcpd.Equals(cpdstring);

                                if (Ambiguous)
                                {
                                    if (ReturnLimitedAmbiguousEntries)
                                    {
                                        get = resultcount <= ReturnAmbiguousEntriesLimit;
                                        limit = resultcount == ReturnAmbiguousEntriesLimit;
                                    }
                                    else
                                        return null;
                                }
                                else //if not ambiguous, take all results.
                                {
                                    // All rows so far share one CPD, so each is taken, but their
                                    // outputs must also agree. Setting ambig makes the check below
                                    // compare them.
                                    get = true;
                                    ambig = true; //Checking for ambiguity from here on out, since we have not broken WHERE clause matching the same answer across all rows, although CPDs may be the same
                                }
                            }
                            #endregion
                            if (get)
                            {
                                // Outputs are read only for taken rows, and a NULL becomes -1.
                                // U-factor, SHGC and VT are divided by 100000000, so a stored
                                // 35000000 yields 0.35, while CR is used unscaled.
                                object oVal = reader[indx++];
                                float newUFactor = oVal == DBNull.Value ? -1 : Convert.ToSingle(oVal) / 100000000;
                                oVal = reader[indx++];
                                float newCR = oVal == DBNull.Value ? -1 : Convert.ToSingle(oVal);
                                oVal = reader[indx++];
                                float newSHGC = oVal == DBNull.Value ? -1 : Convert.ToSingle(oVal) / 100000000;
                                oVal = reader[indx++];
                                float newVT = oVal == DBNull.Value ? -1 : Convert.ToSingle(oVal) / 100000000;
                                string newEF = string.Empty;
                                if (NFRCRatingsDynamicColumns.TypeToNameMapping.ContainsKey(NFRCFields.ExtraFields))
                                {
                                    oVal = reader[indx++];
                                    if (oVal != DBNull.Value)
                                        newEF = oVal.ToString();
                                }

                                #region Check for ambiguity
                                if (ambig)
                                {
                                    // A row with the same CPD but any differing output counts as
                                    // ambiguous. Without a limit the call returns null. With a
                                    // limit, a row past it trims the list to exactly the limit and
                                    // returns it, and a row at the limit ends reading once it has
                                    // been added.
                                    if (newUFactor != values.UFactor || newCR != values.CR || newSHGC != values.SHGC || newVT != values.VT || !string.Equals(newEF, values.extraFields)) //consider ambiguous if not all output values equal
                                    {
                                        Ambiguous = true;
                                        if (!ReturnLimitedAmbiguousEntries) return null;
                                        else
                                        {
                                            if (resultcount > ReturnAmbiguousEntriesLimit)
                                            {
                                                if (retval.Count > ReturnAmbiguousEntriesLimit)
                                                {
                                                    List<NFRCAnswerValues> fewerRetVal = new List<NFRCAnswerValues>();
                                                    for (int i = 0; i < ReturnAmbiguousEntriesLimit; i++)
                                                        fewerRetVal.Add(retval[i]);
                                                    retval = fewerRetVal;
                                                }
                                                return retval;
                                            }
                                            else if (resultcount == ReturnAmbiguousEntriesLimit)
                                                limit = true;
                                        }
                                    }
                                }
                                #endregion
                                // values now carries this row's outputs, so the next row's check
                                // compares against them.
                                values.UFactor = newUFactor;
                                values.CR = newCR;
                                values.SHGC = newSHGC;
                                values.VT = newVT;
                                values.extraFields = newEF;
                                values.CPD = cpdstring;
                                values.GRPID = rowGRPID;
                                // The two trailing ID columns exist only when they were selected,
                                // so they are read in that order. Otherwise the IDs resolved from
                                // the input are used.
                                values.CPDManufacturerID = NeedCPDMIID ? Convert.ToInt32(reader[indx++]) : nCPDManufacturerIdentifier;
                                values.CPDIACodeID = NeedCPDIACID ? Convert.ToInt32(reader[indx++]) : nCPDIACode;
                                values.CPDProductIndex = nrowCPDProductIndex;
                                values.CPDProductLineNumber = nrowCPDProductLineNumber;
                                values.CPDProductNumber = nrowCPDProductNumber;
                                retval.Add(values);
                            }
                            // Returning at the limit leaves any remaining rows unread.
                            if (limit)
                                return retval;
                        }
                        else
                        {
                            #region Sort results
                            // In the flat table, any second row is ambiguous whatever its content,
                            // and the limit is handled as in the normalized branch.
                            bool get = false, limit = false;
                            if (resultcount == 1)
                            {
                                get = true;
                                retval = new List<NFRCAnswerValues>();
                            }
                            else
                            {
                                Ambiguous = true;
                                if (ReturnLimitedAmbiguousEntries)
                                {
                                    get = resultcount <= ReturnAmbiguousEntriesLimit;
                                    limit = resultcount == ReturnAmbiguousEntriesLimit;
                                }
                                else
                                    return null;
                            }
                            #endregion
                            if (get)
                            {
                                // Flat values come unscaled from positions 0 to 5 of the fixed
                                // SELECT. NULL numbers become -1 and NULL text becomes empty,
                                // GRPID is always 1, and the ID and CPD part fields are not
                                // assigned.
                                values.UFactor = reader.IsDBNull(0) ? -1 : Convert.ToSingle(reader[0]);
                                values.CR = reader.IsDBNull(1) ? -1 : Convert.ToSingle(reader[1]);
                                values.SHGC = reader.IsDBNull(2) ? -1 : Convert.ToSingle(reader[2]);
                                values.VT = reader.IsDBNull(3) ? -1 : Convert.ToSingle(reader[3]);
                                values.extraFields = reader.IsDBNull(4) ? string.Empty : reader[4].ToString();
                                values.CPD = reader.IsDBNull(5) ? string.Empty : reader[5].ToString();
                                values.GRPID = 1;
                                retval.Add(values);
                            }
                            if (limit)
                                return retval;
                        }
                    }
                }
            }
            // Still null here only when the query returned no rows.
            return retval;
        }
		
		
		/// <summary>
		/// Maps each selected call-size grid header ID, cast to TipToTipTypes, to its display text,
		/// translated when translation is enabled. Older schemas get an empty dictionary without
		/// any query being run.
		/// </summary>
		public static Dictionary<TipToTipTypes, string> GetCallSizeGridHeaders(DBSchemaVersions schemaVersion, IDbConnection connection, bool enableTranslator, Translator translator)
		{
			Dictionary<TipToTipTypes, string> headerDisplayByTipToTipType = new Dictionary<TipToTipTypes, string>();
			
			if(schemaVersion >= DBSchemaVersions.StandardSizeGrid)
			{
				using(IDbCommand comm = connection.CreateCommand())
				{
					// Only rows with a nonzero selected flag are read, in OrderNumber order. A
					// header ID that appears twice would make Dictionary.Add throw.
					comm.CommandText = 
                        "SELECT CallSizeGridHeaderID, DisplayText FROM CallSizeGridHeaders WHERE selected <> 0 ORDER BY OrderNumber";

					using(IDataReader reader = comm.ExecuteReader())
					{
						while(reader.Read())
						{
                            int callSizeGridHeaderID = Convert.ToInt32(reader[0]);
							TipToTipTypes callSizeGridHeader = (TipToTipTypes)callSizeGridHeaderID;
							string displayText = reader[1].ToString();
                            // Passes the header ID as text and the column name DisplayText to
                            // Translate, together with the translator settings.
                            displayText = Translate(displayText, TranslationTables.CallSizeGridHeaders, callSizeGridHeaderID.ToString(), "DisplayText", enableTranslator, translator);
							headerDisplayByTipToTipType.Add(callSizeGridHeader, displayText);
						}
					}
				}
			}
			
			return headerDisplayByTipToTipType;
		}


		/// <summary>
		/// Returns the UsesCallSizeGrid flag of the first WindowCallSizeAnswers row with the given
		/// short description. It returns false for older schemas, when no row matches, or when the
		/// flag is NULL.
		/// </summary>
		public static bool UsesCallSizeGridForWindow(DataProviderType? providerType, DBSchemaVersions schemaVersion, IDbConnection connection, string shortDescription)
		{
			bool usesCallSizeGrid = false;
	
			if(schemaVersion >= DBSchemaVersions.StandardSizeGrid)
			{
				using(IDbCommand comm = connection.CreateCommand())
				{
					// SQLite has no TOP, so there the single-row limit is a trailing LIMIT 1;
					// other providers get TOP 1. A null providerType counts as not SQLite.
					bool isSqlite = false;
                    if(providerType.HasValue && providerType == DataProviderType.SQLite) isSqlite = true;

                    string query = "SELECT ";
                    if(!isSqlite) query += " TOP 1 ";

					query += " UsesCallSizeGrid FROM WindowCallSizeAnswers WHERE ShortDescription = @ShortDescription";

                    if(isSqlite) query += " LIMIT 1 ";

					// The description is bound as a string parameter rather than written into the
					// SQL text.
					IDbDataParameter shortDescriptionParameter = comm.CreateParameter();
					shortDescriptionParameter.ParameterName = "@ShortDescription";
					shortDescriptionParameter.DbType = DbType.String;
					shortDescriptionParameter.Value = shortDescription;
					comm.Parameters.Add(shortDescriptionParameter);

					comm.CommandText = query;

					using(IDataReader reader = comm.ExecuteReader())
					{
						// There is no ORDER BY, so when several rows share the description the
						// database decides which one comes first.
						if(reader.Read() && reader[0] != DBNull.Value)
						{
							usesCallSizeGrid = Convert.ToBoolean(reader[0]);
						}
					}
				}
			}
			return usesCallSizeGrid;
		}


        /// <summary>
        /// Performs the same lookup as UsesCallSizeGridForWindow against WindowsetCallSizeAnswers,
        /// with the same defaults and the same provider handling.
        /// </summary>
        public static bool UsesCallSizeGridForWindowset(DataProviderType? providerType, DBSchemaVersions schemaVersion, IDbConnection connection, string shortDescription)
        {
            bool usesCallSizeGrid = false;

            if(schemaVersion >= DBSchemaVersions.StandardSizeGrid)
            {
                using(IDbCommand comm = connection.CreateCommand())
                {
                    bool isSqlite = false;
                    if(providerType.HasValue && providerType == DataProviderType.SQLite) isSqlite = true;
                    
                    string query = "SELECT ";
                    if(!isSqlite) query += " TOP 1 ";

                    query += " UsesCallSizeGrid FROM WindowsetCallSizeAnswers WHERE ShortDescription = @ShortDescription";

                    if(isSqlite) query += " LIMIT 1 ";

                    IDbDataParameter shortDescriptionParameter = comm.CreateParameter();
                    shortDescriptionParameter.ParameterName = "@ShortDescription";
                    shortDescriptionParameter.DbType = DbType.String;
                    shortDescriptionParameter.Value = shortDescription;
                    comm.Parameters.Add(shortDescriptionParameter);

                    comm.CommandText = query;

                    using(IDataReader reader = comm.ExecuteReader())
                    {
                        if(reader.Read() && reader[0] != DBNull.Value)
                        {
                            usesCallSizeGrid = Convert.ToBoolean(reader[0]);
                        }
                    }
                }
            }
            return usesCallSizeGrid;
        }
    }
}
