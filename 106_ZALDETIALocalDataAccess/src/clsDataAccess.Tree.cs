using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;
using System.Data.SqlServerCe;
using System.Data;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

using System.Data.Common;

namespace ZALDETIA.LocalDataAccess
{
  /// <summary>
  /// This class contains central logic for reading data out of the database
  /// depending on our internal schema
  /// </summary>
  public partial class clsDataAccess
  {

    #region Quote Tree Queries


    /// <summary>
    /// Returns a list of QuoteLimitedInfo objects for a provided list of quote IDs.
    /// The purpose of this function is to determine the top level quote ID for a child
    /// quote, and then to build the quote tree.  That will result in the returned list
    /// containing all of the parent conbtainers which need to be represented in the
    /// storyboard.  Note that loadChildren defines whether the children of the
    /// QuoteLimitedInfo objects will be populated or if the list of QuteLimitedInfos
    /// will just have a shell without children.  To populate the children, the
    /// Configurator rep is needed, which has not be referenced thus far for performance
    /// when opening files server side.
    /// </summary>
    /// <param name="QuoteIDs">The quotes which are to be started with when combined with the middle tier version, this function builds the tree as it so affectionately was once called</param>
    /// <returns>A QuoteLimitedInfoList with the quote IDs built into the tree</returns>
    public QuoteLimitedInfoList BuildQuoteTree(List<Guid> QuoteIDs, Boolean loadChildren)
    {
      //create our return list
      QuoteLimitedInfoList returnList = new QuoteLimitedInfoList();

      // One connection is opened for the whole batch and passed to every recursive parent lookup
      // instead of opening one per quote.
      DbConnection pplusConn = GetDBConnection();

      //find our highest level Quote IDs, and create
      foreach (Guid quoteID in QuoteIDs)
      {
        //find a quote
        Guid topQuote = FindParentQuoteID(quoteID, pplusConn);

        // Children are loaded only on request, because filling them in needs the Configurator
        // representation.
        QuoteLimitedInfo topQuoteInfo = GetQuoteLimitedInfo(topQuote, false);
        if (loadChildren)
        {
          //get the children
          topQuoteInfo.Children = GetQuoteChildren(topQuote);
        }

        returnList.Add(topQuoteInfo);
      }

      // An exception inside the loop skips this close and leaves the connection open.
      CloseDBConnection(pplusConn);

      return returnList;
    }

    /// <summary>
    /// Recursive method to determine the root of the tree within the quote storyboard.
    /// </summary>
    /// <param name="QuoteID">The quote to be identified</param>
    /// <param name="pplusConn">The open connection to Paradigm Plus which must be passed in to avoid the overhead of reopening the connection in getting all sepcified quote IDs</param>
    /// <returns>A GUID for the root of the tree in Quote's ancestry</returns>
    private Guid FindParentQuoteID(Guid QuoteID, DbConnection pplusConn)
    {
      string sqlParentCommand;

      DbDataReader dr;

      // This starts as the quote itself, so a quote with no parent is its own root.
      Guid parentQuote = QuoteID;

      // The join on quotes means a link whose parent quote row no longer exists is not followed,
      // so the last existing ancestor is treated as the root.
      sqlParentCommand = "Select ParentQuoteID from quotestoquotes inner join quotes on quotes.quoteid = quotestoquotes.parentquoteid where childquoteid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

      DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlParentCommand, pplusConn);
      cmd.CommandType = CommandType.Text;
      dr = cmd.ExecuteReader();

      // Only the first parent row is used. Each step costs one query and one stack frame, so a
      // cycle in QuotesToQuotes would recurse until the stack overflows.
      if (dr.Read())
      {
        Guid currQuote = (Guid)dr.GetGuid(0);
        // The reader is closed before recursing, because the next query runs on the same
        // connection.
        dr.Close();

        parentQuote = FindParentQuoteID(currQuote, pplusConn);
      }
      else
      {
        dr.Close();
      }

      return parentQuote;
    }

    #endregion

