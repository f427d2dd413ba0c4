using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using WeltaRia.WebCommon.Encryption;

namespace MultiSite
{
	public class DataTransferHelper
	{
		private string m_sConnectionString;
		private Configuration m_mconfig;

        private bool m_ThrowErrorForNonExistantRecords = false;

		private class RecordStackList
		{
			System.Collections.Generic.Stack<RecordStackItem> m_oStack;
			Dictionary<string, RecordStackItem> m_oHistory;

			public RecordStackList()
			{
				m_oStack = new System.Collections.Generic.Stack<RecordStackItem>();
				m_oHistory = new Dictionary<string, RecordStackItem>();
			}

			public void Push(RecordStackItem ri) 
			{
				m_oStack.Push(ri);

				string key = GetDictionaryKey(ri);

				if (!m_oHistory.ContainsKey(key))
					m_oHistory.Add(key, ri);
			}

			public RecordStackItem Pop()
			{
				return m_oStack.Pop();
			}

			public int Count
			{
				get { return m_oStack.Count;}
			}


			public Dictionary<string, RecordStackItem> History()
			{
				return m_oHistory;
			}

			public RecordStackItem Peek()
			{
				if (m_oStack.Count > 0) 
					return m_oStack.Peek();
				else 
					return null;
			}

			public bool HasBeenSynced(RecordStackItem ri) 
			{
				if (ri.PrimaryKeyValueList == null || ri.Table == null)
					return false;

				string key = GetDictionaryKey(ri);

				if (key != null && m_oHistory.ContainsKey(key))
					return true;
				else 
					return false;
			}

			private string GetDictionaryKey(RecordStackItem ri) 
			{
				if (ri.PrimaryKeyValueList == null || ri.Table == null)
					return null;

				return ri.Table + "__" + ri.PrimaryKeyValueList;
			}
		}

		private class RecordStackItem
		{
			private string m_sPrimaryKeyValueList;
			private string m_sTable;

			public override string ToString()
			{
				if (m_sPrimaryKeyValueList != null && m_sTable != null) 
				{ 
					return m_sTable + ": " + m_sPrimaryKeyValueList;

				} 
				else 
				{
					return null;	
				}
			}

			public RecordStackItem() 
			{
			}

			public RecordStackItem(string Table, string PrimaryKey)
			{
				m_sTable = Table;
				m_sPrimaryKeyValueList = PrimaryKey;
			}

			public string Table
			{
				get { return m_sTable; }
				set { m_sTable = value; }
			}

			public string PrimaryKeyValueList
			{
				get { return m_sPrimaryKeyValueList; }
				set { m_sPrimaryKeyValueList = value; }
			}
		}
     
		public event SerializationProgress OnSaveSerializationProgress;

        public DataTransferHelper(string ConnectionString, Configuration Config) 
		{
            m_sConnectionString = ConnectionString;
			m_mconfig = Config;
        }

		public string GetRecordSerialization(string TableName, string PrimaryKeyValue, LockOptions Lock) 
		{
			RecordStackList rs = new RecordStackList();
			return "<document>" + GetRecordSerializationMultiple(TableName, PrimaryKeyValue, rs, Lock) + "</document>";
		}

		public string GetRecordSerializationSingle(string TableName, string PrimaryKeyValue, LockOptions Lock) 
		{
			SyncTable st = m_mconfig.SyncTables.GetSyncTable(TableName);
			return "<document>" + GetRecordSerializationSingle(TableName, PrimaryKeyValue, st.PrimaryKey, Lock, "*", null) + "</document>";
		}

		public string GetRecordSerializationSingleField(string TableName, string PrimaryKeyValue, string FieldToReturn, string OverrideFieldValue) 
		{
			SyncTable st = m_mconfig.SyncTables.GetSyncTable(TableName);
			return "<document>" + GetRecordSerializationSingle(TableName, PrimaryKeyValue, st.PrimaryKey, LockOptions.NoChange, FieldToReturn, OverrideFieldValue) + "</document>";
		}
     
