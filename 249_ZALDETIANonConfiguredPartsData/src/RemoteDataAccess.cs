/*
 * Runs the same item queries against SQL Server through a SqlServerRetry helper built in
 * Initialize from the database location. Each query is a lambda that receives a connection from
 * the helper, so no connection is held between calls and Dispose has nothing to release. Item
 * codes are sent as SQL parameters, while Guids and the effective date are concatenated into the
 * text, the date as a quoted yyyy-MM-dd string from FormatCurrentDate. Effective dating and the
 * internal filter for non-manufacturer users follow the same rules as the local version, except
 * that GetItemPrice(string) picks the dated row by sorting instead of by subquery.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Security.Principal;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using ZALDETIA.NonConfiguredParts;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.NonConfiguredParts.Data
{
	public class RemoteDataAccess:IDataAccess
	{
		/// <summary>
		/// Created in Initialize; every query method dereferences it, so calling any of them before
		/// Initialize throws NullReferenceException.
		/// </summary>
		private SqlServerRetry _retry;

		private ZALDETIAArrayList preferences;
		#region Constructors
		public RemoteDataAccess()
		{
		}
		#endregion

		#region Fields
		private bool debugmode;
		private bool bLeadTimeVisible;
		private ZALDETIA.User.clsUser oUser;
		private DateTime m_dtEffectiveDate;
		private bool m_bHaveEffectiveDate;
		/// <summary>
		/// Keeps the location given to Initialize; the retry helper is built from the same string.
		/// </summary>
		private string sDataBaseLocation;
		#endregion

		#region Properties
		public bool DebugMode
		{
			set{debugmode = value;}
			get{return debugmode;}
		}

		public bool LeadTimeVisible
		{
			get{return bLeadTimeVisible;}
			set{bLeadTimeVisible = value;}
		}
		#endregion
	
		#region InitilizeMethods
		public void Dispose()
		{
			//Nothing here, because it opens and closes connections as needed.
		}
		public void Initialize(string DataBaseLocation, ZALDETIAArrayList preferences, bool bdebugmode, string UserObjectXML, DateTime EffectiveDate)
		{
			this.debugmode = bdebugmode;
			this.Initialize(DataBaseLocation, preferences, UserObjectXML, EffectiveDate);
		}

		/// <summary>
		/// oUser stays null when no user XML is given, which sends queries down the
		/// non-manufacturer branch. The EffectiveDate probe runs last because it needs _retry.
		/// </summary>
		public void Initialize(string DataBaseLocation, ZALDETIAArrayList preferences, string UserObjectXML, DateTime EffectiveDate)
		{
			this.preferences = preferences;
			sDataBaseLocation = DataBaseLocation;
			m_dtEffectiveDate = EffectiveDate;
			_retry = new SqlServerRetry(DataBaseLocation, null);
			if (UserObjectXML != null && UserObjectXML.Length > 0)
			{
				oUser = new ZALDETIA.User.clsUser();
				oUser.LoadSerialization(UserObjectXML);
			}
			m_bHaveEffectiveDate = CheckItemMasterForEffectiveDateColumn();
		}
		#endregion

		#region Public Functions
		/// <summary>
		/// The rows are copied from the filled DataSet, skipping null class values, so the list
		/// keeps the query's sort order.
		/// </summary>
		public ArrayList GetAllClasses()
		{
			return _retry.ExecuteWithRetry(
				conn =>
				{
					SqlCommand Cmd;
					Cmd = new SqlCommand("select distinct Class from items order by class", conn);
					Cmd.CommandType = CommandType.Text;
					DataSet dsData = new DataSet();
					SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(Cmd);
					mySqlDataAdapter.Fill(dsData,"Items");
					ArrayList al = new ArrayList();
					foreach (DataRow dr in dsData.Tables[0].Rows)
						if (!dr.IsNull(0))
							al.Add((string)dr[0]);
					return al;
				});
		}

		/// <summary>
		/// With effective dating on, an ordering clause is appended as well; only the first row's
		/// price is read, and no row or a null price gives 0.
		/// </summary>
		public float GetItemPrice(Guid ID)
		{
			return _retry.ExecuteWithRetry(
				conn =>
				{
					string CmdString = "select price from items where id = '" + ID.ToString() + "'";
					if (m_bHaveEffectiveDate)
					{
						CmdString += " and (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
						CmdString += " order by class, itemnumber";
					}
					SqlCommand mySqlCommand = new SqlCommand(CmdString, conn);
					mySqlCommand.CommandType = CommandType.Text;
					float temp = 0;
					using (SqlDataReader Dr = mySqlCommand.ExecuteReader())
					{
						if (Dr.Read())
							if (!Dr.IsDBNull(0))
								temp = Convert.ToSingle(Dr[0]);
					}
					return temp;
				});
		}

		/// <summary>
		/// The rows for the code are filtered to those dated on or before the target or undated,
		/// then sorted newest first, and the first price is taken. For example, rows at day 10
		/// (price 5) and day 20 (price 7): target day 15 gives 5, target day 25 gives 7. SQL Server
		/// sorts nulls lowest, so an undated row is used only when no dated row qualifies.
		/// </summary>
		public float GetItemPrice(string Code)
		{
			return _retry.ExecuteWithRetry(
				conn =>
				{
					String CmdString = "select price from items where itemnumber = @Code";
					if (m_bHaveEffectiveDate)
					{
						CmdString += " and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null)";
						CmdString += " order by effectivedate desc";
					}
					SqlCommand mySqlCommand = new SqlCommand(CmdString,conn);
					mySqlCommand.CommandType = CommandType.Text;
					// A null code is sent as an empty string.
					mySqlCommand.Parameters.AddWithValue("@Code", Code ?? "");
					float temp = 0;
					using (SqlDataReader Dr = mySqlCommand.ExecuteReader())
					{
						if (Dr.Read())
							if (!Dr.IsDBNull(0))
								temp = Convert.ToSingle(Dr[0]);
					}
					return temp;
				});
		}

		/// <summary>
		/// The fallback in the catch keeps effective dating but drops the internal filter, so it
		/// can return internal items to any user.
		/// </summary>
		public DataSet GetAllNonConfiguredItems()
		{
			return _retry.Execute(conn =>
			{
				string Cmd;

				try
				{
					if(this.oUser != null && oUser.Manufacturer)
					{
						Cmd = "select ID, Class, itemnumber, Description, UOM, Price, ExtraData, QuantityCanHaveDecimal from items ";
						if (m_bHaveEffectiveDate)
						{
							Cmd += " where (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
						}
						Cmd += " order by class, itemnumber";
					}
					else
					{
						Cmd = "select ID, Class, itemnumber, Description, UOM, Price, ExtraData, QuantityCanHaveDecimal from items where (internal = 0 or internal is null) ";
						if (m_bHaveEffectiveDate)
						{
							Cmd += " and (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
						}
						Cmd += " order by class, itemnumber";
					}
					SqlCommand mySqlCommand = new SqlCommand(Cmd, conn);
					mySqlCommand.CommandType = CommandType.Text;
					SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
					DataSet dsData = new DataSet();
					mySqlDataAdapter.Fill(dsData,"Items");
					return dsData;
				}
				catch
				{
					Cmd = "select ID, Class, itemnumber, Description, UOM, Price, ExtraData, QuantityCanHaveDecimal from items ";
					if (m_bHaveEffectiveDate)
					{
						Cmd += " where (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
					}
					Cmd += " order by class, itemnumber";
					SqlCommand mySqlCommand = new SqlCommand(Cmd, conn);
					mySqlCommand.CommandType = CommandType.Text;
					SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
					DataSet dsData = new DataSet();
					mySqlDataAdapter.Fill(dsData,"Items");
					return dsData;
				}
			});
		}
		/// <summary>
		/// The lambdas assign the captured CmdString, command and DataSet, so dsData holds the
		/// filled result once Execute returns. If the first attempt throws, a second attempt runs
		/// without the internal filter; if that also throws, the exception leaves the method.
		/// </summary>
		public NonConfigItem GetItem(string Code)
		{
			string CmdString;
			SqlCommand mySqlCommand;
			SqlDataAdapter mySqlDataAdapter;
			DataSet dsData = new DataSet();

			try 
			{
				_retry.Execute(conn =>
				{
					if (this.oUser != null && oUser.Manufacturer)
						CmdString = "select * from items where RTrim(itemnumber) = @Code " ;
					else
						CmdString = "select * from items where RTrim(itemnumber) = @Code and (internal is null or internal = 0) " ;
					if (m_bHaveEffectiveDate)
					{
						CmdString += " and (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
					}
					mySqlCommand = new SqlCommand(CmdString, conn);
					mySqlCommand.CommandType = CommandType.Text;
					mySqlCommand.Parameters.AddWithValue("@Code", Code.Trim());
					mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
					dsData = new DataSet();
					mySqlDataAdapter.Fill(dsData,"Items");
				});
			}
			catch 
			{ 
				_retry.Execute(conn =>
					{
						CmdString = "select * from items where RTrim(itemnumber) = @Code";
						if (m_bHaveEffectiveDate)
						{
							CmdString += " and (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
						}
						mySqlCommand = new SqlCommand(CmdString,conn);
						mySqlCommand.CommandType = CommandType.Text;
						mySqlCommand.Parameters.AddWithValue("@Code", Code.Trim());
						mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
						dsData = new DataSet();
						mySqlDataAdapter.Fill(dsData,"Items");
					});
			}
			// Only the first row is mapped; with no rows, a NonConfigItem with default values is
			// returned.
			NonConfigItem itm = new NonConfigItem();
			if (dsData.Tables[0].Rows.Count > 0)
			{
				if (!dsData.Tables[0].Rows[0].IsNull("Class"))
					itm.Class = (string)dsData.Tables[0].Rows[0]["Class"];
				if (!dsData.Tables[0].Rows[0].IsNull ("Description"))
					itm.Description = (string)dsData.Tables[0].Rows[0]["Description"];
				if (!dsData.Tables[0].Rows[0].IsNull("ExtraData"))
					itm.ExtraData = (string)dsData.Tables[0].Rows[0]["ExtraData"];
				// ID, ItemNumber and Price are cast without null checks, so these columns must be
				// non-null.
				itm.ID = (Guid)dsData.Tables[0].Rows[0]["ID"];
				itm.ItemNumber = (string)dsData.Tables[0].Rows[0]["ItemNumber"];
				itm.Price = Convert.ToSingle(dsData.Tables[0].Rows[0]["Price"]);
				if (!dsData.Tables[0].Rows[0].IsNull("UOM"))
					itm.UOM = (string)dsData.Tables[0].Rows[0]["UOM"];
				if (!dsData.Tables[0].Rows[0].IsNull("QuantityCanHaveDecimal"))
					itm.QuantityCanHaveDecimal = Convert.ToBoolean(dsData.Tables[0].Rows[0]["QuantityCanHaveDecimal"]);

				// These length columns are read outside any try block, so they must exist in the
				// items table or IsNull throws.
				if (!dsData.Tables[0].Rows[0].IsNull("CanHaveLength"))
					itm.CanHaveLength = Convert.ToBoolean(dsData.Tables[0].Rows[0]["CanHaveLength"]);
				if (!dsData.Tables[0].Rows[0].IsNull("MinLength"))
					itm.MinLength = Convert.ToSingle(dsData.Tables[0].Rows[0]["MinLength"]);
				if (!dsData.Tables[0].Rows[0].IsNull("MaxLength"))
					itm.MaxLength = Convert.ToSingle(dsData.Tables[0].Rows[0]["MaxLength"]);
				if (!dsData.Tables[0].Rows[0].IsNull("CanRoundLength"))
					itm.CanRoundLength = Convert.ToBoolean(dsData.Tables[0].Rows[0]["CanRoundLength"]);
				if (!dsData.Tables[0].Rows[0].IsNull("LengthUOM"))
					itm.LengthUOM = (UnitOfMeasurement)Convert.ToInt32(dsData.Tables[0].Rows[0]["LengthUOM"]);
				if (!dsData.Tables[0].Rows[0].IsNull("RoundLengthTo"))
					itm.RoundingType = (RoundingTypes)Convert.ToInt32(dsData.Tables[0].Rows[0]["RoundLengthTo"]);
                try
                {
                    if (dsData.Tables[0].Rows[0]["DiscountID"] != DBNull.Value)
                        itm.DiscountID = (Guid)dsData.Tables[0].Rows[0]["DiscountID"];
                }
                catch
                {
                    itm.DiscountID = System.Guid.Empty;
                }
                try
                {
                    // The value is unboxed as int, so any nonzero value means taxable; a failed
                    // unbox or a missing column leaves the item not taxable.
                    if (dsData.Tables[0].Rows[0]["Taxable"] != DBNull.Value)
                        itm.Taxable = System.Convert.ToBoolean((int)dsData.Tables[0].Rows[0]["Taxable"]);
                }
                catch
                {
                    itm.Taxable = false;
                }
                try
				{
					// The base64 image text is decoded into a stream rewound to position 0 before
					// Bitmap reads it; any decode or image error leaves Image unset.
					if (dsData.Tables[0].Rows[0]["UnitDrawing"] != DBNull.Value)
					{
						byte[] Imagebytes;
						Imagebytes = System.Convert.FromBase64String((string)dsData.Tables[0].Rows[0]["UnitDrawing"]);
						System.IO.MemoryStream outstm = new System.IO.MemoryStream();
						outstm.Write(Imagebytes, 0, Imagebytes.Length);
						outstm.Position = 0;
						itm.Image  = new Bitmap(outstm);
					}
				}
				catch
				{

				}
			}
			return itm;
		}

		/// <summary>
		/// The first column of the first row is unboxed as int, so leadtime must be a non-null
		/// 32-bit integer when a row exists; no row gives 0.
		/// </summary>
		public int GetLeadTime(Guid ID)
		{
			return _retry.ExecuteWithRetry(conn =>
				{
					string CmdString = "select leadtime from items where id = '" + ID.ToString() + "'";
					if (m_bHaveEffectiveDate)
					{
						CmdString += " and (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
					}
					SqlCommand mySqlCommand = new SqlCommand(CmdString, conn);
					mySqlCommand.CommandType = CommandType.Text;
					SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
					DataSet dsData = new DataSet();
					mySqlDataAdapter.Fill(dsData, "Items");
					int temp = 0;
					if (dsData.Tables[0].Rows.Count > 0)
						temp = (int)dsData.Tables[0].Rows[0][0];
					return temp;
				});
		}

		/// <summary>
		/// Same lookup as the Guid overload, but matching itemnumber through a parameter; the value
		/// is not trimmed.
		/// </summary>
		public int GetLeadTime(string ItemNumber)
		{
			return _retry.ExecuteWithRetry(conn =>
				{
					string CmdString = "select leadtime from items where itemnumber = @ItemNumber";
					if (m_bHaveEffectiveDate)
					{
						CmdString += " and (select top 1 id from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = items.id";
					}
					SqlCommand mySqlCommand = new SqlCommand(CmdString, conn);
					mySqlCommand.CommandType = CommandType.Text;
					mySqlCommand.Parameters.AddWithValue("@ItemNumber", ItemNumber.ToString());
					SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
					DataSet dsData = new DataSet();
					mySqlDataAdapter.Fill(dsData, "Items");
					int temp = 0;
					if (dsData.Tables[0].Rows.Count > 0)
						temp = (int)dsData.Tables[0].Rows[0][0];
					return temp;
				});
		}
		#endregion

		#region Private Methods

		/// <summary>
		/// The 1=0 query returns no rows and only checks that the column exists; any exception
		/// inside the lambda is taken as "column absent".
		/// </summary>
		private bool CheckItemMasterForEffectiveDateColumn()
		{
			return _retry.Execute(conn =>
				{
					bool blnHave = true;
					try
					{
						SqlCommand cmd = new SqlCommand("select EffectiveDate from items where 1=0", conn);
						cmd.ExecuteNonQuery();
					}
					catch
					{
						blnHave = false;			}
					return blnHave;
				});
		}
		#endregion

		/// <summary>
		/// MinValue stands for "no date given" and is replaced by today; the result is the date as
		/// yyyy-MM-dd wrapped in single quotes, ready to concatenate into the SQL text.
		/// </summary>
		private string FormatCurrentDate()
		{
			//This needs to be done because date uses different formatting depending on country
			if (this.m_dtEffectiveDate == DateTime.MinValue)
				return "'" + DateTime.Today.ToString("yyyy-MM-dd") + "'";
			else
				return "'" + m_dtEffectiveDate.ToString("yyyy-MM-dd") + "'";
		}

	}
}
