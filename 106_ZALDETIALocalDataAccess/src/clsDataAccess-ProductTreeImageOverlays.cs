/*
 * Replaces the contents of the local product tree overlay tables and builds the query that reads
 * them back. Each public Add method rejects a null list, empties its table through
 * CleanupRecordsFromTable, and then inserts one row per entry with a command of its own. Image
 * rows hold an ID and a file location, and rule rows point to an image by ImageID.
 * BuildGetProductTreeImageOverlayQuery joins rules to images and appends an optional
 * caller-supplied condition.
 */
using System;
using System.Text;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {

        #region Private Methods

        /// <summary>
        /// Returns the rule-to-image join, one row per rule carrying its image's location.
        /// queryFilter is appended verbatim after WHERE, so it must be a complete SQL condition
        /// written against the PTOIR and PTOI aliases. A null or empty filter returns every rule.
        /// </summary>
        private string BuildGetProductTreeImageOverlayQuery(string queryFilter)
        {
            StringBuilder query = new StringBuilder();

            query.Append(@"SELECT PTOIR.TreeNodeID, PTOIR.TreeNodeType, PTOIR.BrandID, PTOIR.StartDate, PTOIR.EndDate, PTOI.ImageLocation  
                                        FROM ProductTreeOverlayImageRules PTOIR 
                                        INNER JOIN ProductTreeOverlayImages PTOI on PTOIR.ImageID = PTOI.ID");

            if (!String.IsNullOrEmpty(queryFilter))
            {
                query.Append(" WHERE ");
                query.Append(queryFilter);
            }
            return query.ToString();
        }

        #endregion

        /// <summary>
        /// Clears ProductTreeOverlayImages before inserting, so afterwards the table holds only the
        /// given mappings, and an empty list leaves it empty.
        /// </summary>
        public void AddProductTreeOverlayImages(ProductTreeOverlayImageToFilePathEntityList mappingsToAdd)
        {
            if (mappingsToAdd == null)
                throw new ArgumentNullException("mappingsToAdd");

            // The delete has to come first, because running it after the inserts would wipe out
            // the new rows.
            CleanupRecordsFromTable("ProductTreeOverlayImages");
            AddRecordsToProductTreeOverlayImages(mappingsToAdd);
        }

        private void AddRecordsToProductTreeOverlayImages(ProductTreeOverlayImageToFilePathEntityList mappingsToAdd)
        {
            using (DbConnection cn = GetDBConnection())
            {

                StringBuilder strSql = new StringBuilder();

                strSql.Append("INSERT INTO ProductTreeOverlayImages (ID, ImageLocation)");
                strSql.AppendLine("VALUES (@ID, @ImageLocation)");

                foreach (ProductTreeOverlayImageToFilePathEntity mapping in mappingsToAdd)
                {

                    // A fresh command is created for each mapping on the one open connection, with
                    // the same SQL text each time.
                    using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql.ToString(), cn))
                    {

                        cmd.Parameters.Clear();

                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ID", mapping.ID));
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ImageLocation", mapping.ImageLocation));

                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        public void AddProductTreeImageOverlayRules( ProductTreeOverlayImageRuleEntityList rulesToAdd )
        {
            if (rulesToAdd == null)
                throw new ArgumentNullException("rulesToAdd");

            CleanupRecordsFromTable("ProductTreeOverlayImageRules");
            AddRecordsToProductTreeOverlayImageRules( rulesToAdd );
        }

        /// <summary>
        /// Builds a separate INSERT for each rule because the column list depends on the dates. A
        /// StartDate or EndDate equal to DateTime.MinValue counts as unset, and its column is left
        /// out, so the column's database default or null applies. For example, a rule with only an
        /// end date inserts TreeNodeID, TreeNodeType, BrandID, ImageID and EndDate.
        /// </summary>
        private void AddRecordsToProductTreeOverlayImageRules(ProductTreeOverlayImageRuleEntityList rulesToAdd)
        {
            using (DbConnection cn = GetDBConnection())
            {
                foreach (ProductTreeOverlayImageRuleEntity rule in rulesToAdd)
                {
                    StringBuilder strSql = new StringBuilder();

                    strSql.Append("INSERT INTO ProductTreeOverlayImageRules ( TreeNodeID, TreeNodeType, BrandID, ImageID");

                    bool hasStartDate = !rule.StartDate.Equals(DateTime.MinValue);
                    bool hasEndDate = !rule.EndDate.Equals(DateTime.MinValue);

                    if (hasStartDate)
                    {
                        strSql.Append(",StartDate");
                    }

                    if (hasEndDate)
                    {
                        strSql.Append(", EndDate ");
                    }

                    strSql.Append(" )");

                    // The VALUES list adds the same optional placeholders in the same order as the
                    // column list, which keeps each column paired with its value.
                    strSql.AppendLine("VALUES (@TreeNodeID, @TreeNodeType, @BrandID, @ImageID");
                    if (hasStartDate)
                    {
                        strSql.Append(", @StartDate");
                    }

                    if (hasEndDate)
                    {
                        strSql.Append(", @EndDate ");
                    }

                    strSql.Append(" )");

                    //Insert the new records
                    using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql.ToString(), cn))
                    {

                        cmd.Parameters.Clear();

                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@TreeNodeID", rule.TreeNodeId));
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@TreeNodeType", rule.TreeNodeType));
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@BrandID", rule.BrandId));
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ImageID", rule.ImageId));
                        
                        if ( hasStartDate )
                        {
                            // Date parameters are built by hand so their DbType can be fixed to
                            // DateTime before the value is set.
                            DbParameter dbParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                            dbParameter.ParameterName = "@StartDate";
                            dbParameter.DbType = DbType.DateTime;
                            cmd.Parameters.Add(dbParameter);
                            // For OleDb the date is sent as text wrapped in # signs, in
                            // year-month-day order on a 12-hour clock with the current culture's
                            // AM/PM designator. For example, a time of 14:30 is written 02:30:00
                            // PM. Other providers get the DateTime value itself.
                            if (m_eCenterpointDBType == DataProviderType.OleDb)
                            {
                                string paramValue = rule.StartDate.ToString("yyyy-MM-dd hh:mm:ss tt");
                                paramValue = "#" + paramValue + "#";
                                dbParameter.Value = paramValue;
                            }
                            else
                            {
                                dbParameter.Value = rule.StartDate;
                            }
                        }
                        if (hasEndDate)
                        {
                            DbParameter dbParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                            dbParameter.ParameterName = "@EndDate";
                            dbParameter.DbType = DbType.DateTime;
                            cmd.Parameters.Add(dbParameter);
                            if (m_eCenterpointDBType == DataProviderType.OleDb)
                            {
                                string paramValue = rule.EndDate.ToString("yyyy-MM-dd hh:mm:ss tt");
                                paramValue = "#" + paramValue + "#";
                                dbParameter.Value = paramValue;
                            }
                            else
                            {
                                dbParameter.Value = rule.EndDate;
                            }
                        }
                        cmd.ExecuteNonQuery();
                    }

                }
            }
        }

        /// <summary>
        /// Utility method to delete all the current contents of a table
        /// </summary>
        private void CleanupRecordsFromTable(string tableName)
        {
            // tableName is pasted straight after DELETE FROM, so it must be a plain table name,
            // and empty is rejected as well as null. The callers in this class pass fixed
            // literals.
            if (String.IsNullOrEmpty(tableName))
                throw new ArgumentNullException("table");

            string strSql = "DELETE FROM " + tableName;

            using (DbConnection cn = GetDBConnection())
            {
                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql, cn))
                {
                    cmd.ExecuteNonQuery();
                }
            }
        }
    }
}
