/*
 * Keeps the assemblies that BOM rules can target and finds one by ID. LoadFromDB fills the list
 * from the database, and BOMRule resolves a rule's target assembly ID through FindByID.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMAssemblyList : List<BOMAssembly>
    {
        public BOMAssemblyList()
            : base()
        {
        }

        public BOMAssemblyList(int capacity)
            : base(capacity)
        {
        }

        public BOMAssemblyList(IEnumerable<BOMAssembly> collection)
            : base(collection)
        {
        }

        /// <summary>
        /// Scans in list order and returns the first record whose ID matches, or null when none
        /// does; if IDs repeat, only the earliest is ever returned.
        /// </summary>
        public BOMAssembly FindByID(int ID)
        {
            foreach (BOMAssembly s in this)
                if (s.ID == ID)
                    return s;
            return null;
        }

        /// <summary>
        /// Appends rows without clearing first, so a second call adds every record again.
        /// </summary>
        public void LoadFromDB(String sPPlusConnection)
        {
            System.Data.SqlClient.SqlConnection conn = new System.Data.SqlClient.SqlConnection(sPPlusConnection);
            conn.Open();
            System.Data.SqlClient.SqlDataReader r = null;
            try
            {
                // Only assemblies named as br_TargetAssemblyID by at least one BOM_Rules row are
                // read, so assemblies that no rule uses are absent.
                String q = "SELECT asm_ID as ID, asm_Name as Name FROM BOM_Assemblies WHERE asm_ID IN (SELECT DISTINCT br_TargetAssemblyID From BOM_Rules)";
                System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(q, conn);
                r = cmd.ExecuteReader();

                while (r.Read())
                {
                    String name = String.Empty;
                    // A NULL name becomes an empty string; the ID is unboxed directly, so that
                    // column must come back as an int.
                    if (r["Name"] != System.DBNull.Value)
                        name = (string)r["Name"];
                    BOMAssembly shortDesc = new BOMAssembly((int)r["ID"], name);
                    this.Add(shortDesc);
                }
            }
            finally
            {
                if (r != null)
                    r.Close();
                conn.Close();
            }
        }
    }
}