		private string GetRecordSerializationMultiple(string TableName, string PrimaryKeyValue, RecordStackList RecordStack, LockOptions Lock) 
		{
			SyncTable st = m_mconfig.SyncTables.GetSyncTable(TableName);
			if (st != null) 
			{
				string sPrimaryKeyFieldSearch = st.PrimaryKey;

				if (st.IsJunction)
				{
					RecordStackItem rs = RecordStack.Peek();

					if (rs != null)
					{
						string sTable = rs.Table;
                        SyncTable stLevelUp = m_mconfig.SyncTables.GetSyncTable(sTable);
						sPrimaryKeyFieldSearch = stLevelUp.PrimaryKey;
					}
				}

				if (sPrimaryKeyFieldSearch != null && sPrimaryKeyFieldSearch.Length > 0) 
				{
                    string sReturn = "";
					SyncForeignKeys(st, PrimaryKeyValue, ref sReturn, RecordStack, Lock);
					sReturn = sReturn + GetRecordSerializationSingle(TableName, PrimaryKeyValue, sPrimaryKeyFieldSearch, Lock, "*", null);

					if (!st.Static)
					{
						SyncReferences(st, PrimaryKeyValue, ref sReturn, RecordStack, Lock);
					}
                    
					return sReturn;
				} 
				else 
				{
					string sError = "Record serialization error: Primary key is not set for table " + TableName;

					m_mconfig.LogError(sError);

					throw new Exception(sError);
				}
			} 
			else 
			{
				string sError = "Record serialization error: Table " + TableName + " not found. Check global configuration.";
				
				m_mconfig.LogError(sError);
					
				throw new Exception(sError);
			}
		}

		private string SyncForeignKeys(SyncTable st, string PrimaryKeyValue, ref string sReturn, RecordStackList RecordStack, LockOptions Lock)
		{
			if (st.ForeignKeys.Count > 0)
			{
				string sFieldPrimaryKeySearch = st.PrimaryKey;
				if (st.IsJunction) 
				{
					string sTable = RecordStack.Peek().Table;
					SyncTable stLevelUp = m_mconfig.SyncTables.GetSyncTable(sTable);
					sFieldPrimaryKeySearch = stLevelUp.PrimaryKey;
				}

				string sSelectFieldList = "select ";

				foreach (string sField in st.ForeignKeys.Values) 
				{
					sSelectFieldList += sField + ",";
				}

				sSelectFieldList = sSelectFieldList.Substring(0, sSelectFieldList.Length - 1);

				sSelectFieldList = sSelectFieldList  
					+ " \r\n FROM " + st.Name 
					+ " WHERE " + sFieldPrimaryKeySearch + " = @PrimaryKeyValue";


				/* Create DataSet */

				SqlConnection oConnection = null;
				DataTable dt = new DataTable();

				try 
				{
					oConnection = new SqlConnection(m_sConnectionString);
					oConnection.Open();
					SqlCommand cmd = new SqlCommand(sSelectFieldList, oConnection);
					cmd.Parameters.AddWithValue("@PrimaryKeyValue", PrimaryKeyValue ?? "");
					cmd.CommandTimeout = 540;
					SqlDataAdapter da = new SqlDataAdapter(cmd);
					da.Fill(dt);
				} 
				catch (Exception e) 
				{
					m_mconfig.LogError(e.Message + Environment.NewLine + e.StackTrace);
				} 
				finally 
				{
					if (oConnection != null)
					{
						oConnection.Close();
					}
				}

				/* End Create DataSet */
			
				if (dt.Rows.Count > 0) 
				{
                    DataRow row = dt.Rows[0];
                
					foreach (string sFieldKey in st.ForeignKeys.Values )
					{
						if (!(st.IsJunction && sFieldKey == sFieldPrimaryKeySearch))
						{
							
							if (row[sFieldKey] != System.DBNull.Value) 
							{
								string sSyncTable = st.ForeignKeysReversed[sFieldKey];
								string sRecordPrimaryKeyValue = row[sFieldKey].ToString();

								RecordStackItem rsi = new RecordStackItem(sSyncTable, sRecordPrimaryKeyValue);

								if (!RecordStack.HasBeenSynced(rsi)) 
								{
									RecordStack.Push( new RecordStackItem(st.Name, PrimaryKeyValue));
									sReturn = sReturn + GetRecordSerializationMultiple(sSyncTable, sRecordPrimaryKeyValue, RecordStack, Lock);
									RecordStack.Pop();
								}
							}
						}
					}
				}
			}

			return "";
		}

