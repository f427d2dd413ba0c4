/*
 * Loads the ordered columns of one BOM lookup table and links each column that names a simple rule
 * question to that question object. LoadFromDB reads the column rows first. It then gathers the
 * non-zero question IDs, loads those questions in one SimpleRuleQuestionList call, and sets each
 * column's SRQ from that collection. FindByID searches the loaded columns.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMLookupColumnList : List<BOMLookupColumn>
    {
        public BOMLookupColumnList() : base() { }
        public BOMLookupColumnList(int capacity) : base(capacity) { }
        public BOMLookupColumnList(IEnumerable<BOMLookupColumn> collection) : base(collection) { }

        #region FindByID

        /// <summary>
        /// Returns the first column with a matching ID by linear scan, or null if none matches.
        /// </summary>
        public BOMLookupColumn FindByID(int ID)
        {
            foreach (BOMLookupColumn row in this)
            {
                if (row.ID == ID)
                    return row;
            }
            return null;
        }

        #endregion FindByID

        #region LoadFromDB

        public void LoadFromDB(string sPPlusConnection, int LookupTableID)
        {
            System.Data.SqlClient.SqlConnection p_cnnPPlus = new System.Data.SqlClient.SqlConnection(sPPlusConnection);
            p_cnnPPlus.Open();
            System.Data.SqlClient.SqlDataReader dr = null;
            try
            {
                string y_sSQL = "SELECT blc_ID, blc_ColumnType, blc_SimpleRuleQuestionID, blc_TemplateType, blc_LookupID ";
                y_sSQL += "FROM BOM_LookupColumns ";
                y_sSQL += "WHERE blc_LookupTableID = @LookupTableID ";
                // blc_Order sets the list order, so code that walks Columns sees the columns in
                // their stored order.
                y_sSQL += "ORDER BY blc_Order";
                System.Data.SqlClient.SqlCommand y_cmdPPlus = new System.Data.SqlClient.SqlCommand(y_sSQL, p_cnnPPlus);
                y_cmdPPlus.Parameters.AddWithValue("@LookupTableID", LookupTableID);
                dr = y_cmdPPlus.ExecuteReader();
                BOMLookupColumn y_newrow;
                object oValue;
                while (dr.Read())
                {
                    // blc_ColumnType is converted to int and cast to the enum with no range check,
                    // so a stored value with no named member, such as 3, still loads.
                    y_newrow = new BOMLookupColumn((int)(dr["blc_ID"]), (BOMLookupColumnTypes)Convert.ToInt32(dr["blc_ColumnType"]));
                    oValue = dr["blc_SimpleRuleQuestionID"];
                    // A NULL optional column keeps the constructor default: 0 for the question and
                    // lookup IDs, and NotSpecified for the template type.
                    if (oValue != DBNull.Value)
                    {
                        y_newrow.SimpleRuleQuestionID = (int)oValue;
                    }
                    oValue = dr["blc_TemplateType"];
                    if (oValue != DBNull.Value)
                    {
                        y_newrow.TemplateType = (WeltaRia.TemplateTypes)Convert.ToInt32(oValue);
                    }
                    oValue = dr["blc_LookupID"];
                    if (oValue != DBNull.Value)
                    {
                        y_newrow.LookupID = (int)oValue;
                    }
                    this.Add(y_newrow);
                }

                // keep track of which ID values are used
                System.Collections.Generic.List<int> p_aySRQIDs = new System.Collections.Generic.List<int>(this.Count);
                foreach (BOMLookupColumn p_rowLC in this)
                {
                    // Zero means no question, so a question whose ID really is 0 would never be
                    // linked; two columns that name the same question add its ID twice.
                    if (p_rowLC.SimpleRuleQuestionID != 0)
                    {
                        p_aySRQIDs.Add(p_rowLC.SimpleRuleQuestionID);
                    }
                }
                // now load all SimpleRuleQuestions in array
                SimpleRuleQuestionList p_colSRQs = new SimpleRuleQuestionList(p_aySRQIDs.Count);
                // The questions are loaded with the connection string, not with the connection
                // held open here.
                p_colSRQs.LoadFromDB(sPPlusConnection, p_aySRQIDs);
                // now link to this.SRQ
                foreach (BOMLookupColumn p_rowLC in this)
                {
                    if (p_rowLC.SimpleRuleQuestionID != 0)
                    {
                        // If a referenced question did not load, the whole load stops with both
                        // IDs in the message. Columns already linked keep their SRQ, the rest stay
                        // null, and the finally block still closes the reader and the connection.
                        if (!p_colSRQs.ContainsKey(p_rowLC.SimpleRuleQuestionID))
                        {
                            // not there!! error
                            throw new ApplicationException("The SimpleRuleQuestions record is missing for one of the BOM_LookupColumns records. SimpleRuleQuestions ID " + p_rowLC.SimpleRuleQuestionID.ToString() + ", BOM_LookupColumns ID " + p_rowLC.ID);
                        }
                        p_rowLC.SRQ = p_colSRQs[p_rowLC.SimpleRuleQuestionID];
                    }
                }
            }
            finally
            {
                if (!(dr == null))
                {
                    dr.Close();
                }
                p_cnnPPlus.Close();
            }
        }

        #endregion LoadFromDB
    }
}
