/*
 * Keeps the base units (short descriptions) that BOM rules can target and finds one by ID.
 * LoadFromDB fills the list from the database, and BOMRule resolves a rule's br_TargetShortDescID
 * through FindByID.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMBaseUnitList : List<BOMBaseUnit>
    {
        public BOMBaseUnitList()
            : base()
        {
        }

        public BOMBaseUnitList(int capacity)
            : base(capacity)
        {
        }

        public BOMBaseUnitList(IEnumerable<BOMBaseUnit> collection)
            : base(collection)
        {
        }

        /// <summary>
        /// Scans in list order and returns the first record whose ID matches, or null when none
        /// does; if IDs repeat, only the earliest is ever returned.
        /// </summary>
        public BOMBaseUnit FindByID(int ID)
        {
            foreach (BOMBaseUnit s in this)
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
                // Only short descriptions named as br_TargetShortDescID by at least one BOM_Rules
                // row are read, so unused ones are absent.
                String q = "SELECT sd_ID as ID, sd_ShortDescription as Name FROM BOM_ShortDescID WHERE sd_ID IN (SELECT DISTINCT br_TargetShortDescID From BOM_Rules)";
                System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(q, conn);
                r = cmd.ExecuteReader();

                while (r.Read())
                {
                    String name = String.Empty;
                    // A NULL name becomes an empty string; the ID is unboxed directly, so that
                    // column must come back as an int.
                    if (r["Name"] != System.DBNull.Value)
                        name = (string)r["Name"];
                    BOMBaseUnit shortDesc = new BOMBaseUnit((int)r["ID"], name);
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
