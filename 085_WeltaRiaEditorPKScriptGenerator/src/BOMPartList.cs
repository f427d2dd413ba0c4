/*
 * Holds the BOM parts that some BOM_Rules row targets through br_TargetPartID. LoadFromDB appends
 * them and FindByID finds one by ID.
 */
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMPartList : List<BOMPart>
    {
        public BOMPartList() : base() { }
        public BOMPartList(int capacity) : base(capacity) { }
        public BOMPartList(IEnumerable<BOMPart> collection) : base(collection) { }

        /// <summary>
        /// Linear scan that returns the first part with this ID, or null.
        /// </summary>
        public BOMPart FindByID(int ID)
        {
            foreach (BOMPart row in this)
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
                string y_sSQL = "SELECT prt_ID as ID, prt_Name as Name ";
                y_sSQL += "FROM BOM_Parts ";
                // There is no ORDER BY, so the list keeps whatever row order the server returns.
                y_sSQL += "WHERE prt_ID IN (SELECT DISTINCT br_TargetPartID From BOM_Rules)";
                System.Data.SqlClient.SqlCommand y_cmdPPlus = new System.Data.SqlClient.SqlCommand(y_sSQL, p_cnnPPlus);
                dr = y_cmdPPlus.ExecuteReader();
                while (dr.Read())
                {   
                    // Both ID and name must be non-NULL. A NULL makes a cast throw, which ends the
                    // load with the parts read so far already in the list.
                    BOMPart y_newrow = new BOMPart((int)(dr["ID"]), (string)(dr["Name"]));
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
