using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;

namespace ZALDETIA.CommonLibrary.Inventory
{
    /// <summary>
    /// Flattens a multilevel BOM into parts and prices them, using the shared part cost cache
    /// before going to the database.
    /// </summary>
    public static class CostingFunctions
    {
        #region BOM Costing

        /// <summary>
        /// The costing code works by creating a temp table in SQL for parts with the quantity and instructions.
        /// Then it calls the stored procedure that does the joins of the parts table, to the bomgroup and finished work centers
        /// </summary>
        /// <param name="Bom"></param>
        /// <returns></returns>
        public static OverallPartCost GetPartsCostFromBOM(MultilevelBomList Bom, DateTime OrderDate, string InventoryConnection)
        {
            bool bPartCostCalculationFinished = false;
            Guid gSessionID;
            List<PartInfo> lParts;
            OverallPartCost opc;
            StringBuilder sbPopulateCmd;
            string cmdStr;
            int iCmdPartCount;

            // A new session ID per call keeps this call's rows apart from other callers' rows in
            // the shared working table.
            gSessionID = Guid.NewGuid();
            opc = new OverallPartCost();

            opc.OrderDate = OrderDate;
            opc.TodaysDate = DateTime.Today;

            lParts = new List<PartInfo>();

            //Get the parts into a flat list
            ProcessBOMForParts(Bom, 1d, ref lParts);

            sbPopulateCmd = new StringBuilder();
            iCmdPartCount = 0;

            List<PartCost> processedParts;

            // Walks backwards so RemoveAt on a cached part never shifts the indexes still to be
            // visited.
            for (int i = lParts.Count - 1; i >= 0; i--)
            {
                // Special order parts get a null key, which always misses the cache, so they are
                // always priced by the database.
                var cachedCost = PartCostCache.GetCachedItem(GetPartCostKey(lParts[i], OrderDate));
                if (cachedCost != null)
                {
                    PartCost pc = new PartCost(cachedCost);
                    opc.AddPartCost(pc);
                    lParts.RemoveAt(i);
                }
                else
                {
                    PartInfo pi = lParts[i];

                    if (iCmdPartCount == 0)
                    {
                        sbPopulateCmd.AppendLine("INSERT INTO dbo.PartCostingFromBOMWorkingTable (SessionID, PartCode, PartQuantity, WarehouseLocation, SpecialOrder) VALUES ");
                    }
                    else
                    {
                        sbPopulateCmd.AppendLine(",");
                    }
                    sbPopulateCmd.Append("('").Append(gSessionID.ToString()).Append("','");
                    sbPopulateCmd.Append(SQLHelper.MakeSQLStatementSafeQuotesAllowed(pi.Code)).Append("',");
                    // Invariant culture keeps the decimal point a '.' whatever the thread culture
                    // is.
                    sbPopulateCmd.Append(pi.Value.ToString(CultureInfo.InvariantCulture)).Append(",'");
                    sbPopulateCmd.Append(SQLHelper.MakeSQLStatementSafeQuotesAllowed(pi.WarehouseLocation)).Append("',");
                    sbPopulateCmd.Append(Convert.ToInt32(pi.IsSpecialOrder).ToString()).Append(")");

                    // Rows are batched ten to an INSERT statement. For example, 23 uncached parts
                    // give statements of 10, 10 and 3 rows, and only the full statements end with
                    // a semicolon.
                    if (iCmdPartCount < 9)
                    {
                        iCmdPartCount += 1;
                    }
                    else
                    {
                        sbPopulateCmd.AppendLine(";");
                        iCmdPartCount = 0;
                    }
                }
            }

            // An empty command means every part came from the cache, so the database is not
            // touched at all.
            if (sbPopulateCmd.Length > 0)
            {

                processedParts = new List<PartCost>();

                SqlServerRetry retry = new SqlServerRetry(InventoryConnection, (Action<RetryError>)null);

                // Inform the Retry object about the code to execute with the retry logic
                retry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
                {
                    // Once a pass has read every result, a retry only repeats the cleanup below.
                    // Clearing first means rows read in a failed attempt are not added twice.
                    if (bPartCostCalculationFinished == false) {
                        processedParts.Clear();

                        cmdStr = sbPopulateCmd.ToString();
                        using (SqlCommand cmd = new SqlCommand(cmdStr, conn, trans))
                        {
                            cmd.ExecuteNonQuery();
                        }

                        cmdStr = "CalculatePartCostFromBOM";
                        using (SqlCommand cmd = new SqlCommand(cmdStr, conn, trans))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.CommandTimeout = 540;

                            cmd.Parameters.Add("@SessionID", SqlDbType.UniqueIdentifier);
                            cmd.Parameters["@SessionID"].Value = gSessionID;

                            cmd.Parameters.Add("@OrderDate", SqlDbType.SmallDateTime);
                            // The procedure is passed the day after the order date, not the order
                            // date itself.
                            cmd.Parameters["@OrderDate"].Value = OrderDate.AddDays(1); //for Vendor Cost Enhancement

                            using (SqlDataReader dr = cmd.ExecuteReader())
                            {
                                // Result rows are matched to the uncached parts from the last to
                                // the first. This needs the procedure to return exactly one row
                                // per inserted part, in the order the parts were inserted, or the
                                // wrong PartInfo is paired with a row.
                                int i = lParts.Count - 1;
                                while (dr.Read())
                                {
                                    PartInfo pi = lParts[i];
                                    PartCost pc = new PartCost();

                                    if (dr["PartCode"] != DBNull.Value)
                                        pc.PartCode = dr["PartCode"].ToString();
                                    if (dr["Description"] != DBNull.Value)
                                        pc.Description = dr["Description"].ToString();
                                    if (dr["UOMStock"] != DBNull.Value)
                                        pc.UOM = dr["UOMStock"].ToString();
                                    if (dr["PartQuantity"] != DBNull.Value)
                                        pc.PartQuantity = Convert.ToDecimal(dr["PartQuantity"]);

                                    bool instructionCostApplied = false;
                                    // Instruction pricing applies only when all three columns are
                                    // present and the part has an instruction with a decimal value
                                    // under that name. Otherwise the database order and current
                                    // costs are used.
                                    if (dr["SpecialOrder"] != DBNull.Value &&
                                        dr["BaseCostPartInstruction"] != DBNull.Value &&
                                        dr["VendorCost"] != DBNull.Value)
                                    {
                                        string baseCostInstruction = dr["BaseCostPartInstruction"].ToString();
                                        decimal partVendorCost = Convert.ToDecimal(dr["VendorCost"]);

                                        decimal? instructionCost = pi.GetCostFromPartInstruction(baseCostInstruction, partVendorCost);
                                        if (instructionCost.HasValue)
                                        {
                                            pc.OrderCost = instructionCost.Value;
                                            pc.CurrentCost = instructionCost.Value;
                                            instructionCostApplied = true;
                                        }
                                    }

                                    if (!instructionCostApplied)
                                    {
                                        if (dr["OrderCost"] != DBNull.Value)
                                            pc.OrderCost = Convert.ToDecimal(dr["OrderCost"]);
                                        if (dr["CurrentCost"] != DBNull.Value)
                                            pc.CurrentCost = Convert.ToDecimal(dr["CurrentCost"]);
                                    }

                                    // Special order parts are never cached, because their key
                                    // would be null.
                                    if (!pi.IsSpecialOrder)
                                    {
                                        PartCostCache.SetCachedItem(GetPartCostKey(pi, OrderDate), pc);
                                    }
                                    processedParts.Add(new PartCost(pc));

                                    i -= 1;
                                }
                            }
                        }

                        bPartCostCalculationFinished = true;
                    }

                    // The cleanup runs on every attempt, including a retry that comes after the
                    // calculation has finished.
                    using (SqlCommand cmd = new SqlCommand("DeleteFromPartCostingFromBOMWorkingTable", conn, trans))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = 540;

                        cmd.Parameters.Add("@SessionID", SqlDbType.UniqueIdentifier);
                        cmd.Parameters["@SessionID"].Value = gSessionID;

                        cmd.ExecuteNonQuery();
                    }
                });