		private void SyncReferences(SyncTable st, string PrimaryKeyValue, ref string sReturn, RecordStackList RecordStack, LockOptions Lock)
		{
			if (st != null)
			{	
				foreach (string sReferencedTableName in st.References)
				{
                    SyncTable stRef = m_mconfig.SyncTables.GetSyncTable(sReferencedTableName);

					string sPrimaryKey = stRef.PrimaryKey;

					if (stRef.IsJunction)
						sPrimaryKey = st.PrimaryKey;
					
					string sSelectFieldList = "select " 
						+ sPrimaryKey 
						+ " from " 
						+ sReferencedTableName 
						+ " where " 
						+ stRef.ForeignKeys[st.Name] 
						+ " = @PrimaryKeyValue";

					SqlConnection oConnection = new SqlConnection(m_sConnectionString);
					DataTable dt = new DataTable();

					try 
					{
						oConnection.Open();
						SqlCommand cmd = new SqlCommand(sSelectFieldList, oConnection);
						cmd.Parameters.AddWithValue("@PrimaryKeyValue", PrimaryKeyValue ?? "");
						cmd.CommandTimeout = 540;
						SqlDataAdapter da = new SqlDataAdapter(cmd);
						da.Fill(dt);
					} 
					catch (Exception e) 
					{
						m_mconfig.LogError(e.Message + Environment.NewLine + e.StackTrace);
					} 
					finally 
					{
						oConnection.Close();
					}

					foreach (DataRow dr in dt.Rows) 
					{
						string sRecordPrimaryKeyValue = dr[sPrimaryKey].ToString();
						string sTable = stRef.Name;

						RecordStackItem rsi = new RecordStackItem(sTable, sRecordPrimaryKeyValue);

						if (!RecordStack.HasBeenSynced(rsi)) 
						{
							RecordStack.Push( new RecordStackItem(st.Name, PrimaryKeyValue));
						
							sReturn = sReturn + GetRecordSerializationMultiple(
								sTable,
								sRecordPrimaryKeyValue,
								RecordStack,
								Lock);

							RecordStack.Pop();
						} 
					}
				}
			}
		}		

