/*
 * Reads two-step company rows from the TwoStepCompany table into TwoStepCompanyData objects, and
 * reads the discounts and markup settings tied to them. GetCompany loads one company by ID.
 * GetCompanyList loads every company of a client, fills each one's discounts through
 * GetTwoStepCompanyDiscounts, and keeps the finished list in m_oDataAccessCache keyed by ClientID.
 * The two markup getters read a single column and fall back to a fixed default. All database work
 * runs under m_oLockObject, while writes to the cache also take m_oCacheLockObject.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;
using System.Data.Common;

namespace ZALDETIA.LocalDataAccess
{
  public partial class clsDataAccess
  {
    #region Companies

    /// <summary>
    /// Returns an object for a given company.
    /// </summary>
    /// <param name="CompanyID"></param>
    /// <returns></returns>
    public TwoStepCompanyData GetCompany(Guid CompanyID)
    {
      // Holding m_oLockObject serialises this read with the other data-access methods of the class
      // that lock the same object.
      lock (m_oLockObject)
      {
        // If no row matches CompanyID, this object is returned with none of its fields set by the
        // reader, so callers cannot tell a missing company from one with empty values except by
        // its IDs.
        TwoStepCompanyData Data = new TwoStepCompanyData();

        string SQLGetCompany;

        DbDataReader dr;

        DbConnection connection = GetDBConnection();

        // The GUID is written into the SQL text through GetGuidSyntax, so the literal form follows
        // m_eCenterpointDBType rather than a bound parameter.
        SQLGetCompany = "select * from TwoStepCompany where companyid = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, CompanyID);

        DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLGetCompany, connection);
        cmd.CommandType = System.Data.CommandType.Text;

        dr = cmd.ExecuteReader();

        // Only the first row is read; CompanyID is expected to match at most one row, and any
        // further rows are ignored.
        if (dr.Read())
        {
          // These three columns are cast directly without a DBNull check, so a NULL in ClientID,
          // CompanyID or CompanyName throws InvalidCastException here.
          Data.ClientID = (Guid)dr["ClientID"];
          Data.CompanyID = (Guid)dr["CompanyID"];
          Data.CompanyName = (string)dr["CompanyName"];

          // Each optional column is copied only when it is not DBNull, so a NULL leaves the
          // property at whatever TwoStepCompanyData sets by default.
          if (dr["CompanyAddress1"] != System.DBNull.Value)
          {
            Data.CompanyAddress1 = (string)dr["CompanyAddress1"];
          }

          if (dr["CompanyAddress2"] != System.DBNull.Value)
          {
            Data.CompanyAddress2 = (string)dr["CompanyAddress2"];
          }

          if (dr["CompanyAddress3"] != System.DBNull.Value)
          {
            Data.CompanyAddress3 = (string)dr["CompanyAddress3"];
          }

          if (dr["CompanyCity"] != System.DBNull.Value)
          {
            Data.CompanyCity = (string)dr["CompanyCity"];
          }

          if (dr["CompanyState"] != System.DBNull.Value)
          {
            Data.CompanyState = (string)dr["CompanyState"];
          }

          if (dr["CompanyFax"] != System.DBNull.Value)
          {
            Data.CompanyFax = (string)dr["CompanyFax"];
          }

          if (dr["CompanyPhone"] != System.DBNull.Value)
          {
            Data.CompanyPhone = (string)dr["CompanyPhone"];
          }

          if (dr["CompanyZip"] != System.DBNull.Value)
          {
            Data.CompanyZip = (string)dr["CompanyZip"];
          }

          if (dr["CompanyEmail"] != System.DBNull.Value)
          {
            Data.CompanyEmail = (string)dr["CompanyEmail"];
          }

          if (dr["CompanyCountry"] != System.DBNull.Value)
          {
            Data.CompanyCountry = (string)dr["CompanyCountry"];
          }

          if (dr["IntegrationID2"] != System.DBNull.Value)
          {
            Data.CompanyIntegrationID2 = (string)dr["IntegrationID2"];
          }

          //Custom Markup
          if (dr["MarkupType"] != System.DBNull.Value)
          {
            // The stored number is converted to int and then cast to the enum; C# allows any int
            // in this cast, so a stored 7 becomes enum value 7 even if no member has that value.
            Data.MarkupType = (TwoStepCompanyMarkupTypes)Convert.ToInt32(dr["MarkupType"]);
          }
          if (dr["MarkupPriceType"] != System.DBNull.Value)
          {
            Data.MarkupPriceType = (TwoStepCompanyMarkupPriceTypes)Convert.ToInt32(dr["MarkupPriceType"]);
          }          
          if (dr["PresetMarkupAmount"] != System.DBNull.Value)
          {
            // Convert.ToDecimal accepts whatever numeric type the provider returns, for example a
            // double 12.5 becomes 12.5m.
            Data.PresetMarkupAmount = Convert.ToDecimal(dr["PresetMarkupAmount"]);
          }
          if (dr["PresetMarkupPercentage"] != System.DBNull.Value)
          {
            Data.PresetMarkupPercentage = Convert.ToDecimal(dr["PresetMarkupPercentage"]);
          }          
          if (dr["MinMarkupAmount"] != System.DBNull.Value)
          {
            Data.MinMarkupAmount = Convert.ToDecimal(dr["MinMarkupAmount"]);
          }          
          if (dr["MinMarkupPercentage"] != System.DBNull.Value)
          {
            Data.MinMarkupPercentage = Convert.ToDecimal(dr["MinMarkupPercentage"]);
          }          
          if (dr["MaxMarkupAmount"] != System.DBNull.Value)
          {
            Data.MaxMarkupAmount = Convert.ToDecimal(dr["MaxMarkupAmount"]);
          }
          if (dr["MaxMarkupPercentage"] != System.DBNull.Value)
          {
            Data.MaxMarkupPercentage = Convert.ToDecimal(dr["MaxMarkupPercentage"]);
          }

          //Two-Step Markup
          if (dr["TwoStepMarkupAmt"] != DBNull.Value)
          {
            Data.TwoStepMarkupAmt = Convert.ToDecimal(dr["TwoStepMarkupAmt"]);
          }
          if (dr["TwoStepMarkupPct"] != System.DBNull.Value)
          {
            Data.TwoStepMarkupPct = Convert.ToDecimal(dr["TwoStepMarkupPct"]);
          }
        }
        // The reader is closed before the connection is handed back through CloseDBConnection; an
        // exception above skips both calls.
        dr.Close();

        CloseDBConnection(connection);

        return Data;

      }
    }


    /// <summary>
    /// Retrieves the discounts for a given two step company
    /// </summary>
    /// <param name="twoStepCompanyID"></param>
    /// <returns></returns>
    public TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID)
    {
      // The lock is taken before the connection is opened, and C# locks are re-entrant, so
      // GetCompanyList can call this method while it already holds m_oLockObject.
      lock (this.m_oLockObject)
      {
        using (DbConnection connection = this.GetDBConnection())
        {


          TwoStepCompanyDiscountList returnList = new TwoStepCompanyDiscountList();

          // The join to Discounts drops any TwoStepCompanyDiscounts row whose DiscountID has no
          // matching discount, and the ORDER BY returns the list sorted by discount name.
          string sqlStatement = @"SELECT CD.DiscountID, CD.DiscountPercentage, D.DiscountName " +
                                "FROM TwoStepCompanyDiscounts CD " +
                                "INNER JOIN Discounts D ON D.DiscountID = CD.DiscountID " +
                                "WHERE CD.TwoStepCompanyID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, twoStepCompanyID) +
                                " ORDER BY D.DiscountName";

          using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlStatement, connection))
          {
            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@TwoStepCompanyID", twoStepCompanyID));

            using (DbDataReader dr = cmd.ExecuteReader())
            {
              while (dr.Read())
              {
                TwoStepCompanyDiscount newDisc = new TwoStepCompanyDiscount();
                // DiscountID goes through a string before becoming a Guid, so this works whether
                // the provider returns a Guid or its text form.
                newDisc.DiscountID = new Guid(Convert.ToString(dr["DiscountID"]));
                newDisc.DiscountPercentage = Convert.ToDecimal(dr["DiscountPercentage"]);
                newDisc.DiscountName = (string)dr["DiscountName"];
                returnList.Add(newDisc);
              }//while
            }//using
          }//using

          // Returning inside the using blocks still disposes the reader, command and connection; a
          // company with no discounts gives an empty list, not null.
          return returnList;

        }//using
      }//lock
    }//eof GetTwoStepCompanyDiscounts


    /// <summary>
    /// Returns a list of two step companies for a given client
    /// </summary>
    /// <param name="ClientID"></param>
    /// <returns></returns>
    public TwoStepCompanyDataList GetCompanyList(Guid ClientID)
    {
      //we can do a non-locked check on the cache
      //because the worst case scenario is that we have to look cover in sql server
      TwoStepCompanyDataList List = null;
      // The first cache check skips the lock entirely on a hit; on a miss the lock is taken and
      // the cache is checked again, so only one thread at a time runs the query for a client.
      if (m_oDataAccessCache != null && m_oDataAccessCache.CompanyList.ContainsKey(ClientID))
      {
        List = m_oDataAccessCache.CompanyList[ClientID];
      }
      else
      {
        lock (m_oLockObject)
        {
          //now check again in the lock, and cache if we get another hit
          if (m_oDataAccessCache != null && m_oDataAccessCache.CompanyList.ContainsKey(ClientID))
          {
            List = m_oDataAccessCache.CompanyList[ClientID];
          }
          else
          {
            // A client with no companies yields an empty list, and that empty list is cached as
            // well, so later calls return it without querying again.
            List = new TwoStepCompanyDataList();

            string SQLGetCompay;

            DbDataReader dr;

            DbConnection connection = GetDBConnection();

            // The ORDER BY keeps the list sorted by company name, and the cached copy keeps that
            // order.
            SQLGetCompay = "SELECT * FROM TwoStepCompany WHERE ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + " ORDER BY CompanyName";

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLGetCompay, connection);
            cmd.CommandType = System.Data.CommandType.Text;

            dr = cmd.ExecuteReader();

            // Unlike GetCompany, each row here also reads IntegrationID, and for every company a
            // separate discount query runs while this reader is still open, so a client with 20
            // companies costs 21 queries.
            while (dr.Read())
            {
              TwoStepCompanyData Data = new TwoStepCompanyData();

              Data.ClientID = (Guid)dr["ClientID"];
              Data.CompanyID = (Guid)dr["CompanyID"];
              Data.CompanyName = (string)dr["CompanyName"];


              if (dr["CompanyAddress1"] != System.DBNull.Value)
              {
                Data.CompanyAddress1 = (string)dr["CompanyAddress1"];
              }

              if (dr["CompanyAddress2"] != System.DBNull.Value)
              {
                Data.CompanyAddress2 = (string)dr["CompanyAddress2"];
              }

              if (dr["CompanyAddress3"] != System.DBNull.Value)
              {
                Data.CompanyAddress3 = (string)dr["CompanyAddress3"];
              }

              if (dr["CompanyCity"] != System.DBNull.Value)
              {
                Data.CompanyCity = (string)dr["CompanyCity"];
              }

              if (dr["CompanyState"] != System.DBNull.Value)
              {
                Data.CompanyState = (string)dr["CompanyState"];
              }

              if (dr["CompanyFax"] != System.DBNull.Value)
              {
                Data.CompanyFax = (string)dr["CompanyFax"];
              }

              if (dr["CompanyPhone"] != System.DBNull.Value)
              {
                Data.CompanyPhone = (string)dr["CompanyPhone"];
              }

              if (dr["CompanyZip"] != System.DBNull.Value)
              {
                Data.CompanyZip = (string)dr["CompanyZip"];
              }

              if (dr["CompanyEmail"] != System.DBNull.Value)
              {
                Data.CompanyEmail = (string)dr["CompanyEmail"];
              }

              if (dr["CompanyCountry"] != System.DBNull.Value)
              {
                Data.CompanyCountry = (string)dr["CompanyCountry"];
              }

              if (dr["IntegrationID"] != System.DBNull.Value)
              {
                Data.CompanyIntegrationID = (string)dr["IntegrationID"];
              }

              if (dr["IntegrationID2"] != System.DBNull.Value)
              {
                Data.CompanyIntegrationID2 = (string)dr["IntegrationID2"];
              }

              //Custom Markup

              if (dr["MarkupType"] != System.DBNull.Value)
              {
                Data.MarkupType = (TwoStepCompanyMarkupTypes)Convert.ToInt32(dr["MarkupType"]);
              }
              if (dr["MarkupPriceType"] != System.DBNull.Value)
              {
                Data.MarkupPriceType = (TwoStepCompanyMarkupPriceTypes)Convert.ToInt32(dr["MarkupPriceType"]);
              }

              if (dr["PresetMarkupAmount"] != System.DBNull.Value)
              {
                Data.PresetMarkupAmount = Convert.ToDecimal(dr["PresetMarkupAmount"]);
              }

              if (dr["PresetMarkupPercentage"] != System.DBNull.Value)
              {
                Data.PresetMarkupPercentage = Convert.ToDecimal(dr["PresetMarkupPercentage"]);
              }

              if (dr["MinMarkupAmount"] != System.DBNull.Value)
              {
                Data.MinMarkupAmount = Convert.ToDecimal(dr["MinMarkupAmount"]);
              }

              if (dr["MinMarkupPercentage"] != System.DBNull.Value)
              {
                Data.MinMarkupPercentage = Convert.ToDecimal(dr["MinMarkupPercentage"]);
              }

              if (dr["MaxMarkupAmount"] != System.DBNull.Value)
              {
                Data.MaxMarkupAmount = Convert.ToDecimal(dr["MaxMarkupAmount"]);
              }

              if (dr["MaxMarkupPercentage"] != System.DBNull.Value)
              {
                Data.MaxMarkupPercentage = Convert.ToDecimal(dr["MaxMarkupPercentage"]);
              }

              //Two-Step Markup
              if (dr["TwoStepMarkupAmt"] != DBNull.Value)
              {
                Data.TwoStepMarkupAmt = Convert.ToDecimal(dr["TwoStepMarkupAmt"]);
              }
              if (dr["TwoStepMarkupPct"] != System.DBNull.Value)
              {
                Data.TwoStepMarkupPct = Convert.ToDecimal(dr["TwoStepMarkupPct"]);
              }

              //Discounts
              Data.Discounts = GetTwoStepCompanyDiscounts(Data.CompanyID);

              List.Add(Data);
            }
            // The connection is released before the cache is updated, so the cache lock is never
            // held during database work.
            dr.Close();
            CloseDBConnection(connection);

            // The cache write takes m_oCacheLockObject in addition to m_oLockObject; the
            // ContainsKey check keeps Add from throwing if the key is already present.
            lock (this.m_oCacheLockObject)
            {

              if (m_oDataAccessCache != null)
              {
                if (!m_oDataAccessCache.CompanyList.ContainsKey(ClientID))
                {
                  m_oDataAccessCache.CompanyList.Add(ClientID, List);
                }
              }
            }
          }
        }
      }

      // Callers receive the same list object that sits in the cache, so changes they make to it
      // are seen by later callers.
      return List;


    }




    /// <summary>
    /// Returns the markup price type for a given two step company
    /// </summary>
    /// <param name="companyID"></param>
    /// <returns></returns>
    public TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceType(Guid companyID)
    {
      lock (this.m_oLockObject)
      {
        // The command is declared outside the using statement that assigns it, but the using still
        // disposes it when the block ends.
        DbCommand cmd = null;

        //set the default we want to return
        TwoStepCompanyMarkupPriceTypes returnType = TwoStepCompanyMarkupPriceTypes.DealerPrice;


        using (DbConnection connection = this.GetDBConnection())
        {
          // The query reads a single column, so ExecuteScalar below returns that column from the
          // first matching row.
          string sqlStatement = "SELECT MarkupPriceType FROM TwoStepCompany WHERE CompanyID = " +
            ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, companyID);
          using (cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlStatement, connection))
          {
            // ExecuteScalar returns null when no row matches and DBNull when the column holds
            // NULL; both cases keep DealerPrice.
            object result = cmd.ExecuteScalar();
            if (result != null && result != System.DBNull.Value)
            {
              // As with the full company read, any stored integer is cast to the enum without
              // checking that a member exists for it.
              returnType = (TwoStepCompanyMarkupPriceTypes)Convert.ToInt32(result);
            }

            // Returning inside both using blocks still disposes the command and then the
            // connection.
            return returnType;
          }
        }
      }
    }


    /// <summary>
    /// Returns the markup type for a given two step company
    /// </summary>
    /// <param name="companyID"></param>
    /// <returns></returns>
    public TwoStepCompanyMarkupTypes GetTwoStepCompanyMarkupType(Guid companyID)
    {
      // Same single-column pattern as the price-type getter, but with Different as the default and
      // with disposal done by hand in a finally block.
      lock (this.m_oLockObject)
      {
        DbCommand cmd = null;
        DbConnection connection = null;

        //set the default we want to return
        TwoStepCompanyMarkupTypes returnType = TwoStepCompanyMarkupTypes.Different;

        // The finally block runs on both the return and any exception, so the command and
        // connection are disposed either way; the null checks cover a failure before either one
        // was created.
        try
        {
          connection = GetDBConnection();
          string sqlStatement = "SELECT MarkupType FROM TwoStepCompany WHERE CompanyID = " +
            ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, companyID);
          cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlStatement, connection);

          // Have to manually do this instead of using 
          // Convert.ToInt32, because the output might be Null or a DBNull
          // and causes issues in such cases:
          Object scalarObj = cmd.ExecuteScalar();
          if (scalarObj != null && scalarObj != System.DBNull.Value)
          {
            // A stored value of 0 is cast to the enum member whose value is 0, so only a missing
            // row or a NULL leaves the default Different in place.
            returnType = (TwoStepCompanyMarkupTypes)Convert.ToInt32(scalarObj);
          }

          return returnType;
        }
        finally
        {
          if (cmd != null)
          {
            cmd.Dispose();
          }
          if (connection != null)
          {
            // The connection is disposed directly here rather than passed to CloseDBConnection as
            // in GetCompany and GetCompanyList.
            connection.Dispose();
          }
        }
      }
    }


    #endregion

  }
}
