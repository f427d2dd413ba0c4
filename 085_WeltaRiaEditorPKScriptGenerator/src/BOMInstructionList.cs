/*
 * Holds the BOM instructions that at least one BOM_Rules row targets, as either an assembly
 * instruction or a part instruction. LoadFromDB fills the list and FindByID looks rows up. Loading
 * appends without clearing the list, so a second call adds the same rows again.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMInstructionList : List<BOMInstruction>
    {
        public BOMInstructionList() : base() { }
        public BOMInstructionList(int capacity) : base(capacity) { }
        public BOMInstructionList(IEnumerable<BOMInstruction> collection) : base(collection) { }

        /// <summary>
        /// Scans the list in order and returns the first row whose ID matches, or null when none
        /// does; if IDs repeat, the earlier row wins.
        /// </summary>
        public BOMInstruction FindByID(int ID)
        {
            foreach (BOMInstruction row in this)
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
                string y_sSQL = "SELECT inst_ID as ID, inst_Name as Name ";
                y_sSQL += "FROM BOM_Instructions ";
                // The two IN lists are joined with OR against BOM_Instructions, so an instruction
                // used as both an assembly target and a part target still comes back only once.
                y_sSQL += "WHERE inst_ID IN (SELECT DISTINCT br_TargetAssmInstrID From BOM_Rules) ";
                y_sSQL += "or inst_ID IN (SELECT DISTINCT br_TargetPartInstrID From BOM_Rules)";
                System.Data.SqlClient.SqlCommand y_cmdPPlus = new System.Data.SqlClient.SqlCommand(y_sSQL, p_cnnPPlus);
                dr = y_cmdPPlus.ExecuteReader();
                while (dr.Read())
                {
                    string p_sName = string.Empty;
                    // A NULL name becomes an empty string. A NULL or non-int ID still makes the
                    // cast below throw, which ends the load with the rows read so far left in the
                    // list.
                    if ((dr["Name"] != DBNull.Value))
                    {
                        p_sName = (string)(dr["Name"]);
                    }
                    BOMInstruction y_newrow = new BOMInstruction((int)(dr["ID"]), p_sName);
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
