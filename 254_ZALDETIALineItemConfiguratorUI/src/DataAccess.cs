/*
 * Reads and writes bill of materials templates and product types in SQL Server. Every query goes
 * through the SqlServerRetry helper, which hands each lambda a connection. ExecuteRecord returns
 * rows as a DataTable, ExecuteNonQuery reports success as a bool, and SaveBOMTemplate works
 * through a data adapter with a transaction. Results are mapped into BOMTemplate and ProductType
 * objects returned in ArrayLists. Rows are keyed by Guid, and the save methods choose between
 * update and insert by first looking up the key.
 */
namespace ZALDETIA.LineItemConfigurator.UI
{
    using System;
    using System.Collections;
    using System.Data;
    using System.Data.SqlClient;
    using FENMERO.ParadigmSqlRetry.Policy;
    using FENMERO.ParadigmSqlRetry.SqlServer;

    public class DataAccess
    {
        private string sDatabase;
        private string sConnString;
        private SqlServerRetry m_Retry = null;
        /// <summary>
        /// When false, TestConnection reports failure without opening any connection.
        /// </summary>
        private bool m_bManufacturer;

        public DataAccess ( string pDatabase, string pConnstring, bool pManufacturer )
        {
            sDatabase = pDatabase;
            sConnString = pConnstring;
            this.m_Retry = new SqlServerRetry(pConnstring, null);
            this.m_bManufacturer = pManufacturer;
        }

        /// <summary>
        /// Runs a query and returns all its rows. A query that matches nothing yields an empty
        /// table rather than null, which the callers rely on when they check Rows.Count.
        /// </summary>
        public DataTable ExecuteRecord(string cmdText)
        {
            return this.m_Retry.ExecuteWithRetry(conn =>
            {
                DataTable retValue = null;
                SqlCommand cmd = null;
                SqlDataAdapter adapter = null;

                cmd = new SqlCommand(cmdText, conn);
                adapter = new SqlDataAdapter( cmd );
                retValue = new DataTable();

                adapter.Fill(retValue);

                if (adapter != null)
                {
                    adapter.Dispose();
                    adapter = null;
                }
                if (cmd != null)
                {
                    cmd.Dispose();
                    cmd = null;
                }

                return retValue;
            }
            );
        }

        /// <summary>
        /// Any exception from building or running the command is caught inside the lambda and
        /// turned into false, so callers see a failed statement as a false return rather than an
        /// exception. Clearing Parameters detaches the SqlParameter objects, since each can belong
        /// to only one command's collection at a time.
        /// </summary>
        private Boolean ExecuteNonQuery(string CmdText, params SqlParameter[] parameters)
        {
            return this.m_Retry.ExecuteWithRetry(conn =>
                {
                    SqlCommand cmd = null;
                    Boolean retValue = true;

                    try
                    {
                        cmd = new SqlCommand(CmdText, conn);
                        cmd.CommandType = CommandType.Text;
                        if (parameters != null)
                        {
                            cmd.Parameters.AddRange(parameters);
                        }
                        cmd.ExecuteNonQuery();
                    }
                    catch
                    {
                        retValue = false;
                    }
                    finally
                    {
                        if (cmd != null)
                        {
                            cmd.Parameters.Clear();
                            cmd.Dispose();
                            cmd = null;
                        }                        
                    }

                    return retValue;
                }
            );
        }

        /// <summary>
        /// Opens and then closes a connection on the given connection string purely as a probe. It
        /// returns true if Open succeeds, and false on any exception or when the instance was
        /// created without the manufacturer flag.
        /// </summary>
        public bool TestConnection(string scheduler)
        {
            if (!this.m_bManufacturer)
            {
                return false;
            }

            bool bRetVal = false;
            SqlConnection conn = new SqlConnection(scheduler);

            try
            {
                conn.Open();
                bRetVal = true;
            }

            catch
            {
                bRetVal = false;
            }
            finally
            {
                if (conn != null)
                {
                    conn.Close();
                    conn.Dispose();
                }
            }

            return bRetVal;
        }

        public ArrayList GetAllBOMTemplate(bool pGetXML)
        {
            ArrayList bomAr = new ArrayList();

            string cmdBOM = string.Empty;

            // With pGetXML the select returns every column, including the Template body. Without
            // it the Template column is not fetched, and TemplateXML stays an empty string on each
            // result.
            if (pGetXML)
            {
                cmdBOM = "select * from BOMTemplate LEFT OUTER JOIN ProductType ON BOMTemplate.ProductTypeID = ProductType.ProductTypeID order by BOMTemplate.Name";
            }
            else
            {
                cmdBOM = "select BomTemplate.TemplateID, BOMTemplate.Name, BomTemplate.Description, BomTemplate.ProductTypeID, ProductType.ProductTypeName, BomTemplate.LineItemDescriptionComp from BOMTemplate LEFT OUTER JOIN ProductType ON BOMTemplate.ProductTypeID = ProductType.ProductTypeID order by BOMTemplate.Name";
            }
            
            DataTable dtBOM = this.ExecuteRecord(cmdBOM);
            if (dtBOM.Rows.Count > 0)
            {
                foreach (DataRow drow in dtBOM.Rows)
                {
                    BOMTemplate bom = new BOMTemplate();
                    bom.ID = (Guid)drow["TemplateID"];
                    bom.Name = drow["Name"].ToString();
                    bom.Description = drow["Description"].ToString();
                    bom.ProductType = new ProductType();
                    bom.ProductType.ID = (Guid)drow["ProductTypeID"];
                    bom.ProductType.ProductTypeName = drow["ProductTypeName"].ToString();

                    if (pGetXML)
                    {
                        bom.TemplateXML = drow["Template"].ToString();
                    }

                    // This column holds the bytes written by Zip.ZipData in SaveBOMTemplate, and
                    // UnZipData turns them back into text. A NULL column leaves
                    // LineItemDescription unset.
                    if(drow["LineItemDescriptionComp"]!=DBNull.Value)
                    {
                        bom.LineItemDescription = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])drow["LineItemDescriptionComp"]);
                    }

