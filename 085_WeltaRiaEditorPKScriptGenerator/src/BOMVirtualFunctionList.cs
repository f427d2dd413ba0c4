/*
 * Holds the virtual functions that some BOM_Rules row refers to through br_VirtualFunctionID.
 * LoadFromDB appends them in server order without clearing the list, and FindByID returns one by
 * ID.
 */
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMVirtualFunctionList : List<BOMVirtualFunction>
    {
        public BOMVirtualFunctionList() : base() { }
        public BOMVirtualFunctionList(int capacity) : base(capacity) { }
        public BOMVirtualFunctionList(IEnumerable<BOMVirtualFunction> collection) : base(collection) { }

        /// <summary>
        /// Linear scan in which the first match wins; null means the ID is not loaded.
        /// </summary>
        public BOMVirtualFunction FindByID(int ID)
        {
            foreach (BOMVirtualFunction row in this)
            {
                if (row.ID == ID)
                    return row;
            }
            return null;
        }

        public void LoadFromDB(string sPPlusConnection)
        {
            System.Data.SqlClient.SqlConnection p_cnnPPlus = new System.Data.SqlClient.SqlConnection(sPPlusConnection);
            p_cnnPPlus.Open();
            System.Data.SqlClient.SqlDataReader dr = null;
            try
            {
                string y_sSQL = "SELECT vf_ID, vf_Name, vf_FunctionName ";
                y_sSQL += "FROM BOM_VirtualFunctions ";
                // DISTINCT in the subquery only narrows the ID set; each BOM_VirtualFunctions row
                // is read at most once either way.
                y_sSQL += "WHERE vf_ID IN (SELECT DISTINCT br_VirtualFunctionID From BOM_Rules)";
                System.Data.SqlClient.SqlCommand y_cmdPPlus = new System.Data.SqlClient.SqlCommand(y_sSQL, p_cnnPPlus);
                dr = y_cmdPPlus.ExecuteReader();
                while (dr.Read())
                {
                    // All three columns are cast without NULL checks, so a NULL ID, name or
                    // function name throws and ends the load.
                    BOMVirtualFunction y_newrow = new BOMVirtualFunction((int)(dr["vf_ID"]), (string)(dr["vf_Name"]), (string)(dr["vf_FunctionName"]));
                    this.Add(y_newrow);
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
    }
}
