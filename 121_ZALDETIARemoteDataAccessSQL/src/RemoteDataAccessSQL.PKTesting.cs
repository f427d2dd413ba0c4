/*
 * Loads, saves, moves and deletes PKTest rows with their price mods, customer price mods,
 * discounts, nomenclature answers and compressed QA snapshot, and stores compressed attribute
 * lists for each group. Public reads pass a lambda to m_oRetry.ExecuteWithRetry, which supplies
 * the SqlConnection. Writes use the overload that also supplies a SqlTransaction. The private
 * helpers take that connection and transaction, so all child-table work of one save shares them.
 * AddPKTest writes the main row first, then replaces each child table by deleting the test's rows
 * and inserting the new set. Compressed columns go through Zip.ZipData on write and Zip.UnZipData
 * on read.
 */
using System;
using System.Data;
using System.Text;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using Newtonsoft.Json.Linq;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
  	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
		/// <summary>
		/// Reads the short form of every test in one group in a single query, ordered by PKTestID;
		/// blob columns such as BOM and Drawing are not selected. When includePriceMods is true,
		/// each test also gets its PKTestPriceMods list, which costs one extra query per test on
		/// the same connection.
		/// </summary>
		public override PKTestList GetAllPKTestsLimitedInfo(int PKTestGroupID, bool includePriceMods)
		{
			return m_oRetry.ExecuteWithRetry(
				(conn) =>
				{
					var list = new PKTestList();

					using(var sqlcmd = new SqlCommand("select PKTestID, Name, Price, PKTestGroupID, PKVersion, MaxRunTime, CustomerListPrice, BrandID, EDIImported, WidthDisplayName, HeightDisplayName from PKTest where PKTestGroupID = @PKTestGroupID order by PKTestID", conn))
					{
						sqlcmd.Parameters.AddWithValue("@PKTestGroupID", PKTestGroupID);

						using (var dr = sqlcmd.ExecuteReader())
						{
							while (dr.Read())
							{
								var oPKTest = new PKTest();

								// Columns 0 to 4 are read without a null check, so a NULL in
								// PKTestID, Name, Price, PKTestGroupID or PKVersion makes the read
								// throw.
								oPKTest.PKTestID = dr.GetInt32(0);
								oPKTest.Name = dr.GetString(1);
								oPKTest.Price = System.Convert.ToDouble(dr[2]);
								oPKTest.PKTestGroupID = dr.GetInt32(3);
								// The group name comes from a separate GetPKTestGroup call for
								// each row read, so a group of N tests makes N such calls.
								oPKTest.PKTestGroupName = GetPKTestGroup(oPKTest.PKTestGroupID).Name;
								oPKTest.PKVersion = dr.GetInt32(4);
								// Nullable columns leave the PKTest property at its default when
								// the value is NULL.
								if(!dr.IsDBNull(5))
								{
									oPKTest.MaxRunTime = dr.GetInt32(5);
								}
								if (!dr.IsDBNull(6))
								   oPKTest.PriceCustomer = System.Convert.ToDouble(dr[6]);
								if ( !dr.IsDBNull(7) )
								    oPKTest.BrandID = System.Convert.ToInt32(dr[7]);
								// The last three columns are checked and read by name rather than
								// by index; both forms refer to the same select list.
								if (dr["EDIImported"] != DBNull.Value)
								{
									oPKTest.EDIImported = System.Convert.ToBoolean(dr["EDIImported"]);
								}
								if (dr["WidthDisplayName"] != DBNull.Value)
								    oPKTest.WidthDisplayName = (string)dr["WidthDisplayName"];
								if (dr["HeightDisplayName"] != DBNull.Value)
									oPKTest.HeightDisplayName = (string)dr["HeightDisplayName"];

								list.Add(oPKTest);
							}
						}
					}

					// Price mods are fetched only after the reader is disposed, because the
					// connection is reused and a SqlConnection without MARS allows only one open
					// reader at a time.
					if (includePriceMods)
					{
							foreach (var t in list)
							{
									t.PriceMods = GetPKTestPriceMods(t.PKTestID, conn);
							}
					}
					return list;
				});
		}

		/// <summary>
		/// Builds the full version of each test in a group. One short-form query lists the IDs,
		/// then GetPKTest runs separately for each, so a group of 20 tests costs 21
		/// ExecuteWithRetry calls. The order follows PKTestID as returned by the short query.
		/// </summary>
		public override PKTestList GetAllPKTests(int ID)
		{
			var list = new PKTestList();
			var limitedTestList = GetAllPKTestsLimitedInfo(ID, false);

			foreach(var item in limitedTestList)
			{
				list.Add(GetPKTest(item.PKTestID));
			}

			return list;
		}

		/// <summary>
		/// Resolves the ID by name within the group and loads that test; when no name matches,
		/// GetPKTestID returns 0 and the load proceeds with ID 0.
		/// </summary>
		public override PKTest GetPKTest(string Name, int GroupID)
		{
			int ID = GetPKTestID(Name, GroupID);
			return GetPKTest(ID);
		}

		/// <summary>
		/// Loads one test with every column, its group's ClientID and Name through a left join, and
		/// its QA snapshot. It then fills the price mods, customer price mods, line attributes and
		/// nomenclature data with further queries on the same connection. If no PKTest row matches,
		/// the object keeps its defaults and the follow-up loads still run with its PKTestID.
		/// </summary>
		public override PKTest GetPKTest(int ID)
		{
			return m_oRetry.ExecuteWithRetry(
				(conn) =>
				{
					var PKTest = new PKTest();

					// Both joins are left joins, so a test with no group row or no snapshot row
					// still returns a row, with NULLs in columns 22 to 24.
					string strSQL = "select t.PKTestID, t.Name, t.Price, t.PKTestGroupID, t.UnitConfiguration, t.PKVersion, t.SyncPrice, t.comment, t.BOM, t.Drawing, t.MaxRunTime, t.productcode, t.CustomerListPrice, t.PartNumber, t.BOMOverRide, t.BrandID, t.EDIImported, t.WidthDisplayName, t.HeightDisplayName, t.BaselineSessionID, t.ConfiguratorContext, t.ClientID, g.ClientID as PKTestGroupClientID, g.Name as PKTestGroupName, s.QASnapshot from PKTest t left join PKTestGroup g on g.PKTestGroupID = t.PKTestGroupID left join PKTestQASnapshot s on s.PKTestID = t.PKTestID where t.PKTestID = @PKTestID";
					using (var cmd = CreateCommand(conn, strSQL, CommandType.Text, null))
					{
						cmd.Parameters.AddWithValue("@PKTestID", ID);

						using (var dr = cmd.ExecuteReader())
						{
							if (dr.Read())
							{
								PKTest.PKTestID = dr.GetInt32(0);
								PKTest.Name = dr.GetString(1);
								PKTest.Price = System.Convert.ToDouble(dr[2]);
								PKTest.PKTestGroupID = dr.GetInt32(3);
								if (!dr.IsDBNull(4))
								{
									PKTest.UnitConfigurationNative = (byte[])dr[4];
								}
								PKTest.PKVersion = dr.GetInt32(5);
								// SyncPrice is read as an int and any nonzero value becomes true;
								// a NULL here throws.
								PKTest.SyncPrice = System.Convert.ToBoolean(dr.GetInt32(6));
								if (!dr.IsDBNull(7))
								{
									PKTest.Comment = dr.GetString(7);
								}
								if (!dr.IsDBNull(8))
								{
									PKTest.BOMNative = (byte[])dr[8];
								}
								if (!dr.IsDBNull(9))
								{
									PKTest.DrawingNative = (byte[])dr[9];
								}
								if (!dr.IsDBNull(10))
								{
									PKTest.MaxRunTime = dr.GetInt32(10);
								}
								if (!dr.IsDBNull(11))
								{
									PKTest.ProductCode = dr.GetString(11);
								}
								if (!dr.IsDBNull(12))
								{
									PKTest.PriceCustomer = System.Convert.ToDouble(dr[12]);
								}
								// The index held in STD_LIM_FIELDS has to match PartNumber's
								// position in the select list, which is 13 counting from 0.
								if (!dr.IsDBNull(STD_LIM_FIELDS))
								{
									PKTest.PartNumber = System.Convert.ToInt32(dr[STD_LIM_FIELDS]);
								}
								if (!dr.IsDBNull(14))
								{
									PKTest.BOMOverRide = System.Convert.ToBoolean(dr[14]);
								}
								if (!dr.IsDBNull(15))
								{
									PKTest.BrandID = System.Convert.ToInt32(dr[15]);
								}
								if (dr["EDIImported"] != DBNull.Value)
								{
									PKTest.EDIImported = System.Convert.ToBoolean(dr["EDIImported"]);
								}
								if (dr["WidthDisplayName"] != DBNull.Value)
									PKTest.WidthDisplayName = (string)dr["WidthDisplayName"];
								if (dr["HeightDisplayName"] != DBNull.Value)
									PKTest.HeightDisplayName = (string)dr["HeightDisplayName"];

								// Column 19 is BaselineSessionID; it stays unset when NULL,
								// matching AddPKTest, which writes DBNull when the property has no
								// value.
								if (!dr.IsDBNull(19))
								{
									PKTest.BaselineSessionID = dr.GetInt32(19);
								}
								// A NULL context reads as WebConfiguratorContext.None.
								if (dr["ConfiguratorContext"] != DBNull.Value)
								{
									PKTest.ConfiguratorContext = (WebConfiguratorContext)Convert.ToInt32(dr["ConfiguratorContext"]);
								}
								else
								{
									PKTest.ConfiguratorContext = WebConfiguratorContext.None;
								}

								// The test's own ClientID takes priority. When it is NULL or
								// Guid.Empty, the group's ClientID from column 22 is used. If both
								// are missing, ClientID keeps its default.
								if (!dr.IsDBNull(21))
								{
									PKTest.ClientID = dr.GetGuid(21);
								}
								if (PKTest.ClientID == Guid.Empty && !dr.IsDBNull(22))
								{
									PKTest.ClientID = dr.GetGuid(22);
								}

								// With no matching group row, the left join yields NULL, which is
								// read here as an empty string.
								PKTest.PKTestGroupName = dr.IsDBNull(23) ? string.Empty : dr.GetString(23);

								if (!dr.IsDBNull(24))
								{
									// The snapshot is stored compressed and is unzipped into a
									// string here; SavePKTestSnapshot writes it with Zip.ZipData.
									PKTest.QASnapshot = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])dr[24]);
								}
							}
						}
					}

					// These four loads run after the reader is disposed, since they issue their
					// own commands on the same connection.
					PKTest.PriceMods = GetPKTestPriceMods(PKTest.PKTestID, conn);
					PKTest.PriceModsCustomer = GetPKTestPriceModsCustomer(PKTest.PKTestID, conn);
					PKTest.LinePKAttributes = LoadPKTestTotalLinePKAttributes(PKTest.PKTestID, conn);
					PKTest.NomenclaturePKTestData = GetNomenclatureTestResultData(PKTest.PKTestID, conn);

					return PKTest;
				});
		}

		#region Misc Line Stuff
		/// <summary>
		/// Returns the test's rows from PKTestPriceMods sorted by ModOrder, or an empty list when
		/// there are none. ModValue goes through Convert.ToSingle, and ModVisible is stored as an
		/// int in which any nonzero value reads as true. The caller supplies an open connection and
		/// no transaction.
		/// </summary>
		private PKTestPriceModList GetPKTestPriceMods(int ID, SqlConnection pplusConn)
		{
			var list = new PKTestPriceModList();
			string strSQL;


			strSQL = "select PriceModID, ModName, ModValue, ModVisible, ModOrder, LineItemNumber from PKTestPriceMods where PKTestID = @ID order by modorder";

			using (var sqlcmd = CreateCommand(pplusConn, strSQL, CommandType.Text, null))
			{
				sqlcmd.Parameters.AddWithValue("@ID", ID);

				using (var dr = sqlcmd.ExecuteReader())
				{
					while (dr.Read())
					{
						var unitMod = new PKTestPriceMod();
						unitMod.PriceModID = dr.GetInt32(0);
						unitMod.ModName = dr.GetString(1);
						unitMod.ModValue = System.Convert.ToSingle(dr[2]);
						unitMod.ModVisible = System.Convert.ToBoolean(dr.GetInt32(3));
						unitMod.ModOrder = dr.GetInt32(4);
						unitMod.LineItemNumber = dr.GetInt32(5);

						list.Add(unitMod);
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Same columns and conversions as GetPKTestPriceMods, but read from
		/// PKTestPriceModsCustomerList, the table into which AddPKTest writes PriceModsCustomer.
		/// </summary>
		private PKTestPriceModList GetPKTestPriceModsCustomer(int ID, SqlConnection pplusConn)
		{
			var list = new PKTestPriceModList();
			var strSQL = "select PriceModID, ModName, ModValue, ModVisible, ModOrder, LineItemNumber from PKTestPriceModsCustomerList where PKTestID = @ID order by modorder";

			using (var sqlcmd = CreateCommand(pplusConn, strSQL, CommandType.Text, null))
			{
				sqlcmd.Parameters.AddWithValue("@ID", ID);

				using (var dr = sqlcmd.ExecuteReader())
				{
					while (dr.Read())
					{
						var unitMod = new PKTestPriceMod();
						unitMod.PriceModID = dr.GetInt32(0);
						unitMod.ModName = dr.GetString(1);
						unitMod.ModValue = System.Convert.ToSingle(dr[2]);
						unitMod.ModVisible = System.Convert.ToBoolean(dr.GetInt32(3));
						unitMod.ModOrder = dr.GetInt32(4);
						unitMod.LineItemNumber = dr.GetInt32(5);

						list.Add(unitMod);
					}
				}
			}
			return list;
		}
		#endregion

		/// <summary>
		/// Removes every nomenclature row of the test inside the caller's transaction. AddPKTest
		/// calls it before reinserting the current answers, so a save always replaces the full set.
		/// </summary>
		private void DeleteNomenclature(int ID, SqlConnection conn, SqlTransaction trans)
		{
			using (var cmd2 = new SqlCommand("DELETE FROM PKTestNomenclature where PKTestID = @TestCaseID", conn, trans))
			{
				cmd2.Parameters.AddWithValue("@TestCaseID", ID);
				cmd2.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// This helper and the two below each clear one child table for a test inside the caller's
		/// transaction. AddPKTest runs them before AddPKTestPriceMods, so the saved lists replace
		/// the old rows instead of adding to them.
		/// </summary>
		private void DeletePKTestPriceMods(int pkTestID, SqlConnection conn, SqlTransaction trans)
		{
			using (var sqlcmd = new SqlCommand("delete FROM PKTestPriceMods where PKTestID = @id", conn, trans))
			{
				sqlcmd.Parameters.AddWithValue("@id", pkTestID);
				sqlcmd.ExecuteNonQuery();
			}
		}

		private void DeletePKTestDiscounts(int pkTestID, SqlConnection conn, SqlTransaction trans)
		{
			using (var sqlcmd = new SqlCommand("delete FROM PKTestDiscounts where PKTestID = @id", conn, trans))
			{
				sqlcmd.Parameters.AddWithValue("@id", pkTestID);
				sqlcmd.ExecuteNonQuery();
			}
		}

		private void DeletePKTestPriceModsCustomer(int pkTestID, SqlConnection conn, SqlTransaction trans)
		{
			using (var sqlcmd = new SqlCommand("delete FROM PKTestPriceModsCustomerList where PKTestID = @id", conn, trans))
			{
				sqlcmd.Parameters.AddWithValue("@id", pkTestID);
				sqlcmd.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Deletes the PKTest row with this ID in a transaction supplied by
		/// m_oRetry.ExecuteWithRetry; no error is raised when no row matches.
		/// </summary>
		public override void DeletePKTest(int ID)
		{
			m_oRetry.ExecuteWithRetry(
				(conn, trans) =>
				{
					using (var cmd = new SqlCommand("delete FROM PKTest where PKTestID = @PKTestID", conn, trans))
					{
						cmd.Parameters.AddWithValue("@PKTestID", ID);
						cmd.ExecuteNonQuery();
					}
				});
		}

		private void AddPKTestPriceMods(int PKTestID, PKTestPriceModList alList, string tableName, SqlConnection conn, SqlTransaction trans)
		{
			StringBuilder sb = new StringBuilder();

			if (alList != null && alList.Count > 0)
            {
				// The number of extra fields is just a wild guess that made an arbitrary
				// number of INSERT statements run against the database in a single batch.
				// It is not a very important number to be super accurate about; it just
				// needs to be lower than SQL Server's limit of 2,100 parameterized fields.
				int remainingFields = RemoteDataAccessSQL.NumberOfExtraFields;

				using (SqlCommand command = new SqlCommand())
				{
					command.Connection = conn;
					command.Transaction = trans;
					command.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
					command.Parameters.AddWithValue("@PKTestID", PKTestID);

					for(int i = 0; i < alList.Count; i++)
                    {
						var priceMod = alList[i];

						sb.AppendLine("INSERT INTO [dbo].[" + tableName + "]([PKTestID],[ModName],[ModValue],[ModVisible],[ModOrder],[LineItemNumber])");
						sb.AppendLine("VALUES (@PKTestID,@modName" + i.ToString() + ",@modValue" + i.ToString() + ",@modVisible" + i.ToString() + ",@modOrder" + i.ToString() + ",@lineItemNumber" + i.ToString() + ")");

						command.Parameters.AddWithValue("@modName" + i.ToString(), priceMod.ModName);
						command.Parameters.AddWithValue("@modValue" + i.ToString(), priceMod.ModValue);
						command.Parameters.AddWithValue("@modVisible" + i.ToString(), priceMod.ModVisible);
						command.Parameters.AddWithValue("@modOrder" + i.ToString(), priceMod.ModOrder);
						command.Parameters.AddWithValue("@lineItemNumber" + i.ToString(), priceMod.LineItemNumber);

						// A batch is sent when i is a positive multiple of remainingFields. If
						// remainingFields were 100, items 0 to 100 would go in a first batch of
						// 101 statements and 506 parameters, then items 101 to 200 in the next,
						// and so on. The tail left after the loop is sent below.
						if (i > 0 && i % remainingFields == 0)
                        {
							command.CommandText = sb.ToString();
							command.ExecuteNonQuery();

							// Clear also removes @PKTestID, so it is added again before the next
							// batch. The numbered names keep counting from i, which causes no
							// clash because each batch carries only its own parameters.
							command.Parameters.Clear();
							command.CommandText = "";
							command.Parameters.AddWithValue("@PKTestID", PKTestID);
							sb = new StringBuilder();
                        }
					}

					// Sends whatever statements remain after the last full batch. When the list
					// ends exactly on a flush point, such as 101 items with a batch size of 100,
					// sb is empty and nothing more runs.
					if (sb.Length > 0)
					{
						command.CommandText = sb.ToString();
						command.ExecuteNonQuery();
					}
				}
			}
		}

		/// <summary>
		/// Moves a test to another group inside one transaction. It updates both PKTest and the
		/// PKTestGroupID copies held in the test's PKTestNomenclature rows, so the two stay in
		/// step.
		/// </summary>
		public override void MovePKTest(int PKTestID, int GroupID)
		{
			m_oRetry.ExecuteWithRetry(
				(conn, trans) =>
				{
					using (var sqlcmd = new SqlCommand("update pktest set pktestgroupid = @GroupID where pktestid = @PKTestID", conn, trans))
					{
						sqlcmd.Parameters.AddWithValue("@GroupID", GroupID);
						sqlcmd.Parameters.AddWithValue("@PKTestID", PKTestID);
						sqlcmd.ExecuteNonQuery();
					}

					using (var sqlcmd = new SqlCommand(String.Format("UPDATE PKTestNomenclature SET PKTestGroupID = @PKTestGroupID WHERE PKTestID = @PKTestID"), conn, trans))
					{
						sqlcmd.Parameters.AddWithValue("@PKTestGroupID", GroupID);
						sqlcmd.Parameters.AddWithValue("@PKTestID", PKTestID);
						sqlcmd.ExecuteNonQuery();
					}
				});
		}

		/// <summary>
		/// If the tset case exist then we don't need to add new one just update the existing one.
		/// if not then add the new one.
		/// </summary>
		/// <param name="Test"></param>
		/// <returns> pktestid this will avoid refreshing the entire tree.</returns>
		public override int AddPKTest(PKTest Test)
		{
			// Everything below runs in one transaction from m_oRetry.ExecuteWithRetry. The main
			// row is written first because the child tables need its ID, and for a new test that
			// ID is only known after the insert.
			return m_oRetry.ExecuteWithRetry(
				(conn, trans) =>
				{
					int pktestid = 0;

					SqlDataAdapter adapter = new SqlDataAdapter();

					// The select fetches the existing row, if any, so the same DataSet drives
					// either an insert or an update; a PKTestID with no stored row gives an empty
					// table, and a new row is built.
					SqlCommand command = new SqlCommand("SELECT PKTest.* FROM PKTest where PKTestID = @PKTestID", conn, trans);
					command.CommandType = CommandType.Text;
					command.CommandTimeout = CommandTimeOut;
					command.Parameters.AddWithValue("@PKTestID", Test.PKTestID);

					adapter = new SqlDataAdapter(command);
					// SqlCommandBuilder generates the INSERT and UPDATE commands from the select.
					// AddWithKey loads the primary key, which the builder needs to form the
					// UPDATE's WHERE clause.
					SqlCommandBuilder cmdBuilder = new SqlCommandBuilder(adapter);
					adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

					DataSet ds = new DataSet();
					adapter.Fill(ds, "PKTest");

					DataRow dr;
					bool existingRow = false;

					if (ds.Tables[0].Rows.Count > 0)
					{
						dr = ds.Tables[0].Rows[0];
						existingRow = true;
					}
					else
					{
						dr = ds.Tables[0].NewRow();
						existingRow = false;
					}

					dr["Name"] = Test.Name;
					dr["Price"] = Test.Price;
					dr["DealerPrice"] = Test.DealerPrice;
					dr["PKVersion"] = Test.PKVersion;
					dr["PKTestGroupID"] = Test.PKTestGroupID;
					dr["SyncPrice"] = Test.SyncPrice;
					dr["MaxRunTime"] = Test.MaxRunTime;
					dr["CustomerListPrice"] = Test.PriceCustomer;
					// Null or empty strings and byte arrays are stored as NULL rather than as
					// empty values; GetPKTest then leaves the matching properties at their
					// defaults.
					if (Test.ProductCode != null && Test.ProductCode.Length > 0)
					{
						dr["ProductCode"] = Test.ProductCode;
					}
					else
					{
						dr["ProductCode"] = DBNull.Value;
					}
					dr["PartNumber"] = Test.PartNumber;

					if (Test.Comment != null && Test.Comment.Length > 0)
					{
						dr["Comment"] = Test.Comment;
					}
					else
					{
						dr["Comment"] = DBNull.Value;
					}

					if (Test.UnitConfigurationNative != null && Test.UnitConfigurationNative.GetLength(0) > 0)
					{
						dr["UnitConfiguration"] = Test.UnitConfigurationNative;
					}
					else
					{
						dr["UnitConfiguration"] = DBNull.Value;
					}

					if (Test.UnitConfigurationNative != null && Test.UnitConfigurationNative.GetLength(0) > 0)
					{
						dr["UnitConfiguration"] = Test.UnitConfigurationNative;
					}
					else
					{
						dr["UnitConfiguration"] = DBNull.Value;
					}

					if (Test.BOMNative != null && Test.BOMNative.GetLength(0) > 0)
					{
						dr["BOM"] = Test.BOMNative;
					}
					else
					{
						dr["BOM"] = DBNull.Value;
					}

					if (Test.DrawingNative != null && Test.DrawingNative.GetLength(0) > 0)
					{
						dr["Drawing"] = Test.DrawingNative;
					}
					else
					{
						dr["Drawing"] = DBNull.Value;
					}

					dr["BOMOverRide"] = Test.BOMOverRide;
					// A BrandID of 0 or less is stored as NULL.
					if (Test.BrandID > 0)
					{
						dr["BrandID"] = Test.BrandID;
					}
					else
					{
						dr["BrandID"] = DBNull.Value;
					}

					dr["EDIImported"] = Test.EDIImported;

					// A new row joins the table here. Columns set after this point still reach the
					// database, because Update below sends the row's final values.
					if (!existingRow)
					{
						ds.Tables[0].Rows.Add(dr);
					}

					if (String.IsNullOrEmpty(Test.WidthDisplayName))
					    dr["WidthDisplayName"] = DBNull.Value;
					else
					    dr["WidthDisplayName"] = Test.WidthDisplayName;
					if (String.IsNullOrEmpty(Test.HeightDisplayName))
					    dr["HeightDisplayName"] = DBNull.Value;
					else
					    dr["HeightDisplayName"] = Test.HeightDisplayName;

					if (Test.BaselineSessionID.HasValue)
					{
						dr["BaselineSessionID"] = Test.BaselineSessionID;
					}
					else
					{
						dr["BaselineSessionID"] = DBNull.Value;
					}

					// Stored as the enum's int value, which GetPKTest casts back to
					// WebConfiguratorContext.
					dr["ConfiguratorContext"] = (int)Test.ConfiguratorContext;

					// Write back the whole update
					adapter.Update(ds, "PKTest");

					// Update was successful, so write the rest of the tres
					if (!existingRow)
					{
						// @@Identity is read on the same connection and transaction straight after
						// the insert, before any child-table insert could change it.
						pktestid = GetPKTestID(conn, trans);
						Test.PKTestID = pktestid;
					}
					else
					{
						pktestid = Test.PKTestID;
					}

					DeletePKTestPriceMods(pktestid, conn, trans);
					DeletePKTestPriceModsCustomer(pktestid, conn, trans);
					DeletePKTestDiscounts(pktestid, conn, trans);
					// DealerDiscounts goes to PKTestDiscounts; the three lists share one insert
					// routine because the tables have the same columns.
					AddPKTestPriceMods(pktestid, Test.PriceMods, "PKTestPriceMods", conn, trans);
					AddPKTestPriceMods(pktestid, Test.PriceModsCustomer, "PKTestPriceModsCustomerList", conn, trans);
					AddPKTestPriceMods(pktestid, Test.DealerDiscounts, "PKTestDiscounts", conn, trans);
					SavePKTestTotalLinePKAttributes(Test, conn, trans);

					// Nomenclature rows are deleted even when NomenclaturePKTestData is null, so
					// saving a test without that data clears it.
					DeleteNomenclature(pktestid, conn, trans);
					if ((Test.NomenclaturePKTestData != null))
					{
						AddNomenclaturePKTestResultData(Test.NomenclaturePKTestData, Test.PKTestGroupID, pktestid, conn, trans);
					}

					// For an inserted test, Test.PKTestID already holds the new ID here, set a few
					// steps above. A null or empty QASnapshot leaves any stored snapshot as it is.
					if (!string.IsNullOrEmpty(Test.QASnapshot))
					{
						SavePKTestSnapshot(Test.PKTestID, Test.QASnapshot, conn, trans);
					}

					return pktestid;
				});
		}

		/// <summary>
		/// Updates the test's snapshot and, when the update touched no row, inserts one, with both
		/// statements sent in one batch. The text is compressed with Zip.ZipData before it is sent.
		/// </summary>
		private void SavePKTestSnapshot(int pkTestID, string qaSnapshot, SqlConnection conn, SqlTransaction trans)
		{
			StringBuilder sql = new StringBuilder();
			sql.AppendLine("UPDATE PKTestQASnapshot SET QASnapshot = @QASnapshot WHERE PKTestID = @pkTestID ");
			sql.AppendLine("IF @@ROWCOUNT = 0 INSERT INTO PKTestQASnapshot (PKTestID, QASnapshot) VALUES (@pkTestID, @QASnapshot) ");

			using (var upsertCmd = new SqlCommand(sql.ToString(), conn, trans))
			{
				upsertCmd.Parameters.AddWithValue("@pkTestID", pkTestID);
				upsertCmd.Parameters.AddWithValue("@QASnapshot", ZALDETIA.CommonLibrary.Zip.ZipData(qaSnapshot));

				upsertCmd.ExecuteNonQuery();
			}
		}
#region Nomenclature bits

		/// <summary>
		/// Inserts one PKTestNomenclature row per question using a single command: the first pass
		/// adds the parameters, and later passes only change their values. Questions,
		/// NomenclatureAnswers and NomenclatureAnswerVersion are read by the same index, so the
		/// last two need at least as many entries as Questions. With no questions, nothing is
		/// inserted and the result is true.
		/// </summary>
		private bool AddNomenclaturePKTestResultData(NomenclaturePKTestResultData nomenclaturePKTestData, int PKTestGroupID, int PKTestID, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand cmd = new SqlCommand())
			{
				cmd.Connection = conn;
				cmd.Transaction = trans;
				cmd.CommandText =
                    ("INSERT INTO dbo.PKTestNomenclature (PKTestGroupID, PKTestID, Question, Answer, ProductSearchVersion) VALUES (@PKTestGroupID, @PKTestID, @Question, @Answer, @ProductSearchVersion)");

				cmd.Parameters.AddWithValue("@PKTestGroupID", PKTestGroupID);
				cmd.Parameters.AddWithValue("@PKTestID", PKTestID);

                for (int i = 0; i < nomenclaturePKTestData.Questions.Count; i++)
                {
                    if (i > 0)
                    {
                        cmd.Parameters["@Question"].Value = nomenclaturePKTestData.Questions[i];
                        // A null answer is written as DBNull.Value so that the column gets NULL.
                        if (nomenclaturePKTestData.NomenclatureAnswers[i] == null)
                        {
                            cmd.Parameters["@Answer"].Value = DBNull.Value;
                        }
                        else
                        {
                            cmd.Parameters["@Answer"].Value = nomenclaturePKTestData.NomenclatureAnswers[i];
                        }

                        cmd.Parameters["@ProductSearchVersion"].Value =
                            nomenclaturePKTestData.NomenclatureAnswerVersion[i];
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@Question", nomenclaturePKTestData.Questions[i]);

                        if (nomenclaturePKTestData.NomenclatureAnswers[i] == null)
                        {
                            cmd.Parameters.AddWithValue("@Answer", DBNull.Value);
                        }
                        else
                        {
                            cmd.Parameters.AddWithValue("@Answer", nomenclaturePKTestData.NomenclatureAnswers[i]);
                        }

                        cmd.Parameters.AddWithValue("@ProductSearchVersion",
                            nomenclaturePKTestData.NomenclatureAnswerVersion[i]);
                    }

                    // A negative affected-row count ends the loop with false; rows inserted so far
                    // stay in the caller's transaction.
                    if (cmd.ExecuteNonQuery() < 0)
                    {
                        return false;
                    }
                }

                return true;
			}
		}
		#endregion

		/// <summary>
		/// Looks up a test's ID by exact name within a group in its own ExecuteWithRetry call,
		/// returning 0 when nothing matches. A null name is searched as an empty string. The
		/// parameter is fixed at VarChar(100), so a longer name is cut to 100 characters before
		/// comparing. With several matches, the first row the server returns is used.
		/// </summary>
		private int GetPKTestID(string Name, int GroupID)
		{
			return m_oRetry.ExecuteWithRetry(
				(conn) =>
				{
					int selectedID = 0; // we always have new rows

					using (var cmd = new SqlCommand("select PKTestID from pktest where name = @Name and PKTestGroupID = @PKTestGroupID", conn))
					{
						cmd.Parameters.Add(new SqlParameter("@Name", SqlDbType.VarChar, 100)).Value = Name ?? string.Empty;
						cmd.Parameters.Add(new SqlParameter("@PKTestGroupID", SqlDbType.Int)).Value = GroupID;

						using (var dr = cmd.ExecuteReader())
						{
							if (dr.Read() && !dr.IsDBNull(0))
							{
								selectedID = System.Convert.ToInt32(dr[0]);
							}
						}
					}

					return selectedID;
				});
		}

		private int GetPKTestID(SqlConnection conn, SqlTransaction trans)
		{
			int selectedID = 0; // we always have new rows

			using (var cmd = new SqlCommand("select @@Identity as newid", conn, trans))
			{
				using (var dr = cmd.ExecuteReader())
				{
					if (dr.Read() && !dr.IsDBNull(0))
					{
						selectedID = System.Convert.ToInt32(dr[0]);
					}
				}
			}

			return selectedID;
		}

		/// <summary>
		/// We cannot just send a preferencelist to stored procedure and serialize it directly on its own.  I didn't really
		/// know why.  We can create the serialization from the .net client then send the serialized xml to the stored
		/// procedure and import the serialization.  This way we can export,save after .net calculation.
		/// </summary>
		/// <param name="groupID"></param>
		/// <param name="attributes"></param>
		public override void AddEditPKTestGroupAttributes(int groupID, clsPreferencesList attributes)
		{
			// A null or empty list sends null instead of compressed bytes. Otherwise the list's
			// serialization is compressed, the form that GetPKTestGroupAttributes unzips and loads
			// back.
			byte[] zipAttributes = null;
			if (attributes != null && attributes.Count != 0)
			{
				zipAttributes = Zip.ZipData(attributes.GetSerialization());
			}

			AddEditPKTestGroupAttributesComp(groupID, zipAttributes);
		}

		/// <summary>
		/// Runs the GetPreferencesGlobalChangesXml stored procedure and returns the first column of
		/// its first row as a string, or an empty string when the procedure returns no rows.
		/// </summary>
		public override string GetTranslatedPrefsGlobalChanges(int LCID, bool isGlobalChange, Guid configuratorGuid)
		{
			return m_oRetry.ExecuteWithRetry(
			(conn) =>
			{
				string translatedPrefsXml = string.Empty;

				using (var cmd = new SqlCommand("GetPreferencesGlobalChangesXml", conn))
				{
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.Parameters.AddWithValue("@LCID", LCID);
					cmd.Parameters.AddWithValue("@isGlobalChange", isGlobalChange);
					cmd.Parameters.AddWithValue("@configID", configuratorGuid);

					using (var dr = cmd.ExecuteReader())
					{
						if (dr.Read())
						{
							translatedPrefsXml = dr.GetString(0);
						}
					}
				}

				return translatedPrefsXml;
			});
		}

		/// <summary>
		/// Passes the compressed attribute bytes to the AddEditPKTestGroupAttributes stored
		/// procedure inside a transaction from m_oRetry.ExecuteWithRetry.
		/// </summary>
		public override void AddEditPKTestGroupAttributesComp(int groupID, byte[] attributes)
		{
			m_oRetry.ExecuteWithRetry(
				(conn, trans) =>
				{
					var cmd = new SqlCommand("AddEditPKTestGroupAttributes", conn, trans);
					cmd.CommandType = CommandType.StoredProcedure;
					cmd.Parameters.AddWithValue("@PKTestGroupID", groupID);
					cmd.Parameters.AddWithValue("@AttributesXMLComp", attributes);
					cmd.ExecuteNonQuery();
				});
		}

		/// <summary>
		/// Returns an empty list when the group has no stored attributes; otherwise it unzips the
		/// bytes and loads them through LoadSerialization.
		/// </summary>
		public override clsPreferencesList GetPKTestGroupAttributes(int groupID)
		{
			var list = new clsPreferencesList();
			byte[] rowValue = GetPKTestGroupAttributesComp(groupID);

			if (rowValue != null)
			{
				string temp = Zip.UnZipData(rowValue);
				list.LoadSerialization(temp);
			}

			return list;
		}

		/// <summary>
		/// ExecuteScalar gives null when no row exists and DBNull when the column is NULL, and both
		/// come back as null. Because of top 1, at most one row's value is used per group.
		/// </summary>
		public override byte[] GetPKTestGroupAttributesComp(int groupID)
		{
			return m_oRetry.ExecuteWithRetry(
				(conn) =>
				{
					byte[] rowValue = null;
					var sql = "select top 1 AttributesXMLComp from PKTestGroupAttributes where PKTestGroupID = @PKTestGroupID";

					using (var cmd = new SqlCommand(sql, conn))
					{
						cmd.Parameters.AddWithValue("@PKTestGroupID", groupID);
						var result = cmd.ExecuteScalar();
						if (result != null && result != DBNull.Value)
						{
							rowValue = (byte[])result;
						}
					}

					return rowValue;
				});
		}
    }
}
