/*
 * Reads and writes records in the master database and the assembly table by building SQL text,
 * with each string value passed through HelperRoutines.MakeStringSQLSafe, which doubles single
 * quotes. The signature methods copy a TableSignatures row into a new row that is not finalized,
 * and later flag a row as finalized. The repository methods load RepositoryFunctions rows into
 * RepositoryFunction objects, with their XML only when asked. They also mark which of those
 * objects match a virtual function by FunctionName, and parse function XML into a VirtualFunction.
 * GetAllRepositoryFunctions queries for the IDs once and then calls GetRepositoryFunction once per
 * ID.
 */
using System;
using System.IO;
using System.Data;
using System.Xml;

using System.Data.SqlClient;
using System.Data.Common;
using System.Data.OleDb;
using System.Windows.Forms;

using Microsoft.Win32;
using System.Security.AccessControl;
using System.Security.Principal;

using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;
using ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.LogicObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.FilterObjects;
using ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects;
using ZALDETIA.BOMGenerator.Logic.BaseObjects;

namespace ZALDETIA.BOMGenerator.Logic
{
    public partial class AdvancedHelperClass
    {
        #region "Database Signature Methods"
        /// <summary>
        /// This method will copy a database signature within the set of stored signatures.
        /// </summary>
        /// <param name="SourceDatabaseSignatureID"></param>
        /// <param name="NewDatabaseSignatureID"></param>
        public bool CopyDatabaseSignature(string SourceDatabaseSignatureID, ref string NewDatabaseSignatureID)
        {
            // Starts true and turns false only when the source ID matches no row; in that case
            // NewDatabaseSignatureID keeps the value the caller passed in.
            bool oReturnVal=true;

            string sHoldSQL;
            string sFileScript="";

            DataSet oSigInfo = new DataSet();

            //Get source DatabaseSignature table information
            oSigInfo = this.ExecuteSQLQuery(oSettings.MasterDBConnectionString, "SELECT * FROM TableSignatures WHERE tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(SourceDatabaseSignatureID ?? "") + "'");
            
            // DataSetHasRecords is true if any table has a row, but only the first row of the
            // first table is copied.
            if (HelperRoutines.DataSetHasRecords(oSigInfo))
            {
                //Create new DatabaseSignature table entry
                sHoldSQL = "INSERT INTO TableSignatures ";
                // tsf_ID is left out of the column list; the new ID comes back from the follow-up
                // query SELECT scope_identity(), which in SQL Server returns the last identity
                // value created in the same scope.
                sHoldSQL = sHoldSQL + "(";
                sHoldSQL = sHoldSQL + "tsf_Version";
                sHoldSQL = sHoldSQL + ", tsf_PreviousVersion";
                sHoldSQL = sHoldSQL + ", tsf_FileScript";
                sHoldSQL = sHoldSQL + ", tsf_Finalized";
                sHoldSQL = sHoldSQL + ") ";

                sHoldSQL = sHoldSQL + "VALUES (";
                // Each copied value is escaped again before insertion, so a stored value such as
                // O'Brien is written as 'O''Brien' and stays one literal.
                sHoldSQL = sHoldSQL + "'" + HelperRoutines.MakeStringSQLSafe(oSigInfo.Tables[0].Rows[0]["tsf_Version"].ToString()) + "'";
                // The row is read as tsf_Previousversion; DataRow lookup by name falls back to a
                // case-insensitive match when no exact-case column exists, so it finds
                // tsf_PreviousVersion.
                sHoldSQL = sHoldSQL + ", '" + HelperRoutines.MakeStringSQLSafe(oSigInfo.Tables[0].Rows[0]["tsf_Previousversion"].ToString()) + "'";
                sFileScript = oSigInfo.Tables[0].Rows[0]["tsf_FileScript"].ToString();
                sHoldSQL = sHoldSQL + ", '" + HelperRoutines.MakeStringSQLSafe(sFileScript) + "'";
                // The copy is always written with tsf_Finalized 0, whatever the source row holds;
                // FinalizeDatabaseSignature is what sets it to 1.
                sHoldSQL = sHoldSQL + ", 0"; //Do not finalize the new signature
                sHoldSQL = sHoldSQL + ");";

                // The identity value is handed back to the caller as text through the ref
                // parameter.
                NewDatabaseSignatureID = this.ExecuteSQLScalar(oSettings.MasterDBConnectionString, sHoldSQL, "SELECT scope_identity()").ToString();
            }
            else { oReturnVal = false; }

            return oReturnVal;
        }

        /// <summary>
        /// This method will finalize a DatabaseSignature.
        /// </summary>
        /// <param name="SourceDatabaseSignature"></param>
        public bool FinalizeDatabaseSignature(DatabaseSignature SourceDatabaseSignature)
        {
            bool oReturnVal = false;
            // Holds the affected-row count returned by ExecuteSQLNonQuery; -1 stays only if the
            // call does not return.
            int iReturnVal=-1;
            
            string sHoldSQL;

            //Update DatabaseSignature table to indicate completion
            sHoldSQL = "UPDATE TableSignatures SET ";
            sHoldSQL = sHoldSQL + "tsf_Finalized = 1";
            // The UPDATE sets the flag whether or not it was already 1, so finalizing the same
            // signature twice still matches a row.
            sHoldSQL = sHoldSQL + " WHERE tsf_ID = '" + HelperRoutines.MakeStringSQLSafe(Convert.ToString(SourceDatabaseSignature.ID) ?? "") + "'";

            iReturnVal = this.ExecuteSQLNonQuery(oSettings.MasterDBConnectionString, sHoldSQL);

            // Any positive count is success; an ID that matches no row gives 0 and so false.
            if (iReturnVal > 0) { oReturnVal = true; }
            else { oReturnVal = false; }

            return oReturnVal;
        }

        #endregion "Database Signature Methods"

        #region "Repository Methods"

        /// <summary>
        /// Always returns an object, never null: an unknown ID yields a new, empty
        /// RepositoryFunction. Only the first matching row is read.
        /// </summary>
        public RepositoryFunction GetRepositoryFunction(string RepositoryFunctionID, bool GetFunctionXML)
        {
            RepositoryFunction oReturnVal = new RepositoryFunction();

            string sSQL;
            // The narrow column list leaves out rpf_FunctionXML, which is why the XML column is
            // read again only under the same flag below; reading it from the narrow result would
            // fail.
            if (GetFunctionXML)
            {
                sSQL = "SELECT * FROM RepositoryFunctions WHERE rpf_ID = '" + HelperRoutines.MakeStringSQLSafe(RepositoryFunctionID ?? "") + "'";
            }
            else
            {
                sSQL = "SELECT rpf_ID, rpf_Name, rpf_FunctionName, rpf_Version, rpf_Description FROM RepositoryFunctions WHERE rpf_ID = '" + HelperRoutines.MakeStringSQLSafe(RepositoryFunctionID ?? "") + "'";
            }

            DataSet oData = this.ExecuteSQLQuery(oSettings.MasterDBConnectionString, sSQL);
            if (HelperRoutines.DataSetHasRecords(oData))
            {
                // ToString turns a DBNull column into an empty string, so null columns become ""
                // rather than null.
                oReturnVal.ID = oData.Tables[0].Rows[0]["rpf_ID"].ToString();
                oReturnVal.Name = oData.Tables[0].Rows[0]["rpf_Name"].ToString();
                oReturnVal.FunctionName = oData.Tables[0].Rows[0]["rpf_FunctionName"].ToString();
                oReturnVal.Version = oData.Tables[0].Rows[0]["rpf_Version"].ToString();
                oReturnVal.Description = oData.Tables[0].Rows[0]["rpf_Description"].ToString();
                if (GetFunctionXML)
                {
                    oReturnVal.FunctionXML = oData.Tables[0].Rows[0]["rpf_FunctionXML"].ToString();
                }
            }

            return oReturnVal;
        }

        /// <summary>
        /// Issues one query for the IDs and then one query per row, so N functions cost N + 1 round
        /// trips. An empty table yields an empty list.
        /// </summary>
        public RepositoryFunctionList GetAllRepositoryFunctions(bool GetFunctionXML)
        {
            RepositoryFunctionList oReturnVal = new RepositoryFunctionList();

            DataSet oData = this.ExecuteSQLQuery(oSettings.MasterDBConnectionString, "SELECT rpf_ID FROM RepositoryFunctions");

            if (HelperRoutines.DataSetHasRecords(oData))
            {
                foreach (DataRow oRow in oData.Tables[0].Rows)
                {
                    oReturnVal.Add(GetRepositoryFunction(oRow["rpf_ID"].ToString(), GetFunctionXML));
                }
            }

            return oReturnVal;
        }

        /// <summary>
        /// For each repository function, ExistsInSystem ends true only if some virtual function
        /// returned by GetAllVirtualFunctions has the same FunctionName.
        /// </summary>
        public void UpdateRepositoryFunctionsExistsStatus(RepositoryFunctionList SourceRepositoryFunctions)
        {
            VirtualFunctionList oSystemFunctions = GetAllVirtualFunctions();
            foreach (RepositoryFunction oRepFunc in SourceRepositoryFunctions)
            {
                // Reset first so a repeated call reflects the current system functions rather than
                // an earlier true.
                oRepFunc.ExistsInSystem = false;
                foreach (VirtualFunction oSysFunc in oSystemFunctions)
                {
                    // String == is ordinal and case-sensitive, so "Calc" and "calc" do not match.
                    if (oRepFunc.FunctionName == oSysFunc.FunctionName)
                    {
                        oRepFunc.ExistsInSystem = true;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Walks the XML forward-only and fills a VirtualFunction from the elements Name,
        /// FunctionName, Parameters and Script; unknown elements are skipped. An empty string
        /// returns a blank VirtualFunction, and a null one throws on Length.
        /// </summary>
        public VirtualFunction CreateVirtualFunctionFromXML(string FunctionXML)
        {
            VirtualFunction oReturnVal = new VirtualFunction();

            if (FunctionXML.Length > 0)
            {
                StringReader stream = new StringReader(FunctionXML);
                XmlTextReader reader = new XmlTextReader(stream);
                // With no resolver, the reader does not fetch external resources that the document
                // refers to, such as a DTD.
                reader.XmlResolver = null;

                for (int i = 0; i < reader.AttributeCount; i++)
                {
                    reader.ReadAttributeValue();
                }

                // The Parameters case reads its whole subtree itself, so a Name inside a Parameter
                // becomes ParameterName and never reaches the function-level Name case.
                while (reader.Read())
                {
                    if (reader.NodeType == XmlNodeType.Element)
                    {
                        switch (reader.Name)
                        {
                            case "Name":
                                // Moves from the start tag onto its text node, whose Value is the
                                // element's text.
                                reader.Read();
                                oReturnVal.Name = reader.Value;
                                break;
                            case "FunctionName":
                                reader.Read();
                                oReturnVal.FunctionName = reader.Value;
                                break;
                            case "Parameters":
                                VirtualFunctionParameterList oParameterList = new VirtualFunctionParameterList();
                                // Reads until the closing Parameters tag; each Parameter element
                                // found becomes one VirtualFunctionParameter, added in document
                                // order.
                                while (reader.Read())
                                {
                                    // Only the end tag named Parameters stops this loop; other end
                                    // tags, such as </Parameter>, are passed over.
                                    if ((reader.NodeType == XmlNodeType.EndElement) && (reader.Name == "Parameters")) { break; }
                                    else
                                    {
                                        if (reader.NodeType == XmlNodeType.Element)
                                        {
                                            switch (reader.Name)
                                            {
                                                case "Parameter":
                                                    VirtualFunctionParameter oParameter = new VirtualFunctionParameter();
                                                    while (reader.Read())
                                                    {
                                                        // Stops at the Parameter end tag, so Name and
                                                        // StandardValues apply to the current parameter
                                                        // only.
                                                        if ((reader.NodeType == XmlNodeType.EndElement) && (reader.Name == "Parameter")) { break; }
                                                        else
                                                        {
                                                            if (reader.NodeType == XmlNodeType.Element)
                                                            {
                                                                switch (reader.Name)
                                                                {
                                                                    case "Name":
                                                                        reader.Read();
                                                                        oParameter.ParameterName = reader.Value;
                                                                        break;
                                                                    case "StandardValues":
                                                                        // Values are gathered in an ArrayList because their
                                                                        // count is not known until the StandardValues end
                                                                        // tag is reached.
                                                                        System.Collections.ArrayList oValueList = new System.Collections.ArrayList();
                                                                        while (reader.Read())
                                                                        {
                                                                            if ((reader.NodeType == XmlNodeType.EndElement) && (reader.Name == "StandardValues")) { break; }
                                                                            else
                                                                            {
                                                                                if (reader.NodeType == XmlNodeType.Element)
                                                                                {
                                                                                    switch (reader.Name)
                                                                                    {
                                                                                        case "StandardValue":
                                                                                            reader.Read();
                                                                                            oValueList.Add(reader.Value);
                                                                                            break;
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                        // ToArray(typeof(string)) builds a string[]; for two
                                                                        // StandardValue elements holding A and B the result
                                                                        // is {"A", "B"}.
                                                                        oParameter.StandardValues = (oValueList.ToArray(typeof(string)) as string[]);
                                                                        break;
                                                                }
                                                            }
                                                        }
                                                    }
                                                    oParameterList.Add(oParameter);
                                                    break;
                                            }
                                        }
                                    }
                                }
                                // If Parameters appears twice, the later list replaces the earlier
                                // one.
                                oReturnVal.FunctionParameters = oParameterList;
                                break;
                            case "Script":
                                // Two reads land on the second node after the Script start tag;
                                // for a line break followed by a CDATA section, XmlTextReader
                                // reports the whitespace node first (it returns whitespace by
                                // default) and then the CDATA, whose Value is the script.
                                reader.Read();
                                reader.Read();
                                oReturnVal.Script = reader.Value;
                                break;
                        }
                    }
                }
            }

            return oReturnVal;
        }

        #endregion "Repository Methods"

        #region "Helper Methods"
        /// <summary>
        /// This method ensures that a particular Assembly's ParentAssembly entries are set properly in its ShortDescriptionToAssembly record.
        /// </summary>
        /// <param name="oAssembly"></param>
        public void UpdateParentAssemblyReferences(Assembly oAssembly)
        {
            // Update Parent Assembly
            string SQL = "UPDATE " + oSettings.ShortDescriptionToAssemblyTableName + " SET ";
            // A missing parent writes SQL NULL rather than an empty string, so the row holds no
            // parent ID at all.
            if (HelperRoutines.ObjectExists(oAssembly.ParentAssembly))
            {
                SQL += "sd2asm_ParentAssemblyID = '" + HelperRoutines.MakeStringSQLSafe(Convert.ToString(oAssembly.ParentAssembly.ID) ?? "") + "'";
            }
            else
            {
                SQL += "sd2asm_ParentAssemblyID = NULL";
            }
            // Every row for this assembly ID is updated, not just one.
            SQL += " WHERE sd2asm_AssemblyID = '" + HelperRoutines.MakeStringSQLSafe(Convert.ToString(oAssembly.ID) ?? "") + "'";

            // This goes to oSettings.ConnectionString, not the master database, and the returned
            // count is ignored, so an assembly with no row here changes nothing without notice.
            this.ExecuteSQLNonQuery(oSettings.ConnectionString, SQL);
        }

        /// <summary>
        /// Inserts one fixed row into Sheet1 of a fixed workbook through the OLE DB provider
        /// factory.
        /// </summary>
        public void TestExcelWrite()
        {
            string connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=c:\\bt.xls;ExtendedProperties=Excel 8.0;HDR=YES;\"";

            string providerName = "System.Data.OleDb";

            //Create the connection with the provider specified
            DbProviderFactory factory = DbProviderFactories.GetFactory(providerName);
            // The using blocks dispose the command and the connection even if the insert throws.
            using (DbConnection conn = factory.CreateConnection())
            {
                conn.ConnectionString = connectionString;
                using (DbCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = "INSERT INTO [Sheet1] (ID, City, State) VALUES(4,\"Tampa\",\"Florida\")";
                    // The connection is opened just before execution, since ExecuteNonQuery needs
                    // an open connection.
                    conn.Open();
                    cmd.ExecuteNonQuery();
                }
            }
        }

        #endregion "Helper Methods"

    }
}
