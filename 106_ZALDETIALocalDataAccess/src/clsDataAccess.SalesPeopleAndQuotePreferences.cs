/*
 * Reads pay terms, sales reps, quote header lookup lists, custom setup charges and stored quote
 * preference values from the database, and writes user discount codes and a version access file.
 * The provider type in m_eCenterpointDBType controls how DBFactory builds commands and how
 * SQLHelper.GetGuidSyntax formats GUIDs inside the query text. Methods without a connection
 * parameter open their own with GetDBConnection, and several of them serialize on the shared
 * m_oLockObject. The private GetPayTerms and GetSalesPeople overloads take an open connection, so
 * GetBaseQuoteHeaderAvailableData can run many lookups on one connection inside one lock. Sales
 * rep lists are also kept in m_oDataAccessCache, guarded by m_oCacheLockObject.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Threading;

namespace ZALDETIA.LocalDataAccess;

public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
{
	/// <summary>
	/// Returns the pay terms linked to one client ship address through
	/// ClientsShipAddresses.PayTermsID. The result is null when no row joins. Only the first row is
	/// read. The caller owns the connection and it stays open.
	/// </summary>
	public PayTerms GetPayTermsForClientShipAddress(Guid ClientShipAddressID, DbConnection pplusConn)
	{
		PayTerms result = null;
		string commandText = "SELECT PT.PayTermsID,PT.PayTermsCode,PT.Terms,PT.Abbrev,PT.DiscountPct,PT.DiscountDay,PT.InvoiceDay,PT.Notes,PT.AlwaysVisible FROM PayTerms PT INNER JOIN ClientsShipAddresses ON ClientsShipAddresses.PayTermsID = PT.PayTermsID WHERE ClientsShipAddresses.ID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientShipAddressID);
		DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, commandText, pplusConn);
		command.CommandType = CommandType.Text;
		using DbDataReader dbDataReader = command.ExecuteReader();
		if (dbDataReader.Read())
		{
			// false matches this select list, which lacks the CTPT.ClientID and CTPT.ExtraField1
			// columns that GetPayTerms adds when its flag is set.
			result = GetPayTermsFromDataReader(dbDataReader, false, null);
		}
		return result;
	}

	/// <summary>
	/// Has three modes keyed on ClientID. Null returns every pay term. Guid.Empty returns only
	/// AlwaysVisible terms. A real ID returns AlwaysVisible terms plus those linked to that client
	/// in ClientsToPayTerms, with the client columns joined in.
	/// </summary>
	private PayTermsList GetPayTerms(Guid? ClientID, DbConnection pplusConn)
	{
		// flag is true only for a non-null ID other than Guid.Empty. It decides the extra columns,
		// the join, the parameter and the reordering below.
		bool flag = ClientID.HasValue && ClientID != Guid.Empty;
		PayTermsList payTermsList = new PayTermsList();
		string text = "SELECT PT.PayTermsID,PT.PayTermsCode,PT.Terms,PT.Abbrev,PT.DiscountPct,PT.DiscountDay,PT.InvoiceDay,PT.Notes,PT.AlwaysVisible";
		if (flag)
		{
			text += ",CTPT.ClientID,CTPT.ExtraField1";
		}
		text += " FROM PayTerms PT";
		if (flag)
		{
			// The client condition sits in the ON clause of a LEFT JOIN, so every pay term
			// survives the join. The CTPT columns are null unless the term is linked to this
			// client, and the WHERE below filters on that.
			text += " LEFT OUTER JOIN ClientsToPayTerms CTPT ON (CTPT.PayTermsID = PT.PayTermsID AND CTPT.ClientID = @ClientID)";
		}
		// Tests HasValue rather than flag, so Guid.Empty still gets the AlwaysVisible filter and
		// only a null ID lists all terms.
		if (ClientID.HasValue)
		{
			text += " WHERE PT.AlwaysVisible = 1";
			if (flag)
			{
				text += " OR CTPT.ClientID IS NOT NULL";
			}
		}
		text += " ORDER BY PT.PayTermsCode";
		DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, text, pplusConn);
		command.CommandType = CommandType.Text;
		if (flag)
		{
			// The parameter is added only in the case where the SQL text contains @ClientID.
			DbParameter parameter = DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", ClientID.Value);
			command.Parameters.Add(parameter);
		}
		using (DbDataReader dbDataReader = command.ExecuteReader())
		{
			while (dbDataReader.Read())
			{
				// flag tells the reader to also consume the two CTPT columns, which exist only in
				// the client query.
				payTermsList.Add(GetPayTermsFromDataReader(dbDataReader, flag, null));
			}
		}
		// Puts client-linked terms first, then AlwaysVisible terms that are not linked, and each
		// group keeps its PayTermsCode order. For query order A (visible only), B (linked), C
		// (linked and visible) the result is B, C, A. Items with neither flag are not copied. A
		// single item needs no reordering.
		if (flag && payTermsList.Count > 1)
		{
			PayTermsList payTermsList2 = new PayTermsList();
			foreach (PayTerms item in payTermsList)
			{
				if (item.IsClientAssociated)
				{
					payTermsList2.Add(item);
				}
			}
			foreach (PayTerms item2 in payTermsList)
			{
				if (item2.AlwaysVisible && !item2.IsClientAssociated)
				{
					payTermsList2.Add(item2);
				}
			}
			payTermsList = payTermsList2;
		}
		return payTermsList;
	}

	/// <summary>
	/// Writes one line per Versions row for the Pocket configurator, as the VersionID, a space, and
	/// LastAccessed in invariant culture. The StreamWriter creates or overwrites the file.
	/// AutoFlush makes each line reach the file as it is written.
	/// </summary>
	public void WritePKVersionLastAccessFile(string fileNameAndPath)
	{
		using StreamWriter streamWriter = new StreamWriter(fileNameAndPath);
		streamWriter.AutoFlush = true;
		using DbConnection dBConnection = GetDBConnection();
		Guid configuratorID = GetConfiguratorID(ConfiguratorTypes.Pocket);
		string commandText = "SELECT VersionID, LastAccessed FROM Versions WHERE ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, configuratorID);
		using DbDataReader dbDataReader = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection).ExecuteReader();
		while (dbDataReader.Read())
		{
			string text = string.Empty;
			// The stored value is turned into text and parsed with the current culture, then
			// formatted again with the invariant culture. A null LastAccessed is written as the
			// current local time.
			text = ((dbDataReader["LastAccessed"] != DBNull.Value) ? DateTime.Parse(dbDataReader["LastAccessed"].ToString()).ToString(CultureInfo.InvariantCulture) : DateTime.Now.ToString(CultureInfo.InvariantCulture));
			string value = dbDataReader["VersionID"].ToString() + " " + text;
			streamWriter.WriteLine(value);
		}
		dbDataReader.Close();
		dBConnection.Close();
	}

	/// <summary>
	/// Opens its own connection under m_oLockObject and delegates to the private overload. Null
	/// lists all pay terms, and Guid.Empty lists only AlwaysVisible ones.
	/// </summary>
	public PayTermsList GetPayTerms(Guid? ClientID)
	{
		lock (m_oLockObject)
		{
			using DbConnection pplusConn = GetDBConnection();
			return GetPayTerms(ClientID, pplusConn);
		}
	}

	public SalesRepList GetSalesPeople(Guid? gClientID)
	{
		SalesRepList salesRepList = null;
		// A null client is cached under Guid.Empty, but the query below still receives the
		// original null, so an explicit Guid.Empty is neither read from nor added to the cache.
		Guid? guid = gClientID;
		if (!guid.HasValue)
		{
			guid = Guid.Empty;
		}
		bool flag = gClientID != Guid.Empty;
		// Fast path with no lock: a cached list is returned as the same instance that is stored,
		// so callers share it.
		if (flag && m_oDataAccessCache != null && m_oDataAccessCache.SalesPeople.ContainsKey(guid))
		{
			return m_oDataAccessCache.SalesPeople[guid];
		}
		// The query lock is taken only in VendorMode. Otherwise concurrent callers may both run
		// the query, and the ContainsKey test under m_oCacheLockObject below keeps only the first
		// result stored.
		if (VendorMode)
		{
			Monitor.Enter(m_oLockObject);
		}
		try
		{
			// Checked again after acquiring the lock, because another thread that held it may have
			// filled the entry meanwhile.
			if (flag && m_oDataAccessCache != null && m_oDataAccessCache.SalesPeople.ContainsKey(guid))
			{
				return m_oDataAccessCache.SalesPeople[guid];
			}
			using (DbConnection pplusConn = GetDBConnection())
			{
				// Passes the original gClientID, so a null client runs the query without a client
				// filter even though it is cached under Guid.Empty.
				salesRepList = GetSalesPeople(gClientID, pplusConn);
			}
			lock (m_oCacheLockObject)
			{
				if (flag && m_oDataAccessCache != null && !m_oDataAccessCache.SalesPeople.ContainsKey(guid))
				{
					m_oDataAccessCache.SalesPeople.Add(guid, salesRepList);
				}
			}
		}
		finally
		{
			if (VendorMode)
			{
				Monitor.Exit(m_oLockObject);
			}
		}
		return salesRepList;
	}

	/// <summary>
	/// Builds the query from SalesRep with up to two nested INNER JOINs. UsersToSalesRep limits the
	/// reps to those linked to UserID when ShowUserManagementSalesRepsTab is set, and
	/// ClientsToSalesRep limits them to those linked to the client. Any non-null ID counts as a
	/// client here, Guid.Empty included, which joins on the empty GUID.
	/// </summary>
	private SalesRepList GetSalesPeople(Guid? ClientID, DbConnection pplusConn)
	{
		SalesRepList salesRepList = new SalesRepList();
		bool flag = ClientID.HasValue;
		string text = "SELECT SR.SalesRepID,SR.SalesRepCode,SR.RepName,SR.Notes,SR.ExtraData,SR.UserID,SR.Active";
		if (flag)
		{
			text += ",CTSR.ExtraField1";
		}
		text += " FROM ";
		string text2 = "SalesRep SR";
		bool flag2 = m_oAppConfig != null && m_oAppConfig.ShowUserManagementSalesRepsTab;
		if (flag2)
		{
			// Each join wraps the previous source in parentheses so the joins nest. With both
			// flags set the source becomes ((SalesRep SR INNER JOIN UsersToSalesRep ...) INNER
			// JOIN ClientsToSalesRep ...).
			text2 = "(" + text2 + " INNER JOIN UsersToSalesRep UTSR ON (UTSR.SalesRepID = SR.SalesRepID AND UTSR.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + "))";
		}
		if (flag)
		{
			text2 = "(" + text2 + " INNER JOIN ClientsToSalesRep CTSR ON (CTSR.SalesRepID = SR.SalesRepID AND CTSR.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID.Value) + "))";
		}
		text += text2;
		if (!flag && !flag2)
		{
			// With no client and no user-rep join, the reps are limited to those linked to any
			// client that UserID is linked to through UsersToClients.
			text = text + " WHERE SR.SalesRepID IN (SELECT SR2.SalesRepID FROM (SalesRep SR2 INNER JOIN ClientsToSalesRep CTSR2 ON CTSR2.SalesRepID = SR2.SalesRepID) INNER JOIN UsersToClients UTC2 ON CTSR2.ClientID = UTC2.ClientID WHERE UTC2.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + ")";
		}
		text += " ORDER BY SR.RepName";
		DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, text, pplusConn);
		command.CommandType = CommandType.Text;
		using (DbDataReader dbDataReader = command.ExecuteReader())
		{
			while (dbDataReader.Read())
			{
				SalesRep salesRep = new SalesRep();
				// SalesRepID is cast with no DBNull check, unlike every other column read here.
				salesRep.SalesRepID = (Guid)dbDataReader["SalesRepID"];
				object obj = dbDataReader["SalesRepCode"];
				if (obj != DBNull.Value)
				{
					salesRep.SalesRepCode = obj.ToString();
				}
				obj = dbDataReader["RepName"];
				if (obj != DBNull.Value)
				{
					salesRep.RepName = obj.ToString();
				}
				obj = dbDataReader["Notes"];
				if (obj != DBNull.Value)
				{
					salesRep.Notes = obj.ToString();
				}
				obj = dbDataReader["ExtraData"];
				if (obj != DBNull.Value)
				{
					salesRep.ExtraData = obj.ToString();
				}
				obj = dbDataReader["UserID"];
				if (obj != DBNull.Value)
				{
					salesRep.UserID = (Guid)obj;
				}
				obj = dbDataReader["Active"];
				if (obj != DBNull.Value)
				{
					salesRep.Active = obj.ToString();
				}
				if (flag)
				{
					// ExtraField1 is selected only when a client was given, so reading it outside
					// this branch would fail.
					obj = dbDataReader["ExtraField1"];
					if (obj != DBNull.Value)
					{
						salesRep.AssociatedClientExtraField1 = obj.ToString();
					}
				}
				salesRepList.Add(salesRep);
			}
		}
		return salesRepList;
	}

	/// <summary>
	/// Gathers every lookup list a quote header needs on one connection under m_oLockObject. Client
	/// defaults are read only for a non-empty ClientID, and the default shipping method only for a
	/// non-empty shipping address. Without a quote, the sales reps and pay terms come back as empty
	/// lists. With a quote and ClientID = Guid.Empty, the pay terms are only AlwaysVisible ones and
	/// the rep query joins on the empty GUID.
	/// </summary>
	public BaseQuoteHeaderAvailableData GetBaseQuoteHeaderAvailableData(Guid ClientID, Guid ClientShippingAddressID, bool IsManufacturer, bool HaveQuote, DateTime discountDate, int QuotePromotionID)
	{
		BaseQuoteHeaderAvailableData result = new BaseQuoteHeaderAvailableData();
		lock (m_oLockObject)
		{
			using DbConnection dbConnection = GetDBConnection();
			if (ClientID != Guid.Empty)
			{
				string commandText = "SELECT Installation,RetentionBillDateTimespan,DefaultHeldItemDeliveryMethod,DefaultSalesRep FROM Clients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
				DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dbConnection);
				command.CommandType = CommandType.Text;
				using (DbDataReader dbDataReader = command.ExecuteReader())
				{
					if (dbDataReader.Read())
					{
						// Each column is copied only when not DBNull, so a null column leaves the
						// property at its default.
						object obj = dbDataReader["Installation"];
						if (obj != DBNull.Value)
						{
							result.ClientInstallation = Convert.ToInt32(obj);
						}
						obj = dbDataReader["RetentionBillDateTimespan"];
						if (obj != DBNull.Value)
						{
							result.ClientRetentionBillDateTimespan = Convert.ToInt32(obj);
						}
						obj = dbDataReader["DefaultHeldItemDeliveryMethod"];
						if (obj != DBNull.Value)
						{
							result.ClientHeldItemDeliveryMethod = (HeldItemDeliveryMethods)Convert.ToInt32(obj);
						}
						obj = dbDataReader["DefaultSalesRep"];
						if (obj != DBNull.Value)
						{
							result.ClientDefaultSalesRepID = (Guid)obj;
						}
					}
				}
			}
			if (ClientShippingAddressID != Guid.Empty)
			{
				result.ClientShippingAddressDefaultShippingMethodID = GetDefaultShippingMethod(ClientShippingAddressID, dbConnection);
			}
			result.BusinessSegments = GetBusinessSegments(string.Empty, dbConnection);
			result.OrderTypes = GetOrderTypes(dbConnection);
			result.ShippingBranches = GetShippingBranches(true, Guid.Empty, dbConnection);
			result.ShippingMethods = GetShippingMethods(ClientShippingAddressID, !IsManufacturer, dbConnection);
			result.ShippingZones = GetShippingZoneList(dbConnection);
			result.QuoteHeaderExpandableFields = GetQuoteHeaderExpandableFields(IsManufacturer, false, dbConnection);
			result.Promotions = GetActivePromotionsFromDatabaseForQuoteHeader(ClientID, discountDate, QuotePromotionID, dbConnection);
			if (HaveQuote)
			{
				// Uses the private connection-taking overloads, so this read neither consults nor
				// fills m_oDataAccessCache.
				result.SalesReps = GetSalesPeople(ClientID, dbConnection);
				result.PayTerms = GetPayTerms(ClientID, dbConnection);
			}
			else
			{
				result.SalesReps = new SalesRepList();
				result.PayTerms = new PayTermsList();
			}
		}
		return result;
	}

	/// <summary>
	/// Includes inactive charges and applies no type filter. Only the deleted filter is up to the
	/// caller.
	/// </summary>
	public CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted)
	{
		return GetCustomSetupCharges(bIncludeDeleted, bIncludeInactive: true, null);
	}

	/// <summary>
	/// Appends the filters one by one. flag records whether a WHERE has been written yet, so later
	/// conditions join with AND. For bIncludeDeleted false, bIncludeInactive false and types [X]
	/// the SQL ends "WHERE Deleted = 0 AND Active = 1 AND CustomSetupChargeType IN (n)", where n is
	/// X as an integer. A null type list adds no filter.
	/// </summary>
	public CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted, bool bIncludeInactive, List<CustomSetupChargeType> listCustomSetupChargeTypes)
	{
		CustomSetupChargeList customSetupChargeList = new CustomSetupChargeList();
		bool flag = false;
		DbConnection dBConnection = GetDBConnection();
		string text = "SELECT ID, Name, Description, ListPrice, DealerPrice, CustomSetupChargeType, Active, Deleted, DealerTaxable FROM CustomSetupCharges";
		if (!bIncludeDeleted)
		{
			flag = true;
			text += " WHERE Deleted = 0";
		}
		if (!bIncludeInactive)
		{
			text = ((!flag) ? (text + " WHERE Active = 1") : (text + " AND Active = 1"));
			flag = true;
		}
		if (listCustomSetupChargeTypes != null)
		{
			text = ((!flag) ? (text + " WHERE ") : (text + " AND "));
			flag = true;
			string empty = string.Empty;
			for (int i = 0; i < listCustomSetupChargeTypes.Count; i++)
			{
				// Writes each enum member as its integer, with a comma after all but the last:
				// values 2 and 5 give "2,5".
				empty = empty + ((int)listCustomSetupChargeTypes[i]).ToString() + ((i == listCustomSetupChargeTypes.Count - 1) ? "" : ",");
			}
			text = text + "CustomSetupChargeType IN (" + empty + ")";
		}
		DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, text, dBConnection);
		command.CommandType = CommandType.Text;
		DbDataReader dbDataReader = command.ExecuteReader();
		while (dbDataReader.Read())
		{
			CustomSetupCharge customSetupCharge = new CustomSetupCharge();
			// Columns are read by ordinal, so the select list order above must stay in step with
			// these indexes. ID is read with no DBNull check.
			customSetupCharge.ID = dbDataReader.GetInt32(0);
			if (!dbDataReader.IsDBNull(1))
			{
				customSetupCharge.Name = dbDataReader.GetString(1);
			}
			if (!dbDataReader.IsDBNull(2))
			{
				customSetupCharge.Description = dbDataReader.GetString(2);
			}
			if (!dbDataReader.IsDBNull(3))
			{
				customSetupCharge.ListPrice = Convert.ToDouble(dbDataReader.GetValue(3));
			}
			if (!dbDataReader.IsDBNull(4))
			{
				customSetupCharge.DealerPrice = Convert.ToDouble(dbDataReader.GetValue(4));
			}
			if (!dbDataReader.IsDBNull(5))
			{
				// Enum.ToObject accepts any integer, including one with no named
				// CustomSetupChargeType member.
				customSetupCharge.CustomSetupChargeType = (CustomSetupChargeType)Enum.ToObject(typeof(CustomSetupChargeType), dbDataReader.GetInt32(5));
			}
			if (!dbDataReader.IsDBNull(6))
			{
				customSetupCharge.Active = Convert.ToBoolean(dbDataReader.GetValue(6));
			}
			if (!dbDataReader.IsDBNull(7))
			{
				customSetupCharge.Deleted = Convert.ToBoolean(dbDataReader.GetValue(7));
			}
			if (!dbDataReader.IsDBNull(8))
			{
				customSetupCharge.DealerTaxable = (TaxCalculationTypes)Convert.ToInt32(dbDataReader.GetValue(8));
			}
			customSetupChargeList.Add(customSetupCharge);
		}
		dbDataReader.Close();
		CloseDBConnection(dBConnection);
		return customSetupChargeList;
	}

	/// <summary>
	/// Runs thirteen single-value lookups one after another on one connection, closing each reader
	/// before the next command. Most values come from QuotePreferences keyed by QuoteID. The
	/// CPCMarkupAmt and CPCMarkupPct values come from Preferences keyed by gUserID. A missing row
	/// or a failed conversion leaves that ref argument as it was, because every conversion error is
	/// swallowed.
	/// </summary>
	public void GetQuotePreferences(ref float MarginAmt, ref float MarginPct, ref double Tax1, ref double Tax2, ref float FreightPct, ref float FreightAmt, ref float LaborAmt, ref float LaborPct, ref bool FrieghtTaxable, ref bool LaborTaxable, Guid QuoteID, ref float CPCMarginAmt, ref float CPCMarginPct, ref MarkupTypes markupTypeFromDealerpoint)
	{
		lock (m_oLockObject)
		{
			DbConnection dBConnection = GetDBConnection();
			// Only these two outputs are reset to 0. Every other ref argument keeps the caller's
			// value when nothing is found.
			MarginAmt = 0f;
			MarginPct = 0f;
			string commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'MarkupAmt' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command.CommandType = CommandType.Text;
			DbDataReader dbDataReader = command.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					// Parsing uses the invariant culture, so a stored "1.5" reads as 1.5 on every
					// machine. A null value makes GetString throw, and MarginAmt then stays 0.
					MarginAmt = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'MarkupPct' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command2 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command2.CommandType = CommandType.Text;
			dbDataReader = command2.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					MarginPct = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			// Keyed by gUserID placed inside single quotes, not formatted through GetGuidSyntax as
			// the QuoteID lookups are.
			commandText = "select QuestionAnswerValue from Preferences where Name = 'CPCMarkupAmt' and UserID = '" + gUserID.ToString() + "'";
			DbCommand command3 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command3.CommandType = CommandType.Text;
			dbDataReader = command3.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					CPCMarginAmt = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from Preferences where Name = 'CPCMarkupPct' and UserID = '" + gUserID.ToString() + "'";
			DbCommand command4 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command4.CommandType = CommandType.Text;
			dbDataReader = command4.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					CPCMarginPct = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'Tax1' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command5 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command5.CommandType = CommandType.Text;
			dbDataReader = command5.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					Tax1 = double.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'Tax2' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command6 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command6.CommandType = CommandType.Text;
			dbDataReader = command6.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					Tax2 = double.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'FreightPct' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command7 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command7.CommandType = CommandType.Text;
			dbDataReader = command7.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					FreightPct = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'FreightAmt' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command8 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command8.CommandType = CommandType.Text;
			dbDataReader = command8.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					FreightAmt = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'LaborAmt' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command9 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command9.CommandType = CommandType.Text;
			dbDataReader = command9.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					LaborAmt = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'LaborPct' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command10 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command10.CommandType = CommandType.Text;
			dbDataReader = command10.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					LaborPct = float.Parse(dbDataReader.GetString(0), CultureInfo.InvariantCulture);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'LaborTaxable' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command11 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command11.CommandType = CommandType.Text;
			dbDataReader = command11.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					// Convert.ToBoolean on a string accepts only "True" or "False" in any letter
					// case. A value such as "1" throws, and LaborTaxable keeps its incoming value.
					LaborTaxable = Convert.ToBoolean(dbDataReader[0]);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'FrieghtTaxable' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command12 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command12.CommandType = CommandType.Text;
			dbDataReader = command12.ExecuteReader();
			if (dbDataReader.Read())
			{
				try
				{
					FrieghtTaxable = Convert.ToBoolean(dbDataReader[0]);
				}
				catch
				{
				}
			}
			dbDataReader.Close();
			commandText = "select QuestionAnswerValue from QuotePreferences where Name = 'MarkupTypeFromDealerPoint' and QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
			DbCommand command13 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command13.CommandType = CommandType.Text;
			dbDataReader = command13.ExecuteReader();
			// Uses a DBNull check and TryParse instead of a try/catch. Any integer is cast to
			// MarkupTypes, even one with no named member.
			if (dbDataReader.Read() && !dbDataReader.IsDBNull(0) && int.TryParse(dbDataReader[0].ToString(), out var result))
			{
				markupTypeFromDealerpoint = (MarkupTypes)result;
			}
			dbDataReader.Close();
			CloseDBConnection(dBConnection);
		}
	}

	/// <summary>
	/// Manufacturers get false with no database access. Otherwise the result is true when the user
	/// is linked to at least one client with UseCustomerListPriceCodes = 1. Only whether a row
	/// exists matters.
	/// </summary>
	public bool UseCustomerListPriceCodesForUser(Guid UserID, bool Manufacturer)
	{
		if (Manufacturer)
		{
			return false;
		}
		bool result = false;
		lock (m_oLockObject)
		{
			DbConnection dBConnection = GetDBConnection();
			string text = null;
			switch (m_eCenterpointDBType)
			{
			// The two providers need different row-limit syntax: TOP 1 for SQL Server, LIMIT 1 for
			// SQLite.
			case DataProviderType.SqlServer:
				text = "SELECT TOP 1 1 FROM (UsersToClients INNER JOIN Users ON Users.UserID = UsersToClients.UserID) INNER JOIN Clients ON Clients.ClientID = UsersToClients.ClientID WHERE Users.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND Clients.UseCustomerListPriceCodes IS NOT NULL AND Clients.UseCustomerListPriceCodes = 1";
				break;
			case DataProviderType.SQLite:
				text = "SELECT 1 FROM (UsersToClients INNER JOIN Users ON Users.UserID = UsersToClients.UserID) INNER JOIN Clients ON Clients.ClientID = UsersToClients.ClientID WHERE Users.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND Clients.UseCustomerListPriceCodes IS NOT NULL AND Clients.UseCustomerListPriceCodes = 1 LIMIT 1";
				break;
			}
			DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, text, dBConnection);
			command.CommandType = CommandType.Text;
			DbDataReader dbDataReader = command.ExecuteReader();
			if (dbDataReader.Read())
			{
				result = true;
			}
			dbDataReader.Close();
			CloseDBConnection(dBConnection);
		}
		return result;
	}

	/// <summary>
	/// Replaces the current UserID's rows in one of two tables: all its rows are deleted, then one
	/// row is inserted per code. The Customer context uses UsersToCustomerListPriceCodes, and every
	/// other context uses UsersToDiscountCodes. An empty list leaves the user with no rows.
	/// </summary>
	public void SaveUserDiscountCodes(DiscountCodeList alDiscountCodes, DiscountCodesContext DiscountCodesContext)
	{
		lock (m_oLockObject)
		{
			string text = ((DiscountCodesContext == DiscountCodesContext.Customer) ? "UsersToCustomerListPriceCodes" : "UsersToDiscountCodes");
			DbConnection dBConnection = GetDBConnection();
			string commandText = "delete from " + text + " where UserID = '" + UserID.ToString() + "'";
			DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command.CommandType = CommandType.Text;
			command.ExecuteNonQuery();
			// Run after the delete, this fill returns an empty table. It supplies the column
			// schema that NewRow needs and gives the adapter a table to update.
			commandText = "select * from " + text + " where UserID = '" + UserID.ToString() + "'";
			DbCommand command2 = DBFactory.GetCommand(m_eCenterpointDBType, commandText, dBConnection);
			command2.CommandType = CommandType.Text;
			using DbDataAdapter dbDataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, command2);
			DBFactory.BuildCommand(m_eCenterpointDBType, dbDataAdapter);
			DataSet dataSet = new DataSet();
			dbDataAdapter.Fill(dataSet, text);
			foreach (DiscountCode item in alDiscountCodes)
			{
				DataRow dataRow = dataSet.Tables[text].NewRow();
				dataRow["UserID"] = UserID;
				dataRow["DiscountCodeID"] = item.ID;
				dataRow["Percentage"] = item.Percent;
				dataSet.Tables[text].Rows.Add(dataRow);
				// Update runs once per added row. Rows already written are no longer pending once
				// the adapter accepts changes, so each call sends only the newly added row.
				dbDataAdapter.Update(dataSet, text);
			}
			CloseDBConnection(dBConnection);
		}
	}
}