                // Add the processed parts at once to avoid issues with duplicates when the retry occurs
                opc.AddPartCosts(processedParts);
            }

            // Sorting by code, then quantity, then current cost gives a stable order, so results
            // from the cache and from the database mix predictably.
            opc.Parts.Sort(SortPartCostByCode);

            return opc;
        }

        private static string GetPartCostKey(PartInfo oPart, DateTime orderDate)
        {
            if (oPart.IsSpecialOrder)
            {
                return null;
            }

            // The key includes the quantity, the warehouse location and the order date, so the
            // same part at a different quantity or date is cached as a separate entry.
            return "PartCost_" + (oPart.Code ?? string.Empty) + "_" + oPart.Value.ToString() + "_" + (oPart.WarehouseLocation ?? string.Empty) + "_" + orderDate.ToString();
        }

        /// <summary>
        /// Creates a flat version of the bom where the multiplier is aggregeated through the levels to give a quanity per parent unit.
        /// Groups that have quantity last are also included at the correct multiplier of the child parts.
        /// 
        /// If you call this on a bom you got from the FinishedDoor or XW, it will create a flat bom for each lite/panel in the order.
        /// You can then use these flat boms to recalculate the bom for the various finishing groups, which ensures the final quantities
        /// of parts match the rounding done in the order.
        /// </summary>
        /// <param name="multiBOM"></param>
        /// <returns></returns>
        public static MultiLevelBOMFlatList GetFlatBOM(ZALDETIAArrayList multiBOM)
        {
            // Window BOMs are keyed by their ReferenceID as a Guid; every other BOM type goes
            // under Guid.Empty.
            MultiLevelBOMFlatList mlbfl = new MultiLevelBOMFlatList();

            foreach (MultilevelBom bom in multiBOM)
            {
                if (bom.BomAssemblyType == BomAssemblyTypes.Window)
                    mlbfl.Add(new Guid(bom.ReferenceID), AddFlatBOM(new Guid(bom.ReferenceID), bom));
                else
                    mlbfl.Add(Guid.Empty, AddFlatBOM(Guid.Empty, bom));
            }

            return mlbfl;
        }

        private static MultiLevelBOMFlat AddFlatBOM(Guid windowID, MultilevelBom bom)
        {
            MultiLevelBOMFlat mlbf = new MultiLevelBOMFlat(windowID);

            //add the top-level first, so that it ends up on the finished doors records
            mlbf.MultilevelBoms.Add(new MultilevelBomWithCost(bom));

            mlbf.MultilevelBoms.AddRange(AddFlatBOMChildren(bom));

            return mlbf;
        }

        private static List<MultilevelBomWithCost> AddFlatBOMChildren(MultilevelBom bom)
        {
            List<MultilevelBomWithCost> mbl = new List<MultilevelBomWithCost>();

            foreach (MultilevelBom child in bom)
            {
                mbl.Add(new MultilevelBomWithCost(child));

                mbl.AddRange(AddFlatBOMChildren(child));
            }

            // Flattening empties the child lists of the caller's BOM tree, so the tree cannot be
            // walked again afterwards.
            bom.Clear();

            return mbl;
        }

        /// <summary>
        /// Sums quantities per part code, merging the same part across warehouse locations and
        /// special order flags.
        /// </summary>
        public static void ProcessBOMForParts(MultilevelBomList mlbl, double Multiplier, ref Dictionary<string, double> dicPartList)
        {
            List<PartInfo> lPartInfoList = new List<PartInfo>();

            ProcessBOMForParts(mlbl, Multiplier, ref lPartInfoList);

            foreach (PartInfo pi in lPartInfoList)
            {
                string sPartCode = pi.Code;
                if (!dicPartList.ContainsKey(sPartCode))
                {
                    dicPartList.Add(sPartCode, pi.Value);
                }
                else
                {
                    dicPartList[sPartCode] = dicPartList[sPartCode] + pi.Value;
                }
            }
        }

        public static void ProcessBOMForParts(MultilevelBomList mlbl, double multiplier, ref List<PartInfo> partList)
        {
            //First process the top level BOM of the multilevel BOM
            foreach (object o in mlbl)
            {
                ProcessBOM((MultilevelBom)o, 1, ref partList);
            }
        }

        private static void ProcessBOM(MultilevelBom Bom, double Multiplier, ref List<PartInfo> partList)
        {
            foreach (object o in Bom)
            {
                // Multipliers compound down the levels. For example, a child of a BOM with Value
                // 2, reached under multiplier 3, is processed with multiplier 6.
                ProcessBOM((MultilevelBom)o, Bom.Value * Multiplier, ref partList);
            }

            foreach (MultilevelBomPart part in Bom.Parts)
            {
                partList.Add(new PartInfo(Bom, part, Multiplier));
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Sorts by Part Code, Part Quantity, then finally Current Cost
        /// </summary>
        /// <param name="x">PartCost to compare</param>
        /// <param name="y">PartCost to compare</param>
        /// <returns>Indicator for sorting</returns>
        private static int SortPartCostByCode(PartCost x, PartCost y)
        {
            if (x == null)
            {
                if (y == null) return 0;
                else return -1;
            }
            else
            {
                if (y == null) return 1;
                else
                {
                    int retval = x.PartCode.CompareTo(y.PartCode);//if x is built from the same part by dif quantity, make sure the dif qtys all get together in the debit credit text output.

                    if (retval == 0)
                    {
                        retval = x.PartQuantity.CompareTo(y.PartQuantity);//if 2 parts have the same quantity dif cost keep the right order.
                        if (retval == 0)
                            retval = x.CurrentCost.CompareTo(y.CurrentCost);
                    }

                    return retval;
                }
            }
        }

        #endregion
    }
}