    #region Child Quote Presenter Queries
    /// <summary>
    /// Generates the information required to display a single quote
    /// in the project storyboard
    /// </summary>
    /// <keywords>lazy loading quote tree, project tree, tree, lazy load, data set, dataset</keywords>
    /// <param name="metaData">The field meta data for the query to generate</param>
    /// <param name="quoteID">The quote to load the display information for</param>
    /// <returns>The display information for the requested quote</returns>
    public ProjectGridDisplayQuoteInfo GetProjectGridDisplayQuoteInfo(ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, Guid quoteID)
    {
      //create our return list
      ProjectGridDisplayQuoteInfo returnList = new ProjectGridDisplayQuoteInfo();

      //hard coded portion of the sql query based on the "pluggable" field types
      string joinClause = string.Empty;

      //the optional portion of the where clause based on "pluggable" field types
      string optionalWhereClause = string.Empty;

      //the sql statement to retrieve our columns
      string sqlStatement = string.Empty;


      //create a list of tables previously joined in
      List<ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables> joinedTables = new List<ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables>();


      foreach (ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaData dfmd in metaData)
      {
        switch (dfmd.FieldType)
        {
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.ClientName:
            if (!joinedTables.Contains(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients))
            {
              // Each extra join here ends with ")", matched by one "(" per joined table added
              // below, which gives the nested parentheses that SQL Server Compact needs for
              // several outer joins.
              joinClause += " left outer join clients on clients.clientid = quotes.clientid) ";
              joinedTables.Add(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients);
            }
            // The optional columns are added in field-metadata order after the fixed columns, and
            // the reader loader is given the same metaData, so both must follow the same column
            // order.
            sqlStatement += ", Clients.ClientName ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.ClientIntegrationID:
            if (!joinedTables.Contains(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients))
            {
              joinClause += " left outer join clients on clients.clientid = quotes.clientid) ";
              joinedTables.Add(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients);
            }
            sqlStatement += ", Clients.IntegrationID ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.ContactName:
            if (!joinedTables.Contains(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Contacts))
            {
              joinClause += " left outer join contacts on contacts.ClientID = quotes.ContactID) ";
              joinedTables.Add(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Contacts);
            }
            sqlStatement += ", contacts.ShipName ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.CreationDate:
            sqlStatement += ", Quotes.CreationDate ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.PONumber:
            sqlStatement += ", Quotes.PONumber ";
            break;
        }
      }

      //finish off the build of the join clause
      string fullJoinClause = "From ((";
      // For example, with Client and Contacts joined the clause starts "From ((((Quotes ...", so
      // the parentheses match the three ")" from the QuotesToQuotes join and the two added joins.
      for (int i = 0; i < joinedTables.Count; i++)
      {
        fullJoinClause += "(";
      }
      // The QuotesToQuotes join supplies ParentQuoteID, which is NULL for a top-level quote.
      fullJoinClause += "Quotes left outer join QuotesToQuotes on Quotes.QuoteID = QuotesToQuotes.ChildQuoteID) " + joinClause + ") ";

      string whereClause = "where Quotes.Quoteid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, quoteID);

      whereClause += optionalWhereClause;

      //pull quotes added to starting pages
      sqlStatement = "Select Quotes.QuoteID, Quotes.QuoteName, Quotes.ProjectName, Quotes.status, Quotes.quotelocation, Quotes.quotenumber, Quotes.errorstatus, Quotes.dirty, "
                    + "Quotes.FlagStatus, Quotes.readonly, Quotes.HasNoManufacturerLines, Quotes.HasLinesThatHaveNotBeenOrdered, Quotes.IsInvoiced, Quotes.ChildType, Quotes.EarliestLRD, Quotes.AllLinesPastLRD, Quotes.HasChildQuotes, "
                    + "QuotesToQuotes.ParentQuoteID, Quotes.LastServerUpdate, "
                  + "Quotes.ContactName, Quotes.ManufacturingStatus, Quotes.WorkflowQueueStatus  "
                  + sqlStatement;


      DbConnection connection = GetDBConnection();

      DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlStatement + fullJoinClause + whereClause, connection);

      DbDataReader dr = cmd.ExecuteReader();

      // When the quote is not found, an empty info object is returned rather than null.
      if (dr.Read())
      {
        LoadProjectGridDisplayQuoteInfoReader(metaData, returnList, dr);
      }

      dr.Close();
      CloseDBConnection(connection);