		private string GetRecordSerializationSingle(string TableName, string PrimaryKeyValue, string PrimaryKeyField, LockOptions Lock, string FieldsString, string FieldValue) 
		{
			string FieldNameToOverride = null;

			if (FieldsString == null || FieldsString.Length == 0 || FieldsString == "*") 
			{
				FieldsString = "*";
			} 
            else 
            {
				if (FieldsString != PrimaryKeyField)
				{
					FieldNameToOverride = FieldsString;
					FieldsString = PrimaryKeyField + ", " + FieldsString;
				}
			}

			string sSelectFieldList = "select " 
				+ FieldsString 
				+ " from " 
				+ TableName 
				+ " where " 
				+ PrimaryKeyField 
				+ " = @PrimaryKeyValue";

			SyncTable st = m_mconfig.SyncTables.GetSyncTable(TableName);
			if (st == null) 
			{
				throw new Exception("Cannot get record serialization: Table '" + TableName + "' does not exist in global configuration");
			}

			bool bGlobalLock = false;
	
			if (Lock == LockOptions.Lock) 
			{
				if (st.IsGlobalMapped())
				{
					sSelectFieldList += "\r\n select HaveLock from " + st.GlobalMapTable + " with(nolock) where LocalID = @PrimaryKeyValue";
				} 
                else 
                {
					if (!st.IsJunction) 
					{
						sSelectFieldList +=
							"\r\n select HaveLock from " 
							+ "MultiSiteLocks with(nolock)" 
							+ " where ID = @PrimaryKeyValue";
					} 
                    else 
                    {
						sSelectFieldList += "\r\n select 0";
					}
				}
			} 
            else 
            {
				sSelectFieldList += "\r\n select 0";
			}

			
			/* Create DataSet */

			SqlConnection oConnection = new SqlConnection(m_sConnectionString);
			oConnection.Open();
			
			SqlCommand cmd = new SqlCommand(sSelectFieldList, oConnection);
			cmd.Parameters.AddWithValue("@PrimaryKeyValue", PrimaryKeyValue ?? "");
			cmd.CommandTimeout = 540;

			DataSet ds = new DataSet();
			DataTable dtMain = new DataTable();
			DataTable dtChecks = new DataTable();
			
			SqlDataAdapter da = new SqlDataAdapter(cmd);
			da.Fill(ds);

	
			dtMain = ds.Tables[0];
			dtChecks = ds.Tables[1];

			if (dtChecks.Rows.Count == 0) 
			{
				bGlobalLock = true;
			} 
            else 
            {
				bGlobalLock = (dtChecks.Rows[0][0] == System.DBNull.Value || Convert.ToBoolean(dtChecks.Rows[0][0]));
			}

			/* End Create DataSet */
			StringBuilder sOutput = null;


			if (dtMain.Rows.Count == 1)
			{
                bool bGlobal = st.GlobalMapTable != null;

                string sGlobalID = "";

				if (bGlobal)
				{
					sGlobalID = GetGlobalID(TableName, PrimaryKeyValue, bGlobalLock);
				} 
                else 
                {
					CreateMultiSiteRecordForSend(TableName, PrimaryKeyValue, bGlobalLock);
				}

				sOutput = new StringBuilder();

				dtMain.TableName = TableName;

                XmlWriterSettings settings = new XmlWriterSettings();
                settings.OmitXmlDeclaration = true;
                XmlWriter writer = XmlWriter.Create(sOutput, settings);

                writer.WriteRaw(Environment.NewLine);
                writer.WriteStartElement(TableName);
                
                if (bGlobalLock)
                {
                    writer.WriteAttributeString("Lock", "1");
                }

				foreach (DataRow dr in dtMain.Rows) 
				{
					if (bGlobal)
					{
                        /*
                        Element: GlobalID
                        Attributes:
                            global = "true"
                        Contents: <guid of GlobalID>
                        */

                        writer.WriteRaw(Environment.NewLine);
                        writer.WriteStartElement("GlobalID");
                        writer.WriteStartAttribute("global");
                        writer.WriteRaw("true");
                        writer.WriteEndAttribute();
                        writer.WriteRaw(sGlobalID);
                        writer.WriteEndElement();
					}

					foreach (DataColumn column in dtMain.Columns)
					{
                        writer.WriteRaw(Environment.NewLine);
                        writer.WriteStartElement(column.ColumnName);


						SyncTable stField = null;

						if (st.ForeignKeys.ContainsValue(column.ColumnName))
						{
							string sField = st.ForeignKeysReversed[column.ColumnName];
							stField = m_mconfig.SyncTables.GetSyncTable(sField);
						}

						if (String.Compare(FieldNameToOverride, column.ColumnName, true) == 0) 
						{
                            writer.WriteRaw(FieldValue);
						} 
                        else if (dr[column] == System.DBNull.Value) 
                        {
                            writer.WriteRaw("NULL");
						} 
                        else if (stField != null && stField.IsGlobalMapped()) 
                        {
							string sGlobal = GetGlobalID(stField.Name, dr[column].ToString(), false);
                            writer.WriteStartAttribute("global");
                            writer.WriteRaw("true");
                            writer.WriteEndAttribute();
                            writer.WriteRaw(sGlobal);
						} 
                        else if (column.DataType == typeof(System.DateTime))
                        {
                            writer.WriteRaw(((DateTime) dr[column]).ToString("yyyy-MM-dd HH:mm"));
						} 
                        else if (column.DataType == typeof(System.Byte[]))
                        {
                            writer.WriteStartAttribute("type");
                            writer.WriteRaw("hex");
                            writer.WriteEndAttribute();

                            byte[] bb = (byte[])dr[column];
							Data b = new Data(bb);
                            

                            writer.WriteRaw("0x" + b.ToHex());
                        }
                        else if (column.DataType == typeof(System.String))
                        {
                            writer.WriteCData(dr[column].ToString());
                        } 
                        else 
                        {
                            writer.WriteRaw(dr[column].ToString());
						}

                        writer.WriteEndElement();
					}
				}
				
                writer.WriteRaw(Environment.NewLine);
                writer.WriteEndElement();
                writer.Flush();
                writer.Close();
			} 
            else 
            {
				if (m_ThrowErrorForNonExistantRecords)
				{
					throw new Exception(TableName + " record does not exist\r\nSQL: " + sSelectFieldList);
				} 
				else 
				{
					m_mconfig.LogError(GenerateErrorMessage(new Exception(TableName + " record does not exist\r\nSQL: " + sSelectFieldList), TableName, PrimaryKeyValue));
				}
			}

			oConnection.Close();

			return sOutput == null ? "" : sOutput.ToString();
		}

		private void CreateMultiSiteRecordForReceive(string TableName, string PrimaryKeyValue, bool Lock) 
		{
			CreateMultiSiteRecord(TableName, PrimaryKeyValue, Lock ? "1" : "");
		}

		private void CreateMultiSiteRecordForSend(string TableName, string PrimaryKeyValue, bool Unlock) 
		{
			CreateMultiSiteRecord(TableName, PrimaryKeyValue, Unlock ? "0" : "");
		}

