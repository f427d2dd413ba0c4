/*
 * Saves and reads a quotation's attachments and signatures, its discounts and project details, and
 * the system-wide workflow statuses and groups, all against SQL Server. Saving attachments runs
 * one upsert batch per attachment on the caller's connection and transaction, rewrites the
 * signatures of report attachments, and then hands the list of saved attachment IDs to a deleting
 * stored procedure for the quote. Loading attachments reads the rows, fetching attachment bytes
 * only when the caller's hash list asks for them, and reads signatures in a second pass once the
 * first reader is closed. The public workflow methods run inside the retry helper m_oRetry, and
 * the two save methods replace all rows: they delete, insert through a data adapter, and then call
 * UpdateUserLastUpdateDateAllUsers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Linq;
using System.Data.SqlTypes;

#region "Utility imports"
using ZALDETIA;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia;


using System.Net.Http;
using Newtonsoft.Json;
using System.Text;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.IO.Compression;
#endregion //"Utility imports"

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{

		#region Methods - Quote
    /// <summary>
    /// Writes every attachment in oQD.QuoteAttachments on the caller's connection and transaction
    /// and stores each row's QuoteAttachmentID back on the attachment; nothing is committed here,
    /// so the caller decides on commit or rollback.
    /// </summary>
    public void SaveQuoteAttachments(clsQuotation oQD, SqlConnection pplusConn, SqlTransaction trans)
    {
      // Collects each saved QuoteAttachmentID followed by a comma, for example "5,9,", and the
      // trailing comma is trimmed after the loop.
      string sAttachmentIDs = string.Empty;

      // Upsert batch keyed on AttachmentID alone: an existing row is updated, and AttachmentData
      // is overwritten only when @Data is not NULL; otherwise a new row is inserted. The batch
      // then looks up the row's QuoteAttachmentID. For AttachmentType 2 it creates or updates the
      // matching SignedDocuments row and leaves that row's ID in @SignedDocumentID; for any other
      // type @SignedDocumentID stays NULL because the first statement clears it. The last SELECT
      // returns the QuoteAttachmentID.
      string sql = @"SET @SignedDocumentID = NULL; --RTN 12/15 TQ-125
	IF @CreatedDate IS NULL SET @CreatedDate=GetDate();  --*HLW 10/09/14 WPL032267 Default CreatedDate to GetDate()

	--*DPK+1 10/09/13 WPL29119 Remove QuoteID from where clause to improve performance
	IF EXISTS (SELECT 1 FROM QuoteAttachments WHERE AttachmentID = @AttachmentID)	
	BEGIN
	
		IF (@Data IS NOT NULL)
		BEGIN
			
		
			UPDATE QuoteAttachments
			SET QuoteID = @QuoteID,
				LineItemMasterID = @LineItemMasterID,
				AttachmentData = @Data,			
				AttachmentCreatedDate = @CreatedDate,
				AttachmentFilename = @FileName,
				AttachmentHashCode = @Hashcode,
				AttachmentDescription = @Description,
				ShowInReports = @ShowInReports,
				Thumbnail = @Thumbnail,
				AttachmentType = @AttachmentType,
				AttachmentSource = @AttachmentSource,
				LineID = @LineID,
				AttachmentNumber = @AttachmentNumber,
				AccessScope = @AccessScope --*GMV++ 01/10/18 WEB-1448
			--*DPK+1 10/09/13 WPL29119 Remove QuoteID from where clause to improve performance
			WHERE AttachmentID = @AttachmentID
				
		END	
		ELSE
		BEGIN
		
			UPDATE QuoteAttachments
			SET QuoteID = @QuoteID,
				LineItemMasterID = @LineItemMasterID,				
				AttachmentCreatedDate = @CreatedDate,
				AttachmentFilename = @FileName,
				AttachmentHashCode = @Hashcode,
				AttachmentDescription = @Description,
				ShowInReports = @ShowInReports,
				Thumbnail = @Thumbnail,
				AttachmentType = @AttachmentType,
				AttachmentSource = @AttachmentSource,
				LineID = @LineID,
				AttachmentNumber = @AttachmentNumber,
				AccessScope = @AccessScope --*GMV++ 01/10/18 WEB-1448	
			--*DPK+1 10/09/13 WPL29119 Remove QuoteID from where clause to improve performance
			WHERE AttachmentID = @AttachmentID
		
		END
			
	END
	ELSE
	BEGIN
		--*GMV+parameter 01/10/18 WEB-1448 Include InternalOnly in insert
		INSERT INTO QuoteAttachments
		(QuoteID, LineItemMasterID, AttachmentData, AttachmentCreatedDate, AttachmentFilename, AttachmentHashcode, AttachmentDescription, ShowInReports, Thumbnail, AttachmentID, AttachmentType, AttachmentSource, LineID, AttachmentNumber, AccessScope)
		VALUES (@QuoteID, @LineItemMasterID, @Data, @CreatedDate, @Filename, @Hashcode, @Description, @ShowInReports, @Thumbnail, @AttachmentID, @AttachmentType, @AttachmentSource, @LineID, @AttachmentNumber, @AccessScope)
	
	END
		
	--RTN+3 12/15 TQ-125 calculate higher up
	DECLARE @QuoteAttachmentID INT;    
	SELECT @QuoteAttachmentID = QuoteAttachmentID FROM QuoteAttachments  --*DPK+1 10/09/13 WPL29119 Remove QuoteID from where clause to improve performance
	WHERE AttachmentID = @AttachmentID			
		
	--RTN 12/15 TQ-125 save signed document row for an attachment that is a report
	IF @AttachmentType = 2
	BEGIN	
	  SELECT @SignedDocumentID = SignedDocumentID 
	  FROM SignedDocuments 
	  WHERE QuoteID = @QuoteID AND QuoteAttachmentID = @QuoteAttachmentID	  
	  
	  IF @SignedDocumentID IS NULL
	  BEGIN
	    INSERT SignedDocuments (QuoteID, UserID, SignatureTime, DocumentDataComp, ReportID, QuoteAttachmentID)
	    VALUES (@QuoteID, @UserID, @CreatedDate, NULL, @ReportID, @QuoteAttachmentID)
	    SET @SignedDocumentID = SCOPE_IDENTITY();
	  END
	  ELSE
	  BEGIN
	    UPDATE SignedDocuments
	    SET QuoteID = @QuoteID, UserID = @UserID, SignatureTime = @CreatedDate, DocumentDataComp = NULL, ReportID = @ReportID, QuoteAttachmentID = @QuoteAttachmentID
	    WHERE SignedDocumentID = @SignedDocumentID
	  END
	END	

    SELECT @QuoteAttachmentID as QuoteAttachmentID; --RTN 12/15 TQ-125 calculate higher up";

      // Each attachment gets a fresh command because its parameter values differ and it carries
      // its own output parameter, which is read after execution.
      foreach (QuoteAttachmentBase oAtt in oQD.QuoteAttachments)
      {
        SqlCommand cmd = new SqlCommand(sql, pplusConn, trans);
        cmd.CommandType = CommandType.Text;
        cmd.Parameters.AddWithValue("@AttachmentID", oAtt.AttachmentID);
        cmd.Parameters.AddWithValue("@QuoteID", oAtt.QuoteID); //Insert QuoteID instead of Quote.QuotationID

        // A LineItemMasterID of Guid.Empty means none and is written as NULL.
        if (oAtt.LineItemMasterID != Guid.Empty)
          cmd.Parameters.AddWithValue("@LineItemMasterID", oAtt.LineItemMasterID);
        else
          cmd.Parameters.AddWithValue("@LineItemMasterID", System.DBNull.Value);

        // A null or empty description becomes NULL, and the SQL type comes from GetVarCharType for
        // this connection string instead of being inferred from the value.
        if (String.IsNullOrEmpty(oAtt.Description))
          cmd.Parameters.Add(new SqlParameter("@Description", System.DBNull.Value) { SqlDbType = ParadigmPlus.DetermineI18NStatus.GetVarCharType(this.ConnectionString) });
        else
          cmd.Parameters.Add(new SqlParameter("@Description", oAtt.Description) { SqlDbType = ParadigmPlus.DetermineI18NStatus.GetVarCharType(this.ConnectionString) });

        // Bytes are sent only when the attachment is Dirty and has data. Otherwise @Data is NULL,
        // so the update branch keeps the stored AttachmentData, and a new row is inserted with
        // NULL data.
        if (true == oAtt.Dirty && null != oAtt.AttachmentData)
          cmd.Parameters.Add(new SqlParameter("@Data", SqlDbType.Image) { Value = oAtt.AttachmentData });
        else
        {
          SqlParameter oSP = new SqlParameter("@Data", SqlDbType.Image);
          oSP.Value = System.DBNull.Value;
          cmd.Parameters.Add(oSP);
        }

        // DateTime.MinValue marks an unset date and is replaced by GetServerTime() before the
        // batch runs.
        if (oAtt.AttachmentCreatedDate == DateTime.MinValue)
          cmd.Parameters.AddWithValue("@CreatedDate", GetServerTime());
        else
          cmd.Parameters.AddWithValue("@CreatedDate", oAtt.AttachmentCreatedDate);

        cmd.Parameters.Add(new SqlParameter("@FileName", oAtt.AttachmentFileName) { SqlDbType = ParadigmPlus.DetermineI18NStatus.GetVarCharType(this.ConnectionString) });

        cmd.Parameters.AddWithValue("@Hashcode", oAtt.AttachmentHashCode);
        cmd.Parameters.AddWithValue("@ShowInReports", oAtt.ShowInReports);
        // Enums go in as integers; the batch compares AttachmentType to 2 to decide whether a
        // signed document row is needed.
        cmd.Parameters.AddWithValue("@AttachmentType", Convert.ToInt32(oAtt.AttachmentType));
        cmd.Parameters.AddWithValue("@AttachmentSource", Convert.ToInt32(oAtt.AttachmentSource));

        if (oAtt.LineID != Guid.Empty)
          cmd.Parameters.AddWithValue("@LineID", oAtt.LineID);
        else
          cmd.Parameters.AddWithValue("@LineID", System.DBNull.Value);

        cmd.Parameters.AddWithValue("@AttachmentNumber", oAtt.AttachmentNumber);

        // The Image type is set explicitly even for NULL, so the parameter's type does not depend
        // on having a value.
        if (oAtt.Thumbnail != null)
          cmd.Parameters.Add(new SqlParameter("@Thumbnail", oAtt.Thumbnail) { SqlDbType = SqlDbType.Image });
        else
        {
          SqlParameter oSP = new SqlParameter("@Thumbnail", SqlDbType.Image);
          oSP.Value = System.DBNull.Value;
          cmd.Parameters.Add(oSP);
        }

        // UserID and ReportID are used only by the SignedDocuments insert or update, and
        // Guid.Empty becomes NULL.
        cmd.Parameters.AddWithValue("@UserID", (oAtt.UserID == Guid.Empty) ? (object)DBNull.Value : (object)oAtt.UserID);
        cmd.Parameters.AddWithValue("@ReportID", (oAtt.ReportID == Guid.Empty) ? (object)DBNull.Value : (object)oAtt.ReportID);
        // Its value is read only after the reader below is disposed, because SqlClient fills
        // output parameters once the reader is closed.
        SqlParameter pSignedDocumentID = cmd.Parameters.Add("@SignedDocumentID", SqlDbType.Int); //receive signed document id from sql server
        pSignedDocumentID.Direction = ParameterDirection.Output;

        cmd.Parameters.AddWithValue("@AccessScope", oAtt.AccessScope);

        // Reads the one row from the final SELECT; if no row comes back, QuoteAttachmentID keeps
        // its previous value.
        using (SqlDataReader oReader = cmd.ExecuteReader())
        {
          if (oReader.Read())
            oAtt.QuoteAttachmentID = Convert.ToInt32(oReader["QuoteAttachmentID"]);
        }
        sAttachmentIDs += oAtt.QuoteAttachmentID.ToString() + ",";

        //save the signatures for an attachment that's a report
        if (pSignedDocumentID.Value != System.DBNull.Value)
        {
          // A value here means the attachment is a report with a SignedDocuments row, and its
          // signatures are replaced outright: all existing rows are deleted and then the current
          // list is inserted.
          int iSignedDocumentId = Convert.ToInt32(pSignedDocumentID.Value);
          // One command serves the delete and every insert and is enlisted in the caller's
          // transaction, so all these writes share it.
          SqlCommand cmd2 = pplusConn.CreateCommand();
          cmd2.Transaction = trans;
          cmd2.CommandText = "DELETE FROM SignedDocumentsSignatures WHERE SignedDocumentID = @SignedDocumentID";
          cmd2.Parameters.AddWithValue("@SignedDocumentID", iSignedDocumentId);
          cmd2.ExecuteNonQuery();

          // With null or empty Signatures, the document is left with no signature rows after the
          // delete.
          if (oAtt.Signatures != null && oAtt.Signatures.Count > 0)
          {
            cmd2.CommandText = "INSERT SignedDocumentsSignatures (SignedDocumentID, SignatureType, Name, SignatureDate) VALUES (@SignedDocumentID, @SignatureType, @SignatureName, @SignatureDate)";

            foreach (SignedDocumentSignature oSig in oAtt.Signatures)
            {
              // Clearing first removes the delete's @SignedDocumentID, which would otherwise be
              // added a second time.
              cmd2.Parameters.Clear();
              cmd2.Parameters.AddWithValue("@SignedDocumentID", iSignedDocumentId);
              cmd2.Parameters.AddWithValue("@SignatureType", Convert.ToInt32(oSig.SignatureType));
              cmd2.Parameters.AddWithValue("@SignatureName", oSig.Name ?? String.Empty);
              // An unset date (DateTime.MinValue) is stored as NULL, and LoadQuoteAttachments maps
              // NULL back to MinValue.
              cmd2.Parameters.AddWithValue("@SignatureDate", oSig.SignatureDate == DateTime.MinValue ? DBNull.Value : (object)oSig.SignatureDate);
              cmd2.ExecuteNonQuery();
            }
          }
        }
      }

      // Drops the trailing comma, so "5,9," becomes "5,9"; with no attachments the string stays
      // empty.
      if (sAttachmentIDs.Length > 0)
        sAttachmentIDs = sAttachmentIDs.Substring(0, sAttachmentIDs.Length - 1);

      // Runs after all upserts, in the same transaction, with the quote's QuotationID and the
      // trimmed ID list.
      DeleteQuoteAttachments(oQD.QuotationID, pplusConn, sAttachmentIDs, trans);
    }

    /// <summary>
    /// Runs the DeleteQuoteAttachments stored procedure in the caller's transaction, passing the
    /// quote ID and the comma-separated QuoteAttachmentIDs built by SaveQuoteAttachments.
    /// </summary>
    private void DeleteQuoteAttachments(System.Guid QuoteID, SqlConnection pplusConn, string AttachmentIDs, 
      System.Data.SqlClient.SqlTransaction trans)
    {
      SqlCommand cmd = new SqlCommand("DeleteQuoteAttachments", pplusConn, trans);
      cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
      cmd.Parameters.AddWithValue("@AttachmentIDs", AttachmentIDs);
      cmd.CommandType = CommandType.StoredProcedure;
      cmd.ExecuteNonQuery();
    }

    /// <summary>
    /// Resolves oQD.ProjectID from the project name and opportunity when the ID is negative or
    /// alwaysLoadProject is set, then loads ProjectInfo for any non-negative ID. When project-level
    /// opportunity data is on and the loaded project is not tied to this quote's opportunity, the
    /// method calls itself with alwaysLoadProject true; that call skips the final check, so the
    /// recursion is only one level deep.
    /// </summary>
    private void LoadProjectData(clsQuotation oQD, SqlConnection oPPlusConn, bool alwaysLoadProject)
    {
      if (oQD.ProjectID < 0 | alwaysLoadProject)
      {
        // When AppConfig is null, the project-level flag counts as false.
        oQD.ProjectID = GetProjectID(oQD.ProjectName, oQD.Opportunity.ID, AppConfig != null ? AppConfig.ProjectLevelDataForOpportunities : false);
      }

      if (oQD.ProjectID >= 0)
      {
        oQD.ProjectInfo = LoadProject(oQD.ProjectID);
      }

      if (!alwaysLoadProject && AppConfig != null && AppConfig.ProjectLevelDataForOpportunities && !string.IsNullOrEmpty(oQD.Opportunity.ID))
      {
        if (string.IsNullOrEmpty(oQD.ProjectInfo.OpportunityID) || oQD.Opportunity.ID != oQD.ProjectInfo.OpportunityID)
        {
          //Project doesn't have any opps yet, no info would come up to load. So point the retrieved project to the opp
          LoadProjectData(oQD, oPPlusConn, true);
        }
      }
    }

    /// <summary>
    /// Reads discounts by column position, so the stored procedure must keep its column order: ID,
    /// name, price level, value, value type, then the two charge flags.
    /// </summary>
    private QuoteDiscountList LoadQuoteDiscounts(System.Guid quoteID, SqlConnection pplusConn)
    {
      QuoteDiscountList quoteDiscounts = new QuoteDiscountList();
            System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand("LoadQuoteDiscounts", pplusConn);
      cmd.CommandType = CommandType.StoredProcedure;
      cmd.Parameters.AddWithValue("@QuoteID", quoteID);

      using (System.Data.SqlClient.SqlDataReader oReader = cmd.ExecuteReader())
      {
        while (oReader.Read())
        {
          QuoteDiscount quoteDiscount = new QuoteDiscount();
          quoteDiscount.ID = oReader.GetInt32(0);
          quoteDiscount.Name = oReader.GetString(1);
          // Price level and value type are read as bytes and cast straight to their enums.
          quoteDiscount.PriceLevel = (QuoteDiscountPriceLevel)oReader.GetByte(2);
          quoteDiscount.Value = oReader.GetDecimal(3);
          quoteDiscount.ValueType = (QuoteDiscountValueType)oReader.GetByte(4);
          quoteDiscount.IncludeCharges = oReader.GetBoolean(5);
          quoteDiscount.IncludeSetupCharges = oReader.GetBoolean(6);

          quoteDiscounts.Add(quoteDiscount);
        }
      }

      return quoteDiscounts;
    }

    /// <summary>
    /// Appends the quote's attachments to oQD.QuoteAttachments. A null attachmentHashCodeList
    /// leaves AttachmentData out of the SELECT, so no bytes are loaded. Otherwise bytes are loaded
    /// only for attachments the caller does not hold, or holds with a different hash.
    /// </summary>
    private void LoadQuoteAttachments(clsQuotation oQD, SqlConnection pplusConn, AttachmentHashCodeList attachmentHashCodeList)
    {
      bool checkAttachment = attachmentHashCodeList != null;

      // Maps each SignedDocumentID to its attachment so signatures can be read after the main
      // reader closes, since a connection serves one open reader at a time unless MARS is enabled.
      Dictionary<int, QuoteAttachmentBase> oSignedDocumentIDToQuoteAttachmentDictionary = new Dictionary<int, QuoteAttachmentBase>();

      string sql = "SELECT QA.QuoteAttachmentID,QA.QuoteID,QA.LineItemMasterID";

      if (checkAttachment)
      {
        sql += ",QA.AttachmentData";
      }

      sql += ",QA.AttachmentCreatedDate,QA.AttachmentFileName,QA.AttachmentHashCode,QA.AttachmentDescription, QA.ShowInReports, QA.Thumbnail, QA.AttachmentID,QA.AttachmentType, QA.AttachmentSource, QA.LineID, QA.AttachmentNumber, QA.AccessScope";
      sql += ",SD.SignedDocumentID,SD.UserID,SD.ReportID";
      sql += " FROM QuoteAttachments QA";

      // The LEFT JOIN keeps attachments that have no signed document; their SD columns come back
      // NULL.
      sql += " LEFT OUTER JOIN SignedDocuments SD ON QA.QuoteAttachmentID = SD.QuoteAttachmentID";
      
      sql += " WHERE QA.QuoteID = @QuoteID";

      using (SqlCommand cmd = CreateCommand(pplusConn, sql, CommandType.Text, null))
      {
        cmd.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);

        using (SqlDataReader oReader = cmd.ExecuteReader())
        {
          while (oReader.Read())
          {
            QuoteAttachmentBase oAtt = new QuoteAttachmentBase();
            oAtt.QuoteAttachmentID = Convert.ToInt32(oReader["QuoteAttachmentID"]);
            // QuoteID is converted through its string form into a Guid.
            oAtt.QuoteID = new Guid(oReader["QuoteID"].ToString());

            if (oReader["LineItemMasterID"] != System.DBNull.Value)
              oAtt.LineItemMasterID = new Guid(oReader["LineItemMasterID"].ToString());

            oAtt.AttachmentHashCode = oReader["AttachmentHashCode"].ToString().Trim();

            //This will only be executed when getting the attachments as the only way from barcode gathering
            if (checkAttachment && oReader["AttachmentData"] != System.DBNull.Value)
            {
              bool bGetAttachment = false;
              string hashCode = string.Empty;
              // AttachmentID is read straight from the reader here because oAtt.AttachmentID is
              // only filled further down.
              Guid attachmentId = oReader["AttachmentID"] != System.DBNull.Value ? new System.Guid(oReader["AttachmentID"].ToString()) : oAtt.AttachmentID;

              // Linear search of the caller's list. For example, if the caller holds attachment A
              // with hash "x", the bytes are skipped when the row's hash is also "x" and loaded
              // when it differs; an attachment missing from the list is always loaded.
              foreach (AttachmentHashCode attHashCode in attachmentHashCodeList)
              {
                if (attHashCode.AttachmentID == attachmentId)
                {
                  hashCode = attHashCode.HashCode;
                  bGetAttachment = true;
                  break;
                }
              }

              if (bGetAttachment)
              {
                // if hash code does not match then get attachment
                if (oAtt.AttachmentHashCode != hashCode)
                {
                  oAtt.AttachmentData = (byte[])oReader["AttachmentData"];
                }
              }
              else
              {
                // if we could not find the hash code, means it's a new attachment, get it.
                oAtt.AttachmentData = (byte[])oReader["AttachmentData"];
              }
            }

            oAtt.AttachmentCreatedDate = Convert.ToDateTime(oReader["AttachmentCreatedDate"]);
            oAtt.AttachmentFileName = oReader["AttachmentFileName"].ToString();

            if (oReader["AttachmentDescription"] != System.DBNull.Value)
              oAtt.Description = oReader["AttachmentDescription"].ToString();

            if (oReader["ShowInReports"] != System.DBNull.Value)
              oAtt.ShowInReports = Convert.ToBoolean(oReader["ShowInReports"]);

            if (oReader["Thumbnail"] != System.DBNull.Value)
              oAtt.Thumbnail = (byte[])oReader["Thumbnail"];

            if (oReader["AttachmentID"] != System.DBNull.Value)
              oAtt.AttachmentID = new System.Guid(oReader["AttachmentID"].ToString());

            if (oReader["AttachmentType"] != System.DBNull.Value)
              oAtt.AttachmentType = (QuoteAttachmentType)Convert.ToInt32(oReader["AttachmentType"]);

            if (oReader["AttachmentSource"] != System.DBNull.Value)
              oAtt.AttachmentSource = (QuoteAttachmentSource)Convert.ToInt32(oReader["AttachmentSource"]);

            if (oReader["LineID"] != System.DBNull.Value)
              oAtt.LineID = new System.Guid(oReader["LineID"].ToString());

            if (oReader["AttachmentNumber"] != System.DBNull.Value)
              oAtt.AttachmentNumber = Convert.ToInt32(oReader["AttachmentNumber"]);

            // Only rows joined to a signed document are recorded for the signature pass and
            // receive ReportID and UserID; NULLs become Guid.Empty, the reverse of how the save
            // path writes Guid.Empty as NULL.
            if (oReader["SignedDocumentID"] != System.DBNull.Value)
            {
              int signedDocumentId = Convert.ToInt32(oReader["SignedDocumentID"]);
              oSignedDocumentIDToQuoteAttachmentDictionary[signedDocumentId] = oAtt;
              oAtt.ReportID = (oReader["ReportID"] != System.DBNull.Value) ? (Guid)oReader["ReportID"] : Guid.Empty;
              oAtt.UserID = (oReader["UserID"] != System.DBNull.Value) ? (Guid)oReader["UserID"] : Guid.Empty;
            }

            if (oReader["AccessScope"] != System.DBNull.Value)
              oAtt.AccessScope = (QuoteAttachmentAccessScope)Convert.ToInt32(oReader["AccessScope"]);

            // Cleared after loading, so a later save sends AttachmentData only for attachments
            // changed since.
            oAtt.Dirty = false;

            oQD.QuoteAttachments.Add(oAtt);
          }
        }

        //load the signatures into the attachments that are reports
        if (oSignedDocumentIDToQuoteAttachmentDictionary.Count > 0)
        {
          // Reuses the same command for one query per signed document; this runs only after the
          // main reader has been disposed.
          cmd.CommandText = "SELECT SignatureType,Name,SignatureDate FROM SignedDocumentsSignatures WHERE SignedDocumentID = @SignedDocumentID";

          foreach (KeyValuePair<int, QuoteAttachmentBase> oSDIDtoQAMapping in oSignedDocumentIDToQuoteAttachmentDictionary)
          {
            cmd.Parameters.Clear();
            cmd.Parameters.AddWithValue("SignedDocumentID", oSDIDtoQAMapping.Key);
            QuoteAttachmentBase oAtt = oSDIDtoQAMapping.Value;

            using (SqlDataReader oReader2 = cmd.ExecuteReader())
            {
              // Signatures is replaced only when rows exist; for a document with no signature
              // rows, the attachment's Signatures stays as it was.
              if (oReader2.HasRows)
              {
                oAtt.Signatures = new List<SignedDocumentSignature>();
                while (oReader2.Read())
                {
                  SignedDocumentSignature oSignature = new SignedDocumentSignature();
                  oSignature.SignatureType = (WBCSignatureType)Convert.ToInt32(oReader2["SignatureType"]);
                  oSignature.Name = oReader2["Name"].ToString();
                  // A NULL signature date becomes DateTime.MinValue, the same marker the save path
                  // turns back into NULL.
                  oSignature.SignatureDate = oReader2["SignatureDate"] == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(oReader2["SignatureDate"]);
                  oAtt.Signatures.Add(oSignature);
                }
              }
            }
          }
        }
      }
    }
    #endregion //Methods - Quote


    #region Paradigm Methods
    /// <summary>
    /// Fetches one attachment's bytes through the LoadQuoteAttachmentData procedure under the retry
    /// helper. It returns the first non-NULL value in the first column, or null when no row or only
    /// NULLs come back.
    /// </summary>
    public override byte[] FillQuoteAttachmentData(System.Guid attachmentId, System.Guid quoteId, string attachmentHashCode)
    {
      return m_oRetry.ExecuteWithRetry<byte[]>(delegate (SqlConnection conn)
      {
        SqlCommand cmd = new SqlCommand("LoadQuoteAttachmentData", conn);
        cmd.CommandType = CommandType.StoredProcedure;

        cmd.Parameters.AddWithValue("@QuoteID", quoteId);
        cmd.Parameters.AddWithValue("@AttachmentID", attachmentId);

        using (SqlDataReader oReader = cmd.ExecuteReader())
        {
          while (oReader.Read())
          {
            if (!oReader.IsDBNull(0))
              return (byte[])oReader[0];
          }
        }

        return null;
      });
    }

    /// <summary>
    /// Replaces all workflow statuses with the given list inside one retried transaction. It
    /// deletes every status, adds a row per status, pushes the inserts through the adapter, and
    /// then touches every user's last-update date.
    /// </summary>
    public override void SaveWorkflowStatus(WorkflowStatusList wsl)
    {
      m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
      {
        int StepsIncrement = 0; //This will be the amount of Steps by which the Order Numbers of all the Steps need to be incremented. 
        DeleteWorkflowStatus(conn, trans);

        // The 1=0 query returns no rows but gives the DataSet the table's columns and key, and
        // SqlCommandBuilder derives the INSERT that da.Update uses for the added rows.
        System.Data.SqlClient.SqlDataAdapter da = new System.Data.SqlClient.SqlDataAdapter(new System.Data.SqlClient.SqlCommand("select * from WorkflowStatuses where 1=0", conn, trans));
        da.SelectCommand.CommandType = CommandType.Text;
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
        new SqlCommandBuilder(da);
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
        DataSet ds = new DataSet();
        da.Fill(ds, "WorkflowStatuses");

        // After the first loop this holds the highest StatusID in the list, the base from which
        // new statuses get their IDs.
        int stepId = 0;

        foreach (WorkflowStatus wsTemp in wsl) //Calculate the value of StepsIncrement
        {
          if (wsTemp.StatusID > stepId)
            stepId = wsTemp.StatusID;
          if (wsTemp.StatusOrder == 0) //This is a special Status - either the In Progress Status or the First Status
          {
            if (wsTemp.StatusType == Convert.ToInt32(WorkflowStatusType.InProgress))
              StepsIncrement++; //Increment because the Order Numbers of ALL Custom Steps need to be Incremented by 1 for the In Progress Step.
            if (wsTemp.StatusType == Convert.ToInt32(WorkflowStatusType.FirstStep))
              StepsIncrement++; //Increment because the Order Numbers of ALL Custom Steps need to be Incremented by 1 for the First Step.
          }
        }

        // Worked example: an InProgress status and a FirstStep status, both with order 0, give
        // StepsIncrement 2, so a custom status with order 1 is saved with order 3 and the two
        // special statuses keep 0.
        foreach (WorkflowStatus ws in wsl)
        {
          DataRow dr = ds.Tables[0].NewRow();
          // A new status (ID 0) gets one more than the highest ID in the list or given out so far.
          // For example, IDs 0 then 3 give the first status 4.
          if (ws.StatusID == 0)
          {
            // The assigned ID is written back to the WorkflowStatus, so the caller's list holds
            // the new ID after the save.
            ws.StatusID = stepId + 1;
          }
          dr["ID"] = ws.StatusID;
          dr["Name"] = ws.StatusName.Trim();
          dr["Type"] = ws.StatusType;
          int iStatusOrder = ws.StatusOrder;
          if (iStatusOrder != 0) //If the ws.Step is the default statuses, ignore because the ws.Order value will be 0.
          {
            iStatusOrder = iStatusOrder + StepsIncrement;
          }
          dr["StatusOrder"] = iStatusOrder;
          ds.Tables[0].Rows.Add(dr);
          // Raising stepId gives two new statuses in one save distinct IDs, for example 4 and then
          // 5.
          if (ws.StatusID > stepId)
            stepId = ws.StatusID;
        }
        // Inserts every added row in one adapter call, after DeleteWorkflowStatus has removed the
        // old rows.
        da.Update(ds, "WorkflowStatuses");

        // Runs after the statuses are written, in the same transaction, so the user update and the
        // new statuses succeed or fail together.
        SqlCommand cmd = new SqlCommand("UpdateUserLastUpdateDateAllUsers", conn, trans);
        cmd.CommandType = CommandType.StoredProcedure;
        cmd.ExecuteNonQuery();
      });
    }

    /// <summary>
    /// Runs the DeleteWorkflowStatus stored procedure in the caller's transaction;
    /// SaveWorkflowStatus calls it before re-inserting.
    /// </summary>
    private void DeleteWorkflowStatus(SqlConnection pplusConn, SqlTransaction trans)
    {
      SqlCommand cmd = new SqlCommand("DeleteWorkflowStatus", pplusConn, trans);
      cmd.CommandType = CommandType.StoredProcedure;
      cmd.ExecuteNonQuery();
    }


    /// <summary>
    /// A type of -1 loads all statuses through LoadWorkflowStatus; any other value asks
    /// GetDefaultWorkflowStatus for that type.
    /// </summary>
    public override WorkflowStatusList LoadWorkflowStatus(int type)
    {
      return m_oRetry.ExecuteWithRetry<WorkflowStatusList>(delegate (SqlConnection conn)
      {
        WorkflowStatusList wsl = new WorkflowStatusList();
        SqlCommand cmd;
        if (type == -1)
        {
          cmd = new SqlCommand("LoadWorkflowStatus", conn);
          cmd.CommandType = CommandType.StoredProcedure;
        }
        else
        {
          cmd = new SqlCommand("GetDefaultWorkflowStatus", conn);
          cmd.Parameters.AddWithValue("@Type", type);
          cmd.CommandType = CommandType.StoredProcedure;
        }
        using (SqlDataReader dr = cmd.ExecuteReader())
        {
          //Construct This WorkflowStatus
          while (dr.Read())
          {
            WorkflowStatus ws = new WorkflowStatus();
            ws.StatusID = dr.GetInt32(0);
            ws.StatusName = dr.GetString(1).Trim();
            int iStatusType = 0;
            // Type and order are parsed from text, so a NULL or non-numeric value fails TryParse
            // and leaves the property unset instead of throwing.
            if (Int32.TryParse(dr.GetValue(2).ToString(), out iStatusType))
            {
              ws.StatusType = iStatusType;
            }
            int iOrder = 0;
            if (Int32.TryParse(dr.GetValue(3).ToString(), out iOrder))
            {
              ws.StatusOrder = iOrder;
            }

            wsl.Add(ws);
          }
        }
        return wsl;
      });
    }

    /// <summary>
    /// Rebuilds all workflow groups and their status links in one retried transaction. Groups are
    /// renumbered from 1 in list order, so three groups with IDs 4, 7 and 9 become 1, 2 and 3, and
    /// each new GroupID is written back to its WorkflowGrp.
    /// </summary>
    public override void SaveWorkflowGroup(WorkflowGrpList wgl)
    {
      m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
      {
        DeleteWorkflowGroup(conn, trans);

        // Both the group and group status tables are cleared before any insert; each group's
        // statuses are added again after the groups themselves.
        DeleteWorkflowGroupStatuses(conn, trans);

        System.Data.SqlClient.SqlDataAdapter da = new System.Data.SqlClient.SqlDataAdapter(new System.Data.SqlClient.SqlCommand("select * from WorkflowGroup where 1=0", conn, trans));
        da.SelectCommand.CommandType = CommandType.Text;
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
        new SqlCommandBuilder(da);
        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
        DataSet ds = new DataSet();
        da.Fill(ds, "WorkflowGroup");
        int GroupID = 1;
        foreach (WorkflowGrp wg in wgl)
        {
          DataRow dr = ds.Tables[0].NewRow();
          wg.GroupID = GroupID;
          dr["ID"] = wg.GroupID;
          dr["Name"] = wg.GroupName.Trim();
          dr["Security"] = wg.GroupSecurity.Trim();
          ds.Tables[0].Rows.Add(dr);
          GroupID += 1;
        }
        da.Update(ds, "WorkflowGroup");

        // Runs after da.Update, so the group rows exist before their statuses are saved under the
        // reassigned IDs.
        foreach (WorkflowGrp wg in wgl)
        {
          SaveWorkflowGroupStatuses(wg.GroupStatuses, conn, wg.GroupID, trans);
        }

        SqlCommand cmd = new SqlCommand("UpdateUserLastUpdateDateAllUsers", conn, trans);
        cmd.CommandType = CommandType.StoredProcedure;
        cmd.ExecuteNonQuery();
      });
    }

    /// <summary>
    /// Runs the DeleteWorkflowGroup stored procedure in the caller's transaction, ahead of the
    /// re-insert in SaveWorkflowGroup.
    /// </summary>
    private void DeleteWorkflowGroup(SqlConnection pplusConn, SqlTransaction trans)
    {
      SqlCommand cmd = new SqlCommand("DeleteWorkflowGroup", pplusConn, trans);
      cmd.CommandType = CommandType.StoredProcedure;
      cmd.ExecuteNonQuery();
    }
    #endregion //Paradigm Methods

  }
}
