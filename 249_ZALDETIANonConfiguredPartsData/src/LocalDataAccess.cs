/*
 * Reads item catalog data from a local Jet database through one OleDb connection that Initialize
 * opens and Dispose releases, so Initialize must run before any query. Each query is built as SQL
 * text: item codes are embedded after SafeString doubles their single quotes, and the effective
 * date comes from FormatCurrentDate as a #MM/dd/yyyy# literal. When the items table has an
 * EffectiveDate column, queries keep, per item number, only the row whose date is the latest on or
 * before that date, or a row with no date. Users not flagged Manufacturer see only rows whose
 * internal column is 0 or null, and GetAllNonConfiguredItems and GetItem fall back to a wider
 * query when the filtered one throws.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.OleDb;
using System.Security.Principal;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using ZALDETIA.NonConfiguredParts;

namespace ZALDETIA.NonConfiguredParts.Data
{
	public class LocalDataAccess:IDataAccess
	{
		/// <summary>
		/// Opened once in Initialize and kept open for the object's lifetime; every query method in
		/// this class runs its command on it.
		/// </summary>
		private OleDbConnection pplusConn;

		private ZALDETIAArrayList preferences;
		#region Constructors
		public LocalDataAccess()
		{
		}
		#endregion

		#region InitializeMethods
		/// <summary>
		/// The order matters: the file check runs first so a wrong path raises
		/// FileNotFoundException before the provider is involved, and the EffectiveDate probe runs
		/// last because it needs the open connection. With null or empty UserObjectXML, oUser stays
		/// null and every query takes the non-manufacturer branch.
		/// </summary>
		public void Initialize(string DataBasePath, ZALDETIAArrayList preferences, string UserObjectXML, DateTime EffectiveDate)
		{
			this.preferences = preferences;
			// DateTime.MinValue here means "no date given", and FormatCurrentDate then substitutes
			// today's date.
			m_dtEffectiveDate = EffectiveDate;
			VerifyDataBase(DataBasePath);
			pplusConn = new OleDbConnection();
			pplusConn.ConnectionString=@"Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;Data Source="+ 
				DataBasePath +";";
			pplusConn.Open();
			if (UserObjectXML != null && UserObjectXML.Length > 0)
			{
				oUser = new ZALDETIA.User.clsUser();
				oUser.LoadSerialization(UserObjectXML);
			}
			m_bHaveEffectiveDate = CheckItemMasterForEffectiveDateColumn();
		}

		/// <summary>
		/// Sets the debug flag first, then runs the same setup as the four-argument overload.
		/// </summary>
		public void Initialize(string DataBaseLocation, ZALDETIAArrayList preferences,bool bdebugmode, string UserObjectXML, DateTime EffectiveDate)
		{
			this.debugmode = bdebugmode;
			this.Initialize(DataBaseLocation, preferences, UserObjectXML, EffectiveDate);
		}
		#endregion

		#region Fields
		private bool debugmode;
		private bool bLeadTimeVisible;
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

		/// <summary>
		/// Returns distinct class names sorted by class, skipping null classes; no internal or
		/// effective-date filter is applied here.
		/// </summary>
		public ArrayList GetAllClasses()
		{
			OleDbCommand Cmd;
			Cmd = new OleDbCommand("select distinct Class from items order by class", pplusConn);
			Cmd.CommandType = CommandType.Text;
			OleDbDataReader dr;
			ArrayList al = new ArrayList();
			dr = Cmd.ExecuteReader();
			while (dr.Read())
				if (!dr.IsDBNull(0))
					al.Add(dr.GetString(0));
			dr.Close();
			return al;
		}
		/// <summary>
		/// The effective-date subquery picks, for the row's item number, the id of the newest row
		/// dated on or before the target (or undated), and keeps the row only if it is that id. For
		/// example, with rows effective on day 10 and day 20 and a target of day 15, only the
		/// day-10 row survives. Both ids are passed through CStr, so they are compared as text.
		/// </summary>
		public DataSet GetAllNonConfiguredItems()
		{
			string Cmd;

			try
			{
				if(this.oUser != null && oUser.Manufacturer)
				{
					Cmd = "select ID, Class, itemnumber, Description, UOM, Price, ExtraData, QuantityCanHaveDecimal from items ";
					if (m_bHaveEffectiveDate)
						Cmd += " where (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id)";
					Cmd += " order by class, itemnumber";
				}
				else
				{
					Cmd = "select ID, Class, itemnumber, Description, UOM, Price, ExtraData, QuantityCanHaveDecimal from items where (internal = 0 or internal is null) ";
					if (m_bHaveEffectiveDate)
						Cmd += " and  (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id) ";
					Cmd += " order by class, itemnumber";
				}
				OleDbCommand mySqlCommand = new OleDbCommand(Cmd, pplusConn);
				mySqlCommand.CommandType = CommandType.Text;
				OleDbDataAdapter mySqlDataAdapter = new OleDbDataAdapter(mySqlCommand);
				DataSet dsData = new DataSet();
				mySqlDataAdapter.Fill(dsData,"Items");
				return dsData;
			}
			catch
			{
				Cmd = "select ID, Class, itemnumber, Description, UOM, Price, ExtraData, QuantityCanHaveDecimal from items ";
				Cmd += " order by class, itemnumber";
				OleDbCommand mySqlCommand = new OleDbCommand(Cmd, pplusConn);
				mySqlCommand.CommandType = CommandType.Text;
				OleDbDataAdapter mySqlDataAdapter = new OleDbDataAdapter(mySqlCommand);
				DataSet dsData = new DataSet();
				mySqlDataAdapter.Fill(dsData,"Items");
				return dsData;
			}
		}
		/// <summary>
		/// The trimmed code is matched against RTrim(itemnumber), so trailing spaces in stored
		/// numbers are ignored but leading ones are not. Only the first matching row is read; with
		/// no match, a NonConfigItem with default values is returned.
		/// </summary>
		public NonConfigItem GetItem(string Code)
		{
			string CmdString;
			OleDbDataReader Dr;
			NonConfigItem itm = new NonConfigItem();
			try
			{
				if (this.oUser != null && oUser.Manufacturer)
					CmdString = "select * from items where RTrim(itemnumber) = '" + SafeString(Code.Trim()) + "'" ;
				else
					CmdString = "select * from items where RTrim(itemnumber) = '" + SafeString(Code.Trim()) + "' and (internal is null or internal = 0) " ;

				if (m_bHaveEffectiveDate)
					CmdString += " and (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id)";

				OleDbCommand mySqlCommand = new OleDbCommand(CmdString, pplusConn);
				mySqlCommand.CommandType = CommandType.Text;
				Dr = mySqlCommand.ExecuteReader();
			}
			catch
			{
				// The fallback drops the internal filter but keeps effective dating.
				CmdString = "select * from items where RTrim(itemnumber) = '" + SafeString(Code.Trim()) + "'";
				if (m_bHaveEffectiveDate)
					CmdString += " and (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id)";
				OleDbCommand mySqlCommand1 = new OleDbCommand(CmdString,pplusConn);
				mySqlCommand1.CommandType = CommandType.Text;
				Dr = mySqlCommand1.ExecuteReader();
			}
			// The finally block closes the reader whether the row is mapped fully or a conversion
			// throws.
			try
			{
			if (Dr.Read())
			{	
				if (Dr["Class"] != DBNull.Value)
					itm.Class = (string)Dr["Class"];
				if (Dr["Description"] != DBNull.Value)
					itm.Description = (string)Dr["Description"];
				if (Dr["ExtraData"] != DBNull.Value)
					itm.ExtraData = (string)Dr["ExtraData"];
				// ID, ItemNumber and Price are read without a null check, so a DBNull in any of
				// them makes the cast throw and the exception leaves the method.
				itm.ID = (Guid)Dr["ID"];
				itm.ItemNumber = (string)Dr["ItemNumber"];
				itm.Price = Convert.ToSingle(Dr["Price"]);
				if (Dr["UOM"] != DBNull.Value)
					itm.UOM = (string)Dr["UOM"];
				if (Dr["QuantityCanHaveDecimal"] != DBNull.Value)
					itm.QuantityCanHaveDecimal = Convert.ToBoolean(Dr["QuantityCanHaveDecimal"]);
				// The length columns are optional: if reading any of them throws, all six length
				// settings are reset to their defaults, including any that were already set.
				try
				{
					if (Dr["CanHaveLength"] != DBNull.Value)
						itm.CanHaveLength = Convert.ToBoolean(Dr["CanHaveLength"]);
					if (Dr["MinLength"] != DBNull.Value)
						itm.MinLength = Convert.ToSingle(Dr["MinLength"]);
					if (Dr["MaxLength"] != DBNull.Value)
						itm.MaxLength = Convert.ToSingle(Dr["MaxLength"]);
					if (Dr["CanRoundLength"] != DBNull.Value)
						itm.CanRoundLength = Convert.ToBoolean(Dr["CanRoundLength"]);
					if (Dr["LengthUOM"] != DBNull.Value)
						itm.LengthUOM = (UnitOfMeasurement)Convert.ToInt32(Dr["LengthUOM"]);
					if (Dr["RoundLengthTo"] != DBNull.Value)
						itm.RoundingType = (RoundingTypes)Convert.ToInt32(Dr["RoundLengthTo"]);
				}
				catch
				{
					itm.CanHaveLength = false;
					itm.MinLength = 0;
					itm.MaxLength = 0;
					itm.CanRoundLength = false;
					itm.RoundingType = 0;
					itm.LengthUOM = 0;
				}

				// UnitDrawing holds the image as base64 text; the bytes are written to a stream
				// that is rewound to position 0 so Bitmap reads from the start. A decode or image
				// error leaves Image unset.
				try
				{
					if (Dr["UnitDrawing"] != DBNull.Value)
					{
						byte[] Imagebytes;
						Imagebytes = System.Convert.FromBase64String((string)Dr["UnitDrawing"]);
						System.IO.MemoryStream outstm = new System.IO.MemoryStream();
						outstm.Write(Imagebytes, 0, Imagebytes.Length);
						outstm.Position = 0;
						itm.Image  = new Bitmap(outstm);
					}
				}
				catch
				{

				}
              
                // A missing column or a value that is not a Guid gives Guid.Empty.
                try
                {
                    if (Dr["DiscountID"] != DBNull.Value)
                        itm.DiscountID = (Guid)Dr["DiscountID"];
                }
                catch
                {
                    itm.DiscountID = System.Guid.Empty;
                }

                // The value is unboxed as int before conversion, so any nonzero value means
                // taxable; a column of another type fails the unbox and the item is treated as not
                // taxable.
                try
                {
                    if (Dr["Taxable"] != DBNull.Value)
                        itm.Taxable = System.Convert.ToBoolean((int)Dr["Taxable"]);
                }
                catch
                {
                    itm.Taxable = false;
                }


			}
			}
			finally
			{
				Dr.Close();
			}
			return itm;
		}

        private void VerifyDataBase(string sDataBasePath)
		{
			if (!System.IO.File.Exists(sDataBasePath))
			{
                throw new System.IO.FileNotFoundException("Database " + sDataBasePath + " is missing");
			}
		}

		/// <summary>
		/// Checks the Item table to see if the EffectiveDate column exists.  If it does,
		/// set the m_bHaveEFfectiveDate to true so that the Effective Dating can be applied.
		/// </summary>
		/// <returns>True if the column exists</returns>
		private bool CheckItemMasterForEffectiveDateColumn()
		{
			// The 1=0 condition returns no rows, so the command only checks that the column
			// exists; any exception, whatever its cause, is taken to mean the column is absent.
			bool blnHave = true;
			try
			{
				OleDbCommand cmd = new OleDbCommand("select EffectiveDate from items where 1=0", pplusConn);
				cmd.ExecuteNonQuery();
			}
			catch
			{
				blnHave = false;			}
			return blnHave;
		}

		/// <summary>
		/// The Guid is embedded in its string form. Returns 0 when no row matches or the price is
		/// null, the same as a stored zero price.
		/// </summary>
		public float GetItemPrice(Guid ID)
		{
			string CmdString = "select price from items where id = '" + ID.ToString() + "'";
			if (m_bHaveEffectiveDate)
				CmdString += " and (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id)";
			OleDbCommand mySqlCommand = new OleDbCommand(CmdString,pplusConn);
			mySqlCommand.CommandType = CommandType.Text;
			OleDbDataReader Dr = mySqlCommand.ExecuteReader();
			float temp = 0;
			if (Dr.Read())
				if (!Dr.IsDBNull(0))
					temp = Convert.ToSingle(Dr[0]);
			Dr.Close();
			return temp;
			
		}
		/// <summary>
		/// Unlike GetItem, the code is not trimmed, so itemnumber must match it exactly.
		/// </summary>
		public float GetItemPrice(string Code)
		{
			string CmdString = "select price from items where itemnumber = '" + SafeString(Code) + "'";
			if (m_bHaveEffectiveDate)
				CmdString += " and (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id)";
			OleDbCommand mySqlCommand = new OleDbCommand(CmdString,pplusConn);
			mySqlCommand.CommandType = CommandType.Text;
			OleDbDataReader Dr = mySqlCommand.ExecuteReader();
			float temp = 0;
			if (Dr.Read())
			if (!Dr.IsDBNull(0))
				temp = Convert.ToSingle(Dr[0]);
			Dr.Close();
			return temp;
		}

		/// <summary>
		/// GetInt32 requires leadtime to be stored as a 32-bit integer; a missing row or null gives
		/// 0.
		/// </summary>
		public int GetLeadTime(string ItemNumber)
		{
			string CmdString = "select leadtime from items where itemnumber = '" + SafeString(ItemNumber.ToString()) + "'";
			if (m_bHaveEffectiveDate)
				CmdString += " and (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id)";
			OleDbCommand mySqlCommand = new OleDbCommand(CmdString,pplusConn);
			mySqlCommand.CommandType = CommandType.Text;
			OleDbDataReader Dr = mySqlCommand.ExecuteReader();
			int temp = 0;
			if (Dr.Read())
				if (!Dr.IsDBNull(0))
					temp = Dr.GetInt32(0);
			Dr.Close();
			return temp;
		}

		public int GetLeadTime(Guid ID)
		{
			string CmdString = "select leadtime from items where id = '" + ID.ToString() + "'";
			if (m_bHaveEffectiveDate)
				CmdString += " and (select top 1 CStr(id) from items as temptable where items.itemnumber = temptable.itemnumber and ((EffectiveDate <= " + this.FormatCurrentDate() + ") or EffectiveDate is null) order by effectivedate desc) = CStr(items.id)";
			OleDbCommand mySqlCommand = new OleDbCommand(CmdString,pplusConn);
			mySqlCommand.CommandType = CommandType.Text;
			OleDbDataReader Dr = mySqlCommand.ExecuteReader();
			int temp = 0;
			if (Dr.Read())
				if (!Dr.IsDBNull(0))
					temp = Dr.GetInt32(0);
			Dr.Close();
			return temp;
		}


		//Replace any ' in a string with two of the same
		private string SafeString(string instr)
		{
			// A null input gives an empty string; for example a'b becomes a''b, which Jet reads
			// back as a'b inside a quoted literal.
			string outstr = "";
			if (instr != null)
			{
				outstr = instr.Replace("'","''");
			}
			return outstr;
		}

		#region Private Fields
		private DateTime m_dtEffectiveDate;
		private bool m_bHaveEffectiveDate;
		private ZALDETIA.User.clsUser oUser;
		#endregion

		/// <summary>
		/// The invariant culture keeps the slash separators and month-first order whatever the
		/// machine's locale; day 5 of month 3 becomes #03/05/ followed by the four-digit year and
		/// #.
		/// </summary>
		private string FormatCurrentDate()
		{
			//This needs to be done because date uses different formatting depending on country
			if (this.m_dtEffectiveDate == DateTime.MinValue)
				return "#" + DateTime.Today.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) + "#";
			else
				return "#" + m_dtEffectiveDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) + "#";

		}

		/// <summary>
		/// The null check lets Dispose be called even when Initialize never ran.
		/// </summary>
		public void Dispose()
		{
			if (this.pplusConn != null)
				this.pplusConn.Dispose();
		}

	}
}
