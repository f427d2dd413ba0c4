/*
 * Builds one ANSI X12 810 invoice file for each invoice ID, with "*" between elements and a line
 * break ending each segment. Run opens one SQL connection and reads three control numbers through
 * GetSequentialNumbers. For each ID it loads a two-table DataSet with GetDataForInvoice and hands
 * it to CreateEDIFileForInvoice, which writes the ISA/GS/ST through SE/GE/IEA text to a file named
 * after the invoice number. After each file, the three numbers rise by one both in the table and
 * in Run's locals, so the next invoice gets the next set. PadString and MakeSafeString bring field
 * values to fixed or bounded widths.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Data;
using System.Data.SqlClient;
using System.Text.RegularExpressions;
using ZALDETIA.SchedulerNET;
using ZALDETIA.CommonLibrary;

namespace ElviVik
{
    /// <summary>
    /// Keeps no state between calls except four string fields that the shown code never changes.
    /// The control numbers live only inside one Run call.
    /// </summary>
    public class ElviVik : IInvoiceSending
    {
		/// <summary>
		/// Element separator placed between the fields of every segment. MakeSafeString strips a
		/// literal "*" from data values rather than reading this field, so changing this value does
		/// not change what is stripped.
		/// </summary>
		string m_sDelimiter = "*";
		/// <summary>
		/// These three IndexKey values name rows in SequentialNumbers. They go into the UPDATE in
		/// Run as parameters and into the SELECT in GetSequentialNumbers as literal text.
		/// </summary>
		string m_sInterchangeControlNumberIndex = "SyvalixInvoiceEDIInterchangeControlNumber";
		string m_sGroupControlNumberIndex = "SyvalixInvoiceEDIGroupControlNumber";
		string m_sTransactionControlNumberIndex = "SyvalixInvoiceEDITransactionControlNumber";

		/// <summary>
		/// An empty list returns true without opening a connection. An ID whose query finds no
		/// invoice row is skipped and uses no number. Example: with stored numbers 41, 7 and 100
		/// and IDs A and B, A is written with 41/7/100 and B with 42/8/101, and the table ends at
		/// 42/8/101 plus one each. If anything throws, files already written and numbers already
		/// raised for earlier IDs stay as they are.
		/// </summary>
		public bool Run(List<string> InvoiceIDs, string ConnectionString, string Path)
		{
			if (InvoiceIDs.Count > 0)
			{
				SqlConnection oConn = null;
				DataSet dsTemp = null;
				try
				{
					// These are nullable so that GetSequentialNumbers can report a missing key by
					// leaving that value null.
					long? InterchangeControlNumber = null;
					long? GroupControlNumber = null;
					long? TransactionControlNumber = null;

					oConn = new SqlConnection(ConnectionString);
					oConn.Open();
					// The three control numbers are read once per call and raised by one, in the
					// table and in memory, after each invoice file is written.
					if (GetSequentialNumbers(ref InterchangeControlNumber, ref GroupControlNumber, ref TransactionControlNumber, oConn) == false)
						throw new Exception("There must be valid entries in the SequentialNumbers table for SyvalixInvoiceEDIInterchangeControlNumber, SyvalixInvoiceEDIGroupControlNumber, and SyvalixInvoiceEDITransactionControlNumber.");

					// dsTemp is replaced on every pass. Each invoice's data is used only for its
					// own file.
					foreach (string InvoiceID in InvoiceIDs)
					{
						dsTemp = GetDataForInvoice(InvoiceID, oConn);
                        if (dsTemp.Tables["Invoice"].Rows.Count > 0) // Prevent a blank invoice file from being created when no invoice data was found
                        {
                            // The file is written before the counters are raised. If writing
                            // throws, the same numbers are used on the next run. If the UPDATE
                            // throws after a successful write, the file exists and its numbers
                            // will be used again.
                            CreateEDIFileForInvoice(dsTemp, InterchangeControlNumber.Value, GroupControlNumber.Value, TransactionControlNumber.Value, Path);
                            // One statement raises all three rows together. Any row with a
                            // matching key is raised, and the local ++ below keeps the in-memory
                            // values in step for the next invoice in this call.
                            SqlCommand commIncrement = new SqlCommand("UPDATE SequentialNumbers SET SequenceNumber = SequenceNumber + 1 WHERE IndexKey = @Interchange OR IndexKey = @Group OR IndexKey = @Transaction", oConn);
                            commIncrement.Parameters.AddWithValue("@Interchange", m_sInterchangeControlNumberIndex);
                            commIncrement.Parameters.AddWithValue("@Group", m_sGroupControlNumberIndex);
                            commIncrement.Parameters.AddWithValue("@Transaction", m_sTransactionControlNumberIndex);
                            commIncrement.ExecuteNonQuery();
                            InterchangeControlNumber++;
                            GroupControlNumber++;
                            TransactionControlNumber++;
                        }
					}
				}
				catch (Exception ex)
				{
					throw ex;
				}
				finally
				{
					// The connection is closed and disposed only when it is still open at this
					// point.
					if (oConn != null && oConn.State == ConnectionState.Open)
					{
						oConn.Close();
						oConn.Dispose();
						oConn = null;
					}
				}
			}

			// Every path that does not throw returns true.
			return true;
		}

		/// <summary>
		/// Reads every row carrying one of the three keys and matches the keys in C# without regard
		/// to case. If a key has several rows, the value from the last row read wins. A ref
		/// argument whose key has no row is left untouched, so callers must pass null for the final
		/// check to mean anything. Returns true only when all three values are set.
		/// </summary>
		bool GetSequentialNumbers(ref long? InterchangeControlNumber, ref long? GroupControlNumber, ref long? TransactionControlNumber, SqlConnection Connection)
		{
			StringBuilder sbSQL = new StringBuilder();
			SqlDataReader reader = null;

			sbSQL.AppendLine("SELECT SequenceNumber, IndexKey ");
			sbSQL.AppendLine("FROM SequentialNumbers WITH (NOLOCK) ");
			sbSQL.AppendLine("WHERE IndexKey = '" + m_sInterchangeControlNumberIndex + "' ");
			sbSQL.AppendLine("   OR IndexKey = '" + m_sGroupControlNumberIndex + "' ");
			sbSQL.AppendLine("   OR IndexKey = '" + m_sTransactionControlNumberIndex + "' ");

			// The key text is joined straight into the SQL string and comes only from the class
			// fields.
			SqlCommand comm = new SqlCommand(sbSQL.ToString(), Connection);
			reader = comm.ExecuteReader();

			while (reader.Read())
			{
				if (reader["IndexKey"].ToString().ToLower() == m_sInterchangeControlNumberIndex.ToLower())
					InterchangeControlNumber = Convert.ToInt64(reader["SequenceNumber"]);
				else if (reader["IndexKey"].ToString().ToLower() == m_sGroupControlNumberIndex.ToLower())
					GroupControlNumber = Convert.ToInt64(reader["SequenceNumber"]);
				else if (reader["IndexKey"].ToString().ToLower() == m_sTransactionControlNumberIndex.ToLower())
					TransactionControlNumber = Convert.ToInt64(reader["SequenceNumber"]);
			}

			// The reader must be closed before the same connection runs the next command in
			// GetDataForInvoice, unless multiple active result sets are enabled on the connection.
			if (reader.IsClosed == false)
			{
				reader.Close();
				reader.Dispose();
				reader = null;
			}

			if (InterchangeControlNumber != null && GroupControlNumber != null && TransactionControlNumber != null)
				return true;
			else
				return false;
		}

		DataSet GetDataForInvoice(string InvoiceID, SqlConnection Connection)
		{
			DataSet resultSet = new DataSet();
			StringBuilder sbSQL = new StringBuilder();

            // ExtraField10 is read from the comment attribute of the uncompressed quote header XML
            // and becomes '' when it is absent. Money and date columns such as GrandTotal, Tax1
            // and InvoiceDate are not wrapped in ISNULL. A NULL in one of them makes
            // Convert.ToDecimal or Convert.ToDateTime throw in CreateEDIFileForInvoice, which
            // stops Run.
            sbSQL.AppendLine("SELECT ISNULL(C.ExtraField2,'') AS ExtraField2, ISNULL((CAST(dbo.UnCompressData(Q.QuoteHeaderComp)AS XML)).value('(/QuoteHeaderXML/QuoteHeaderData/QuoteHeader/comment/@Value)[1]','VARCHAR(8000)'),'') AS ExtraField10, ISNULL(C.ExtraField19,'') AS ExtraField19,");
            sbSQL.AppendLine("       ISNULL(C.ExtraField20,'') AS ExtraField20, ISNULL(C.ExtraField21,'') AS ExtraField21, ISNULL(C.ExtraField22,'') AS ExtraField22,");
            sbSQL.AppendLine("       ISNULL(C.ExtraField23,'') AS ExtraField23, ISNULL(QSA.Name,'') AS QuoteShippingName, ISNULL(C.BillName,'') AS ClientBillName, ISNULL(Q.PONumber,'') AS PONumber, ");
            sbSQL.AppendLine("       Q.OrderDate, ISNULL(CTC.GroupOneName,'') AS GroupOneName, ISNULL(CTC.GroupTwoName,'') AS GroupTwoName,");
            sbSQL.AppendLine("       I.GrandTotal, I.Tax1, I.Tax2, I.InvoiceDate, I.Packaging, I.FreightCharges, I.MiscCharges, I.CashDeposits, ISNULL(Q.PayTermsCode,'') AS PayTermsCode,");
            // NULL parts count as zero. For example, GrandTotal 113.00 with Tax1 5.00 and Tax2
            // 8.00 gives 100.00, which feeds the second TDS element.
            sbSQL.AppendLine("       I.InvoiceNumber, GrandTotalMinusTax = CAST((ISNULL(I.GrandTotal,0) - ISNULL(I.Tax1,0) - ISNULL(I.Tax2,0)) AS MONEY),");
            // This is the sum of work order quantities plus directly invoiced line item quantities
            // for this invoice. It is written in the ISS segment.
            sbSQL.AppendLine("       LineItemQuantityInInvoice = (SELECT ISNULL(SUM(WO.WOQuantity),0)");
			sbSQL.AppendLine("			                    FROM InvoicedWorkOrders IWO WITH(NOLOCK)");
            sbSQL.AppendLine("                               INNER JOIN WorkOrders WO WITH(NOLOCK) ON WO.WorkOrderID = IWO.WorkOrderID");
			sbSQL.AppendLine("			                    WHERE IWO.InvoiceID = @InvoiceID)");
			sbSQL.AppendLine("						        + ");
			sbSQL.AppendLine("			                    (SELECT ISNULL(SUM(ILI.Quantity),0)");
            sbSQL.AppendLine("                               FROM InvoicedLineItems ILI WITH (NOLOCK)");
            sbSQL.AppendLine("                               WHERE ILI.InvoiceID = @InvoiceID),");
            sbSQL.AppendLine("       LineItemWeightInInvoice = (SELECT ISNULL(SUM(WO.WOQuantity * ISNULL(LI.Weight,0)),0)");
			sbSQL.AppendLine("			                    FROM InvoicedWorkOrders IWO WITH(NOLOCK)");
			sbSQL.AppendLine("			                    INNER JOIN WorkOrders WO WITH(NOLOCK) ON WO.WorkOrderID = IWO.WorkOrderID");
			sbSQL.AppendLine("			                    INNER JOIN LineItems LI WITH (NOLOCK) ON LI.LineItemID = WO.LineItemID");
			sbSQL.AppendLine("			                    WHERE IWO.InvoiceID = @InvoiceID)");
            sbSQL.AppendLine("                               + ");
			sbSQL.AppendLine("			                    (SELECT ISNULL(SUM(ILI.Quantity * ISNULL(LI.Weight,0)),0)");
            sbSQL.AppendLine("                               FROM InvoicedLineItems ILI WITH (NOLOCK)");
			sbSQL.AppendLine("                               INNER JOIN LineItems LI WITH (NOLOCK) ON LI.LineItemID = ILI.LineItemID");
            sbSQL.AppendLine("                               WHERE ILI.InvoiceID = @InvoiceID),");
            // This is the sum of the credit memo amounts linked to this invoice. A positive sum
            // becomes a B800 SAC segment.
            sbSQL.AppendLine("       Credits = (SELECT ISNULL(SUM(CM.Amount),0)");
            sbSQL.AppendLine("               FROM CreditMemos CM WITH (NOLOCK)");
            sbSQL.AppendLine("               INNER JOIN InvoicesToCreditMemos ICM WITH (NOLOCK) ON ICM.CreditMemoID = CM.CreditMemoID");
            sbSQL.AppendLine("               WHERE ICM.InvoiceID = @InvoiceID)");
            sbSQL.AppendLine("FROM Invoices I WITH (NOLOCK)");
            sbSQL.AppendLine("INNER JOIN Quotes Q WITH (NOLOCK) ON Q.QuoteID = I.QuoteID");
            sbSQL.AppendLine("INNER JOIN Clients C WITH (NOLOCK) ON C.ClientID = Q.ClientID");
            sbSQL.AppendLine("LEFT OUTER JOIN QuoteShippingAddress QSA WITH (NOLOCK) ON QSA.QuoteID = Q.QuoteID");
            sbSQL.AppendLine("LEFT OUTER JOIN ClientsTaxCodes CTC WITH (NOLOCK) ON CTC.ID = C.ClientTaxCodeID");
            sbSQL.AppendLine("WHERE I.InvoiceID = @InvoiceID");
            sbSQL.AppendLine();
            // This second result set becomes the LineItems table, with one row per line item and
            // one IT1 segment per row.
            sbSQL.AppendLine("SELECT LI.Quantity, LI.DealerPrice, LI.DescriptionComp, ");
            // Field1, Field2 and PurchaseDescription1 are NULL unless ConfiguratorType is 13. When
            // it is 13 but no ItemMasters row matches, they are '' instead. The DBNull tests in
            // CreateEDIFileForInvoice therefore choose the fixed defaults only for other types,
            // while a type 13 item without a master row gets an empty value that MakeSafeString
            // pads to one space.
            sbSQL.AppendLine("       Field1 = CASE ");
            sbSQL.AppendLine("                               WHEN LI.ConfiguratorType = 13 THEN ISNULL(IM.Field1,'')");
            sbSQL.AppendLine("                               ELSE NULL");
            sbSQL.AppendLine("                              END,");
            sbSQL.AppendLine("       Field2 = CASE ");
            sbSQL.AppendLine("                               WHEN LI.ConfiguratorType = 13 THEN ISNULL(IM.Field2,'')");
            sbSQL.AppendLine("                               ELSE NULL");
            sbSQL.AppendLine("                              END,");
            sbSQL.AppendLine("       PurchaseDescription1 = CASE ");
            sbSQL.AppendLine("                               WHEN LI.ConfiguratorType = 13 THEN ISNULL(IM.PurchaseDescription1,'')");
            sbSQL.AppendLine("                               ELSE NULL");
            sbSQL.AppendLine("                              END,");
            // This is the quantity of this line item on this invoice only, from work orders and
            // direct invoiced line items.
            sbSQL.AppendLine("   QuantityInInvoice = (SELECT ISNULL(SUM(WO.WOQuantity),0)");
			sbSQL.AppendLine("                       FROM InvoicedWorkOrders IWO WITH(NOLOCK)");
            sbSQL.AppendLine("                       INNER JOIN WorkOrders WO WITH(NOLOCK) ON WO.WorkOrderID = IWO.WorkOrderID ");
			sbSQL.AppendLine("                       WHERE IWO.InvoiceID = @InvoiceID");
			sbSQL.AppendLine("                           AND IWO.LineItemID = LI.LineItemID)");
			sbSQL.AppendLine("                       + ");
            sbSQL.AppendLine("                       (SELECT ISNULL(SUM(ILI.Quantity),0)");
            sbSQL.AppendLine("                       FROM InvoicedLineItems ILI WITH (NOLOCK)");
            sbSQL.AppendLine("                       WHERE ILI.LineItemID = LI.LineItemID");
            sbSQL.AppendLine("                       AND ILI.InvoiceID = @InvoiceID),");
            // This is the quantity of this line item across all invoices. Work orders are limited
            // to the quote, and direct invoiced line items are matched by line item ID only. The
            // IT3 segment uses Quantity minus this value.
            sbSQL.AppendLine("   QuantityInvoiced = (SELECT ISNULL(SUM(WO.WOQuantity),0)");
			sbSQL.AppendLine("                       FROM InvoicedWorkOrders IWO WITH(NOLOCK)");
			sbSQL.AppendLine("                       INNER JOIN WorkOrders WO WITH(NOLOCK) ON WO.WorkOrderID = IWO.WorkOrderID");
			sbSQL.AppendLine("                       WHERE IWO.QuoteID = LIM.QuoteID");
			sbSQL.AppendLine("                       AND IWO.LineItemID = LI.LineItemID)");
			sbSQL.AppendLine("                       + ");
            sbSQL.AppendLine("                       (SELECT	ISNULL(SUM(ILI.Quantity),0)");
            sbSQL.AppendLine("                       FROM InvoicedLineItems ILI WITH (NOLOCK)");
            sbSQL.AppendLine("                       WHERE ILI.LineItemID = LI.LineItemID)");
            sbSQL.AppendLine("FROM LineItems LI WITH (NOLOCK)");
            sbSQL.AppendLine("INNER JOIN LineItemMaster LIM WITH (NOLOCK) ON LIM.LineItemMasterID = LI.LineItemMasterID");
            sbSQL.AppendLine("INNER JOIN Invoices I WITH (NOLOCK) ON I.QuoteID = LIM.QuoteID");
            sbSQL.AppendLine("LEFT OUTER JOIN ItemMasters IM WITH (NOLOCK) ON IM.Code = LI.ProductCode");
            sbSQL.AppendLine("WHERE I.InvoiceID = @InvoiceID");

			SqlCommand commInvoices = new SqlCommand(sbSQL.ToString(), Connection);
			// A null InvoiceID is sent as an empty string rather than DBNull.
			commInvoices.Parameters.AddWithValue("@InvoiceID", (object)InvoiceID ?? string.Empty);
			SqlDataAdapter adapter = new SqlDataAdapter(commInvoices);
			adapter.Fill(resultSet);
			// The tables are renamed by position, so the order of the two SELECTs in the batch
			// decides which one is "Invoice" and which is "LineItems". Both names are read by Run
			// and by CreateEDIFileForInvoice.
			resultSet.Tables[0].TableName = "Invoice";
			resultSet.Tables[1].TableName = "LineItems";

			return resultSet;
		}

		/// <summary>
		/// Builds the whole interchange in one StringBuilder, one segment per line, then writes it
		/// once. TotalSegmentsInTransaction counts ST through SE inclusive, and each increment sits
		/// just before the segment it counts. A segment added between ST and SE therefore needs its
		/// own increment, or the SE count will be wrong. ISA, GS, GE and IEA are not counted.
		/// </summary>
		void CreateEDIFileForInvoice(DataSet InvoiceInfo,
										long InterchangeControlNumber,
										long GroupControlNumber,
										long TransactionControlNumber,
										string Path)
		{
			StringBuilder output = new StringBuilder();
			DataRow drInvoice = InvoiceInfo.Tables["Invoice"].Rows[0];
			// The time is read once so that the ISA and GS segments carry the same date and time:
			// ISA uses yyMMdd and GS uses yyyyMMdd.
			DateTime now = DateTime.Now;
			int TotalSegmentsInTransaction = 0;

			// ISA elements have fixed widths. Passing equal minimum and maximum lengths to
			// MakeSafeString, or using PadString, makes each value exactly that wide. The final
			// ">" is the component element separator.
			output.Append("ISA");
			output.Append(m_sDelimiter);
			output.Append("00");
			output.Append(m_sDelimiter);
			output.Append(PadString(string.Empty, 10, ' ', true));
			output.Append(m_sDelimiter);
			// ExtraField19 is forced to exactly 2 characters. When its raw value is "00", the next
			// element is 10 spaces; otherwise ExtraField20 is cut or padded to 10.
			output.Append(MakeSafeString(drInvoice["ExtraField19"].ToString(), 2, 2));
			output.Append(m_sDelimiter);
			if (drInvoice["ExtraField19"].ToString() == "00")
				output.Append(PadString(string.Empty, 10, ' ', true));
			else
				output.Append(MakeSafeString(drInvoice["ExtraField20"].ToString(), 10, 10));
			output.Append(m_sDelimiter);
			output.Append("ZZ");
			output.Append(m_sDelimiter);
			output.Append(PadString("STD2PLUS2", 15, ' ', false));
			output.Append(m_sDelimiter);
			output.Append("01");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["ExtraField21"].ToString(), 15, 15));
			output.Append(m_sDelimiter);
			output.Append(now.ToString("yyMMdd"));
			output.Append(m_sDelimiter);
			output.Append(now.ToString("HHmm"));
			output.Append(m_sDelimiter);
			output.Append("U");
			output.Append(m_sDelimiter);
			output.Append("00401");
			output.Append(m_sDelimiter);
			// The number is left-padded with zeros to 9 characters: 41 becomes "000000041". A
			// longer value keeps only its first 9 characters, so 1234567890 becomes "123456789".
			output.Append(PadString(InterchangeControlNumber.ToString(), 9, '0', true));
			output.Append(m_sDelimiter);
			output.Append("0");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["ExtraField22"].ToString(), 1, 1));
			output.Append(m_sDelimiter);
			output.Append(">");
			output.AppendLine();
			output.Append("GS");
			output.Append(m_sDelimiter);
			output.Append("IN");
			output.Append(m_sDelimiter);
			output.Append("STD2PLUS2");
			output.Append(m_sDelimiter);
			// The same ExtraField21 value appears in ISA at a fixed 15 characters and here at 2 to
			// 15 characters.
			output.Append(MakeSafeString(drInvoice["ExtraField21"].ToString(), 2, 15));
			output.Append(m_sDelimiter);
			output.Append(now.ToString("yyyyMMdd"));
			output.Append(m_sDelimiter);
			output.Append(now.ToString("HHmm"));
			output.Append(m_sDelimiter);
			// The group control number is written without padding, and GE repeats it in the same
			// form.
			output.Append(GroupControlNumber.ToString());
			output.Append(m_sDelimiter);
			output.Append("X");
			output.Append(m_sDelimiter);
			output.Append("004010");
			output.AppendLine();
			// This increment counts the ST segment written next, not the GS segment just finished.
			TotalSegmentsInTransaction += 1;
			output.Append("ST");
			output.Append(m_sDelimiter);
			output.Append("810");
			output.Append(m_sDelimiter);
			output.Append(PadString(TransactionControlNumber.ToString(), 9, '0', true));
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("BIG");
			output.Append(m_sDelimiter);
			// InvoiceDate and OrderDate must be non-NULL dates. Convert.ToDateTime throws on
			// DBNull.
			output.Append(Convert.ToDateTime(drInvoice["InvoiceDate"]).ToString("yyyyMMdd"));
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["InvoiceNumber"].ToString(), 1, 22));
			output.Append(m_sDelimiter);
			output.Append(Convert.ToDateTime(drInvoice["OrderDate"]).ToString("yyyyMMdd"));
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["PONumber"].ToString(), 1, 22));
			output.Append(m_sDelimiter);
			// These two delimiters leave two empty elements between the PO number and "DI".
			output.Append(m_sDelimiter);
			output.Append(m_sDelimiter);
			output.Append("DI");
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("REF");
			output.Append(m_sDelimiter);
			output.Append("IA");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["ExtraField23"].ToString(), 1, 30));
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("REF");
			output.Append(m_sDelimiter);
			output.Append("GT");
			output.Append(m_sDelimiter);
			output.Append("R104407192");
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("REF");
			output.Append(m_sDelimiter);
			output.Append("TX");
			output.Append(m_sDelimiter);
			output.Append("1015259139");
			output.AppendLine();
			// REF CD is written, and counted, only when the quote comment is not empty. Spaces are
			// removed after the 30-character cut, so the result can be shorter than 30.
			if (drInvoice["ExtraField10"].ToString() != string.Empty)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("REF");
				output.Append(m_sDelimiter);
				output.Append("CD");
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(drInvoice["ExtraField10"].ToString(), 1, 30).Replace(" ", ""));
				output.AppendLine();
			}
			TotalSegmentsInTransaction += 1;
			output.Append("N1");
			output.Append(m_sDelimiter);
			output.Append("ST");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["QuoteShippingName"].ToString(), 1, 60));
			output.Append(m_sDelimiter);
			output.Append("92");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["ExtraField2"].ToString(), 2, 80));
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("N1");
			output.Append(m_sDelimiter);
			output.Append("BT");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["ClientBillName"].ToString(), 1, 60));
			output.Append(m_sDelimiter);
			output.Append("1");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["ExtraField21"].ToString(), 2, 80));
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("ITD");
			output.Append(m_sDelimiter);
			// PayTermsCode is compared as an exact, case-sensitive string, and any other value
			// writes only "14". For the matching terms, dates are taken from the run time, not the
			// invoice date. A run before the 15th of May gives May 15 and 16 of the same year; a
			// run on May 15 or later gives May 15 and 16 of the next year.
			if (drInvoice["PayTermsCode"].ToString() != "2% May 15th, Net May 16th.")
				output.Append("14");
			else
			{
				DateTime May15_Date;
				DateTime May16_Date;
				output.Append("03");
				output.Append(m_sDelimiter);
				output.Append("2");
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				// This first assignment is always replaced by one of the two branches below.
				May15_Date = now;
				if ((now.Month < 5) || ((now.Month == 5) && (now.Day < 15)))
					May15_Date = new DateTime(now.Year, 5, 15);
				else
					May15_Date = new DateTime(now.Year + 1, 5, 15);
				output.Append(May15_Date.ToString("yyyyMMdd"));
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				May16_Date = May15_Date.AddDays(1);
				output.Append(May16_Date.ToString("yyyyMMdd"));
			}
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("DTM");
			output.Append(m_sDelimiter);
			output.Append("011");
			output.Append(m_sDelimiter);
			output.Append(Convert.ToDateTime(drInvoice["InvoiceDate"]).ToString("yyyyMMdd"));
			output.AppendLine();
			TotalSegmentsInTransaction += 1;
			output.Append("FOB");
			output.Append(m_sDelimiter);
			output.Append("PP");
			output.AppendLine();

			string sDescription = string.Empty;
			// For each line item this writes IT1, an optional IT3, at most two PID segments, and
			// one REF PG segment, counting each one.
			foreach (DataRow drLineItems in InvoiceInfo.Tables["LineItems"].Rows)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("IT1");
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(drLineItems["QuantityInInvoice"].ToString(), 1, 10));
				output.Append(m_sDelimiter);
				output.Append("EA");
				output.Append(m_sDelimiter);
				// DealerPrice is formatted with three decimals and the commas are then removed.
				// Under a culture that groups thousands with ",", 1234.5 gives "1,234.500" and
				// then "1234.500". The 17-character cut happens before the commas are removed.
				output.Append(MakeSafeString(Convert.ToDecimal(drLineItems["DealerPrice"]).ToString("N3"), 1, 17).Replace(",", ""));
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append("VN");
				output.Append(m_sDelimiter);
				// A DBNull Field1 falls back to the same fixed value that FieldOne uses below.
				// That keeps the VN element and the product type choice consistent.
				if (drLineItems["Field1"] != DBNull.Value)
					output.Append(MakeSafeString(drLineItems["Field1"].ToString(), 1, 48));
				else
					output.Append("98705002");
				output.Append(m_sDelimiter);
				output.Append("UP");
				output.Append(m_sDelimiter);
				if(drLineItems["Field2"] != DBNull.Value)
					output.Append(MakeSafeString(drLineItems["Field2"].ToString(), 1, 48));
				else
					output.Append("999999999993");
				output.AppendLine();

				// IT3 - (IF THERE WAS A PARTIAL SHIPMENT PROCESSED, THEN OUTPUT THIS SEGMENT)
				decimal QuantityOfItems = Convert.ToDecimal(drLineItems["Quantity"]) - Convert.ToDecimal(drLineItems["QuantityInvoiced"]);
				// Example: Quantity 10 with QuantityInvoiced 6 gives "IT3*4". When nothing is
				// outstanding, or the difference is negative, no IT3 is written.
				if (QuantityOfItems > 0)
				{
					TotalSegmentsInTransaction += 1;	// IT3
					output.Append("IT3");
					output.Append(m_sDelimiter);
					output.Append(MakeSafeString(QuantityOfItems.ToString(), 1, 9));
					output.AppendLine();
				}

				// PurchaseDescription1 is preferred. Otherwise the compressed DescriptionComp
				// bytes are passed through Zip.UnZipData.
				if (drLineItems["PurchaseDescription1"] != DBNull.Value)
					sDescription = drLineItems["PurchaseDescription1"].ToString();
				else if (drLineItems["DescriptionComp"] != DBNull.Value)
					sDescription = Zip.UnZipData((byte[])drLineItems["DescriptionComp"]);

				// Remove any characters other than 0-9, a-z, A-Z, space and line feed.
				sDescription = Regex.Replace(sDescription, "[^0-9a-zA-Z \n]", string.Empty);

				// Split up the description into lines.
				string[] Lines = sDescription.Split(Environment.NewLine.ToCharArray(), StringSplitOptions.RemoveEmptyEntries);

				// The regex above removed "\r" but kept "\n", so splitting on the newline
				// characters breaks at "\n" and empty lines are dropped. Example:
				// "Door\n\nFrame\nTrim" gives "Door", "Frame" and "Trim", and only "Door" and
				// "Frame" become PID segments.
				for (int x = 0 ; x < Lines.Length ; x++)
				{
					if (x >= 2)
						break;
					else
					{
						TotalSegmentsInTransaction += 1;
						// A line of only spaces trims to empty, and MakeSafeString then pads it to
						// one space.
						string sLine = Lines[x].Trim();
						output.Append("PID");
						output.Append(m_sDelimiter);
						output.Append("F");
						output.Append(m_sDelimiter);
						output.Append(m_sDelimiter);
						output.Append(m_sDelimiter);
						output.Append(m_sDelimiter);
						output.Append(MakeSafeString(sLine, 1, 80));
						output.AppendLine();
					}
				}

				// REF PG is written for every line item, whether or not it has a description.
				TotalSegmentsInTransaction += 1;
				output.Append("REF");
				output.Append(m_sDelimiter);
				output.Append("PG");
				output.Append(m_sDelimiter);

				string FieldOne = "98705002";
				if (drLineItems["Field1"] != DBNull.Value)
				{
					FieldOne = drLineItems["Field1"].ToString();
				}

				string ProductType = "11";
				// A DBNull Field1 uses the fixed default above, which is in the "12" group. An
				// empty Field1, from a type 13 item with no master row, falls to the default "11".
				switch (FieldOne)
				{
					case "98709865":
					case "98709866":
					case "98709867":
					case "98709868":
					case "98705002":
						ProductType = "12";
						break;
					case "71455000":
					case "71455001":
					case "71455002":
					case "71455003":
					case "71455004":
					case "71455005":
					case "71455006":
					case "71455007":
					case "71455008":
					case "71455009":
					case "71455010":
					case "71455011":
					case "71455012":
					case "71455013":
					case "71455014":
					case "71455015":
					case "71455016":
					case "71455017":
					case "71455018":
					case "71455019":
					case "71455020":
					case "71455021":
					case "71455022":
					case "71455023":
					case "71455024":
					case "71455025":
					case "71455026":
					case "71455027":
					case "71455028":
						ProductType = "01";
						break;
					default:
						ProductType = "11";
						break;
				}
				output.Append(ProductType);
				output.AppendLine();
			}

			// TDS amounts are written in whole cents with no decimal point: 1234.5 formats as
			// "1,234.50" and becomes "123450". The second element is the total less both taxes.
			TotalSegmentsInTransaction += 1;
			output.Append("TDS");
			output.Append(m_sDelimiter);
			decimal total = Convert.ToDecimal(drInvoice["GrandTotal"]);
			string sTotal = total.ToString("N2");
			sTotal = sTotal.Replace(".", "");
			sTotal = sTotal.Replace(",", "");
			output.Append(MakeSafeString(sTotal, 1, 15));
			output.Append(m_sDelimiter);
			decimal GrandTotalMinusTax = Convert.ToDecimal(drInvoice["GrandTotalMinusTax"]);
			string sGrandTotalMinusTax = GrandTotalMinusTax.ToString("N2");
			sGrandTotalMinusTax = sGrandTotalMinusTax.Replace(".", "");
			sGrandTotalMinusTax = sGrandTotalMinusTax.Replace(",", "");
			output.Append(MakeSafeString(sGrandTotalMinusTax, 1, 15));
			output.AppendLine();

			// TAXES
			string sCode = string.Empty;
			// A TXI segment is written whenever the tax is not zero, including negative values. An
			// unknown group name becomes GS for the first tax and SP for the second. The amount
			// uses the column's own ToString with only commas removed, so it keeps its decimal
			// point, unlike the TDS and SAC amounts.
			if (Convert.ToDecimal(drInvoice["Tax1"]) != 0)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("TXI");
				output.Append(m_sDelimiter);
				switch ((drInvoice["GroupOneName"].ToString()))
				{
					case "GST": sCode = "GS"; break;
					case "HST": sCode = "TX"; break;
					case "PST": sCode = "SP"; break;
					default: sCode = "GS"; break;
				}
				output.Append(sCode);
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(drInvoice["Tax1"].ToString(), 1, 15).Replace(",", ""));
				output.AppendLine();
			}
			if (Convert.ToDecimal(drInvoice["Tax2"]) != 0)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("TXI");
				output.Append(m_sDelimiter);
				switch ((drInvoice["GroupTwoName"].ToString()))
				{
					case "GST": sCode = "GS"; break;
					case "HST": sCode = "TX"; break;
					case "PST": sCode = "SP"; break;
					default: sCode = "SP"; break;
				}
				output.Append(sCode);
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(drInvoice["Tax2"].ToString(), 1, 15).Replace(",", ""));
				output.AppendLine();
			}
			// A charge is written only when it is above zero. Its amount is in cents: 25.5 becomes
			// "25.50" and then "2550". The point is removed before the 15-character cut and commas
			// after it.
			if (Convert.ToDecimal(drInvoice["FreightCharges"]) > 0)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("SAC");
				output.Append(m_sDelimiter);
				output.Append("C");
				output.Append(m_sDelimiter);
				output.Append("D240");	//Delivery for Freight
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(Convert.ToDecimal(drInvoice["FreightCharges"]).ToString("N2").Replace(".", ""), 1, 15).Replace(",", ""));
				output.AppendLine();
			}
			if (Convert.ToDecimal(drInvoice["Packaging"]) > 0)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("SAC");
				output.Append(m_sDelimiter);
				output.Append("C");
				output.Append(m_sDelimiter);
				output.Append("D500");
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(Convert.ToDecimal(drInvoice["Packaging"]).ToString("N2").Replace(".", ""), 1, 15).Replace(",", ""));
				output.AppendLine();
			}

			if (Convert.ToDecimal(drInvoice["MiscCharges"]) > 0)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("SAC");
				output.Append(m_sDelimiter);
				output.Append("C");
				output.Append(m_sDelimiter);
				output.Append("F050");
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(Convert.ToDecimal(drInvoice["MiscCharges"]).ToString("N2").Replace(".", ""), 1, 15).Replace(",", ""));
				output.AppendLine();
			}

			// The credit memo total from the first query is written as a SAC segment with code
			// B800 when it is above zero.
			if (Convert.ToDecimal(drInvoice["Credits"]) > 0)
			{
				TotalSegmentsInTransaction += 1;
				output.Append("SAC");
				output.Append(m_sDelimiter);
				output.Append("C");
				output.Append(m_sDelimiter);
				output.Append("B800");
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(m_sDelimiter);
				output.Append(MakeSafeString(Convert.ToDecimal(drInvoice["Credits"]).ToString("N2").Replace(".", ""), 1, 15).Replace(",", ""));
				output.AppendLine();
			}

			// ISS carries the invoice-wide quantity from the first result set, with "0.00" written
			// as a fixed value in the next element.
			TotalSegmentsInTransaction += 1;
			output.Append("ISS");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(drInvoice["LineItemQuantityInInvoice"].ToString(), 1, 10));
			output.Append(m_sDelimiter);
			output.Append("EA");
			output.Append(m_sDelimiter);
			output.Append("0.00");
			output.Append(m_sDelimiter);
			output.Append("PN");
			output.AppendLine();
			// CTT counts the LineItems rows, which equals the number of IT1 segments written
			// above.
			TotalSegmentsInTransaction += 1;
			output.Append("CTT");
			output.Append(m_sDelimiter);
			output.Append(MakeSafeString(InvoiceInfo.Tables["LineItems"].Rows.Count.ToString(), 1, 6));
			output.AppendLine();

			// The count includes SE itself. With no REF CD, taxes, charges or credits, and no line
			// items, the count is 14. One line item with one PID and no IT3 makes it 17.
			TotalSegmentsInTransaction += 1;
			output.Append("SE");
			output.Append(m_sDelimiter);
			output.Append(TotalSegmentsInTransaction.ToString());
			output.Append(m_sDelimiter);
			output.Append(PadString(TransactionControlNumber.ToString(), 9, '0', true));
			output.AppendLine();

			// GE and IEA each report one enclosed unit and repeat the GS and ISA control numbers
			// as they were written there.
			output.Append("GE");
			output.Append(m_sDelimiter);
			output.Append("1");
			output.Append(m_sDelimiter);
			output.Append(GroupControlNumber.ToString());
			output.AppendLine();

			output.Append("IEA");
			output.Append(m_sDelimiter);
			output.Append("1");
			output.Append(m_sDelimiter);
			output.Append(PadString(InterchangeControlNumber.ToString(), 9, '0', true));
			output.AppendLine();

			// Save to a file
			Path = System.IO.Path.Combine(Path, drInvoice["InvoiceNumber"].ToString());
			StreamWriter writer = new StreamWriter(Path);
			writer.Write(output.ToString());
			writer.Flush();
			writer.Close();
			writer = null;
		}

		/// <summary>
		/// Cuts the input to MaxLength, then pads it to exactly MaxLength, so the result is always
		/// that long. Example: "STD2PLUS2" to 15, padded on the right, gains 6 spaces; an empty
		/// string to 10, padded on the left, becomes 10 spaces.
		/// </summary>
		string PadString(string Input, int MaxLength, char PaddingChar, bool PadLeft)
		{
			if (Input.Length > MaxLength)
				Input = Input.Substring(0, MaxLength);

			if (PadLeft)
				Input = Input.PadLeft(MaxLength, PaddingChar);
			else
				Input = Input.PadRight(MaxLength, PaddingChar);

			return Input;
		}

		/// <summary>
		/// Removes "!" and the "*" element delimiter, drops carriage returns and turns line feeds,
		/// which end a segment, into spaces, then cuts to MaxLength. A value shorter than
		/// MinLength is right-padded with spaces, so "AB" with min 5 becomes "AB   ".
		/// </summary>
		string MakeSafeString(string Input, int MinLength, int MaxLength)
		{
			Input = Input.Replace("!", "");
			Input = Input.Replace("*", "");
			Input = Input.Replace("\r", "");
			Input = Input.Replace("\n", " ");
			if (Input.Length > MaxLength)
				Input = Input.Substring(0, MaxLength);
			// Every call in this class passes a MinLength no larger than MaxLength, so the result
			// stays between the two. "ABC" with both set to 2 becomes "AB".
			if (Input.Length < MinLength)
				Input = PadString(Input, MinLength, ' ', false);

			return Input;
		}
	}
}
