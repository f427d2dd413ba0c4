using System;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using System.Web.UI.HtmlControls;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL: ARemoteDataAccessSQL
    {
       
        public QuoteLimitedInfoList GetQuoteChildren(Guid QuoteID)
        {
            QuoteLimitedInfoList list = new QuoteLimitedInfoList();

            using (SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
            {
                conn.Open();
                using (SqlCommand cmdGetLines = new SqlCommand("Select QuoteID, QuoteName, ProjectName, status, quotelocation, quotenumber, errorstatus, readonly, IsInvoiced, Quotes.ChildType, ManufacturingStatus, " +
                    "PONumber, CreationDate, QuoteType, TotalDealerPrice, TotalTwoStepPrice, TotalCustomerPrice, " +
                    "haschildquotes = (SELECT MAX(1) FROM QuotesToQuotes WHERE QuotesToQuotes.ParentQuoteID = Quotes.QuoteID) " +
                    "from quotes inner join quotestoquotes on quotes.quoteid=quotestoquotes.childquoteid where quotestoquotes.parentquoteid = @ParentQuoteID order by quotenumber", conn))
                {
                    SqlParameter parameter = new SqlParameter("@ParentQuoteID", SqlDbType.UniqueIdentifier);
                    parameter.Value = QuoteID;
                    cmdGetLines.Parameters.Add(parameter);
                    cmdGetLines.CommandType = CommandType.Text;
                    cmdGetLines.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader drd = cmdGetLines.ExecuteReader())
                    {
                        while (drd.Read())
                        {
                            QuoteLimitedInfo a_oQuote = new QuoteLimitedInfo();
                            a_oQuote.Status = CommonLibrary.Quotation.QuoteStatus.NotSet;
                            a_oQuote.QuoteID = ((Guid)drd["QuoteID"]);

                            if(drd["QuoteName"] != System.DBNull.Value)
                            {
                                a_oQuote.QuoteName = ((string)drd["QuoteName"]);
                            }

                            if(drd["ProjectName"] != System.DBNull.Value)
                            {
                                a_oQuote.ProjectName = ((string)drd["ProjectName"]);
                            }

                            if(drd["QuoteNumber"] != System.DBNull.Value)
                            {
                                a_oQuote.QuoteNumber = ((string)drd["QuoteNumber"]);
                            }

                            if (drd["ErrorStatus"] != System.DBNull.Value)
                            {
                                a_oQuote.QuoteError = (CommonLibrary.Quotation.QuoteErrors)((short)(Convert.ToInt16(drd["ErrorStatus"])));
                            }

                            if(drd["ReadOnly"] != System.DBNull.Value)
                            {
                                a_oQuote.ReadOnly = Convert.ToBoolean((int)drd["ReadOnly"]);
                            }

                            a_oQuote.Status = (CommonLibrary.Quotation.QuoteStatus)drd["Status"];

                            a_oQuote.Location = (CommonLibrary.Quotation.QuoteLocations)drd["QuoteLocation"];

                            if(drd["ChildType"] != System.DBNull.Value)
                            {
                                a_oQuote.ChildType = (CommonLibrary.Quotation.ChildQuoteTypes)(Convert.ToInt32(drd["ChildType"]));
                            }

                            if (drd["IsInvoiced"] != System.DBNull.Value)
                            {
                                a_oQuote.Invoiced = Convert.ToBoolean(drd["IsInvoiced"]);
                            }

                            if(drd["HasChildQuotes"] != System.DBNull.Value)
                            {
                                a_oQuote.HasChildQuotes = Convert.ToBoolean(drd["HasChildQuotes"]);
                            }

                            if(drd["ManufacturingStatus"] != System.DBNull.Value)
                            {
                                a_oQuote.ManufacturingStatus = (CommonLibrary.Scheduling.ScheduledStatus)(Convert.ToInt32(drd["ManufacturingStatus"]));
                            }

                            if (drd["PONumber"] != System.DBNull.Value)
                            {
                                a_oQuote.PONumber = (string)drd["PONumber"];
                            }

                            if (drd["CreationDate"] != System.DBNull.Value)
                            {
                                a_oQuote.CreationDate = Convert.ToDateTime(drd["CreationDate"]);
                            }

                            if(drd["QuoteType"] != System.DBNull.Value)
                            {
                                a_oQuote.QuoteType = (CommonLibrary.Quotation.QuoteTypes)(Convert.ToInt32(drd["QuoteType"]));
                            }

                            if(drd["TotalDealerPrice"] != System.DBNull.Value)
                            {
                                a_oQuote.TotalDealerPrice = Convert.ToDouble(drd["TotalDealerPrice"]);
                            }

                            if(drd["TotalTwoStepPrice"] != System.DBNull.Value)
                            {
                                a_oQuote.TotalTwoStepPrice = Convert.ToDouble(drd["TotalTwoStepPrice"]);
                            }

                            if(drd["TotalCustomerPrice"] != System.DBNull.Value)
                            {
                                a_oQuote.TotalCustomerPrice = Convert.ToDouble(drd["TotalCustomerPrice"]);
                            }

                            if(a_oQuote.HasChildQuotes)
                            {
                                a_oQuote.Children = GetQuoteChildren(a_oQuote.QuoteID);
                            }

                            list.Add(a_oQuote);
                        }
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// Loads a fax queue entry. The fax bits are only read when
        /// IncludeFaxData is set, so that they need not be held in memory
        /// or sent over the network when they are not needed.
        /// </summary>
        public FaxQueueData GetFaxQueue_NoBits(Guid ID, bool IncludeFaxData)
        {
            FaxQueueData data = new FaxQueueData();
            
            StringBuilder query = new StringBuilder();
            query.Append("SELECT ID,ParentID,ParentIDType,");
            if (IncludeFaxData)
            {
                query.Append("FaxData,");
            }
            query.Append("FaxDataType,FaxSource,FaxStatus,QueueDate,SentDate,ErrorMessage,SubmitterUserID,IntegrationID,FaxNumber,EmailAddress,TryCount,Locked,Header,FileName,EmailAddressFrom,FaxNumberFrom,HoldDate FROM FaxQueue WHERE ID='");
            
            query.Append(ID.ToString());
            query.Append("'");

            using (SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
            {
                conn.Open();
                using(SqlCommand cmd = new SqlCommand(query.ToString(), conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using(SqlDataReader results = cmd.ExecuteReader())
                    {
                        while (results.Read())
                        {
                            if (IncludeFaxData)
                            {
                                data.FaxData = CommonLibrary.Zip.UnZipDataByte((byte[])results["FaxData"]);
                            }
                            data.ID = ((Guid)results["ID"]);
                            if (results["ParentID"] != System.DBNull.Value)
                            {
                                data.ParentID = ((Guid)results["ParentID"]);
                            }
                            if (results["ParentIDType"] != System.DBNull.Value)
                            {
                                data.FaxDataParentIDType = ((CommonLibrary.FaxDataParentIDTypes)results["ParentIDType"]);
                            }
                            data.FaxDataType = ((CommonLibrary.FaxDataTypes)results["FaxDataType"]);
                            data.FaxDataSource = ((CommonLibrary.FaxDataSources)results["FaxSource"]);
                            data.FaxStatus = ((CommonLibrary.FaxStatuses)results["FaxStatus"]);
                            data.QueueDate = ((System.DateTime)results["QueueDate"]);
                            data.SubmitterUserID = ((Guid)results["SubmitterUserID"]);
                            data.TryCount = ((int)results["TryCount"]);
                            if (results["Header"] != System.DBNull.Value)
                            {
                                data.Header = ((string)results["Header"]);
                            }
                            if (results["SentDate"] != System.DBNull.Value)
                            {
                                data.SentDate = ((DateTime)results["SentDate"]);
                            }
                            if (results["ErrorMessage"] != System.DBNull.Value)
                            {
                                data.ErrorMessage = ((string)results["ErrorMessage"]);
                            }
                            if (results["IntegrationID"] != System.DBNull.Value)
                            {
                                data.IntegrationID = Convert.ToString(results["IntegrationID"]);
                            }
                            if (results["FaxNumber"] != System.DBNull.Value)
                            {
                                data.FaxNumber = ((string)results["FaxNumber"]);
                            }
                            if (results["EmailAddress"] != System.DBNull.Value)
                            {
                                data.Email = ((string)results["EmailAddress"]);
                            }
                            if (results["EmailAddressFrom"] != System.DBNull.Value)
                            {
                                data.EmailAddressFrom = ((string)results["EmailAddressFrom"]);
                            }
                            if (results["FaxNumberFrom"] != System.DBNull.Value)
                            {
                                data.FaxNumberFrom = ((string)results["FaxNumberFrom"]);
                            }

                        }
                    }
                }

                data.FaxQueueSecondaryList = GetFaxQueueSecondary(data.ID, conn);
            }

            return data;
        }
        public FaxQueueDataList GetPendingOutBoundFaxes(Guid ParentID, FaxStatuses status)
        {
            FaxQueueDataList list = new FaxQueueDataList();

            string theQuery;

            if (ParentID != System.Guid.Empty)
            {
                theQuery = "Select ID, ParentID, ParentIDType, FaxDataType, FaxSource, FaxStatus, QueueDate, SentDate, ErrorMessage, SubmitterUserID, IntegrationID, FaxNumber, EmailAddress, TryCount, Locked, header, FaxNumberFrom, EmailAddressFrom from FaxQueue where ParentID = '" + ParentID.ToString() + "' and FaxSource = " + Convert.ToInt32(FaxDataSources.Outbound).ToString() + " and FaxStatus = " + Convert.ToInt32(status).ToString();
            }
            else
            {
                theQuery = "Select ID, ParentID, ParentIDType, FaxDataType, FaxSource, FaxStatus, QueueDate, SentDate, ErrorMessage, SubmitterUserID, IntegrationID, FaxNumber, EmailAddress, TryCount, Locked, header, FaxNumberFrom, EmailAddressFrom from FaxQueue where FaxSource = " + Convert.ToInt32(FaxDataSources.Outbound).ToString() + " and FaxStatus = " + Convert.ToInt32(status).ToString();
            }

            using (SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(theQuery, conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader results = cmd.ExecuteReader())
                    {
                        while (results.Read())
                        {
                            FaxQueueData faxData = new FaxQueueData();
                            faxData.ID = ((Guid)results["ID"]);
                            if (results["ParentID"] != System.DBNull.Value)
                            {
                                faxData.ParentID = ((Guid)results["ParentID"]);
                            }
                            if (results["ParentIDType"] != System.DBNull.Value)
                            {
                                faxData.FaxDataParentIDType = ((CommonLibrary.FaxDataParentIDTypes)results["ParentIDType"]);
                            }
                            faxData.FaxDataType = ((CommonLibrary.FaxDataTypes)results["FaxDataType"]);
                            faxData.FaxDataSource = ((CommonLibrary.FaxDataSources)results["FaxSource"]);
                            faxData.FaxStatus = ((CommonLibrary.FaxStatuses)results["FaxStatus"]);
                            faxData.QueueDate = ((System.DateTime)results["QueueDate"]);
                            faxData.SubmitterUserID = ((Guid)results["SubmitterUserID"]);
                            faxData.TryCount = ((int)results["TryCount"]);
                            if (results["Header"] != System.DBNull.Value)
                            {
                                faxData.Header = ((string)results["Header"]);
                            }
                            if (results["SentDate"] != System.DBNull.Value)
                            {
                                faxData.SentDate = ((DateTime)results["SentDate"]);
                            }
                            if (results["ErrorMessage"] != System.DBNull.Value)
                            {
                                faxData.ErrorMessage = ((string)results["ErrorMessage"]);
                            }
                            if (results["IntegrationID"] != System.DBNull.Value)
                            {
                                faxData.IntegrationID = Convert.ToString(results["IntegrationID"]);
                            }
                            if (results["FaxNumber"] != System.DBNull.Value)
                            {
                                faxData.FaxNumber = ((string)results["FaxNumber"]);
                            }
                            if (results["EmailAddress"] != System.DBNull.Value)
                            {
                                faxData.Email = ((string)results["EmailAddress"]);
                            }
                            if (results["FaxNumberFrom"] != System.DBNull.Value)
                            {
                                faxData.FaxNumberFrom = (string)results["FaxNumberFrom"];
                            }
                            if (results["EmailAddressFrom"] != System.DBNull.Value)
                            {
                                faxData.EmailAddressFrom = (string)results["EmailAddressFrom"];
                            }

                            list.Add(faxData);
                        }
                    }


                    foreach (FaxQueueData faxData in list)
                    {
                        faxData.FaxQueueSecondaryList = GetFaxQueueSecondary(faxData.ID, conn);
                    }
                }
            }

            return list;
        }

        // The caller passes the FROM, WHERE and ORDER BY part of the statement
        // as a string, to avoid one function per search condition.
        //
        // Because of this, a SQL injection that is not possible in other
        // parts of the DataAccess Layer becomes possible!
        public QuoteLimitedInfoList GetQuoteQueueQuickInfo(int MaxCount, string FromWhereOrder)
        {
            QuoteLimitedInfoList a_oList = new QuoteLimitedInfoList();

            string front;

            if(MaxCount < 0)
            {
                front = "SELECT ";
            }
            else
            {
                front = "SELECT TOP " + MaxCount.ToString();
            }

            string fields = " Quotes.QuoteID, Quotes.QuoteName, Quotes.ProjectName, Quotes.status, Quotes.quotelocation, Quotes.quotenumber, Quotes.errorstatus, Quotes.FlagStatus, Quotes.readonly, Quotes.HasNoManufacturerLines, Quotes.HasLinesThatHaveNotBeenOrdered, Quotes.IsInvoiced, Quotes.ChildType, Quotes.EarliestLRD, Quotes.AllLinesPastLRD, Quotes.ManufacturingStatus, Quotes.PONumber, Quotes.CreationDate, Quotes.QuoteType, Quotes.TotalDealerPrice, Quotes.TotalTwoStepPrice, Quotes.TotalCustomerPrice, ";

            fields += "HasChildQuotes = (SELECT MAX(1) FROM QuotesToQuotes WHERE QuotesToQuotes.ParentQuoteID = Quotes.QuoteID) ";

            fields += ", Quotes.Opportunity ";

            using (SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
            {
                conn.Open();
                SqlCommand cmdGetList = new SqlCommand(front + fields + FromWhereOrder, conn);

                using (SqlDataReader a_oReader = cmdGetList.ExecuteReader())
                {
                    while (a_oReader.Read())
                    {
                        QuoteLimitedInfo a_oQuote = new QuoteLimitedInfo();
                        a_oQuote.QuoteID = (Guid)a_oReader["QuoteID"];
                        a_oQuote.Status = (CommonLibrary.Quotation.QuoteStatus)a_oReader["Status"];
                        a_oQuote.Location = (CommonLibrary.Quotation.QuoteLocations)a_oReader["QuoteLocation"];

                        if (a_oReader["QuoteName"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteName = (string)a_oReader["QuoteName"];
                        }

                        if (a_oReader["ProjectName"] != System.DBNull.Value)
                        {
                            a_oQuote.ProjectName = (string)a_oReader["ProjectName"];
                        }

                        if (a_oReader["QuoteNumber"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteNumber = (string)a_oReader["QuoteNumber"];
                        }

                        if (a_oReader["ErrorStatus"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteError = (CommonLibrary.Quotation.QuoteErrors)((short)(Convert.ToInt16(a_oReader["ErrorStatus"])));
                        }

                        if (a_oReader["FlagStatus"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteFlag = (CommonLibrary.Quotation.QuoteFlags)(Convert.ToInt32(a_oReader["FlagStatus"]));
                        }

                        if (a_oReader["ReadOnly"] != System.DBNull.Value)
                        {
                            a_oQuote.ReadOnly = Convert.ToBoolean((int)a_oReader["ReadOnly"]);
                        }

                        if (a_oReader["HasLinesThatHaveNotBeenOrdered"] != System.DBNull.Value)
                        {
                            a_oQuote.HasLinesThatHaveNotBeenOrdered = Convert.ToBoolean(a_oReader["HasLinesThatHaveNotBeenOrdered"]);
                        }

                        if (a_oReader["HasNoManufacturerLines"] != System.DBNull.Value)
                        {
                            a_oQuote.HasNoManufacturerLines = Convert.ToBoolean(a_oReader["HasNoManufacturerLines"]);
                        }

                        if (a_oReader["ChildType"] != System.DBNull.Value)
                        {
                            a_oQuote.ChildType = (CommonLibrary.Quotation.ChildQuoteTypes)(Convert.ToInt32(a_oReader["ChildType"]));
                        }

                        if (a_oReader["IsInvoiced"] != System.DBNull.Value)
                        {
                            a_oQuote.Invoiced = Convert.ToBoolean(Convert.ToInt32(a_oReader["IsInvoiced"]));
                        }

                        if (a_oReader["EarliestLRD"] != System.DBNull.Value)
                        {
                            a_oQuote.EarliestLRD = Convert.ToDateTime(a_oReader["EarliestLRD"]);
                        }

                        if (a_oReader["AllLinesPastLRD"] != System.DBNull.Value)
                        {
                            a_oQuote.AllLinesPastLRD = Convert.ToBoolean(a_oReader["AllLinesPastLRD"]);
                        }

                        if (a_oReader["HasChildQuotes"] != System.DBNull.Value)
                        {
                            a_oQuote.HasChildQuotes = Convert.ToBoolean(a_oReader["HasChildQuotes"]);
                        }

                        if (a_oReader["ManufacturingStatus"] != System.DBNull.Value)
                        {
                            a_oQuote.ManufacturingStatus = (CommonLibrary.Scheduling.ScheduledStatus)(Convert.ToInt32(a_oReader["ManufacturingStatus"]));
                        }

                        if (a_oReader["PONumber"] != System.DBNull.Value)
                        {
                            a_oQuote.PONumber = (string)a_oReader["PONumber"];
                        }

                        if (a_oReader["CreationDate"] != System.DBNull.Value)
                        {
                            a_oQuote.CreationDate = Convert.ToDateTime(a_oReader["CreationDate"]);
                        }

                        if (a_oReader["QuoteType"] != System.DBNull.Value)
                        {
                            a_oQuote.QuoteType = (CommonLibrary.Quotation.QuoteTypes)(Convert.ToInt32(a_oReader["QuoteType"]));
                        }

                        if (a_oReader["TotalDealerPrice"] != System.DBNull.Value)
                        {
                            a_oQuote.TotalDealerPrice = Convert.ToDouble(a_oReader["TotalDealerPrice"]);
                        }

                        if (a_oReader["TotalTwoStepPrice"] != System.DBNull.Value)
                        {
                            a_oQuote.TotalTwoStepPrice = Convert.ToDouble(a_oReader["TotalTwoStepPrice"]);
                        }

                        if (a_oReader["TotalCustomerPrice"] != System.DBNull.Value)
                        {
                            a_oQuote.TotalCustomerPrice = Convert.ToDouble(a_oReader["TotalCustomerPrice"]);
                        }

                        if (a_oReader["Opportunity"] != System.DBNull.Value)
                        {
                            a_oQuote.OpportunityID = (string)a_oReader["Opportunity"];
                        }

                        a_oList.Add(a_oQuote);
                    }
                }
            }

            return a_oList;
        }

        public QuoteLimitedInfo GetQuoteQuickInfo(Guid QuoteID, bool AddQuoteChildren)
        {
            QuoteLimitedInfo a_oProject = new QuoteLimitedInfo();
            bool hasSomethingFound = false;

            lock(m_oLockObject)
            {
                using(SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
                {
                    conn.Open();
                    using (SqlCommand cmdGetList = new SqlCommand("Select QuoteID, QuoteName, ProjectName, status, quotelocation, quotenumber, errorstatus, readonly, ManufacturingStatus, " +
                        "PONumber, CreationDate, QuoteType, TotalDealerPrice, TotalTwoStepPrice, TotalCustomerPrice, " +
                        "Opportunity, " +
                        "haschildquotes = (SELECT MAX(1) FROM QuotesToQuotes WHERE QuotesToQuotes.ParentQuoteID = Quotes.QuoteID) " +
                        "from Quotes where QuoteID = '" + QuoteID.ToString() + "' order by ProjectName", conn))
                    {
                        cmdGetList.CommandTimeout = CommandTimeOut;
                        cmdGetList.CommandType = CommandType.Text;
                        a_oProject.Status = CommonLibrary.Quotation.QuoteStatus.NotSet;
                        using (SqlDataReader a_oReader = cmdGetList.ExecuteReader())
                        {

                            while (a_oReader.Read())
                            {
                                hasSomethingFound = true;

                                a_oProject.QuoteID = ((Guid)a_oReader["QuoteID"]);

                                if (a_oReader["QuoteName"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteName = ((string)a_oReader["QuoteName"]);
                                }

                                if (a_oReader["ProjectName"] != System.DBNull.Value)
                                {
                                    a_oProject.ProjectName = ((string)a_oReader["ProjectName"]);
                                }

                                if (a_oReader["QuoteNumber"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteNumber = ((string)a_oReader["QuoteNumber"]);
                                }

                                if (a_oReader["ErrorStatus"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteError = (CommonLibrary.Quotation.QuoteErrors)((short)(Convert.ToInt16(a_oReader["ErrorStatus"])));
                                }

                                if (a_oReader["ReadOnly"] != System.DBNull.Value)
                                {
                                    a_oProject.ReadOnly = Convert.ToBoolean((int)a_oReader["ReadOnly"]);
                                }

                                a_oProject.Status = ((CommonLibrary.Quotation.QuoteStatus)a_oReader["Status"]);

                                a_oProject.Location = ((CommonLibrary.Quotation.QuoteLocations)a_oReader["QuoteLocation"]);

                                if (a_oReader["HasChildQuotes"] != System.DBNull.Value)
                                {
                                    a_oProject.HasChildQuotes = Convert.ToBoolean(a_oReader["HasChildQuotes"]);
                                }

                                if (a_oReader["ManufacturingStatus"] != System.DBNull.Value)
                                {
                                    a_oProject.ManufacturingStatus = (CommonLibrary.Scheduling.ScheduledStatus)(Convert.ToInt32(a_oReader["ManufacturingStatus"]));
                                }

                                if(a_oReader["PONumber"] != System.DBNull.Value)
                                {
                                    a_oProject.PONumber = ((string)a_oReader["PONumber"]);
                                }

                                if (a_oReader["CreationDate"] != System.DBNull.Value)
                                {
                                    a_oProject.CreationDate = Convert.ToDateTime(a_oReader["CreationDate"]);
                                }

                                if(a_oReader["QuoteType"] != System.DBNull.Value)
                                {
                                    a_oProject.QuoteType = (CommonLibrary.Quotation.QuoteTypes)(Convert.ToInt32(a_oReader["QuoteType"]));
                                }

                                if(a_oReader["TotalDealerPrice"] != System.DBNull.Value)
                                {
                                    a_oProject.TotalDealerPrice = Convert.ToDouble(a_oReader["TotalDealerPrice"]);
                                }

                                if(a_oReader["TotalTwoStepPrice"] != System.DBNull.Value)
                                {
                                    a_oProject.TotalTwoStepPrice = Convert.ToDouble(a_oReader["TotalTwoStepPrice"]);
                                }

                                if(a_oReader["TotalCustomerPrice"] != System.DBNull.Value)
                                {
                                    a_oProject.TotalCustomerPrice = Convert.ToDouble(a_oReader["TotalCustomerPrice"]);
                                }

                                if(a_oReader["Opportunity"] != System.DBNull.Value)
                                {
                                    a_oProject.OpportunityID = (string)a_oReader["Opportunity"];
                                }
                            }
                        }
                    }
                }
            }

            if(hasSomethingFound && AddQuoteChildren && a_oProject.HasChildQuotes)
            {
                a_oProject.Children = GetQuoteChildren(QuoteID);
            }

            return a_oProject;
        }

        /// <summary>
		/// Returns all projects you own and can pick up and edit
		/// </summary>
		/// <returns>QuoteList of the matching quotes</returns>
		public CommonLibrary.Quotation.QuoteList GetLicenseSpecificQuotesForCharge(bool useLicenseFiltering, int licenseID, Guid? clientID, string chargeName)
		{
			CommonLibrary.Quotation.QuoteList quotes = new CommonLibrary.Quotation.QuoteList();

			if(!DetermineIfQueuedSearchIsLicensed())
			{
				return quotes;
			}

				using(SqlConnection conn = new SqlConnection(m_sDatabaseConnection))
				{
					conn.Open();
					SqlCommand cmdGetQuote;

					bool allowChargeView = DetermineIfChargeChangeIsAuthorized(clientID);

					if(allowChargeView)
					{
						cmdGetQuote = new SqlCommand(SQLCommandStrings.GetAdminQuotesToOutput, conn);
					}
					else
					{
						cmdGetQuote = new SqlCommand(SQLCommandStrings.GetQuotesToOutput, conn);
						SqlParameter ClientIDParam = cmdGetQuote.Parameters.Add ("@ClientID", SqlDbType.UniqueIdentifier);
						ClientIDParam.Value = clientID;

                        var chargeID = Guid.Empty;
                        
						if(chargeName != null && chargeName.Contains(","))
						{
							var chargeIDs = chargeName.Split(',');

                            if(chargeIDs.Length > 0 && Guid.TryParse(chargeIDs[1], out chargeID))
							{
								SqlParameter ChargeIDParam = cmdGetQuote.Parameters.Add("@ChargeID", SqlDbType.UniqueIdentifier);
								ChargeIDParam.Value = chargeID;
							}
							else
							{
								SqlParameter LicenseIDParam = cmdGetQuote.Parameters.Add("@LicenseID", SqlDbType.Int);
								LicenseIDParam.Value = licenseID;

								SqlParameter useLicenseFilteringParam = cmdGetQuote.Parameters.Add("@UseLicenseFiltering", SqlDbType.Bit);
								useLicenseFilteringParam.Value = useLicenseFiltering;

								SqlParameter chargeNameParam = cmdGetQuote.Parameters.Add("@ChargeName", SqlDbType.NVarChar);
								chargeNameParam.Value = chargeName;
							}
						}
						else
						{
							SqlParameter LicenseIDParam = cmdGetQuote.Parameters.Add("@LicenseID", SqlDbType.Int);
							LicenseIDParam.Value = licenseID;

							SqlParameter useLicenseFilteringParam = cmdGetQuote.Parameters.Add("@UseLicenseFiltering", SqlDbType.Bit);
							useLicenseFilteringParam.Value = useLicenseFiltering;

							SqlParameter chargeNameParam = cmdGetQuote.Parameters.Add("@ChargeName", SqlDbType.NVarChar);
							chargeNameParam.Value = chargeName;
						}
					}

					cmdGetQuote.CommandTimeout = CommandTimeOut;
					cmdGetQuote.CommandType = CommandType.StoredProcedure;
					SqlDataReader reader = cmdGetQuote.ExecuteReader();

					while(reader.Read())
					{
						CommonLibrary.Quotation.Quote quote = new CommonLibrary.Quotation.Quote();

						if(!(reader["QuoteID"] is DBNull))
						{
							quote.QuoteID = Guid.Parse(reader["QuoteID"].ToString());

							if(!(reader["ChargeID"] is DBNull))
							{
								quote.ChargeID = Guid.Parse(reader["ChargeID"].ToString());
							}

							if(!(reader["ClientID"] is DBNull))
							{
								quote.CustomerID = Guid.Parse(reader["ClientID"].ToString());
							}

							if(!(reader["ProjectName"] is DBNull))
							{
								quote.ProjectName = reader["ProjectName"].ToString();
							}

							if(!(reader["QuoteName"] is DBNull))
							{
								quote.QuoteName = reader["QuoteName"].ToString();
							}
							else
							{
								quote.QuoteName = "untitled";
							}

                            if(reader["Code"] != DBNull.Value)
                            {
                                quote.SiteCode = reader["Code"] as string;
                            }

                            if (reader["Field1"] != DBNull.Value)
                            {
                                quote.Field1 = reader["Field1"] as string;
                            }

                            if (reader["Field2"] != DBNull.Value)
                            {
                                quote.Field2 = reader["Field2"] as string;
                            }

                            if (reader["Field3"] != DBNull.Value)
                            {
                                quote.Field3 = reader["Field3"] as string;
                            }

							var quoteLocation = (CommonLibrary.Quotation.QuoteLocations)Enum.Parse(typeof(CommonLibrary.Quotation.QuoteLocations), reader["QuoteLocation"].ToString());
							var quoteStatus = (CommonLibrary.Quotation.QuoteStatus)Enum.Parse(typeof(CommonLibrary.Quotation.QuoteStatus), reader["Status"].ToString());
							if(quoteLocation == CommonLibrary.Quotation.QuoteLocations.Server)
							{
								if(quoteStatus == CommonLibrary.Quotation.QuoteStatus.Open)
								{
									quote.IsEditable = true;
								}
								else
								{
									quote.IsEditable = false;
								}
							}
							else if(quoteStatus == CommonLibrary.Quotation.QuoteStatus.Released)
							{
									quote.IsEditable = false;
							}
							else
							{
								quote.IsEditable = true;
							}
						}

						quotes.Add(quote);
					}

					reader.Close();
                    System.Diagnostics.Debug.Print(System.DateTime.Now.Ticks.ToString());
                }

			return quotes;
		}


		private bool DetermineIfFieldExistsInReader(SqlDataReader reader, string fieldToCheckFor)
		{
			for(int i = 0; i < reader.FieldCount; i++)
			{
				if(reader.GetName(i) == fieldToCheckFor)
				{
					return true;
				}
			}

			return false;
		}
    }
}
