/*
 * Persists contact data in a partial data-access class. It saves a contact's job-site fields,
 * discount-code links, client links and preference rows over a connection the caller has already
 * opened, and several of those savers serialize on m_oLockObject. It also counts contacts and
 * works out which users are missing on each side between the local database and a named shared
 * database. AddUsersForContactSync takes its two user lists in the same local-then-shared order as
 * those two ID lists. The rest encrypts plain ship and bill fields into E-prefixed columns and
 * flags a quote for deletion.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Properties;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.User;
using Ionic.Zip;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
		/// <summary>
		/// Loads the one Contacts row for oCD.ClientID, overwrites its job-site fields and
		/// ExtraDataField6 from oCD, and writes it back. The row must already exist; with no match,
		/// Rows[0] throws before anything is written. ClientID is selected along with the edited
		/// columns so the adapter has the key it needs to target the row.
		/// </summary>
		void SaveJobInfoAndExtraData(ClientsStruct oCD, DbConnection pplusConn)
		{
			string strJSON = "SELECT ClientID, JobName, JobAddress, JobAddress2, JobCity, JobState, JobZip, JobCounty, JobCountry, JobPhone, ExtraDataField6";
			strJSON = strJSON + " FROM Contacts WHERE Clientid = '" + oCD.ClientID.ToString() + "'";

			// Fill the Contacts table		
			using (DbCommand cmd = (DbCommand)DBFactory.GetCommand(m_eCenterpointDBType, strJSON, pplusConn))
			{
				using (DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
				{
					DataSet DS = new DataSet();
					DBFactory.BuildCommand(m_eCenterpointDBType, DA);
					// AddWithKey brings the primary-key schema into the filled table, which lets
					// the adapter find the changed row by its key when Update runs.
					DA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
					DA.Fill(DS, "Contacts");

					DataRow dr = DS.Tables[0].Rows[0];
					// Update all the fields
					dr["JobName"] = !string.IsNullOrEmpty(oCD.JobName) ? oCD.JobName : (object)DBNull.Value;
					dr["JobAddress"] = !string.IsNullOrEmpty(oCD.JobAddress) ? oCD.JobAddress : (object)DBNull.Value;
					dr["JobAddress2"] = !string.IsNullOrEmpty(oCD.JobAddress2) ? oCD.JobAddress2 : (object)DBNull.Value;
					dr["JobCity"] = !string.IsNullOrEmpty(oCD.JobCity) ? oCD.JobCity : (object)DBNull.Value;
					dr["JobState"] = !string.IsNullOrEmpty(oCD.JobState) ? oCD.JobState : (object)DBNull.Value;
					dr["JobZip"] = !string.IsNullOrEmpty(oCD.JobZip) ? oCD.JobZip : (object)DBNull.Value;
					dr["JobCounty"] = !string.IsNullOrEmpty(oCD.JobCounty) ? oCD.JobCounty : (object)DBNull.Value;
					dr["JobCountry"] = !string.IsNullOrEmpty(oCD.JobCountry) ? oCD.JobCountry : (object)DBNull.Value;
					dr["JobPhone"] = !string.IsNullOrEmpty(oCD.JobPhone) ? oCD.JobPhone : (object)DBNull.Value;
					dr["ExtraDataField6"] = !string.IsNullOrEmpty(oCD.ExtraDataField6) ? oCD.ExtraDataField6 : (object)DBNull.Value;

					// Only the single modified row is pending, so Update sends one update for it.
					DA.Update(DS, "Contacts");
				}
			}
		}
		/// <summary>
		/// Opens its own connection to sShharedDatabase through GetDBConnection and returns
		/// COUNT(*) from its Contacts table. Returns 0 if the reader yields no row. The using block
		/// closes the connection on return or on error.
		/// </summary>
		public int GetContactCount(string sSharedDatabase)
		{
			int nCount = 0;
			DataProviderType eDataProviderType;

			using (var conSharedDB = GetDBConnection(sSharedDatabase, out eDataProviderType))
			{
				string strSQL = "SELECT COUNT(*) FROM CONTACTS";
				var cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, conSharedDB);
				cmd.CommandType = CommandType.Text;
				using (var reader = cmd.ExecuteReader())
				{
					if (reader.Read())
					{
						nCount = reader.GetInt32(0);
					}
					reader.Close();
				}
			}

			return nCount;
		}
		#region User IDs needed for syncing contacts
		/// <summary>
		/// Builds two lists for a contact sync. The first holds the distinct non-null UserIDs found
		/// on shared-database contacts that the local database has no user for. The second holds
		/// the distinct non-null UserIDs found on local contacts that the shared database lacks.
		/// Both out lists are created empty first, so an exception thrown partway leaves whatever
		/// IDs had been gathered by then.
		/// </summary>
		public void GetNeededUserIDsForContactSync(string sSharedDatabase, out List<Guid> lIDsForLocalDB, out List<Guid> lIDsForSharedDB)
		{
			lIDsForLocalDB = new List<Guid>();
			lIDsForSharedDB = new List<Guid>();

			DbConnection conLocalDB = GetDBConnection();
			DbConnection conSharedDB; DataProviderType eDataProviderType;

			// The provider type is derived from the shared database name, and the connection
			// string and password are then looked up with that type before the connection is
			// opened.
			eDataProviderType = DBFactory.GetDataProviderType(sSharedDatabase);
			conSharedDB = DBFactory.GetConnection(eDataProviderType, DBFactory.GetConnectionString(eDataProviderType, sSharedDatabase, DBFactory.GetPassword(eDataProviderType, sSharedDatabase)));
			conSharedDB.Open();

			try
			{
				string strSQL = "Select DISTINCT UserID from Contacts";
				var cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, conSharedDB);
				cmd.CommandType = CommandType.Text;
				DataSet ds;
				using (var dataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
				{
					ds = new DataSet();
					DBFactory.BuildCommand(m_eCenterpointDBType, dataAdapter);
					dataAdapter.Fill(ds, "Contacts");
				}
				foreach (DataRow drow in ds.Tables[0].Rows)
				{
					// Rows with a NULL UserID are skipped. DISTINCT in the query already keeps
					// each ID to one row, so neither list gets duplicates.
					if (drow["UserID"] != DBNull.Value)
					{
						Guid guidUserID = (Guid)drow["UserID"];
						// Each shared-side ID is checked against the local connection. For
						// example, if shared contacts use users A and B and only A exists locally,
						// the first list ends as [B].
						if (!UserExists(guidUserID, conLocalDB))
						{
							lIDsForLocalDB.Add(guidUserID);
						}
					}
				}

				// This pass mirrors the first with the roles swapped: local contacts are read, and
				// each ID is checked for existence on the shared connection.
				strSQL = "Select DISTINCT UserID from Contacts";
				cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, conLocalDB);
				cmd.CommandType = CommandType.Text;
				using (var dataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
				{
					ds = new DataSet();
					DBFactory.BuildCommand(m_eCenterpointDBType, dataAdapter);
					dataAdapter.Fill(ds, "Contacts");
				}
				foreach (DataRow drow in ds.Tables[0].Rows)
				{
					if (drow["UserID"] != DBNull.Value)
					{
						Guid guidUserID = (Guid)drow["UserID"];
						if (!UserExists(guidUserID, conSharedDB))
						{
							lIDsForSharedDB.Add(guidUserID);
						}
					}
				}
			}
			finally
			{
				// Each connection is closed only if it is still open, so this runs cleanly whether
				// the try block finished or threw.
				if ((conSharedDB != null) && (conSharedDB.State == ConnectionState.Open))
				{ CloseDBConnection(conSharedDB); }
				if ((conLocalDB != null) && (conLocalDB.State == ConnectionState.Open))
				{ CloseDBConnection(conLocalDB); }
			}
		}
		#endregion
		#region Add users for contact syncing
		/// <summary>
		/// Adds users in two separate phases. The local list is written over a local connection,
		/// which is closed, and only then is the shared connection opened for the shared list. An
		/// exception in the local phase propagates before the shared database is touched. Users
		/// added locally before the failure stay added.
		/// </summary>
		public void AddUsersForContactSync(string sSharedDatabase, clsUserList lUsersForLocalDB, clsUserList lUsersForSharedDB)
		{
			var conLocalDB = GetDBConnection();

			try
			{
				for (int i = 0; i < lUsersForLocalDB.Count; ++i)
				{
					clsUser user = lUsersForLocalDB[i];
					AddUser(user, conLocalDB, false);
				}
			}
			finally
			{
				if ((conLocalDB != null) && (conLocalDB.State == ConnectionState.Open))
				{ CloseDBConnection(conLocalDB); }
			}

			// The shared connection is opened the same way as in GetNeededUserIDsForContactSync:
			// provider type from the name, then connection string and password.
			DbConnection conSharedDB; DataProviderType eDataProviderType;
			eDataProviderType = DBFactory.GetDataProviderType(sSharedDatabase);
			conSharedDB = DBFactory.GetConnection(eDataProviderType, DBFactory.GetConnectionString(eDataProviderType, sSharedDatabase, DBFactory.GetPassword(eDataProviderType, sSharedDatabase)));
			conSharedDB.Open();
			try
			{
				for (int i = 0; i < lUsersForSharedDB.Count; ++i)
				{
					clsUser user = lUsersForSharedDB[i];
					AddUser(user, conSharedDB, false);
				}
			}
			finally
			{
				if ((conSharedDB != null) && (conSharedDB.State == ConnectionState.Open))
				{ CloseDBConnection(conSharedDB); }
			}
		}
		#endregion
		/// <summary>
		/// Replaces one contact's set of discount-code links in one of two tables.
		/// WebCustomerListPriceCodes selects ContactsToCustomerListPriceCodes, and any other
		/// context selects ContactsToDiscountCodes. Prior rows are always deleted first, so the
		/// table ends up holding exactly the given list. An empty list leaves the contact with no
		/// rows.
		/// </summary>
		private void SaveDiscountCodePreferences(Guid ClientID, DiscountCodesContext DiscountCodesContext, DiscountCodeList DiscountCodeList, DbConnection pplusConn)
		{
			string sTable = DiscountCodesContext == DiscountCodesContext.WebCustomerListPriceCodes ? "ContactsToCustomerListPriceCodes" : "ContactsToDiscountCodes";
			string strSelect;

			//Delete Prior Discounts
			strSelect = "delete from " + sTable + " where ClientID = '" + ClientID.ToString() + "'";
			DbCommand cmd = (DbCommand)DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);
			cmd.CommandType = CommandType.Text;
			cmd.ExecuteNonQuery();

			if (DiscountCodeList.Count > 0)
			{
				//Select All To Eventually Update
				strSelect = "select * from " + sTable + " where 1=0";
				cmd = (DbCommand)DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn);
				cmd.CommandType = CommandType.Text;
				DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd);
				try
				{
					DBFactory.BuildCommand(m_eCenterpointDBType, da);
					DataSet ds;
					ds = new DataSet();
					da.Fill(ds, sTable);
					DataTable dt = ds.Tables[0];

					//Insert New Discounts
					foreach (DiscountCode dc in DiscountCodeList)
					{
						DataRow row;
						row = dt.NewRow();
						// A code that appears twice in the list produces two inserted rows,
						// because nothing here filters duplicates.
						row["ClientID"] = ClientID;
						row["DiscountCodeID"] = dc.ID;
						row["Percentage"] = dc.Percent;
						dt.Rows.Add(row);
					}

					//Save
					da.Update(ds, sTable);
				}
				finally
				{
					// The adapter is disposed in finally so it is released even if Fill or Update
					// throws.
					if (da != null)
						da.Dispose();
				}
			}
		}

		/// <summary>
		/// Saves both discount lists for the contact under m_oLockObject, default codes first and
		/// then web customer list price codes. Each call replaces the rows in its own table, so the
		/// two lists never overwrite each other.
		/// </summary>
		private void SaveDiscountCodePreferences(ClientsStruct oCD, DbConnection pplusConn)
		{
			lock (m_oLockObject)
			{
				var clientID = oCD.ClientID;
				SaveDiscountCodePreferences(clientID, DiscountCodesContext.DefaultDiscountCodes, oCD.DiscountCodes, pplusConn);
				SaveDiscountCodePreferences(clientID, DiscountCodesContext.WebCustomerListPriceCodes, oCD.CustomerListPriceCodes, pplusConn);
			}
		}

		/// <summary>
		/// Adds mapping between a contact and clients, and removes any existing links that should no longer be there, to match
		/// what is in the clientid's listing in the contact grid.
		/// </summary>
		/// <param name="oCD"></param>
		/// <param name="pplusConn"></param>
		private void SaveContactClients(ClientsStruct oCD, DbConnection pplusConn)
		{
			// Computes a diff between the stored links and oCD.ClientIDs under m_oLockObject.
			// Links in both are kept, stored links no longer listed are deleted, and listed IDs
			// not yet stored are inserted. For example, a stored {A, B} and a list {B, C} deletes
			// A, keeps B and inserts C. The contact's own ClientID goes into the ContactID column.
			lock (m_oLockObject)
			{
				List<Guid> processedClientIDs = new List<Guid>(oCD.ClientIDs.Count);
				List<Guid> existingIDsInDatabase = LoadContactClientIDs(oCD.ClientID, pplusConn);
				foreach (var clientId in existingIDsInDatabase)
				{
					if (oCD.ClientIDs.Contains(clientId))
						processedClientIDs.Add(clientId);
					else
					{
						//remove crosslink that no longer exists
						string strDelete = "delete from ContactsToClients where ContactID = " +
							SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oCD.ClientID) + " and ClientID = " +
							SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientId);
						DBFactory.GetCommand(m_eCenterpointDBType, strDelete, pplusConn).ExecuteNonQuery();
					}
				}
				//Add new links to db
				foreach (var clientId in oCD.ClientIDs)
				{
					if (!processedClientIDs.Contains(clientId))
					{
						// Marking the ID as processed before inserting means an ID repeated in
						// oCD.ClientIDs is inserted only once.
						processedClientIDs.Add(clientId);
						string strInsert = "insert into ContactsToClients (ContactID, ClientID) values (" +
							SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oCD.ClientID) + "," +
							SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientId) + ")";
						DBFactory.GetCommand(m_eCenterpointDBType, strInsert, pplusConn).ExecuteNonQuery();

					}
				}
			}
		}

		/// <summary>
		/// Rebuilds all preference rows for a contact under m_oLockObject. Existing rows are
		/// deleted and the pricing-profile preference is reset. The method then inserts eleven
		/// fixed named rows, MarkupPct through PricingType, followed by one row per configurator
		/// preference. Values are stored as text, under the names exactly as written here.
		/// </summary>
		private void SaveContactPreferences(ClientsStruct oCD, DbConnection pplusConn)
		{
			lock (m_oLockObject)
			{
				//Currently Only Save Markup|Margin Amt|Pct - Tax - Freight|Amt|Pct - Configurator Preferences
				//Delete Current Preferences
				string strSelect = "delete from ContactPreferences where ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oCD.ClientID);
				using (DbCommand cmd = (DbCommand)DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					cmd.ExecuteNonQuery();
				}

				//save current pricing profile if set for client
				DeleteContactProfilePreference(oCD.ClientID, pplusConn);
				if (oCD.PricingProfile != null)
				{
					SaveContactProfilePreference(oCD.ClientID, oCD.PricingProfile, pplusConn);
				}
				
				//Fill Contact Preferences
				strSelect = "select * from ContactPreferences where 1=0";
				using (DbCommand cmd = (DbCommand)DBFactory.GetCommand(m_eCenterpointDBType, strSelect, pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
					{
						DBFactory.BuildCommand(m_eCenterpointDBType, da);
						DataSet ds = new DataSet();
						da.Fill(ds, "ContactPreferences");

						// InvariantCulture always writes '.' as the decimal separator. For
						// example, 12.5 is stored as "12.5" even when the current culture would
						// format it as "12,5".
						DataRow dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "MarkupPct", oCD.MarginPctPreference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						// Update is called after each Add. Rows saved by a previous call are no
						// longer pending, so each call inserts only the row just added.
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "MarkupAmt", oCD.MarginAmtPreference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "Tax1", oCD.Tax1Preference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "Tax2", oCD.Tax2Preference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "FreightPct", oCD.FreightPctPreference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "FreightAmt", oCD.FreightAmtPreference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "LaborAmt", oCD.LaborAmtPreference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "LaborPct", oCD.LaborPctPreference.ToString(CultureInfo.InvariantCulture));
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "LaborTaxable", oCD.LaborTaxablePreference.ToString());
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "FrieghtTaxable", oCD.FreightTaxablePreference.ToString());
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");


						// The enum is stored as its integer text. For example, a MarkupType whose
						// value is 2 is saved as "2".
						dr = CreateContactPreferenceRow(ds.Tables[0], oCD.ClientID, "PricingType", ((int)oCD.MarkupType).ToString());
						ds.Tables[0].Rows.Add(dr);
						da.Update(ds, "ContactPreferences");

						// Configurator rows keep the answer name and answer value apart, unlike
						// the fixed rows, which put one value in both columns.
						foreach (clsPreferences p in oCD.ConfiguratorPreferences)
						{
							dr = ds.Tables[0].NewRow();
							// Each row gets a fresh Guid as its ID, so rows for the same client
							// and name do not collide on ID.
							dr["ID"] = Guid.NewGuid();
							dr["ClientID"] = oCD.ClientID;
							dr["Name"] = p.Name;
							dr["QuestionAnswerName"] = p.AnswerName;
							dr["QuestionAnswerValue"] = p.AnswerValue;
							dr["GroupName"] = p.GroupName;
							dr["HeaderName"] = p.HeaderName;
							dr["BackendGroupName"] = p.BackendGroupName;
							dr["BrandID"] = p.BrandID;
							ds.Tables[0].Rows.Add(dr);
							da.Update(ds, "ContactPreferences");
						}
					}
				}
			}
		}
		/// <summary>
		/// Builds a detached preference row with a new Guid ID, and the caller adds it to the
		/// table. The single Value is written into both QuestionAnswerName and QuestionAnswerValue.
		/// </summary>
		private DataRow CreateContactPreferenceRow(DataTable table, Guid ClientID, string Name, string Value)
		{
			DataRow drow = table.NewRow();
			drow["ID"] = System.Guid.NewGuid();
			drow["ClientID"] = ClientID;
			drow["Name"] = Name;
			drow["QuestionAnswerName"] = Value;
			drow["QuestionAnswerValue"] = Value;

			return drow;
		}
		/// <summary>
		/// Does nothing when the key is null or empty. Otherwise it reads each contact whose
		/// EShipName is NULL and writes encrypted copies of its ship and bill fields into the
		/// E-prefixed columns, one update per field. It then overwrites the plain ship and bill
		/// columns with a single space on every row whose EShipName is set. A non-null EShipName is
		/// what marks a row as already processed, so a second run skips it.
		/// </summary>
		public void EncryptContactData(string LocalDataEncryptionKey)
		{
			DbConnection pplusConn = null;
			DbDataReader rdrContacts = null;
			try
			{
				if (string.IsNullOrEmpty(LocalDataEncryptionKey) == false)
				{
					// One Encryption instance built from the key encrypts every field of every
					// row.
					Encryption crypto = new Encryption(LocalDataEncryptionKey);
					pplusConn = GetDBConnection();

					//get all contacts where EShipName is null
					rdrContacts = (DbDataReader)DBFactory.GetCommand(m_eCenterpointDBType, "SELECT * from Contacts WHERE EShipName IS NULL", pplusConn).ExecuteReader();

					while (rdrContacts.Read())
					{
						string clientID = null;
						string ShipName = null;
						string ShipAddr1 = null;
						string ShipAddr2 = null;
						string ShipCity = null;
						string ShipZip = null;
						string ShipState = null;
						string ShipPhone = null;
						string ShipFax = null;
						string ShipCustomerInfo = null;
						string ShipCountry = null;
						string BillName = null;
						string BillAddr1 = null;
						string BillAddr2 = null;
						string BillCity = null;
						string BillZip = null;
						string BillState = null;
						string BillPhone = null;
						string BillFax = null;
						string BillCustomerInfo = null;
						string BillCountry = null;

						// Get the values
						clientID = ((Guid)rdrContacts["ClientID"]).ToString();
						// A NULL column leaves its local variable null. Each field's update below
						// is also gated on the same NULL check.
						if (rdrContacts["ShipName"] != DBNull.Value)
							ShipName = (string)rdrContacts["ShipName"];
						if (rdrContacts["ShipAddr1"] != DBNull.Value)
							ShipAddr1 = (string)rdrContacts["ShipAddr1"];
						if (rdrContacts["ShipAddr2"] != DBNull.Value)
							ShipAddr2 = (string)rdrContacts["ShipAddr2"];
						if (rdrContacts["ShipCity"] != DBNull.Value)
							ShipCity = (string)rdrContacts["ShipCity"];
						if (rdrContacts["ShipZip"] != DBNull.Value)
							ShipZip = (string)rdrContacts["ShipZip"];
						if (rdrContacts["ShipState"] != DBNull.Value)
							ShipState = (string)rdrContacts["ShipState"];
						if (rdrContacts["ShipPhone"] != DBNull.Value)
							ShipPhone = (string)rdrContacts["ShipPhone"];
						if (rdrContacts["ShipFax"] != DBNull.Value)
							ShipFax = (string)rdrContacts["ShipFax"];
						if (rdrContacts["ShipCustomerInfo"] != DBNull.Value)
							ShipCustomerInfo = (string)rdrContacts["ShipCustomerInfo"];
						if (rdrContacts["ShipCountry"] != DBNull.Value)
							ShipCountry = (string)rdrContacts["ShipCountry"];
						if (rdrContacts["BillName"] != DBNull.Value)
							BillName = (string)rdrContacts["BillName"];
						if (rdrContacts["BillAddr1"] != DBNull.Value)
							BillAddr1 = (string)rdrContacts["BillAddr1"];
						if (rdrContacts["BillAddr2"] != DBNull.Value)
							BillAddr2 = (string)rdrContacts["BillAddr2"];
						if (rdrContacts["BillCity"] != DBNull.Value)
							BillCity = (string)rdrContacts["BillCity"];
						if (rdrContacts["BillZip"] != DBNull.Value)
							BillZip = (string)rdrContacts["BillZip"];
						if (rdrContacts["BillState"] != DBNull.Value)
							BillState = (string)rdrContacts["BillState"];
						if (rdrContacts["BillPhone"] != DBNull.Value)
							BillPhone = (string)rdrContacts["BillPhone"];
						if (rdrContacts["BillFax"] != DBNull.Value)
							BillFax = (string)rdrContacts["BillFax"];
						if (rdrContacts["BillCustomerInfo"] != DBNull.Value)
							BillCustomerInfo = (string)rdrContacts["BillCustomerInfo"];
						if (rdrContacts["BillCountry"] != DBNull.Value)
							BillCountry = (string)rdrContacts["BillCountry"];

						// Encrypt and Update the record
						#region shipValues
						// EShipName is always set, to an encrypted empty text when ShipName is null,
						// so the row no longer matches the EShipName IS NULL query above.
						DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipName='" + crypto.Encrypt(ShipName ?? string.Empty) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						// Apart from EShipName, an encrypted column is written only when its plain
						// source is not NULL. A NULL source leaves its E column untouched.
						if (rdrContacts["ShipAddr1"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipAddr1='" + crypto.Encrypt(ShipAddr1) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipAddr2"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipAddr2='" + crypto.Encrypt(ShipAddr2) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipCity"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipCity='" + crypto.Encrypt(ShipCity) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipZip"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipZip='" + crypto.Encrypt(ShipZip) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipState"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipState='" + crypto.Encrypt(ShipState) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipPhone"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipPhone='" + crypto.Encrypt(ShipPhone) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipFax"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipFax='" + crypto.Encrypt(ShipFax) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipCustomerInfo"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipCustomerInfo='" + crypto.Encrypt(ShipCustomerInfo) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["ShipCountry"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EShipCountry='" + crypto.Encrypt(ShipCountry) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						#endregion
						#region billValues
						if (rdrContacts["BillName"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillName='" + crypto.Encrypt(BillName) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillAddr1"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillAddr1='" + crypto.Encrypt(BillAddr1) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillAddr2"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillAddr2='" + crypto.Encrypt(BillAddr2) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillCity"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillCity='" + crypto.Encrypt(BillCity) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillZip"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillZip='" + crypto.Encrypt(BillZip) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillState"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillState='" + crypto.Encrypt(BillState) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillPhone"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillPhone='" + crypto.Encrypt(BillPhone) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillFax"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillFax='" + crypto.Encrypt(BillFax) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillCustomerInfo"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillCustomerInfo='" + crypto.Encrypt(BillCustomerInfo) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						if (rdrContacts["BillCountry"] != DBNull.Value)
						{
							DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE Contacts SET EBillCountry='" + crypto.Encrypt(BillCountry) + "' WHERE ClientID = '{" + clientID.ToString() + "}'", pplusConn).ExecuteReader();
						}
						#endregion
					}

					//set the plain text data in the contact table all to empty
					DBFactory.GetCommand(m_eCenterpointDBType, "UPDATE contacts SET ShipName = ' ', ShipAddr1 = ' ' ,ShipAddr2=' ', ShipCity=' ',ShipZip=' ', ShipState=' ', ShipPhone=' ', ShipFax=' ', ShipCustomerInfo=' ', ShipCountry=' ', ShipCounty=' ', BillName=' ', BillAddr1=' ', BillAddr2=' ', BillCity=' ',BillZip=' ',BillState=' ',BillPhone=' ',BillFax=' ', BillCustomerInfo=' ', BillCountry=' ', BillCounty=' ' WHERE EShipName IS NOT NULL", pplusConn).ExecuteReader();

					// The reader and connection are closed here on success, and the finally block
					// closes them again on every path.
					rdrContacts.Close();
					pplusConn.Close();
				}
			}
			finally
			{
				// Runs on success or failure. The reader is closed if it was opened, and
				// CloseDBConnection is then always called on pplusConn.
				if (rdrContacts != null)
					rdrContacts.Close();
				{ CloseDBConnection(pplusConn); }
			}
		}

		/// <summary>
		/// Sets markedfordeletion to 1 on the local quote row whose quoteid matches, and leaves the
		/// row itself in place. GetGuidSyntax formats the ID for the configured database type. If
		/// no quote matches, nothing changes and no error is raised.
		/// </summary>
		public void MarkQuoteForDeletion(Guid quotationID)
		{
			string strSelect;
			DbConnection conLocalDB = GetDBConnection();
			strSelect = "update quotes set markedfordeletion = 1 where quoteid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, quotationID);
			DbCommand cmd = (DbCommand)DBFactory.GetCommand(m_eCenterpointDBType, strSelect, conLocalDB);
			cmd.CommandType = CommandType.Text;
			cmd.ExecuteNonQuery();
			CloseDBConnection(conLocalDB);
		}
	}
}