                    bomAr.Add(bom);
                }
            }

            return (bomAr);
        }

        public ArrayList GetAllProductType()
        {
            ArrayList ptAr = new ArrayList();
            string sCMD = "select * from ProductType order by ProductTypeName";
            DataTable dtBOM = this.ExecuteRecord(sCMD);
            if (dtBOM.Rows.Count > 0)
            {
                foreach (DataRow drow in dtBOM.Rows)
                {
                    ProductType pt = new ProductType();
                    pt.ID = (Guid)drow["ProductTypeID"];
                    pt.ProductTypeName = drow["ProductTypeName"].ToString();
                    ptAr.Add(pt);
                }
            }

            return (ptAr);
        }

        /// <summary>
        /// A lookup by ID decides between update and insert, so calling this twice with the same
        /// ProductType updates the row rather than adding a second one. The insert lists its values
        /// by position, so it depends on the table's columns being ID then name. A null name is
        /// stored as an empty string.
        /// </summary>
        public bool SaveProductType(ProductType pt)
        {
            string sCMD = "select * from ProductType where ProductTypeID='" + pt.ID.ToString() + "'";
            if (this.ExecuteRecord(sCMD).Rows.Count > 0)
            {
                sCMD = "update ProductType set ProductTypeName=@ProductTypeName where ProductTypeID = '" + pt.ID.ToString() + "'";
            }
            else
            {
                sCMD = "insert into ProductType values('" + pt.ID.ToString() + "', @ProductTypeName)";
            }

            return this.ExecuteNonQuery(sCMD, new SqlParameter("@ProductTypeName", pt.ProductTypeName ?? string.Empty));
        }

        public bool DeleteProductType(ProductType pt)
        {
            string sCMD = "delete from ProductType where ProductTypeID='" + pt.ID.ToString() + "'";
            return this.ExecuteNonQuery(sCMD);
        }

        /// <summary>
        /// Deleting an ID that has no row affects nothing and still returns true, because only an
        /// exception produces false.
        /// </summary>
        public bool DeleteBOMTemplate(BOMTemplate bt)
        {
            string sCMD = "delete from BOMTemplate where TemplateID='" + bt.ID.ToString() + "'";
            return this.ExecuteNonQuery(sCMD);
        }
        
        public void SaveBOMTemplate(BOMTemplate bom)
        {
            this.m_Retry.ExecuteWithRetry((conn, trans) =>
                {
                    // The select by TemplateID gives the adapter the table schema and at most the
                    // one existing row. The SqlCommandBuilder attaches itself to the adapter and
                    // derives its INSERT and UPDATE commands from this select, which is why it is
                    // created but never stored.
                    SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand("select * from BOMTemplate where TemplateID='" + bom.ID.ToString() + "'", conn, trans));
                    new SqlCommandBuilder(adapter);
                    DataSet ds = new DataSet();
                    adapter.Fill(ds, "BOMTemplate");
                    DataRow row;
                    bool blNew;

                    // An existing row is edited in place, so Update sends an UPDATE. Otherwise a
                    // new row carrying the template's Guid is added after its columns are filled,
                    // and Update sends an INSERT.
                    if (ds.Tables["BOMTemplate"].Rows.Count > 0)
                    {
                        row = ds.Tables["BOMTemplate"].Rows[0];
                        blNew = false;
                    }
                    else
                    {
                        row = ds.Tables["BOMTemplate"].NewRow();
                        row["TemplateID"] = bom.ID;
                        blNew = true;
                    }

                    row["Name"] = bom.Name;
                    row["ProductTypeID"] = bom.ProductType.ID;
                    row["Template"] = bom.TemplateXML;
                    row["Description"] = bom.Description;
                    // Null or empty descriptions are stored as NULL, which GetAllBOMTemplate reads
                    // back as an unset description.
                    row["LineItemDescriptionComp"] = !String.IsNullOrEmpty(bom.LineItemDescription) ? ZALDETIA.CommonLibrary.Zip.ZipData(bom.LineItemDescription) : (object)DBNull.Value;

                    if (blNew)
                    {
                        ds.Tables["BOMTemplate"].Rows.Add(row);
                    }

                    adapter.Update(ds, "BOMTemplate");
                }
            );
        }
        
        /// <summary>
        /// Returns the Template column of the matching row, or an empty string when no row matches.
        /// A NULL column also comes back empty, because DBNull converts to an empty string.
        /// </summary>
        public string GetTemplateXML(Guid TemplateID)
        {
            string sCMD = "select Template from BOMTemplate where TemplateID = '" + TemplateID.ToString() + "'";
            DataTable dtBOM = this.ExecuteRecord(sCMD);
            if (dtBOM.Rows.Count > 0)
            {
                return dtBOM.Rows[0].ItemArray[0].ToString();
            }

            return (string.Empty);
        }
    }
}