		private void CreateMultiSiteRecord(string TableName, string PrimaryKeyValue, string LockVal)
		{
			string sSql = @"declare @found bit 
select @found = 1 
from MultiSiteLocks 
where TableName = @TableName and ID = @ID 
if (@found IS NULL) 
begin 
  insert into MultiSiteLocks (ID, TableName) 
  values (@ID, @TableName) 
end 
";

			if (LockVal != null && LockVal.Length > 0) 
			{
				sSql = sSql + "Update MultiSiteLocks set HaveLock = " + LockVal + " where TableName = @TableName and ID = @ID \r\n";
			}

			SqlConnection oConnection = null;

			try 
			{
				oConnection = new SqlConnection(m_sConnectionString);
				oConnection.Open();
				SqlCommand cmd = new SqlCommand(sSql, oConnection);
				cmd.Parameters.AddWithValue("@TableName", TableName ?? "");
				cmd.Parameters.AddWithValue("@ID", PrimaryKeyValue ?? "");
				cmd.CommandTimeout = 540;
				string sReturn = cmd.ExecuteNonQuery().ToString();
			} 
			catch (Exception e) 
			{
				m_mconfig.LogError(e.Message + Environment.NewLine + e.StackTrace);
			} 
			finally 
			{
				if (oConnection != null)
				{
					oConnection.Close();
				}
			}
		}

		private string GetGlobalID(string TableName, string LocalID, bool Unlock) 
		{
			String sGlobalID = "";
			string sMultiSiteTable = "";

			sMultiSiteTable = GetMultiSiteTable(TableName);

			if (sMultiSiteTable.Length > 0) 
			{
				string sSql = @"declare @MultiSiteID uniqueidentifier 
select @MultiSiteID = MultiSiteID 
from {0} 
where LocalID = @pLocalID 
if (@MultiSiteID IS NULL) 
  begin 
  set @MultiSiteID = newid() 
  insert into {0} (LocalID, MultiSiteID) 
  values (@pLocalID, @MultiSiteID) 
  end 
select @MultiSiteID 
";
				if (Unlock) 
				{
					sSql = sSql + "Update {0} set HaveLock = 0 where MultiSiteID = @MultiSiteID \r\n";
				}
			
				sSql = String.Format(sSql, sMultiSiteTable);

				SqlConnection oConnection = null;
				try 
				{
					oConnection = new SqlConnection(m_sConnectionString);
					oConnection.Open();
					SqlCommand cmd = new SqlCommand(sSql, oConnection);
					cmd.Parameters.AddWithValue("@pLocalID", LocalID ?? "");
					cmd.CommandTimeout = 540;
					sGlobalID = cmd.ExecuteScalar().ToString();
				} 
				catch (Exception e) 
				{
					m_mconfig.LogError(e.Message + Environment.NewLine + e.StackTrace);
				} 
				finally 
				{
					if (oConnection != null)
					{
						oConnection.Close();
					}
				}
			}
		
			return sGlobalID;

		}

		private string GetLocalID(string TableName, string GlobalID, bool Lock, SqlTransaction stx) 
		{
			string sLocalID = "";
			string sMultiSiteTable = "";

			sMultiSiteTable = GetMultiSiteTable(TableName);

			if (sMultiSiteTable != null && sMultiSiteTable.Length > 0) 
			{
				string sSql = @"select LocalID 
from {0} with(nolock) 
where MultiSiteID = @pGlobalID 
";
				if (Lock) 
				{
					sSql = sSql + "update {0} set HaveLock = 1 where MultiSiteID = @pGlobalID";
				}
			
				sSql = String.Format(sSql, sMultiSiteTable);

				SqlConnection oConnection = null;
				SqlCommand cmd = null;
				SqlDataReader dr = null;
				try 
				{
					if (stx == null) 
					{
						oConnection = new SqlConnection(m_sConnectionString);
						oConnection.Open();
						cmd = new SqlCommand(sSql, oConnection);
					} 
					else 
					{
						oConnection = stx.Connection;
						cmd = new SqlCommand(sSql, stx.Connection, stx);
					}
					cmd.Parameters.AddWithValue("@pGlobalID", GlobalID ?? "");
					cmd.CommandTimeout = 540;
					dr = cmd.ExecuteReader();

					if (dr.Read() && dr[0] != System.DBNull.Value) 
					{
						sLocalID = dr[0].ToString();
					}
				} 
				catch (Exception e) 
				{
					m_mconfig.LogError(e.Message + Environment.NewLine + e.Source);
				} 
				finally 
				{
					if (dr != null)
					{
						dr.Close();
					}

					if (oConnection != null && stx == null)
					{
						oConnection.Close();
					}
				}
				
				return sLocalID;
			} 
			else 
			{
				return GlobalID;
			}
		}

