/*
 * Holds the routing codes that some BOM_Rules row targets. LoadFromDB loads them in rc_Order order
 * and FindByID looks them up. Each load appends without clearing.
 */
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMRoutingCodeList : List<BOMRoutingCode>
    {
        public BOMRoutingCodeList() : base() { }
        public BOMRoutingCodeList(int capacity) : base(capacity) { }
        public BOMRoutingCodeList(IEnumerable<BOMRoutingCode> collection) : base(collection) { }

        /// <summary>
        /// Returns the first routing code with a matching ID, or null after scanning the whole
        /// list.
        /// </summary>
        public BOMRoutingCode FindByID(int ID)
        {
            foreach (BOMRoutingCode row in this)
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
                // rc_Code is aliased as Name, so the code itself, not a separate name column, ends
                // up in BOMRoutingCode.Name.
                string y_sSQL = "SELECT rc_ID as ID, rc_Code as Name ";
                y_sSQL += "FROM BOM_RoutingCodes ";
                y_sSQL += "WHERE rc_ID IN (SELECT DISTINCT br_TargetRoutingCodeID From BOM_Rules) ";
                y_sSQL += "ORDER BY rc_Order";
                System.Data.SqlClient.SqlCommand y_cmdPPlus = new System.Data.SqlClient.SqlCommand(y_sSQL, p_cnnPPlus);
                dr = y_cmdPPlus.ExecuteReader();
                while (dr.Read())
                {
                    // A NULL ID or code makes the cast throw and stops the load partway.
                    BOMRoutingCode y_newrow = new BOMRoutingCode((int)(dr["ID"]), (string)(dr["Name"]));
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
