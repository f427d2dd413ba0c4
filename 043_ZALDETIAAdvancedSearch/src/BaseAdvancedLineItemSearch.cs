// ---------------------------------------------------------------
// Base definitions and helper methods to initialize the search fields that can be used
// for quote line item searches. The class can be derived and additional search fields can be
// initialized for additional options. The existing ones can be overridden if required.
// ---------------------------------------------------------------
using System;
using System.Collections.Generic ;
using System.Data ;
using System.Windows.Forms ;
using System.Text.RegularExpressions ;
using ZALDETIA.CommonLibrary ;
using ZALDETIA.CommonLibrary.AdvancedSearch ;
using ZALDETIA.CommonLibrary.NameValue ;
using WeltaRia.WebCommon ;
using ZALDETIA.ApplicationObject ;
using WeltaRia ;
using ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.AdvancedSearch
{
	/// <summary>
	/// Intended call order: construct, call InitializeLineItemSearch to fill the field collection
	/// and the client and user lists, then call GetSearchResults. GetSearchResults reads each
	/// field's Value as its filter input, builds one SELECT over Quotes, LineItemMaster and
	/// LineItems, runs it and post-processes the DataSet. Derived classes override the protected
	/// virtual builders to change columns, joins, filters or ordering.
	/// </summary>
	public class BaseAdvancedLineItemSearch : IAdvancedLineItemSearch
	{
		#region Private fields
		/// <summary>
		/// Both load flags are fixed in the constructor. When a flag is false, the matching list is
		/// never fetched and its property returns null.
		/// </summary>
		private  bool m_bLoadClientsForQuoteSearch ;
		private  bool m_bLoadUsersForQuoteSearch ;
		/// <summary>
		/// Only InitializeSearchFields sets this, when it adds shipping address fields.
		/// BuildSqlAdditionalJoinClause reads it, so the shipping join can only appear after
		/// initialization.
		/// </summary>
		private bool m_bUsingQuoteShippingAddressFields;

		/// <summary>
		/// Filled only by GetAssociatedClients and stays null until InitializeLineItemSearch runs
		/// with client loading enabled.
		/// </summary>
		private  NameGUIDList m_alClients ;
		// Users can be associated with clients. So will maintain track of UserMgtList.
		private  UserDataMgtList m_alUsers ;
		protected  ZALDETIA.IDataAccess.IDataAccess	m_oDataAccess ;
		/// <summary>
		/// Ordered list of Field definitions. The order of the list sets the order of the SELECT
		/// columns and of the AND terms in the WHERE clause.
		/// </summary>
		private FieldCollection m_oLineItemSearchFields ;
		protected  clsApplicationObject m_oAppObject;

		/// <summary>
		/// LEFT OUTER joins keep quotes that have no user or client, giving nulls in those columns
		/// instead of dropping the rows.
		/// </summary>
		private  const string USER_JOIN_TEXT = " LEFT OUTER JOIN Users ON Quotes.UserID = Users.UserID " ;
		private const string CLIENT_JOIN_TEXT = " LEFT OUTER JOIN Clients ON Quotes.ClientID = Clients.ClientID " ;
		private const string QUOTESHIPPINGADDRESS_JOIN_TEXT = " LEFT OUTER JOIN QuoteShippingAddress ON Quotes.QuoteID = QuoteShippingAddress.QuoteID " ;
		private  const string ORDER_BY_TEXT = " ORDER BY Quotes.QuoteNumber, LineItemMaster.LineNumber, LineItems.LineNumber" ;
		private const string TABLE_CLIENTS = "Clients";
		private const string TABLE_USERS = "Users";
		protected const string TABLE_QUOTES = "Quotes";
		protected const string TABLE_LINEITEMMASTER = "LineItemMaster";
		protected const string TABLE_LINEITEMS = "LineItems";
		protected const string TABLE_QUOTESHIPPINGADDRESS = "QuoteShippingAddress";

		#endregion Private fields

		#region Public interface

		// Constructor
		public BaseAdvancedLineItemSearch(clsApplicationObject AppObject,
			ZALDETIA.IDataAccess.IDataAccess DataAccess)
		{
			// Starts empty; fields are added only by InitializeSearchFields.
			m_oLineItemSearchFields = new FieldCollection() ;

			m_oAppObject = AppObject;
			m_oDataAccess = DataAccess ;
			// A non-manufacturer user always loads clients and users. A manufacturer loads them
			// only when the matching AppConfig flag is set.
			m_bLoadClientsForQuoteSearch = (m_oAppObject.AppConfig.LoadClientsForQuoteSearch || !m_oAppObject.User.Manufacturer) ;
			m_bLoadUsersForQuoteSearch = (m_oAppObject.AppConfig.LoadUsersForQuoteSearch || !m_oAppObject.User.Manufacturer) ;
		}

		/// <summary>
		/// Must run before GetSearchResults, or the query has only the three ID columns and no
		/// filters. A second call appends every field again, because InitializeSearchFields adds to
		/// the collection without clearing it.
		/// </summary>
		public virtual void InitializeLineItemSearch()
		{
			// Fields are initialized first because this step also sets the shipping address join
			// flag that the SQL builder reads later.
			InitializeSearchFields() ;

			// Fetch the applicable Clients and Users for the current user.
			if (m_bLoadClientsForQuoteSearch)
				GetAssociatedClients() ;
			if (m_bLoadUsersForQuoteSearch)
				GetAssociatedUsers() ;
		}

		public virtual FieldCollection LineItemSearchFields
		{
			get
			{
				return m_oLineItemSearchFields ;
			}
		}

		public virtual NameGUIDList ClientsForSearch
		{
			get
			{
				return m_alClients ;
			}
		}

		public virtual UserDataMgtList UsersForSearch
		{
			get
			{
				return m_alUsers ;
			}
		}

		/// <summary>
		/// Builds the SQL from the current field values, runs it through the data access object,
		/// and returns the customized DataSet.
		/// </summary>
		public virtual DataSet GetSearchResults()
		{
			string sSelect = BuildSqlQueryForLineItemSearch() ;
			DataSet oResults = m_oDataAccess.GetDataSetFromQuery(sSelect);

			return CustomizeResults(oResults) ;
		}
		#endregion Public interface

		#region Private and protected methods
		// The base class will have default behavior in trying to construct the sql query to
		// perform Advanced Search on Quotes. The request may vary from one project to the other
		// and can be defined in the subclasses as required.
		protected virtual string BuildSqlQueryForLineItemSearch()
		{
			// The three ID columns are always selected. Each qualifying field then appends text
			// such as ", LineItemMaster.LineNumber AS LIMNumber".
			string sSelect = "SELECT Quotes.QuoteID, LineItemMaster.LineItemMasterID, LineItems.LineItemID";

			// Setting SELECT columns
			foreach(Field oSearchField in (List<Field>)m_oLineItemSearchFields.FieldsList)
			{
				// Fields with Searchable false, or with an empty Table or FieldName, are left out
				// of both SELECT and WHERE. This covers the display-only LineNumber field, whose
				// table is empty.
				if (oSearchField.Searchable)
				{
					if (oSearchField.Table.Length > 0 && oSearchField.FieldName.Length > 0)
					{
						sSelect = sSelect + BuildSqlSelectClause(oSearchField) ;
					}
				}
			}

			// Inner joins return only quotes that have at least one line item master with at least
			// one line item. The result has one row per line item.
			sSelect = sSelect + " FROM Quotes INNER JOIN LineItemMaster ON Quotes.QuoteID = LineItemMaster.QuoteID INNER JOIN LineItems ON LineItemMaster.LineItemMasterID = LineItems.LineItemMasterID " ;

			sSelect = sSelect + BuildSqlAdditionalJoinClause();

			// The always-true "1=1" lets every filter be appended with " AND " without tracking
			// which filter comes first.
			sSelect = sSelect + " WHERE 1=1 ";

			// Build the WHERE clause only from the fields that have input values.
			foreach(Field oSearchField in (List<Field>)m_oLineItemSearchFields.FieldsList)
			{
				// Blank or whitespace-only values add no condition, so an empty form returns every
				// line item the joins produce.
				if (oSearchField.Searchable && oSearchField.Value.Trim().Length > 0)
				{
                    if (oSearchField.Table.Length > 0 && oSearchField.FieldName.Length > 0)
                    {
							sSelect = sSelect + " AND " + BuildSqlWhereClause(oSearchField);
                    }
				}
			}

			sSelect = sSelect + BuildSqlOrderByClause();
			return sSelect ;
		}

		/// <summary>
		/// The switch has only a default case, so every FieldType gets "Table.FieldName" plus an
		/// optional alias. Derived classes can override this to treat types differently.
		/// </summary>
		protected virtual string BuildSqlSelectClause(Field oSearchField)
		{
			// Sample string Quotes.Address1 AS Address1,
			string sSqlSelect = string.Empty ;
			switch(oSearchField.FieldType)
			{
				default:
					sSqlSelect = ", " + oSearchField.Table + "." + oSearchField.FieldName ;
					break ;
			}

			if (oSearchField.Alias.Length>0)
				sSqlSelect = sSqlSelect + " AS " + oSearchField.Alias.ToString() ;

			return sSqlSelect ;
		}

		/// <summary>
		/// The Clients and Users joins are always added, because the default fields select
		/// ClientName and UserName from those tables.
		/// </summary>
		protected virtual string BuildSqlAdditionalJoinClause()
		{
			// Additional JOIN's required to get the following columns...
			// Clients from Clients and Users from Users
			string sAdditionalJoinClause = string.Empty ;
			sAdditionalJoinClause = sAdditionalJoinClause + CLIENT_JOIN_TEXT;
			sAdditionalJoinClause = sAdditionalJoinClause + USER_JOIN_TEXT;

			if (m_bUsingQuoteShippingAddressFields)
			{
				sAdditionalJoinClause = sAdditionalJoinClause + QUOTESHIPPINGADDRESS_JOIN_TEXT;
			}

			return sAdditionalJoinClause ;
		}

		/// <summary>
		/// Returns one condition without a leading AND. It stays "1=1" when a typed value cannot be
		/// used, so the overall WHERE is unaffected.
		/// </summary>
		protected virtual string BuildSqlWhereClause(Field oSearchField)
		{
			string sSearchClause = "1=1" ;
			string[] Values;
			int intData;

			switch(oSearchField.FieldType)
			{
				case FieldType.DateTimeRange:
					// Expects the form "from separator to" split on single spaces. Values[1] is
					// ignored. With fewer than three parts no date filter is applied.
					// Convert.ToDateTime throws on text it cannot parse.
					Values = oSearchField.Value.Trim().Split(' ');
					if (Values.Length > 2)
					{
						// Both ends are formatted with the en-US short date pattern "d", which
						// puts the month first.
						string FromDate = ConvertToDateTime(Convert.ToDateTime(Values[0]), "en-US");
						string ToDate = ConvertToDateTime(Convert.ToDateTime(Values[2]), "en-US");
						// CONVERT style 101 renders the column as month/day/year text with the
						// time part dropped before the BETWEEN comparison.
						sSearchClause = " CONVERT(varchar(10)," + oSearchField.Table + "." + oSearchField.FieldName + ",101) BETWEEN CONVERT(dateTime,'" + FromDate.ToString() + "') AND CONVERT(dateTime,'" + ToDate.ToString() + "') " ;
					}
					return sSearchClause;
				case FieldType.DropDownClient:
					// Only a GUID string, with or without braces, gives a ClientID equality
					// filter, even though the displayed field is ClientName. Any other value
					// breaks out of the switch to the generic text comparison at the end.
					if (Regex.Match(oSearchField.Value, @"^(\{){0,1}[0-9a-fA-F]{8}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{12}(\}){0,1}$").Success)
					{
						sSearchClause = oSearchField.Table + ".ClientID = '" + oSearchField.Value + "'" ;
						return sSearchClause;
					}
					break;
				case FieldType.DropDownUser:
					// Same GUID check as for clients, but it filters on UserID.
					if (Regex.Match(oSearchField.Value, @"^(\{){0,1}[0-9a-fA-F]{8}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{4}\-[0-9a-fA-F]{12}(\}){0,1}$").Success)
					{
						sSearchClause = oSearchField.Table + ".UserID = '" + oSearchField.Value + "'" ;
						return sSearchClause;
					}
					break;
				// A value that does not parse as an integer keeps "1=1", so no status filter is
				// applied.
				case FieldType.ftQuoteStatusInt:
					// Statuses related to manufacturing
					if (int.TryParse(oSearchField.Value, out intData))
					{
						// The plain status match also requires ManufacturingStatus to be 0 or
						// NULL, which excludes quotes already in a manufacturing stage.
						string sNormalStatus = oSearchField.Table + "." + oSearchField.FieldName + " = " + intData.ToString() + " AND ISNULL(" + oSearchField.Table + ".ManufacturingStatus, 0) = 0 " ;

						// Aggregate statuses map a virtual status onto a combination of Status and
						// ManufacturingStatus. For example, picking QuoteStatusManufacturable
						// yields "Status = Ordered AND ManufacturingStatus = SpecialInstructions".
						if (oSearchField.EnumType == typeof(ZALDETIA.CommonLibrary.Quotation.QuoteStatus)
							&& m_oAppObject.AppConfig.ShowAggregateQuoteStatuses)
						{
							// Aggregate for "Manufacturable"
							if (intData == (int)QuoteStatus.QuoteStatusManufacturable)
							{
								sSearchClause = oSearchField.Table + "." + oSearchField.FieldName + " = " + ((int)QuoteStatus.Ordered).ToString() ;
								sSearchClause = sSearchClause + " AND " + oSearchField.Table + ".ManufacturingStatus = " + ((int)ManufacturingStatus.SpecialInstructions).ToString() ;
							}
							// Aggregate for "In Process"
							else if (intData == (int)QuoteStatus.QuoteStatusInProcess)
							{
								sSearchClause = oSearchField.Table + "." + oSearchField.FieldName + " = " + ((int)QuoteStatus.Ordered).ToString() ;
								sSearchClause = sSearchClause + " AND " + oSearchField.Table + ".ManufacturingStatus = " + ((int)ManufacturingStatus.PartiallyComplete).ToString() ;
							}
							// Aggregate for "PartiallyComplete"
							else if (intData == (int)QuoteStatus.QuoteStatusPartiallyComplete)
							{
								// PartiallyComplete matches either the plain status or Ordered
								// quotes whose ManufacturingStatus is Complete, wrapped in
								// parentheses so the OR stays inside this single AND term.
								sSearchClause = " ((" + sNormalStatus + ")" ;
								sSearchClause = sSearchClause + " OR (" + oSearchField.Table + "." + oSearchField.FieldName + " = " + ((int)QuoteStatus.Ordered).ToString() ;
								sSearchClause = sSearchClause + " AND " + oSearchField.Table + ".ManufacturingStatus = " + ((int)ManufacturingStatus.Complete).ToString() + ")) " ;
							}
							// No complicated processing - use normal status.
							else
							{
								sSearchClause = sNormalStatus ;
							}
						}
						else if (oSearchField.EnumType == typeof(ZALDETIA.CommonLibrary.Quotation.QuoteStatus)
							&& m_oAppObject.User.ValidateSecurity("OrderStartWorkflow"))
						{
							if (intData == (int)QuoteStatus.Ordered)
							{
								sSearchClause = "("  + oSearchField.Table + "." + oSearchField.FieldName + " = " + ((int)QuoteStatus.Ordered).ToString() ;
								sSearchClause += " OR " + oSearchField.Table + ".WorkflowQueueStatus > 0) " ;

							}
							else if (intData == (int)QuoteStatus.None)
							{
								// None matches only quotes whose WorkflowQueueStatus is 0 or NULL,
								// so quotes queued in the workflow are counted under Ordered
								// instead.
								sSearchClause = "("  + oSearchField.Table + "." + oSearchField.FieldName + " = " + ((int)QuoteStatus.None).ToString() ;
								sSearchClause += " AND (" + oSearchField.Table + ".WorkflowQueueStatus = 0 OR " + oSearchField.Table + ".WorkflowQueueStatus IS NULL))" ;
							}
							else
								sSearchClause = oSearchField.Table + "." + oSearchField.FieldName + " = '" + intData.ToString() + "'";
						}
						// No complicated processing - use normal status.
						else
						{
							sSearchClause = oSearchField.Table + "." + oSearchField.FieldName + " = '" + intData.ToString() + "'";
						}
					}
					return sSearchClause;
				// ftNone fields never filter.
				case FieldType.ftNone:
					return sSearchClause;
			}

			// This is the fallback for EditText, DropDownTrueFalse and non-GUID dropdown values.
			// Both sides are uppercased for a case-insensitive match, and the value passes through
			// SQLHelper before it is quoted. SQLHelper.NeedsLikeClause chooses LIKE over equality.
			if (SQLHelper.NeedsLikeClause(oSearchField.Value)) {
				sSearchClause = "UPPER(" + oSearchField.Table + "." + oSearchField.FieldName + ") LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(oSearchField.Value)).ToUpper().Trim() + "'";
			} else {
				sSearchClause = "UPPER(" + oSearchField.Table + "." + oSearchField.FieldName + ") = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oSearchField.Value).ToUpper().Trim() + "'";
			}

			return sSearchClause ;
		}

		protected virtual string BuildSqlOrderByClause()
		{
			return ORDER_BY_TEXT;
		}

		// Add all columns that are needed for result viewing, and are not initialized in the input criteria.
		// This method will be used so all derived classes could be forwards defined when new features are added.
		protected virtual DataSet CustomizeResults(DataSet oResults)
		{
			if (null!=oResults && oResults.Tables.Count > 0)
			{
				// Computed column built from the LIMNumber and LINumber aliases, so line master
				// "3" and line "2" show as "3-2". Those aliases must stay in
				// InitializeSearchFields.
				DataColumn Col = new DataColumn("LineNumber", typeof(string), "LIMNumber + '-' + LINumber");
				Col.DefaultValue = string.Empty;
				try
				{
					// If the add fails, for example because a LineNumber column already exists or
					// an alias column is missing, an empty DataSet is returned instead of the
					// partial results.
					oResults.Tables[0].Columns.Add(Col) ;
				}
				catch
				{
					return new DataSet();
				}

				// Compressed fields are unzipped into their plain columns and then removed.
				if (m_oAppObject.AppConfig.SwitchToLatestDBSchemaVersion)
				{
					// Description is not selected under the newer schema, because its field is not
					// searchable there, so the column is created here.
					if (!oResults.Tables[0].Columns.Contains("Description"))
					{
						DataColumn Col1 = new DataColumn("Description", typeof(string));
						Col1.DefaultValue = string.Empty;
						oResults.Tables[0].Columns.Add(Col1) ;
					}

					foreach(DataRow dr in oResults.Tables[0].Rows)
					{
						if (dr["DescriptionComp"] != DBNull.Value)
						{
							// Rows with a NULL compressed value keep the empty default.
							dr["Description"] = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])dr["DescriptionComp"]);
						}
					}
					// The compressed byte column is dropped after decompression so callers see
					// only the plain text column.
					oResults.Tables[0].Columns.Remove("DescriptionComp");

					if (!oResults.Tables[0].Columns.Contains("Room"))
					{
						DataColumn Col1 = new DataColumn("Room", typeof(string));
						Col1.DefaultValue = string.Empty;
						oResults.Tables[0].Columns.Add(Col1) ;
					}

					foreach(DataRow dr in oResults.Tables[0].Rows)
					{
						if (dr["RoomComp"] != DBNull.Value)
						{
							dr["Room"] = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])dr["RoomComp"]);
						}
					}
					oResults.Tables[0].Columns.Remove("RoomComp");
				}
			}
			return oResults;
		}

		/// <summary>
		/// Runs only when client loading is enabled. It stores the list for ClientsForSearch.
		/// </summary>
		private  void GetAssociatedClients ()
		{
			// Get the clients for the current user.
			m_alClients = this.m_oDataAccess.GetClientsForUser(m_oAppObject.User.UserID, m_oAppObject.User.Manufacturer, false) ;
		}

		private  void GetAssociatedUsers ()
		{
			// Get the users for the current user.
			m_alUsers = this.m_oDataAccess.GetUsersCorrespondingTo(m_oAppObject.User.UserID, m_oAppObject.User.Manufacturer) ;
		}

		/// <summary>
		/// An empty or blank culture name falls back to the current thread culture. "d" is the
		/// short date pattern of the chosen culture.
		/// </summary>
		private  string ConvertToDateTime(DateTime oDateTime, string sCultureInfo)
		{
			// Use the current culture, if not supplied.
			System.Globalization.CultureInfo cultureInfo ;

			if (sCultureInfo.Trim() == string.Empty)
			{
				cultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture;
			}
			else
			{
				cultureInfo = new System.Globalization.CultureInfo(sCultureInfo);
			}

			return oDateTime.ToString("d", cultureInfo);
		}

		/// <summary>
		/// Appends fields without clearing the collection. The order of the Add calls fixes the
		/// column order in the SELECT.
		/// </summary>
		private void InitializeSearchFields()
		{
			m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.QuoteNumber, "QuoteNumber", TABLE_QUOTES, string.Empty, true, true, FieldType.EditText, string.Empty, ResultFieldType.Visible, true));

			// Either ItemID or LineNumber is used as the line master number. Both options keep the
			// LIMNumber alias that CustomizeResults depends on.
			if ( m_oAppObject.AppConfig.UseAlternativeItemID )
				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.LIMNumber, "ItemID", TABLE_LINEITEMMASTER, string.Empty, true, false, FieldType.EditText, "LIMNumber", ResultFieldType.ftAlias, false));
			else
				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.LIMNumber, "LineNumber", TABLE_LINEITEMMASTER, string.Empty, true, false, FieldType.EditText, "LIMNumber", ResultFieldType.ftAlias, false));

			m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.LINumber, "LineNumber", TABLE_LINEITEMS, string.Empty, true, false, FieldType.EditText, "LINumber", ResultFieldType.ftAlias, false));

			// This field has no table, so it never reaches the SQL. Its column is the computed one
			// added in CustomizeResults.
			m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.LineNumber, "LineNumber", string.Empty, string.Empty, false, false, FieldType.EditText, string.Empty, ResultFieldType.Visible, false));

			// Under the newer schema, Description and Room are read from compressed columns and
			// filled in by CustomizeResults. The plain fields stay out of the SQL.
			if (m_oAppObject.AppConfig.SwitchToLatestDBSchemaVersion)
			{
				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.Description, "Description", TABLE_LINEITEMS, string.Empty, false, false, FieldType.EditText, string.Empty, ResultFieldType.Visible, false));
				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.DescriptionComp, "DescriptionComp", TABLE_LINEITEMS, string.Empty, true, false, FieldType.EditText, string.Empty, ResultFieldType.Exclude, false));
				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.Room, "Room", TABLE_LINEITEMS, string.Empty, false, false, FieldType.EditText, string.Empty, ResultFieldType.Visible, false));
				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.Room, "RoomComp", TABLE_LINEITEMS, string.Empty, true, false, FieldType.EditText, string.Empty, ResultFieldType.Exclude, false));
			}
			else
			{
				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.Description, "Description", TABLE_LINEITEMS, string.Empty, true, false, FieldType.EditText, string.Empty, ResultFieldType.Visible, false));
			}

			// Setting EnumType to QuoteStatus is what makes BuildSqlWhereClause take its aggregate
			// and workflow status branches.
			Field fld1 = new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.QuoteStatus, "Status", TABLE_QUOTES, string.Empty, true, true, FieldType.ftQuoteStatusInt, string.Empty, ResultFieldType.ftAlias, false) ;
			fld1.EnumType = typeof(QuoteStatus) ;
			m_oLineItemSearchFields.Add(fld1) ;

			m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.OrderDate, "OrderDate", TABLE_QUOTES, string.Empty, true, true, FieldType.DateTimeRange, string.Empty, ResultFieldType.Visible, "d", true));
			// The client and user dropdowns display names, but their filters compare the ID
			// columns using a GUID value.
			m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.CustomerName, "ClientName", TABLE_CLIENTS, string.Empty, true, true, FieldType.DropDownClient, string.Empty, ResultFieldType.Visible, false));
			m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.UserName, "UserName", TABLE_USERS, string.Empty, true, true, FieldType.DropDownUser, string.Empty, ResultFieldType.Visible, false));
			m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.ProductCode, "ProductCode", TABLE_LINEITEMS, string.Empty, true, true, FieldType.EditText, string.Empty, ResultFieldType.Visible, false));
			if (m_oAppObject.AppConfig.SpecialOrder)
			{
				// The special order column name depends on the schema flag.
				if (m_oAppObject.AppConfig.SwitchToLatestDBSchemaVersion)
					m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.SpecialOrder, "SpecialOrderUnitTiny", TABLE_LINEITEMS, "", true, true, FieldType.DropDownTrueFalse, string.Empty, ResultFieldType.ftBoolean, false));
				else
					m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.SpecialOrder, "SpecialOrderUnit", TABLE_LINEITEMS, "", true, true, FieldType.DropDownTrueFalse, string.Empty, ResultFieldType.ftBoolean, false));
			}			

			// Shipping fields need baseQuoteHeaderConfiguration and the newer schema. Setting the
			// flag here makes the SQL builder add the QuoteShippingAddress join that these columns
			// require.
			if ((m_oAppObject.AppConfig.baseQuoteHeaderConfiguration != null) && m_oAppObject.AppConfig.SwitchToLatestDBSchemaVersion)
			{
				m_bUsingQuoteShippingAddressFields = true;

				m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.QuoteShippingAddress, "Address1", TABLE_QUOTESHIPPINGADDRESS, string.Empty, true, true, FieldType.EditText, string.Empty, ResultFieldType.Visible, false));

				if (m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingLot"))
					m_oLineItemSearchFields.Add(new Field(ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings.QuoteShippingLot, "Lot", TABLE_QUOTESHIPPINGADDRESS, string.Empty, true, true, FieldType.EditText, string.Empty, ResultFieldType.Visible, false));
			}
		}
		#endregion Private and protected methods
	}
}