		private void SetGlobalID(string TableName, string GlobalID, string LocalID, SqlTransaction stx) 
		{
			string sMultiSiteTable = "";

			sMultiSiteTable = GetMultiSiteTable(TableName);

			if (sMultiSiteTable.Length > 0) 
			{
				string sSql = @"declare @LocalID uniqueidentifier 
select LocalID 
from {0} 
where MultiSiteID = @pGlobalID 
if (@LocalID IS NULL) 
  begin 
  insert into {0} (MultiSiteID, LocalID) 
  values (@pGlobalID, @pLocalID) 
  end 
";

				sSql = String.Format(sSql, sMultiSiteTable);

                SqlConnection oConnection = null;

				try 
				{
					SqlCommand cmd = null;

					if (stx == null) 
					{
						oConnection = new SqlConnection(m_sConnectionString);
						cmd = new SqlCommand(sSql, oConnection);
					} 
					else 
					{
						oConnection = stx.Connection;
						cmd = new SqlCommand(sSql, oConnection, stx);
					}
					cmd.Parameters.AddWithValue("@pGlobalID", GlobalID ?? "");
					cmd.Parameters.AddWithValue("@pLocalID", LocalID ?? "");
					cmd.CommandTimeout = 540;
					int iResult = cmd.ExecuteNonQuery();

					if (iResult != 1) 
					{
						throw new Exception("SetGlobalID failed");
					}
				} 
				catch (Exception e) 
				{
					m_mconfig.LogError(e.Message + Environment.NewLine + e.StackTrace);
				} 
				finally 
				{
					if (oConnection != null && stx == null) 
					{
						oConnection.Close();
					}
				}
			}
		}

		public bool SaveSerialization(string serializedData, LockOptions Lock, ref string TransferStatement, ref string ErrorMessage) 
		{
			SqlConnection oConnection = new SqlConnection(m_sConnectionString);
			oConnection.Open();

			XmlDocument xd = new XmlDocument();
			xd.LoadXml(serializedData);
			XmlNode xn = xd.FirstChild;

			SqlTransaction stx = oConnection.BeginTransaction("MultiSite Sync");
			bool blnSuccess = true;
			TransferStatement = "";
			int iCnt = 0;
			int iMax = xn.ChildNodes.Count;

			if (this.OnSaveSerializationProgress != null)
				OnSaveSerializationProgress(0);

			foreach (XmlNode xnRecord in xn.ChildNodes) 
			{
				blnSuccess = SaveData(xnRecord.Name, xnRecord, Lock, stx, ref TransferStatement, ref ErrorMessage);
				iCnt++;
				if (this.OnSaveSerializationProgress != null)
					OnSaveSerializationProgress((float)iCnt / (float) iMax);

				if (!blnSuccess) 
				{
					break;
				}
			}
			if (this.OnSaveSerializationProgress != null)
				OnSaveSerializationProgress(1);

			if (!blnSuccess) 
			{
				stx.Rollback();
			} 
			else 
			{
				stx.Commit();
			}

			oConnection.Close();

			return blnSuccess;
		}

		public bool DeleteRecord(string serializedData, ref string TransferStatement, ref string ErrorMessage) 
		{
			SqlConnection oConnection = new SqlConnection(m_sConnectionString);
			oConnection.Open();

			XmlDocument xd = new XmlDocument();
			xd.LoadXml(serializedData);
			XmlNode xn = xd.FirstChild;

			SqlTransaction stx = oConnection.BeginTransaction("MultiSite Sync");
			bool blnSuccess = true;
			TransferStatement = "";

			if (this.OnSaveSerializationProgress != null)
				OnSaveSerializationProgress(0);

			foreach (XmlNode xnRecord in xn.ChildNodes) 
			{
				blnSuccess = DeleteData(xnRecord.Name, xnRecord, stx, ref TransferStatement, ref ErrorMessage);
								
				if (!blnSuccess) 
				{
					break;
				}
			}

			if (!blnSuccess) 
			{
				stx.Rollback();
			} 
			else 
			{
				stx.Commit();
			}

			oConnection.Close();

			return blnSuccess;
		}

