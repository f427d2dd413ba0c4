/*
 * Loads BOM lookup tables together with their columns. LoadFromDB reads either every table or only
 * those that BOM_Rules refers to, and LoadTablesByType reads the tables of one type. Both methods
 * read the table rows, left-joined to WindowDimensions for an optional dimension, into new
 * BOMLookupTable objects in name order. They then ask each table's column list to load itself,
 * which also links the columns' simple rule questions. The list is never cleared, so each load
 * appends.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMLookupTableList : List<BOMLookupTable>
    {
        public BOMLookupTableList() : base() { }
        public BOMLookupTableList(int capacity) : base(capacity) { }
        public BOMLookupTableList(IEnumerable<BOMLookupTable> collection) : base(collection) { }

        #region FindByID

        /// <summary>
        /// Linear search that returns the first table with the given ID, or null.
        /// </summary>
        public BOMLookupTable FindByID(int ID)
        {
            foreach (BOMLookupTable row in this)
            {
                if (row.ID == ID)
                    return row;
            }
            return null;
        }

        #endregion FindByID

        #region LoadFromDB

        public void LoadFromDB(string sPPlusConnection, bool LoadAll)
        {
            System.Data.SqlClient.SqlConnection p_cnnPPlus = new System.Data.SqlClient.SqlConnection(sPPlusConnection);
            p_cnnPPlus.Open();
            System.Data.SqlClient.SqlDataReader dr = null;
            try
            {
                string y_sSQL = "SELECT blt_ID as ID, blt_Name as Name, blt_GroupID, blt_Type, blt_WindowDimensionID, WD.BackendName ";
                y_sSQL += "FROM BOM_LookupTables ";
                // The LEFT JOIN keeps tables that have no window dimension; NOLOCK lets SQL Server
                // read WindowDimensions without taking shared locks.
                y_sSQL += "LEFT JOIN WindowDimensions WD WITH (NOLOCK) ON WD.DimensionID = blt_WindowDimensionID ";
                // With LoadAll false, only tables named by some BOM_Rules.br_LookupTableID are
                // read; with LoadAll true, every table is read.
                if (!LoadAll)
                {
                    y_sSQL += "WHERE blt_ID IN (SELECT DISTINCT br_LookupTableID From BOM_Rules) ";
                }
                y_sSQL += "ORDER BY blt_Name";
                System.Data.SqlClient.SqlCommand y_cmdPPlus = new System.Data.SqlClient.SqlCommand(y_sSQL, p_cnnPPlus);
                dr = y_cmdPPlus.ExecuteReader();
                while (dr.Read())
                {
                    BOMLookupTable y_newrow = new BOMLookupTable((int)(dr["ID"]), (string)(dr["Name"]));
                    // blt_GroupID has no NULL check, so a NULL group makes this cast throw.
                    y_newrow.GroupID = (int)(dr["blt_GroupID"]);
                    if (dr["blt_Type"] == DBNull.Value)
                    {
                        y_newrow.Type = BOMLookupTableTypes.Attribute;
                    }
                    else
                    {
                        y_newrow.Type = (BOMLookupTableTypes)Convert.ToInt32(dr["blt_Type"]);
                    }
                    // The dimension is kept only when both the ID and its backend name are
                    // present. A dimension ID that the join cannot match leaves Guid.Empty and an
                    // empty name.
                    if ((dr["blt_WindowDimensionID"] != DBNull.Value) && (dr["BackendName"] != DBNull.Value))
                    {
                        y_newrow.DimensionID = (Guid)dr["blt_WindowDimensionID"];
                        y_newrow.DimensionBackendName = dr["BackendName"].ToString();
                    }
                    this.Add(y_newrow);
                }
                // now load columns
                foreach (BOMLookupTable row in this)
                {
                    row.Columns.LoadFromDB(sPPlusConnection, row.ID);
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

        #region LoadTablesByType

        public void LoadTablesByType(string sPPlusConnection, BOMLookupTableTypes iType)
        {
            System.Data.SqlClient.SqlConnection p_cnnPPlus = new System.Data.SqlClient.SqlConnection(sPPlusConnection);
            System.Data.SqlClient.SqlDataReader dr = null;
            try
            {
                // Here Open sits inside the try, so a failed Open still reaches the finally block.
                p_cnnPPlus.Open();
                string y_sSQL = "SELECT blt_ID as ID, blt_Name as Name, blt_GroupID, blt_Type, blt_WindowDimensionID, WD.BackendName ";
                y_sSQL += "FROM BOM_LookupTables ";
                y_sSQL += "LEFT JOIN WindowDimensions WD WITH (NOLOCK) ON WD.DimensionID = blt_WindowDimensionID ";
                // The type is passed as its int value; under SQL equality a NULL blt_Type never
                // matches, so only rows stored with that type come back.
                y_sSQL += "WHERE blt_Type = @Type ";
                y_sSQL += "ORDER BY blt_Name";
                System.Data.SqlClient.SqlCommand y_cmdPPlus = new System.Data.SqlClient.SqlCommand(y_sSQL, p_cnnPPlus);
                y_cmdPPlus.Parameters.AddWithValue("@Type", (int)(iType));
                dr = y_cmdPPlus.ExecuteReader();
                while (dr.Read())
                {
                    BOMLookupTable y_newrow = new BOMLookupTable((int)(dr["ID"]), (string)(dr["Name"]));
                    y_newrow.GroupID = (int)(dr["blt_GroupID"]);
                    if (dr["blt_Type"] == DBNull.Value)
                    {
                        y_newrow.Type = BOMLookupTableTypes.Attribute;
                    }
                    else
                    {
                        y_newrow.Type = (BOMLookupTableTypes)Convert.ToInt32(dr["blt_Type"]);
                    }
                    if ((dr["blt_WindowDimensionID"] != DBNull.Value) && (dr["BackendName"] != DBNull.Value))
                    {
                        y_newrow.DimensionID = (Guid)dr["blt_WindowDimensionID"];
                        y_newrow.DimensionBackendName = dr["BackendName"].ToString();
                    }
                    this.Add(y_newrow);
                }
                // now load columns
                foreach (BOMLookupTable row in this)
                {
                    row.Columns.LoadFromDB(sPPlusConnection, row.ID);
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

        #endregion LoadTablesByType
    }
}
