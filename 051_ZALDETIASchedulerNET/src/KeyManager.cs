/*
 * Hands out numeric keys per master table from a SQL Server pool, so that several clients can
 * reserve, release or consume keys without clashing. NextKey runs one transactional batch through
 * PrepareKeysPool. That batch reuses a free or stale row in KeysPool, or grows the pool from the
 * counter in MasterKey, then marks the row in use and keeps its key, stamp and prefix in the
 * instance. Afterwards CommitKey deletes that row for good, while CancelKey frees it for reuse;
 * IsKeyExpired and IsKeyInUse check its state in between. Every helper opens its own connection
 * and binds @MasterTableName from the current property value.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace ZALDETIA.SchedulerNET
{
	public class KeyManager
	{
		/// <summary>
		/// Zero means no key is held; CommitKey, CancelKey, IsKeyExpired and IsKeyInUse test for a
		/// positive value before touching the database.
		/// </summary>
		private long _Key = 0;
		/// <summary>
		/// UpdateStamp of the pool row as NextKey read it; IsKeyExpired compares it with the stored
		/// value, and zero makes IsKeyExpired return true without a query.
		/// </summary>
		private long _ReadStamp = 0;

		#region Properties

		// Properies
		public long Key 
		{
			set 
			{
				_Key = value;
			}
			get
			{
				return _Key;
			}
		}
		public string MasterTableName 
		{
			set 
			{
				_MasterTableName = value;
			}
			get
			{
				return _MasterTableName;
			}
		}
        public int PoolSize
        {
            set
            {
                _PoolSize = value;
            }
            get
            {
                return _PoolSize;
            }
        }
        public double ExpirationHour
        {
            set
            {
                _ExpirationHour = value;
            }
            get
            {
                return _ExpirationHour;
            }
        }
        public long ReadStamp 
		{
			set 
			{
				_ReadStamp = value;
			}
			get 
			{
				return _ReadStamp;
			}
		}
		public string Prefix 
		{
			set 
			{
				_Prefix = value;
			}
			get 
			{
				return _Prefix;
			}
		}

		// Fields
		private string _MasterTableName = string.Empty;
		/// <summary>
		/// Number of keys one growth of the pool inserts; PrepareKeysPool runs no SQL unless it is
		/// above zero.
		/// </summary>
		private int _PoolSize = 10;
		/// <summary>
		/// Hours after LastRead, counted by DATEDIFF as whole hour boundaries, beyond which an
		/// in-use key is treated as stale and can be handed out again.
		/// </summary>
		private double _ExpirationHour = 24;
		private string _Prefix = string.Empty;
		/// <summary>
		/// Connection string used to open a fresh connection for every command.
		/// </summary>
		private string _CS = string.Empty;

		#endregion


		#region Constructors
		
		// Constructor
		public KeyManager(string connectionString)
		{
			// With this constructor, MasterTableName must be set before NextKey, which throws
			// while the name is empty.
			_CS = connectionString;
		}

		public KeyManager(string connectionString, string masterTableName)
		{
			_CS = connectionString;
			_MasterTableName = masterTableName;
		}
		#endregion


		#region Public methods

		// Functions
		public long NextKey()
		{
			if (_MasterTableName != string.Empty)
			{
				DataTable dt = PrepareKeysPool();
				// The batch returns one row holding the key, its UpdateStamp as BIGINT and the
				// prefix; a null prefix leaves the previous _Prefix in place.
				_Key = (long)dt.Rows[0][0];
				_ReadStamp = Convert.ToInt64(dt.Rows[0][1]);
				if (dt.Rows[0][2] != DBNull.Value)
                    _Prefix = Convert.ToString(dt.Rows[0][2]);

				return _Key;
			}
			else
				throw new Exception("Key Manager can not create key, there is no MasterTableName specified");
		}
		public void CommitKey()
		{
			if (_Key > 0)
			{
				// Deleting the row consumes the key for good; MasterKey.LastKey has already moved
				// past it, so later growth never inserts it again.
				String CmdText = string.Format("DELETE FROM KeysPool WHERE MasterTableName = @MasterTableName AND LastKey = {0}", _Key);
				ExecuteScalar(CmdText, true);
			}
		}
		public void CancelKey()
		{
			if (_Key > 0)
			{
				// Clearing InUse returns the key to the pool, where the next NextKey for this
				// table can pick it up.
				String CmdText = string.Format("UPDATE KeysPool SET InUse = 0 WHERE MasterTableName = @MasterTableName AND LastKey = {0}", _Key);
				ExecuteScalar(CmdText, true);
			}
		}
		public bool IsKeyExpired()
		{
			if (_Key > 0 && _ReadStamp != 0)
			{
				StringBuilder Cmd = new StringBuilder();
				Cmd.Append("BEGIN\r\n");
				Cmd.Append("DECLARE @LastRead FLOAT, @UpdateStamp BIGINT\r\n");
				Cmd.AppendFormat("SELECT @LastRead = LastRead, @UpdateStamp = UpdateStamp FROM KeysPool WHERE MasterTableName = @MasterTableName AND lastkey = {0}\r\n", _Key);
				// A key counts as expired when its UpdateStamp no longer matches the one NextKey
				// read, or when more than ExpirationHour hour boundaries have passed since
				// LastRead. With 24, a key read at 09:00 is expired from 10:00 the next day. If
				// the row is gone, both tests are NULL and the batch returns 0.
				Cmd.AppendFormat("IF @UpdateStamp <> CONVERT(BIGINT, {0}) OR DATEDIFF(hh, CONVERT(DATETIME, @LastRead), GetDate()) > {1} \r\n", _ReadStamp, _ExpirationHour);
				Cmd.Append("SELECT 1\r\n");
				Cmd.Append("ELSE\r\n");
				Cmd.Append("SELECT 0\r\n");	
				Cmd.Append("END\r\n");

				try
				{
					return Convert.ToBoolean(ExecuteScalar(Cmd.ToString(), false));
				}
				catch(Exception ex)
				{
					throw new Exception("Error while checking key expiration\r\n" + ex.Message);
				}
			}
			else
				return true;
		}
		public bool IsKeyInUse()
		{
			if (_Key > 0)
			{
				try
				{
					// ISNULL maps an unset InUse to 0; with no matching row ExecuteScalar yields
					// null, which Convert.ToBoolean turns into false.
					return Convert.ToBoolean(ExecuteScalar(string.Format("SELECT ISNULL(InUse, 0) FROM KeysPool WHERE MasterTableName = @MasterTableName AND lastkey = {0}\r\n", _Key), false));
				}
				catch(Exception ex)
				{
					throw new Exception("Error while checking key status\r\n" + ex.Message);
				}
			}
			else
				return false;
		}

		#endregion


		#region Private methods

		// Helper
		private DataTable PrepareKeysPool()
		{
			if (_PoolSize > 0)
			{
                StringBuilder Cmd = new StringBuilder();
                Cmd.Append("BEGIN\r\n");
                Cmd.Append("SET NOCOUNT ON\r\n");
                Cmd.Append("DECLARE @LoopCount INT, @MaxValue INT, @NextKey BIGINT, @Prefix varchar(5), @ReadStamp BIGINT\r\n");
                // Creates the table's counter row, starting at 0, on first use, so the growth step
                // below finds a row to read.
                Cmd.Append("IF NOT EXISTS (SELECT 1 FROM MasterKey WHERE MasterTableName = @MasterTableName)\r\n");
                Cmd.Append("BEGIN\r\n");
                Cmd.Append("INSERT INTO MasterKey VALUES(@MasterTableName, 0, NULL)\r\n");
                Cmd.Append("END\r\n");
                // UPDLOCK with READPAST makes concurrent callers skip rows that another open
                // transaction has already locked, so two callers do not take the same free or
                // stale key.
                Cmd.AppendFormat("SELECT TOP 1 @NextKey = LastKey FROM KeysPool WITH (UPDLOCK, READPAST, ROWLOCK) WHERE MasterTableName = @MasterTableName AND (ISNULL(InUse, 0) = 0 OR DATEDIFF(hh, CONVERT(DATETIME, LastRead) , GetDate()) > {0})\r\n", _ExpirationHour);
                Cmd.Append("IF @NextKey IS NULL\r\n");
                Cmd.Append("BEGIN\r\n");
                // UPDLOCK and HOLDLOCK on the counter serialize growth. For example, with LastKey
                // 20 and PoolSize 10 the loop inserts keys 21 to 30, hands out 21 and stores 30 as
                // the new LastKey.
                Cmd.Append("SELECT @LoopCount = LastKey, @Prefix = Prefix FROM MasterKey WITH (UPDLOCK, HOLDLOCK) WHERE MasterTableName = @MasterTableName\r\n");
                Cmd.Append("SET @NextKey = @LoopCount + 1\r\n");
                Cmd.AppendFormat("SET @MaxValue = @LoopCount + {0}\r\n", _PoolSize);
                Cmd.Append("WHILE @LoopCount < @MaxValue\r\n");
                Cmd.Append("BEGIN\r\n");
                Cmd.Append("SET @LoopCount = @LoopCount + 1\r\n");
                Cmd.Append("INSERT INTO KeysPool(MasterTableName, LastKey, Prefix) VALUES(@MasterTableName, @LoopCount, @Prefix)\r\n");
                Cmd.Append("END\r\n");
                Cmd.Append("UPDATE MasterKey SET LastKey = @MaxValue WHERE MasterTableName = @MasterTableName\r\n");
                Cmd.Append("END\r\n");
                // Marking the row in use and stamping LastRead as a FLOAT day count keeps other
                // callers from picking it until CancelKey runs or the key goes stale.
                Cmd.Append("UPDATE KeysPool SET InUse = 1, LastRead = CONVERT(FLOAT, GETDATE()) WHERE MasterTableName = @MasterTableName AND LastKey = @NextKey\r\n");
                Cmd.Append("SET NOCOUNT OFF\r\n");
                Cmd.Append("SELECT LastKey, CONVERT(BIGINT, UpdateStamp), Prefix FROM Keyspool WHERE MasterTableName = @MasterTableName AND LastKey = @NextKey\r\n");
                Cmd.Append("END\r\n");

                try
                {
                    // The whole batch runs in one transaction, so the locks taken above are held
                    // until commit, and a failure rolls back both the pool growth and the
                    // reservation.
                    return ExecuteDataTable(Cmd.ToString(), true);
                }
                catch (Exception ex)
                {
                    throw new Exception("Error while preparing keys pool\r\n" + ex.Message);
                }
			}
			else
				return null;
		}
		// ADO.NET helpers
		private int ExecuteNonQuery(string cmdText)
		{
			int rows = 0;
			SqlConnection conn = null;
			SqlCommand cmd = null;
			try
			{
				cmd = new SqlCommand();
				cmd.CommandText = cmdText;
				// Every helper binds @MasterTableName the same way, so the SQL text refers to the
				// table name only through this parameter.
				cmd.Parameters.AddWithValue("@MasterTableName", (object)_MasterTableName ?? DBNull.Value);

				conn = new SqlConnection(_CS);
				cmd.Connection = conn;

				conn.Open();
				rows = cmd.ExecuteNonQuery();
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message);
			}
            finally
            {
                if (cmd != null)
                    cmd.Dispose();
                if (conn != null)
                {
                    conn.Close();
                    conn.Dispose();
                }
            }

			return rows;
		}
		private object ExecuteScalar(string cmdText, bool useTransaction)
		{
			object result = null;
			SqlConnection conn = null;
			SqlCommand cmd = null;
			SqlTransaction trans = null;

			try
			{
				cmd = new SqlCommand();
				cmd.CommandText = cmdText;
				cmd.Parameters.AddWithValue("@MasterTableName", (object)_MasterTableName ?? DBNull.Value);

				conn = new SqlConnection(_CS);
				cmd.Connection = conn;

				conn.Open();
				// CommitKey and CancelKey pass true and run inside a transaction; the read-only
				// checks pass false.
				if (useTransaction)
				{
					trans = conn.BeginTransaction();
					cmd.Transaction = trans;
					result = cmd.ExecuteScalar();
					trans.Commit();
				}
				else
					result = cmd.ExecuteScalar();
			}
			catch (Exception ex)
			{
				if (trans != null)
					trans.Rollback();
				// Rollback happens before the rethrow; callers receive a plain Exception that
				// holds only the original message.
				throw new Exception(ex.Message);
			}
			finally
			{
				if (trans != null)
					trans.Dispose();
				if (cmd != null)
					cmd.Dispose();
				if (conn != null)
				{
					conn.Close();
					conn.Dispose();
				}
			}

			return result;
		}
		private DataTable ExecuteDataTable(string cmdText, bool useTransaction)
		{
			DataTable table = new DataTable();
			SqlConnection conn = null;
			SqlCommand cmd = null;
			SqlTransaction trans = null;
			SqlDataAdapter adapter = null;

			try
			{
				cmd = new SqlCommand();
				cmd.CommandText = cmdText;
				cmd.Parameters.AddWithValue("@MasterTableName", (object)_MasterTableName ?? DBNull.Value);

				conn = new SqlConnection(_CS);
				cmd.Connection = conn;

				conn.Open();
				if (useTransaction)
				{
					trans = conn.BeginTransaction();
					cmd.Transaction = trans;
					adapter = new SqlDataAdapter(cmd);
					adapter.Fill(table);
					trans.Commit();
				}
				else
				{
					adapter = new SqlDataAdapter(cmd);
					adapter.Fill(table);
				}
			}
			catch (Exception ex)
			{
				if (trans != null)
					trans.Rollback();
				throw new Exception(ex.Message);
			}
			finally
			{
				// Objects are disposed in reverse order of creation, with the connection closed
				// last.
				if (adapter != null)
					adapter.Dispose();
				if (trans != null)
					trans.Dispose();
				if (cmd != null)
					cmd.Dispose();
				if (conn != null)
				{
					conn.Close();
					conn.Dispose();
				}
			}

			return table;
		}
		#endregion
	}
}