		private bool DeleteData(string table, System.Xml.XmlNode xnRecord, SqlTransaction stx, ref string TransferStatement, ref string ErrorMessage) 
		{
			string PrimaryKeyValue = "";

			bool bGlobalID = false;
			string sGlobalID = "";

			SyncTable st = m_mconfig.SyncTables.GetSyncTable(table);

			bool blnSuccess = true;
		
			if (st == null) 
			{
				throw new Exception("Cannot delete data: Table '" + table + "' is not configured for synchronization.");
			}

			string PrimaryKey = st.PrimaryKey;

			foreach (XmlNode xn in xnRecord) 
			{
				if (xn.Name == "GlobalID") 
				{
					bGlobalID = true;
					sGlobalID = xn.InnerText;
				} 
				else if (xn.Name == PrimaryKey) 
				{
					if (!bGlobalID) 
					{
						PrimaryKeyValue = xn.InnerText;
					} 
					else 
					{
						PrimaryKeyValue = GetLocalID(table, sGlobalID, false, stx);
					}
				}
			}

			String sSql = "";

			if (PrimaryKeyValue.Length > 0) 
			{
				sSql = @"delete 
from {0} 
where {1} = '{2}'";
			}
		
			sSql = String.Format(sSql, table, PrimaryKey, PrimaryKeyValue.Replace("'", "''"));
			
			if (TransferStatement != null) 
			{
				TransferStatement = TransferStatement + "\r\n" + sSql;
			} 
			else 
			{
				TransferStatement = sSql;
			}

			SqlConnection oConnection = null;

			try 
			{
				SqlCommand cmd = null;

				if (stx == null) 
				{
					oConnection = new SqlConnection(m_sConnectionString);
					cmd = new SqlCommand(sSql, oConnection);
				} 
				else 
				{
					oConnection = stx.Connection;
					cmd = new SqlCommand(sSql, oConnection, stx);
				}
				cmd.CommandTimeout = 540;
				string sReturn = cmd.ExecuteNonQuery().ToString();
			} 
			catch (SqlException ex) 
			{
				ErrorMessage = GenerateErrorMessage(ex, table, bGlobalID ? sGlobalID : PrimaryKeyValue);

				blnSuccess = false;
			} 
			catch (Exception ex) 
			{
				ErrorMessage = GenerateErrorMessage(ex, table, bGlobalID ? sGlobalID : PrimaryKeyValue);

				blnSuccess = false;
			} 
			finally 
			{
				if (oConnection != null && stx == null)
				{
					oConnection.Close();
				}
			}

			return blnSuccess;

		}

		private bool SaveData(string table, System.Xml.XmlNode xnRecord, LockOptions Lock, SqlTransaction stx, ref string TransferStatement, ref string ErrorMessage) 
		{
			string sPrimaryKeyValue = "";

			string sPrimaryKeyField = "";
			string sFields = "";

			string sData = "";
			string sUpdateFields = "";

			bool bData = false;

			bool bGlobalID = false;
			string sGlobalID = "";

			SyncTable st = m_mconfig.SyncTables.GetSyncTable(table);
			bool blnSuccess = true;
			bool blnLock = xnRecord.Attributes["Lock"] != null;

            //This simply resolves a problem with certain lock-type data not being locked.
			blnLock = true;

			if (st == null) 
			{
				throw new Exception("Cannot save data: Table '" + table + "' is not configured for synchronization.");
			}

			sPrimaryKeyField = st.PrimaryKey;

			foreach (XmlNode xn in xnRecord) 
			{
				if (xn.Name == "GlobalID") 
				{
					bGlobalID = true;
					sGlobalID = xn.InnerText;
				} 
                else if (!st.ExcludeFields.Contains(xn.Name))
                {
					if (xn.Name == sPrimaryKeyField)
					{
						if (!bGlobalID) 
						{
							sPrimaryKeyValue = xn.InnerText;
                            sFields = sFields + sPrimaryKeyField + ", ";
                            sData = sData + "'" + sPrimaryKeyValue.Replace("'", "''") + "', ";

							if (!st.IsJunction) 
							{
                                CreateMultiSiteRecordForReceive(table, sPrimaryKeyValue, blnLock);
							}
						} 
						else 
						{
                            sPrimaryKeyValue = GetLocalID(table, sGlobalID, blnLock, stx);
						}
					} 
					else 
					{
						string sReferenceTable;
						string sReferenceTableLocalID;
						SyncTable stReference;
						string sReferenceTableLocalIDTemp;

						string sInnerText = xn.InnerText;
						sFields = sFields + xn.Name + ", ";
					
						if (sInnerText == "NULL") 
						{
							sData = sData + "NULL, ";
							sUpdateFields = sUpdateFields + xn.Name + " = NULL, ";
						} 
						else if (xn.Attributes["type"] != null) 
						{
							if (xn.Attributes["type"].Value == "hex") 
							{
								sData = sData + sInnerText + ", ";
								sUpdateFields = sUpdateFields + xn.Name + " = " + sInnerText + ", ";
							}
						} 
						else 
						{
							if (st.ForeignKeysReversed.ContainsKey(xn.Name))
							{
								sReferenceTableLocalID = st.ForeignKeysReversed[xn.Name];

								stReference = m_mconfig.SyncTables.GetSyncTable(sReferenceTableLocalID);

								if (stReference == null)
								{
									sReferenceTableLocalIDTemp = "SaveData: Cannot find referenced table. Table '" + sReferenceTableLocalID + "' (referenced by table: '" + table + "') is not configured for synchronization.";
									
									m_mconfig.LogError(sReferenceTableLocalIDTemp);

									throw new Exception(sReferenceTableLocalIDTemp);
								}

								if (stReference.IsGlobalMapped()) 
								{
									sInnerText = GetLocalID(sReferenceTableLocalID, sInnerText, false, stx);
								}
							}
							
							sData = sData + "'" + sInnerText.Replace("'", "''") + "', ";

							sUpdateFields = sUpdateFields + xn.Name + " = '" + sInnerText.Replace("'", "''") + "', ";
						}
			
						bData = true;
					}
				}
			}
		
			if (bData) 
			{
				sFields = sFields.Substring(0, sFields.Length - 2);
				sData = sData.Substring(0, sData.Length - 2);
				sUpdateFields = sUpdateFields.Substring(0, sUpdateFields.Length - 2);
			}

			string sSql = "";

			if (sPrimaryKeyValue.Length > 0) 
			{
				sSql = @"declare @cnt int 
select @cnt = count(1)  
from {0} 
where {1} = '{2}' 
if (@cnt = 0) 
  begin 
  insert into {0} ({3}) 
  values ({4}) 
  select @@identity 
  end 
else 
  begin 
  update {0} set 
{5}  where {1} = '{2}'   select NULL 
  end 
";
			} 
            else 
            {
				sSql = @"  insert into {0} ({3}) 
  values ({4}) 
  select @@identity 
";
			}

			sSql = String.Format(
				sSql, 
				table, 
				sPrimaryKeyField, 
				sPrimaryKeyValue.Replace("'", "''"), 
				sFields, 
				sData, 
				sUpdateFields);

			if (TransferStatement != null) 
			{
				TransferStatement = TransferStatement + "\r\n" + sSql;
			} 
			else 
			{
				TransferStatement = sSql;
			}

			SqlConnection oConnection = null;

			try 
			{
				SqlCommand cmd = null;

				if (stx == null) 
				{
					oConnection = new SqlConnection(m_sConnectionString);
					cmd = new SqlCommand(sSql, oConnection);
				} 
				else 
				{
					oConnection = stx.Connection;
					cmd = new SqlCommand(sSql, oConnection, stx);
				}
				cmd.CommandTimeout = 540;
				sPrimaryKeyValue = cmd.ExecuteScalar().ToString();
		
				if (sPrimaryKeyValue.Length > 0) 
				{
					SetGlobalID(table, sGlobalID, sPrimaryKeyValue, stx);
				}
			} 
			catch (SqlException ex) 
			{
				ErrorMessage = GenerateErrorMessage(ex, table, bGlobalID ? sGlobalID : sPrimaryKeyValue);

				blnSuccess = false;
			} 
			catch (Exception ex) 
			{
				ErrorMessage = GenerateErrorMessage(ex, table, bGlobalID ? sGlobalID : sPrimaryKeyValue);

				blnSuccess = false;
			} 
			finally 
			{
				if (oConnection != null && stx == null)
				{
					oConnection.Close();
				}
			}

			return blnSuccess;
		}