      return returnList;
    }



    public ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, Int32 numberOfQuotesLimit, Guid userID)
    {
      lock (m_oLockObject)
      {
        // The lock is taken once around the whole private call, including its follow-up recursion,
        // so both queries run under the same lock.
        return LoadQuoteDisplayInfo(metaData, numberOfQuotesLimit, userID, false);
      }
    }

    /// <summary>
    /// Generates the list of information required to load the project storyboard
    /// Final Two-Step rows
    /// </summary>
    /// <keywords>lazy loading quote tree, project tree, tree, lazy load, data set, dataset</keywords>
    /// <param name="metaData">The field meta data for the query to generate</param>
    /// <param name="numberOfQuotesLimit">The maximum number of quotes to load for users who do not wish to have all children loaded</param>
    /// <param name="userID">The user id of the person to pull recently accessed quotes for</param>
    /// <param name="loadFlagforFollowup">Whether only quotes flagged for follow-up should be loaded</param>
    /// <returns>The display information requested from the database</returns>
    private ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, Int32 numberOfQuotesLimit, Guid userID, bool loadFlagforFollowup)
    {
      //create our return list
      ProjectGridDisplayQuoteInfoList returnList = new ProjectGridDisplayQuoteInfoList(metaData);

      // A quote can appear more than once when the joins multiply rows, for example several
      // QuotesToQuotes or UserRecentQuotes matches, so only the first row per QuoteID is kept.
      Dictionary<Guid, Guid> quotesLoaded = new Dictionary<Guid, Guid>();

      //the optional join clause for use with recently accessed quotes
      string recentQuoteJoinClause;

      //the optional recently accessed where clauses
      string recentQuoteWhereClause;

      //the join clause required by the viewable quote where clause
      string viewableJoinClause;

      //the where clause based on active or inactive choice
      string activeQuoteWhereClause = WhereQuoteIsViewable(true, out viewableJoinClause, true);


      //if we are only to load recents, then do so
      if (numberOfQuotesLimit != -1 && !loadFlagforFollowup)
      {
        //we only need to get the "recently accessed" quotes
        recentQuoteJoinClause = " left outer join UserRecentQuotes as u on quotes.QuoteID = u.QuotationID";
        // The filter uses the UserID member, not the userID parameter.
        recentQuoteWhereClause = " and " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, this.UserID) + " = u.UserID ";
      }
      else
      {
        recentQuoteJoinClause = "";
        recentQuoteWhereClause = string.Empty;

      }

      //hard coded portion of the sql query based on the "pluggable" field types
      string joinClause = string.Empty;

      //the optional portion of the where clause based on "pluggable" field types
      string optionalWhereClause = string.Empty;

      //the sql statement to retrieve our columns
      string sqlStatement = string.Empty;


      //create a list of tables previously joined in
      List<ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables> joinedTables = new List<ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables>();


      foreach (ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaData dfmd in metaData)
      {
        switch (dfmd.FieldType)
        {
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.ClientName:
            if (!joinedTables.Contains(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients))
            {
              joinClause += " left outer join clients on clients.clientid = quotes.clientid) ";
              joinedTables.Add(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients);
            }
            sqlStatement += ", Clients.ClientName ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.ClientIntegrationID:
            if (!joinedTables.Contains(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients))
            {
              joinClause += " left outer join clients on clients.clientid = quotes.clientid) ";
              joinedTables.Add(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Clients);
            }
            sqlStatement += ", Clients.IntegrationID ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.ContactName:
            if (!joinedTables.Contains(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Contacts))
            {
              joinClause += " left outer join contacts on contacts.ClientID = quotes.ContactID) ";
              joinedTables.Add(ZALDETIA.CommonLibrary.Quotation.ProjectTreeJoinTables.Contacts);
            }
            sqlStatement += ", contacts.ShipName ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.CreationDate:
            sqlStatement += ", Quotes.CreationDate ";
            break;
          case ZALDETIA.CommonLibrary.Quotation.ProjectTreeFieldType.PONumber:
            sqlStatement += ", Quotes.PONumber ";
            break;
        }
      }

      //finish off the build of the join clause
      string fullJoinClause = "From (((";
      for (int i = 0; i < joinedTables.Count; i++)
      {
        fullJoinClause += "(";
      }
      // The fullJoinClause opens with one more "(" than in GetProjectGridDisplayQuoteInfo so that
      // it also covers the closing ")" added after the viewable join.
      fullJoinClause += "Quotes left outer join QuotesToQuotes on Quotes.QuoteID = QuotesToQuotes.ChildQuoteID) " + viewableJoinClause + joinClause + ")";

      //finish off the build of the where clause
      string whereClause = string.Empty;

      // " Where " is added only when some condition follows. When it is missing, the recent-quote
      // clause starting with " and " would follow directly after the join.
      if (activeQuoteWhereClause.Length > 0 || loadFlagforFollowup || optionalWhereClause.Length > 0)
      {
        whereClause = " Where ";
      }


      whereClause += activeQuoteWhereClause;

      if (loadFlagforFollowup)
      {
        whereClause += " and Quotes.flagstatus = 1 ";
      }

      whereClause += optionalWhereClause;

      //select the number of quotes we specified
      string selectClause = null;

      switch (m_eCenterpointDBType)
      {
        case DataProviderType.SqlServer:
          // A negative limit removes TOP. SQL Server Compact needs the count in parentheses and
          // SQLite takes LIMIT at the end. Any other provider leaves selectClause null, so the
          // statement starts with no SELECT keyword.
          selectClause = numberOfQuotesLimit < 0 ? "Select" : "Select Top " + numberOfQuotesLimit.ToString();
          break;
        case DataProviderType.SQLCE:
          selectClause = numberOfQuotesLimit < 0 ? "Select" : "Select Top (" + numberOfQuotesLimit.ToString() + ")";
          break;
        case DataProviderType.SQLite:
          selectClause = "Select";
          if (numberOfQuotesLimit >= 0)
            recentQuoteWhereClause += " LIMIT " + numberOfQuotesLimit.ToString();
          break;
      }

      string initialSelectStatement = " Quotes.QuoteID, Quotes.QuoteName, Quotes.ProjectName, Quotes.status, Quotes.quotelocation, Quotes.quotenumber, Quotes.errorstatus, Quotes.dirty, Quotes.FlagStatus, " +
                    "Quotes.readonly, Quotes.HasNoManufacturerLines, Quotes.HasLinesThatHaveNotBeenOrdered, Quotes.IsInvoiced, Quotes.ChildType, Quotes.EarliestLRD, Quotes.AllLinesPastLRD, Quotes.HasChildQuotes, " +
                    "QuotesToQuotes.ParentQuoteID, Quotes.LastServerUpdate, " +
                    "Quotes.ContactName, Quotes.ManufacturingStatus, Quotes.WorkflowQueueStatus " + sqlStatement;

      DbConnection connection = GetDBConnection();

      DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType,
                                          selectClause + initialSelectStatement + fullJoinClause +
                                          recentQuoteJoinClause + whereClause + recentQuoteWhereClause,
                                          connection);


      DbDataReader dr = cmd.ExecuteReader();

      // Rows without an ORDER BY come back in the order the database chooses, so TOP picks
      // whichever matches come first.
      while (dr.Read())
      {
        Guid quoteID = (Guid)dr["QuoteID"];
        if (!quotesLoaded.ContainsKey(quoteID))
        {
          ProjectGridDisplayQuoteInfo info = new ProjectGridDisplayQuoteInfo();
          LoadProjectGridDisplayQuoteInfoReader(metaData, info, dr);

          returnList.Add(info);

          quotesLoaded.Add(quoteID, quoteID);
        }
      }

      dr.Close();
      CloseDBConnection(connection);

      //when only recent quotes were loaded, also add the quotes flagged for follow-up
      if (numberOfQuotesLimit != -1 && !loadFlagforFollowup)
      {
        // The recursive call with true loads flagged quotes under the same limit, and they are
        // merged with a linear scan, so quotes already present are not added twice.
        foreach (ProjectGridDisplayQuoteInfo newQuote in LoadQuoteDisplayInfo(metaData, numberOfQuotesLimit, userID, true))
        {
          bool alreadyExists = false;

          foreach (ProjectGridDisplayQuoteInfo alreadyQuote in returnList)
          {
            if (newQuote.QuoteID == alreadyQuote.QuoteID)
            {
              alreadyExists = true;
              break;
            }

          }

          if (!alreadyExists)
          {
            returnList.Add(newQuote);
          }
        }
      }

      return returnList;
    }
    #endregion


  }
}