		public bool ExecuteSql(string SqlStatement, ref string TransferStatement, ref string ErrorMessage) 
		{
			SqlConnection oConnection = null;
			bool blnSuccess = true;

			try 
			{
				oConnection = new SqlConnection(m_sConnectionString);
				oConnection.Open();
				TransferStatement = SqlStatement;
			
				SqlCommand cmd = new SqlCommand(SqlStatement, oConnection);
				cmd.ExecuteNonQuery();
			} 
			catch (Exception ex) 
			{			
				ErrorMessage = ex.Message + "\r\n\r\n" + ex.StackTrace;
				blnSuccess = false;
			} 
			finally 
			{
				if (oConnection != null)
				{
					oConnection.Close();
				}
			}

			return blnSuccess;

		}

		private string GenerateErrorMessage(Exception ex, string table, string primarykeyvalue) 
		{
			string s = "";
			s = "Table = '" + table + "'; PrimaryKeyValue = '" + primarykeyvalue + "'" + System.Environment.NewLine;

			s = s + ex.Message + System.Environment.NewLine + ex.StackTrace;
			
			return s;
		}
		
		private string GetMultiSiteTable(string TableName) 
		{
			SyncTable st = m_mconfig.SyncTables.GetSyncTable(TableName);

			if (st != null) 
			{
				return st.GlobalMapTable;
			} 
            else 
            {
				return null;
			}
		}


		public static byte[] GetZippedString(string value, string password) 
		{
			return Zip.ZipData(value, password);
		}

		public static string GetUnZippedString(byte[] value, string password) 
		{
			return Zip.UnZipData(value, password);
		}
	}
}
