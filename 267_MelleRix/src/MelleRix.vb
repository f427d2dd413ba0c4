' Turns invoices into X12 810 invoice interchange files, one text file per invoice ID, written
' into the given folder. Run opens a single SQL connection and calls Create_EDI_file for each ID
' in list order. For each invoice, Create_EDI_file first loads the three control numbers from
' SequentialNumbers into shared fields. It then reads the invoice header row and its line items
' and appends segments built by the Format_ helpers, which read those same fields so that opening
' and closing envelope segments match. Outside debug mode, the numbers used are logged in
' STD_InvoicesToEDI and then each sequence is advanced by one; checks that fail while building set
' RaiseErrorFlag, which mails the written file for review.
Imports ZALDETIA.SchedulerNET
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Globalization.CultureInfo
''' <summary>
''' Implements the scheduler's invoice-sending interface; one instance keeps control numbers, the
''' last ITD code and the error flag between calls, so an instance processes one invoice at a time.
''' </summary>
Public Class MelleRix
    Implements ZALDETIA.SchedulerNET.IInvoiceSending

    'Constants
    Private Const sTRANSACTIONCONTROLNUMBERFIELDNAME As String = "SolvinoInvoiceEDITransactionControlNumber"
    Private Const sINTERCHANGECONTROLNUMBERFIELDNAME As String = "SolvinoInvoiceEDIInterchangeControlNumber"
    Private Const sGROUPCONTROLNUMBERFIELDNAME As String = "SolvinoInvoiceEDIGroupControlNumber"


    'variables
    Private myITD As String
    ''' <summary>
    ''' Written into the ISA segment as "1" when True and "0" when False.
    ''' </summary>
    Private bAckReq As Boolean = True
    ''' <summary>
    ''' Changes four things: the ISA indicator becomes "T" instead of "P", the file name gets a
    ''' "_v2.dat" suffix, EdiFileWritten is raised, and no logging or sequence advance is done.
    ''' </summary>
    Private bDebugMode As Boolean = False
    ''' <summary>
    ''' Rate multiplied by the subtotal in Format_ITD; the setter accepts only values from 0 up to
    ''' but not including 1.
    ''' </summary>
    Private myDiscprct As Double = 0.02
    ''' <summary>
    ''' Control numbers for ST/SE, ISA/IEA and GS/GE; reloaded from the database by
    ''' SetControlNumbers at the start of every invoice, then raised by one after a non-debug file
    ''' is written.
    ''' </summary>
    Private lEDITransactionControlNumber As Long = 0
    Private lEDIInterchangeControlNumber As Long = 0
    Private lEDIGroupControlNumber As Long = 0
    ''' <summary>
    ''' Set by Create_EDI_file when the store number is empty or the computed subtotal disagrees;
    ''' Run clears it before each invoice.
    ''' </summary>
    Private RaiseErrorFlag As Boolean = False

    'FileWrittenEvent
    Public Event EdiFileWritten(ByVal x As String)
    'Encapsulation
    Private ReadOnly Property Delimiter() As String
        Get
            ' Element separator for every segment; Condom and the description cleanup strip "*"
            ' from data so a value cannot add extra elements.
            Return "*"
        End Get
    End Property
    ''' <summary>
    ''' Terms code chosen for the current invoice, stored in the Terms column of the log row.
    ''' </summary>
    Private ReadOnly Property CurrentITD() As String
        Get
            Return myITD
        End Get
    End Property
    Public Property AcknowledgementRequired() As Boolean
        Get
            Return bAckReq
        End Get
        Set(ByVal value As Boolean)
            bAckReq = value
        End Set
    End Property
    Public Property Debug() As Boolean
        Get
            Return bDebugMode
        End Get
        Set(ByVal value As Boolean)
            bDebugMode = value
        End Set
    End Property
    ''' <summary>
    ''' A value outside the range 0 to 1 (for example 1.5) is ignored and the previous rate stays.
    ''' </summary>
    Private Property DiscountPrct() As Double
        Get
            Return myDiscprct
        End Get
        Set(ByVal value As Double)
            If value >= 0 And value < 1 Then
                myDiscprct = value
            End If
        End Set
    End Property

    'interface opérations
    Public Function Run(ByVal InvoiceIDs As System.Collections.Generic.List(Of String), ByVal ConnectionString As String, ByVal Path As String) As Boolean Implements ZALDETIA.SchedulerNET.IInvoiceSending.Run
        ' An empty list opens no connection and still returns True.
        If InvoiceIDs.Count > 0 Then
            Dim sqlconn As SqlConnection = Nothing
            Try
                sqlconn = New SqlConnection(ConnectionString)
                sqlconn.Open()
                ' All invoices share the open connection; an exception from one invoice ends the
                ' loop, so later IDs are not processed, while files already written stay on disk.
                For i As Integer = 0 To InvoiceIDs.Count - 1
                    ' Cleared per invoice so a problem found on one invoice does not send a mail
                    ' for the next.
                    Me.RaiseErrorFlag = False
                    Create_EDI_file(InvoiceIDs(i), sqlconn, Path)
                Next
            Catch ex As Exception
                Throw ex
            Finally
                ' Closes and disposes only when the connection reached the Open state.
                If sqlconn IsNot Nothing AndAlso sqlconn.State = ConnectionState.Open Then
                    sqlconn.Close()
                    sqlconn.Dispose()
                    sqlconn = Nothing
                End If
            End Try
        End If
        ' Returns True whenever no exception reaches here; errors caught inside
        ' InsertTransactionRecord, IncrementTransactionNumbers or SendMail do not change it.
        Return True
    End Function
    'Méthodes privées - Database operations 


    Private Function InsertTransactionRecord(ByVal sqlconn As SqlConnection, ByVal invoiceID As String) As Boolean
        ' Logs the control numbers used by the file just written; True only when at least one row
        ' was inserted, and False on any exception.
        Dim success As Boolean = False
        Dim sqlf As String
        Dim sqlc As SqlCommand
        Try

            ' Stores the control numbers this file used, before they are advanced. Terms is
            ' this invoice's ITD code, kept in myITD; Nothing is stored as an empty string.
            sqlf = "Insert into STD_InvoicesToEDI (InvoiceID,PartnerID,TransactionControlNumber,GroupControlNumber,InterchangeControlNumber,Terms) values (@InvoiceID,'TIMBRMART'," & Me.lEDITransactionControlNumber.ToString & "," & Me.lEDIGroupControlNumber.ToString & "," & Me.lEDIInterchangeControlNumber & ",@Terms)"
            sqlc = New SqlCommand(sqlf, sqlconn)
            sqlc.Parameters.AddWithValue("@InvoiceID", If(invoiceID, ""))
            sqlc.Parameters.AddWithValue("@Terms", If(CurrentITD, ""))
            If sqlc.ExecuteNonQuery > 0 Then
                success = True
            End If

        Catch ex As Exception
            success = False

        End Try
        Return success
    End Function
    ''' <summary>
    ''' Must run after InsertTransactionRecord, so the log row holds the numbers printed in the
    ''' file. Example: a file written with transaction number 41 is logged as 41, then the database
    ''' and the field both become 42.
    ''' </summary>
    Private Sub IncrementTransactionNumbers(ByVal sqlConn As SqlConnection)
        Try
            ' The statements are built before the fields are raised, so each one stores the file's
            ' number plus one.
            Dim sqlST As String = "Update SequentialNumbers set SequenceNumber = " & Me.lEDITransactionControlNumber + 1 & " where IndexKey = '" & sTRANSACTIONCONTROLNUMBERFIELDNAME & "'"
            Dim sqlISA As String = "Update SequentialNumbers set SequenceNumber = " & Me.lEDIInterchangeControlNumber + 1 & " where IndexKey = '" & sINTERCHANGECONTROLNUMBERFIELDNAME & "'"
            Dim sqlGS As String = "Update SequentialNumbers set SequenceNumber = " & Me.lEDIGroupControlNumber + 1 & " where IndexKey = '" & sGROUPCONTROLNUMBERFIELDNAME & "'"
            Me.lEDITransactionControlNumber += 1
            Me.lEDIInterchangeControlNumber += 1
            Me.lEDIGroupControlNumber += 1
            Dim sqCST As New SqlCommand(sqlST, sqlConn)
            Dim sqlCISA As New SqlCommand(sqlISA, sqlConn)
            Dim sqlCGS As New SqlCommand(sqlGS, sqlConn)
            ' Runs three independent updates in this order; an exception from one skips those
            ' after it and is caught below.
            sqCST.ExecuteNonQuery()
            sqlCISA.ExecuteNonQuery()
            sqlCGS.ExecuteNonQuery()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Builds the whole interchange for one invoice in one string, tracking lineCount for SE and
    ''' ItemDetailLineNumber for CTT, then writes it and does logging or mailing.
    ''' </summary>
    Private Sub Create_EDI_file(ByVal InvoiceID As String, ByVal sqlconn As SqlConnection, ByVal Path As String)
        Dim FreightTotal As Double = 0
        ' Must come first: Format_ISA, Format_GS and Format_ST read the control numbers this call
        ' loads.
        Me.SetControlNumbers(sqlconn)

        Dim subtotal As Double = 0
        Dim EDIErrorMessage As String = ""
        Dim TotalQty As Integer = 0
        Dim IsCreditMade As Boolean = False

        Dim ItemCode As String
        Dim ItemDescription As String
        Dim ItemDetailLineNumber As Integer

        'taxes var
        Dim GrandTotalAmount As Double
        Dim SubTotalAmount As Double
        Dim Tax1Amount As Double
        Dim Tax2Amount As Double


        Dim IT1Line As String
        Dim CTPLine As String

        'itemvars
        Dim FinalDescription As String
        Dim ListPrice As Double
        Dim actualPrice As Double
        Dim itemDiscountPrct As Double
        Dim moneyoff As Double
        Dim qty As Double
        Dim PODiscountValue As Double


        'description vars
        Dim increment As Integer
        Dim isComplete As Boolean
        Dim partialString As String
        Dim splitPosition As Integer

        ' Returns one header row. Clients and ClientsTaxCodes are inner joined, so an invoice
        ' whose client has no tax code gives no row. Shipping columns come from a left join and
        ' may be DBNull, which ToString turns into an empty string. ParentQuote is the invoice
        ' number of the parent quote in QuotesToQuotes, used for credits.
        Dim sql As String = "SELECT Clients.BillName AS BillingName, clients.BillAddress1 AS BillingAddress1, Clients.BillAddress2 AS BillingAddress2," &
                        "clients.BillCity AS BillCity, clients.BillState AS BillProvince, clients.BillZip AS BillZipCode, " &
                        "dbo.QuoteShippingAddress.Name AS ShippingName, dbo.QuoteShippingAddress.Address1 AS ShipAddress1, " &
                        "dbo.QuoteShippingAddress.Address2 AS ShipAddress2, dbo.QuoteShippingAddress.City AS ShipCity, " &
                        "dbo.QuoteShippingAddress.State AS ShipProvince, dbo.QuoteShippingAddress.PostalCode AS ShipZipCode, " &
                        "dbo.ClientsTaxCodes.Name AS TaxCodeName, " &
                        "dbo.ClientsTaxCodes.StateRate AS TaxProvinceRate, dbo.ClientsTaxCodes.CountyRate AS TaxCountryRate, " &
                        "dbo.ClientsTaxCodes.GroupOneName AS Tax1Name , dbo.ClientsTaxCodes.GroupTwoName AS Tax2Name , dbo.Invoices.PayTermsCode, " &
                        "dbo.Invoices.Tax2, dbo.Invoices.Tax1, dbo.Invoices.SubTotal, dbo.Invoices.GrandTotal," &
                        "dbo.Invoices.FreightCharges, dbo.Invoices.ExtraCharges,  dbo.Invoices.MiscCharges , dbo.Clients.ExtraField19, dbo.Clients.ExtraField20, dbo.Clients.ExtraField21, " &
                        "dbo.Clients.ExtraField22, dbo.Quotes.FirstOrderDate, dbo.Quotes.PONumber, dbo.Invoices.InvoiceNumber, " &
                        " dbo.Invoices.InvoiceDate, dbo.Clients.ExtraField2 AS StoreNumber, " &
                        "ISNULL((CAST(dbo.UnCompressData(Quotes.QuoteHeaderComp)AS XML)).value('(/QuoteHeaderXML/QuoteHeaderData/QuoteHeader/comment/@Value)[1]','VARCHAR(8000)'),'') AS AuthNumber, " &
                        "(SELECT top 1 Invoices_1.InvoiceNumber FROM Invoices INNER JOIN  QuotesToQuotes ON Invoices.QuoteID = QuotesToQuotes.ChildQuoteID INNER JOIN " &
                        "Invoices AS Invoices_1 ON QuotesToQuotes.ParentQuoteID = Invoices_1.QuoteID where Invoices.invoiceid = @InvoiceID) as ParentQuote " &
                        "FROM dbo.ClientsTaxCodes INNER JOIN dbo.Invoices INNER JOIN " &
                        "dbo.Quotes ON dbo.Invoices.QuoteID = dbo.Quotes.QuoteID INNER JOIN " &
                        "dbo.Clients ON dbo.Invoices.ClientID = dbo.Clients.ClientID ON " &
                        "dbo.ClientsTaxCodes.ID = dbo.Clients.ClientTaxCodeID LEFT OUTER JOIN " &
                        "dbo.QuoteShippingAddress ON dbo.Quotes.QuoteID = dbo.QuoteShippingAddress.QuoteID LEFT OUTER JOIN " &
                        "dbo.QuoteBillingAddress ON dbo.Quotes.QuoteID = dbo.QuoteBillingAddress.QuoteID where Invoices.InvoiceID = @InvoiceID"
        Dim datare As SqlDataReader
        Dim mydataset As New DataSet
        Dim myinvoicerow As System.Data.DataRow
        Dim comm As New SqlCommand(sql, sqlconn)
        comm.Parameters.AddWithValue("@InvoiceID", InvoiceID)
        Dim myAdapter As New SqlDataAdapter(comm)
        myAdapter.Fill(mydataset)
        mydataset.Tables(0).TableName = "Invoice"
        ' With no matching row, Rows(0) throws and Run rethrows, stopping the batch.
        myinvoicerow = mydataset.Tables("Invoice").Rows(0)
        Dim invoice As String = ""
        ' Counts segments from ST through SE inclusive; ISA and GS are built before counting
        ' starts and are never counted.
        Dim lineCount As Integer = 0

        ' Val reads only "." as a decimal point, so the comma is replaced first; "-12,50" becomes
        ' "-12.50", giving -12.5 and marking the document as a credit.
        If Val(myinvoicerow("GrandTotal").ToString.Replace(",", ".")) >= 0 Then
            IsCreditMade = False
        Else
            IsCreditMade = True
        End If

        ' Interchange and group headers; these use the control numbers loaded above.
        invoice = Format_ISA("ZZ", "STD2PLUS2", "ZZ", "TIMBRMART")
        invoice += Format_GS("STD2PLUS2", "TIMBRMART")
        invoice += Format_ST()
        lineCount += 1
        'BIG segment
        invoice = invoice & format_BIG(CDate(myinvoicerow("InvoiceDate")), myinvoicerow("InvoiceNumber").ToString, CDate(myinvoicerow("FirstOrderDate")), myinvoicerow("PONumber").ToString, IsCreditMade)
        lineCount += 1
        'CURsegment
        invoice = invoice & "CUR" & Delimiter & "SU" & Delimiter & "CAD" & vbCrLf
        lineCount += 1
        'REF segments
        invoice = invoice & "REF" & Delimiter & "GT" & Delimiter & "R123456789" & vbCrLf
        lineCount += 1
        invoice = invoice & "REF" & Delimiter & "TX" & Delimiter & "1234567890" & vbCrLf
        lineCount += 1

        Dim store As String
        store = myinvoicerow("StoreNumber").ToString
        ' Store number from client ExtraField2; the segment is written even when empty, and that
        ' case is flagged below.
        invoice = invoice & "REF" & Delimiter & "ST" & Delimiter & store & vbCrLf
        lineCount += 1
        'shipping cost calculcator
        If IsCreditMade = True Then
            ' Credits also carry the parent invoice number in a REF OI segment.
            invoice &= "REF" & Delimiter & "OI" & Delimiter & myinvoicerow("ParentQuote").ToString & vbCrLf
            lineCount += 1
        End If
        ' FreightTotal sums freight, extra and misc charges; for example 25.00 + 0 + 5.50 gives
        ' 30.50, sent later as a SAC amount of 3050.
        If Val(myinvoicerow("FreightCharges").ToString.Replace(",", ".")) <> 0 Then
            FreightTotal += Val(myinvoicerow("FreightCharges").ToString.Replace(",", "."))
        End If
        If Val(myinvoicerow("ExtraCharges").ToString.Replace(",", ".")) <> 0 Then
            FreightTotal += Val(myinvoicerow("ExtraCharges").ToString.Replace(",", "."))
        End If
        If Val(myinvoicerow("MiscCharges").ToString.Replace(",", ".")) <> 0 Then
            FreightTotal += Val(myinvoicerow("MiscCharges").ToString.Replace(",", "."))
        End If
        If store.Length = 0 Then
            Me.RaiseErrorFlag = True
            EDIErrorMessage &= vbCrLf & "Invalid store number in N1 ST"
        End If
        'N1 
        invoice &= "N1" & Delimiter & "RI" & Delimiter & Condom("Example Millwork Co.", 35) & vbCrLf
        lineCount += 1
        invoice &= "N3" & Delimiter & "100 Example Street" & vbCrLf
        lineCount += 1
        invoice &= "N4" & Delimiter & "Sampleville" & Delimiter & "QC" & Delimiter & "A1A 1A1" & vbCrLf
        lineCount += 1
        ' Ship-to block from the quote's shipping address; Condom drops "!" and "*" and cuts each
        ' value to the given length (35, 30, 2 or 9).
        invoice &= "N1" & Delimiter & "ST" & Delimiter & Condom(myinvoicerow("ShippingName").ToString, 35) & vbCrLf
        lineCount += 1
        invoice &= "N3" & Delimiter & Condom(myinvoicerow("ShippingName").ToString, 35) & Delimiter & Condom(myinvoicerow("ShipAddress1").ToString, 35) & vbCrLf
        lineCount += 1
        invoice &= "N4" & Delimiter & Condom(myinvoicerow("ShipCity").ToString, 30) & Delimiter & Condom(myinvoicerow("ShipProvince").ToString, 2) & Delimiter & Condom(myinvoicerow("ShipZipCode").ToString, 9) & vbCrLf
        lineCount += 1
        ' Fixed supplier and sold-to party blocks; only ship-to comes from the invoice.
        invoice &= "N1" & Delimiter & "SU" & Delimiter & Condom("Example Millwork Co.", 35) & Delimiter & "92" & Delimiter & "25000" & vbCrLf
        lineCount += 1
        invoice &= "N3" & Delimiter & Condom("Example Millwork Co.", 35) & Delimiter & Condom("100 Example Street", 35) & vbCrLf
        lineCount += 1
        invoice &= "N4" & Delimiter & Condom("Sampleville", 30) & Delimiter & Condom("QC", 2) & Delimiter & Condom("A1A 1A1", 9) & vbCrLf
        lineCount += 1

        invoice &= "N1" & Delimiter & "SO" & Delimiter & Condom("Sample Hardware Co.", 35) & vbCrLf
        lineCount += 1
        invoice &= "N3" & Delimiter & "200 Sample Road NE" & vbCrLf
        lineCount += 1
        invoice &= "N4" & Delimiter & "Exampletown" & Delimiter & "AB" & Delimiter & "B2B 2B2" & vbCrLf
        lineCount += 1

        ' ITD
        If IsCreditMade = True Then
            ' Credits always get ITD "14" without calling Format_ITD, so myITD is set here
            ' directly.
            invoice &= "ITD" & Delimiter & "14" & vbCrLf
            myITD = "14"
            lineCount += 1
        Else
            ' Invoices map their payment terms text through Format_ITD, which also sets myITD.
            invoice &= Format_ITD(myinvoicerow("PayTermsCode").ToString, CDate(myinvoicerow("InvoiceDate")), CDate(myinvoicerow("FirstOrderDate")), Val(myinvoicerow("SubTotal").ToString.Replace(",", ".")), False)
            lineCount += 1

        End If


        'DTM

        invoice &= Format_DTM(CDate(myinvoicerow("InvoiceDate")))
        lineCount += 1

        ' Returns every line item of the quotes that have work orders on this invoice, ordered by
        ' line number. InvoiceQty sums the work-order quantities invoiced on this invoice for that
        ' item, or 0 when none. The loop reads columns by position (7 DealerPrice, 8 Quantity, 9
        ' InvoiceQty, 10 ListPrice), so the column order must not change.
        Dim CMDSP As New SqlCommand("SELECT dbo.LineItemMaster.LineNumber, dbo.LineItems.ProductCode, dbo.LineItems.ConfiguratorType, " &
                "dbo.UnCompressData(dbo.LineItems.DescriptionComp) AS FullDescription, dbo.ItemMasters.PurchaseDescription1, " &
                "dbo.ItemMasters.Field1, dbo.ItemMasters.Field2, dbo.LineItems.DealerPrice, dbo.LineItems.Quantity, " &
                "ISNULL((SELECT SUM(dbo.WorkOrders.WOQuantity) AS Expr1 " &
                "FROM dbo.InvoicedWorkOrders INNER JOIN dbo.WorkOrders ON dbo.InvoicedWorkOrders.WorkOrderID = dbo.WorkOrders.WorkOrderID " &
                "WHERE (dbo.InvoicedWorkOrders.LineItemID = dbo.LineItems.LineItemID) AND (dbo.InvoicedWorkOrders.InvoiceID = @InvoiceID)), 0) AS InvoiceQty, " &
                "dbo.LineItems.ListPrice FROM dbo.LineItems INNER JOIN dbo.LineItemMaster ON dbo.LineItems.LineItemMasterID = dbo.LineItemMaster.LineItemMasterID " &
                "LEFT OUTER JOIN dbo.ItemMasters ON dbo.LineItems.ProductCode = dbo.ItemMasters.Code " &
                "WHERE (dbo.LineItems.LineItemID IN " &
                  "(SELECT LineItems_1.LineItemID " &
                    "FROM dbo.InvoicedWorkOrders AS InvoicedWorkOrders_1 INNER JOIN dbo.Quotes ON " &
                      "InvoicedWorkOrders_1.QuoteID = dbo.Quotes.QuoteID INNER JOIN dbo.LineItemMaster AS LineItemMaster_1 ON " &
                      "dbo.Quotes.QuoteID = LineItemMaster_1.QuoteID INNER JOIN dbo.LineItems AS LineItems_1 ON " &
                      "LineItemMaster_1.LineItemMasterID = LineItems_1.LineItemMasterID WHERE (InvoicedWorkOrders_1.InvoiceID = @InvoiceID))) ORDER BY dbo.LineItemMaster.LineNumber", sqlconn)
        CMDSP.Parameters.AddWithValue("@InvoiceID", InvoiceID)
        datare = CMDSP.ExecuteReader
        ItemDetailLineNumber = 0


        While (datare.Read())

            actualPrice = 0
            moneyoff = 0
            qty = 0
            ListPrice = 0
            PODiscountValue = 0




            ' Counts the IT1 segment written for this item.
            lineCount += 1
            'FIXING DISCOUNTS
            'GET THE PO LINE diSCOUNT
            actualPrice = Val(datare.GetValue(7).ToString.Replace(",", "."))
            qty = Val(datare.GetValue(9).ToString.Replace(",", "."))
            ListPrice = Val(datare.GetValue(8).ToString.Replace(",", "."))
            moneyoff = Val(datare.GetValue(10).ToString.Replace(",", "."))
            If ListPrice < 0 Then
                ListPrice = ListPrice * -1
            End If
            PODiscountValue = ListPrice - qty
            ' TotalQty is an Integer, so each sum is rounded to a whole number, with halves going
            ' to the even number. subtotal adds dealer price times invoiced quantity and is
            ' checked against the stored subtotal after the loop.
            TotalQty += qty
            'SO FOR NOW LET'S UPDATE SUBTOTAL
            subtotal += (actualPrice * qty)

            ItemCode = ""
            ItemDescription = ""

            ItemCode = datare.GetValue(1).ToString


            If Not datare.GetValue(6).GetType() Is GetType(System.DBNull) Then
                ItemDescription = datare.GetValue(6).ToString
            Else
                ItemDescription = "999999999993"
            End If

            ItemDetailLineNumber += 1

            'IT1 BLOCK

            IT1Line = "IT1" & Delimiter & Delimiter & qty.ToString & Delimiter & "EA" & Delimiter & moneyoff.ToString("0.000", InvariantCulture) & Delimiter & Delimiter & "VN" & Delimiter & ItemCode

            ' IT1 carries invoiced quantity, list price with three decimals and the product code.
            invoice &= IT1Line & vbCrLf

            ' IT3 is written only when less was invoiced than ordered.
            If PODiscountValue > 0 Then    'we have an IT3 to print
                invoice &= "IT3" & Delimiter & Delimiter & Delimiter & Delimiter & PODiscountValue.ToString & vbCrLf
                lineCount += 1
            End If
            itemDiscountPrct = 0

            ' Discount percent from list to dealer price: list 100 and dealer 80 give (1 - 0.8) *
            ' 100 = 20.000, and the CTP amount off is 20.00. A zero list price leaves 0 to avoid
            ' dividing by zero.
            If moneyoff <> 0 Then
                itemDiscountPrct = (1 - (actualPrice / moneyoff)) * 100
            End If


            ' CTP holds the extended dealer amount (dealer price × quantity), the quantity, the
            ' discount percent and the per-unit amount off.
            CTPLine = "CTP" & Delimiter & Delimiter & Delimiter & (actualPrice * qty).ToString("0.00", InvariantCulture) & Delimiter & qty.ToString & Delimiter & "EA" & Delimiter & "SEL" & Delimiter & itemDiscountPrct.ToString("0.000", InvariantCulture) & Delimiter & (moneyoff - actualPrice).ToString("0.00", InvariantCulture) & vbCrLf
            invoice &= CTPLine

            lineCount += 1


            FinalDescription = ""

            ' Uses the item master's PurchaseDescription1 when present, otherwise the line item's
            ' full description. It then removes "!" and "*", keeps the first three comma-separated
            ' pieces and normalizes whitespace and characters.
            If Not datare.GetValue(4).GetType() Is GetType(System.DBNull) Then
                FinalDescription = datare.GetValue(4).ToString
            Else
                FinalDescription = datare.GetValue(3).ToString
            End If
            'take in the final description remove the soft tabs and measure it.
            FinalDescription = MakeFriendlyDescription(DescriptionCutter(FinalDescription.Replace("!", " ").Replace("*", " "), ",", 2))
            isComplete = False
            increment = 0
            ' Writes at most two PID segments of up to 80 characters each, breaking at the last
            ' space when possible; text beyond the second piece is not sent.
            While increment < 2 And Not isComplete
                partialString = ""
                ' A text of exactly 80 characters goes through the split branch:
                ' DescriptionSplitter returns -1, all 80 are taken, and the next pass finds an
                ' empty remainder and stops.
                If FinalDescription.Length >= 80 Then


                    splitPosition = DescriptionSplitter(FinalDescription, 80)

                    If splitPosition > 0 Then
                        partialString = FinalDescription.Substring(0, splitPosition)
                        FinalDescription = Right(FinalDescription, FinalDescription.Length - splitPosition)
                    Else
                        partialString = FinalDescription.Substring(0, 80)
                        FinalDescription = Right(FinalDescription, FinalDescription.Length - 80)

                    End If
                Else
                    partialString = FinalDescription
                    isComplete = True
                End If

                ' A split at a space leaves that space at the start of the remainder, so it is
                ' removed here.
                If partialString.StartsWith(" ") Then partialString = Right(partialString, partialString.Length - 1)


                If partialString.Length > 0 Then
                    invoice &= "PID" & Delimiter & "F" & Delimiter & Delimiter & Delimiter & Delimiter & partialString & vbCrLf
                    lineCount += 1
                Else
                    ' An empty piece ends the loop without writing a PID.
                    isComplete = True
                End If

                increment += 1
            End While

        End While
        datare.Close()
        datare = Nothing


        GrandTotalAmount = 0
        Tax1Amount = 0
        Tax2Amount = 0
        SubTotalAmount = 0

        'getting amounts with decimal
        GrandTotalAmount = Val(myinvoicerow("GrandTotal").ToString.Replace(",", "."))
        SubTotalAmount = Val(myinvoicerow("SubTotal").ToString.Replace(",", "."))
        ' Both values are rounded to cents before comparing; a mismatch is only flagged and
        ' mailed, and the file is still written.
        If Math.Round(SubTotalAmount, 2) <> Math.Round(subtotal, 2) Then
            Me.RaiseErrorFlag = True
            EDIErrorMessage &= vbCrLf & "Subtotal = " & SubTotalAmount.ToString & " vs calculated subtotal : " & subtotal.ToString
        End If
        Tax1Amount = Val(myinvoicerow("Tax1").ToString.Replace(",", "."))
        ' Tax amounts go into TXI below; TDS carries grand total and subtotal as cents with no
        ' decimal point.
        Tax2Amount = Val(myinvoicerow("Tax2").ToString.Replace(",", "."))

        'TDS
        invoice &= "TDS" & Delimiter & FromNumberToShortAmountFormat(GrandTotalAmount) & Delimiter & FromNumberToShortAmountFormat(SubTotalAmount) & vbCrLf
        lineCount += 1
        'we have taxes
        Dim bIshst As Boolean = False
        ' The tax name is compared ignoring case and spaces; HST sends Tax1 under "OH", otherwise
        ' non-zero Tax1 and Tax2 go out as separate "GS" and "PS" lines with four decimals.
        If myinvoicerow("Tax1Name").ToString.ToUpper.Replace(" ", "") = "HST" Then
            bIshst = True
        End If
        If myinvoicerow("Tax1Name").ToString.ToUpper.Replace(" ", "") = "GST" Then
            bIshst = False
        End If
        If bIshst = True Then ' TXI* OH*2.0000
            invoice &= "TXI" & Delimiter & "OH" & Delimiter & Tax1Amount.ToString("0.0000", InvariantCulture) & vbCrLf
            lineCount += 1
        Else
            If Tax1Amount <> 0 Then
                invoice &= "TXI" & Delimiter & "GS" & Delimiter & Tax1Amount.ToString("0.0000", InvariantCulture) & vbCrLf
                lineCount += 1
            End If
            If Tax2Amount <> 0 Then
                invoice &= "TXI" & Delimiter & "PS" & Delimiter & Tax2Amount.ToString("0.0000", InvariantCulture) & vbCrLf
                lineCount += 1
            End If
        End If


        'shipping amount
        'SAC*A*E065****2500**02***FREIGHT

        If FreightTotal <> 0 Then
            ' A negative total is made positive and sent with "A" and "E065". A positive credit
            ' uses "A" and "C030", and a positive invoice uses "C" and "C030".
            If FreightTotal < 0 Then
                FreightTotal = FreightTotal * -1
                invoice &= "SAC" & Delimiter & "A" & Delimiter & "E065" & Delimiter & Delimiter & Delimiter & FromNumberToShortAmountFormat(CDbl(FreightTotal)) & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & "02" & Delimiter & Delimiter & Delimiter & "FREIGHT" & vbCrLf
            Else
                If IsCreditMade = True Then
                    invoice &= "SAC" & Delimiter & "A" & Delimiter & "C030" & Delimiter & Delimiter & Delimiter & FromNumberToShortAmountFormat(CDbl(FreightTotal)) & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & "02" & Delimiter & Delimiter & Delimiter & "FREIGHT" & vbCrLf
                Else
                    invoice &= "SAC" & Delimiter & "C" & Delimiter & "C030" & Delimiter & Delimiter & Delimiter & FromNumberToShortAmountFormat(CDbl(FreightTotal)) & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & Delimiter & "02" & Delimiter & Delimiter & Delimiter & "FREIGHT" & vbCrLf
                End If
            End If
            lineCount += 1

        End If
        'invoice iss and line count
        invoice &= Format_ISS(TotalQty) & vbCrLf
        lineCount += 1
        ' CTT counts IT1 lines, not all segments; for example three items give "CTT*3".
        invoice &= "CTT" & Delimiter & CType(ItemDetailLineNumber, String) & vbCrLf
        lineCount += 1
        ' The second increment counts the SE segment itself, because SE must report its own line
        ' too.
        lineCount += 1
        invoice &= format_SE(lineCount)
        invoice &= Format_GE()
        invoice &= Format_IEA()
        ' The file name is the invoice number with no extension, or with "_v2.dat" in debug mode;
        ' an existing file with that name is replaced.
        If Not Path.EndsWith("\") Then Path = Path & "\"

        Path &= myinvoicerow("InvoiceNumber").ToString
        If Me.Debug Then Path &= "_v2.dat"
        writefile(invoice, Path)

        If Me.Debug = True Then
            RaiseEvent EdiFileWritten(Path)
        End If

        'Do not update the sequence numbers if in debug mode.
        'Debug mode is used to test invoices and we dont want to skip sequence numbers

        If Me.Debug = False Then
            'records that this invoice was exported
            InsertTransactionRecord(sqlconn, InvoiceID)
            ' Runs after the log insert, so the logged numbers are the ones printed in this file.
            IncrementTransactionNumbers(sqlconn)
        End If

        ' The header dataset and adapter are disposed only after the last use of myinvoicerow
        ' above.
        myAdapter.Dispose()
        mydataset.Dispose()

        'if the internal error flag is raised, we go here, not from an actual exception probleem
        If Me.RaiseErrorFlag = True Then
            ' The mail attaches the file just written, using the full path built above.
            SendMail("it@sample.example", "accounting@sample.example", "", "Document has errors", "EDI Internal error" & vbCrLf & EDIErrorMessage, Path)
        End If
    End Sub
    'Méthodes privées
    Private Sub writefile(ByVal myEdiFile As String, ByVal path As String)
        ' StreamWriter with only a path creates or overwrites the file with UTF-8 encoding.
        Dim sw As New IO.StreamWriter(path)
        sw.Write(myEdiFile)
        sw.Flush()
        sw.Close()
        sw = Nothing

    End Sub


    ''' <summary>
    ''' Keeps the first SplitIndex + 1 pieces and joins them again with the splitter; "A,B,C,D" with
    ''' index 2 gives "A,B,C", and "A,B" stays "A,B". Text without the splitter, or any exception,
    ''' returns the input unchanged. CChar uses only the first character of splitter.
    ''' </summary>
    Private Function DescriptionCutter(ByVal desc As String, ByVal splitter As String, ByVal SplitIndex As Integer) As String

        Dim myString As String = ""
        Dim str() As String
        Dim FoundChar As Integer
        Dim myIndex As Integer
        Dim myLastIndex As Integer
        Try
            FoundChar = 0
            str = desc.Split(CChar(splitter))
            myLastIndex = 0
            If str.Length > SplitIndex Then
                myLastIndex = SplitIndex
            Else
                If str.Length = 0 Then
                    myLastIndex = -1
                Else
                    myLastIndex = str.Length - 1
                End If
            End If
            myIndex = 0
            myString = str(0)
            If myLastIndex >= 1 Then
                For myIndex = 1 To myLastIndex
                    myString = myString & splitter & str(myIndex)
                Next

            Else
                myString = desc


            End If
        Catch ex As Exception
            myString = desc

        End Try
        Return myString
    End Function
    ''' <summary>
    ''' Attachments are a semicolon-separated list of paths, each trimmed; an empty string sends no
    ''' attachment. Any failure while building or sending is written to the console and not
    ''' rethrown.
    ''' </summary>
    Public Shared Sub SendMail(ByVal strFrom As String, ByVal strTo As String, ByVal strCC As String, ByVal strSubject As String, ByVal strBody As String, ByVal strAttachments As String)
        Dim mailMsg As MailMessage = Nothing
        Dim SMTP As SmtpClient = Nothing
        Try
            mailMsg = New MailMessage(New MailAddress(strFrom), New MailAddress(strTo))

            With mailMsg
                .Subject = strSubject
                .Body = strBody
                If Not strAttachments.Equals(String.Empty) Then
                    Dim attachments As String() = strAttachments.Split(";"c)
                    For Each attachment As String In attachments
                        .Attachments.Add(New Attachment(attachment.Trim()))
                    Next
                End If
            End With
            SMTP = New SmtpClient
            Dim theCredential As New System.Net.NetworkCredential("<smtp-user>", "<smtp-password>")
            SMTP.Credentials = theCredential
            SMTP.Host = "10.12.23.5"
            SMTP.Port = 25
            SMTP.Send(mailMsg)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        Finally
            If SMTP IsNot Nothing Then SMTP.Dispose()
            If mailMsg IsNot Nothing Then mailMsg.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the listed accented letters, then turns every character whose code is outside 23 to
    ''' 127 into a space; "Ñ" becomes " ". The length never changes in the second step.
    ''' </summary>
    Public Function EncodeToAscii(ByVal str As String) As String
        str = str.Replace("é", "e").Replace("E", "E").Replace("à", "a").Replace("À", "A").Replace("è", "e").Replace("È", "e").Replace("ç", "c").Replace("ï", "i").Replace("î", "i").Replace("É", "E").Replace("ê", "e")

        Dim index
        Dim tempstr
        tempstr = ""
        For index = 0 To str.Length - 1
            If Asc(str(index)) <= 127 And Asc(str(index)) >= 23 Then
                tempstr = tempstr & str(index)
            Else
                tempstr = tempstr & " "
            End If
        Next

        Return tempstr
    End Function

    ''' <summary>
    ''' Only for text longer than maxChar, returns the index of the last space within the first
    ''' maxChar characters; for example a 100-character text whose last such space is at index 74
    ''' gives 74. It returns -1 when the text fits or no space is found after index 0.
    ''' </summary>
    Private Function DescriptionSplitter(ByVal mydesc As String, ByVal maxChar As Integer) As Integer
        Dim result As Integer = -1
        Dim str As String
        str = ""

        If mydesc.Length > maxChar Then
            str = mydesc.Substring(0, maxChar)
            Dim index As Integer = -1
            index = str.LastIndexOf(" ")
            If index > 0 Then result = index
        End If
        Return result
    End Function
    ''' <summary>
    ''' Turns CR/LF pairs and tabs into spaces, applies EncodeToAscii, removes leading spaces and
    ''' collapses runs of spaces into one; trailing spaces stay.
    ''' </summary>
    Private Function MakeFriendlyDescription(ByVal instr As String) As String
        'this function will make sure that the foir vendor descrtiption sentree is legible for the vendor
        Dim hasprocessed As Boolean = True
        instr = instr.Replace(vbCrLf, " ")
        instr = instr.Replace(vbTab, " ")
        instr = EncodeToAscii(instr)
        While instr.Length > 0 AndAlso instr.Substring(0, 1) = " "
            instr = instr.Substring(1)
        End While
        While instr.Contains("  ")
            instr = instr.Replace("  ", " ")
        End While
        Return instr

    End Function

    'functions of format part

    Private Function Format_ISS(ByVal QTY As Integer, Optional ByVal weight As Double = 0) As String
        ' With the default weight this gives "ISS*qty*EA*0.00*PN".
        Dim u As String
        u = "ISS"
        u &= Delimiter & QTY.ToString & Delimiter & "EA" & Delimiter & weight.ToString("0.00", InvariantCulture) & Delimiter & "PN"
        Return u
    End Function

    ''' <summary>
    ''' ISA fields are fixed width: IDs padded right with spaces to 15, and the control number
    ''' padded left with zeros to 9, so 42 becomes "000000042". Date and time come from one Now
    ''' value so they agree. The final "&gt;" is the sub-element separator.
    ''' </summary>
    Private Function Format_ISA(
        ByVal ourQualifier As String,
        ByVal ourID As String,
        ByVal theirQualifier As String,
        ByVal theirID As String
        ) As String

        Dim rv As String = ""

        rv = "00" & Delimiter
        rv &= PadString("", 10, " "c, False) & Delimiter
        rv &= "00" & Delimiter
        rv &= PadString("", 10, " "c, False) & Delimiter
        rv &= "ZZ" & Delimiter
        rv &= PadString(ourID, 15, " "c, False) & Delimiter
        rv &= "ZZ" & Delimiter
        rv &= PadString(theirID, 15, " "c, False) & Delimiter
        Dim mydat As System.DateTime
        mydat = Now
        rv &= Me.FromDatetoYYMMDD(mydat) & Delimiter
        rv &= Me.FromDatetoHHMM(mydat) & Delimiter
        rv &= "U" & Delimiter
        rv &= "00401" & Delimiter
        rv &= PadString(Me.lEDIInterchangeControlNumber.ToString, 9, "0"c, True) & Delimiter

        If Me.AcknowledgementRequired Then
            rv &= "1" & Delimiter
        Else
            rv &= "0" & Delimiter
        End If
        If Me.Debug Then
            rv &= "T" & Delimiter
        Else
            rv &= "P" & Delimiter
        End If
        rv &= ">"

        Return "ISA" & Me.Delimiter & rv & vbCrLf
    End Function
    ''' <summary>
    ''' Dates are written as CCYYMMDD, and invoice and PO numbers are cut to 22 characters. The "PO
    ''' date" is the quote's FirstOrderDate, and after two empty elements comes "CN" for credits or
    ''' "DI" otherwise.
    ''' </summary>
    Private Function format_BIG(ByVal InvoiceDate As DateTime, ByVal invoiceNumber As String,
                        ByVal PODate As DateTime,
                        ByVal PONumber As String,
                        Optional ByVal isCreditMemo As Boolean = False) As String
        Dim u As String
        u = ""

        u = Me.FromDatetoCCYYMMDD(InvoiceDate) & Delimiter
        u &= Condom(invoiceNumber, 22) & Delimiter
        u &= Me.FromDatetoCCYYMMDD(PODate) & Delimiter
        u &= Condom(PONumber, 22) & Delimiter & Delimiter & Delimiter
        If isCreditMemo Then
            u &= "CN"
        Else
            u &= "DI"
        End If

        Return "BIG" & Me.Delimiter & u & vbCrLf
    End Function
    Private Function Get_contract_Number(ByVal invoiceID As String, ByVal sqlconn As SqlConnection) As String

        Dim result As String = ""
        'S'IL Y A UN PLASP' ON RETOURNE 7145
        'S'IL Y A du maison d'Ass (05-06-07-08-09) on retourne 4106 et 


        Dim sqlcm As New SqlCommand("SELECT LineItems.ConfiguratorType, LineItems.ProductCode, ItemLocations.GLAccountNumber FROM ItemLocations INNER JOIN ItemMasters ON ItemLocations.ItemMasterID = ItemMasters.ID RIGHT OUTER JOIN LineItems INNER JOIN InvoicedWorkOrders ON LineItems.LineItemID = InvoicedWorkOrders.LineItemID ON ItemMasters.Code = LineItems.ProductCode where InvoicedWorkOrders.Invoiceid = @InvoiceID", sqlconn)
        sqlcm.Parameters.AddWithValue("@InvoiceID", If(invoiceID, ""))

        Dim objReader As SqlDataReader
        objReader = sqlcm.ExecuteReader
        Dim myint As Integer = 0
        Dim mysmallint As Integer = 0
        Dim foundAss As Boolean = False
        Dim foundplasp As Boolean = False
        Try

            While objReader.Read()
                Dim itemnumber As String = ""
                If objReader.GetValue(0).ToString = "0" Then
                    itemnumber = objReader.GetValue(1).ToString
                Else
                    If objReader.GetValue(2).GetType Is GetType(System.DBNull) Then
                        itemnumber = objReader.GetValue(1).ToString
                    Else
                        itemnumber = objReader.GetValue(2).ToString
                    End If
                End If

                If itemnumber.Contains("05-") Then
                    foundAss = True
                    myint += 1
                End If

                'validation sur le 06
                If itemnumber.Contains("06-") Then
                    foundAss = True
                    myint += 1

                End If
                'VALIDATION SUR LE 07
                If itemnumber.Contains("07-") Then
                    foundAss = True
                    myint += 1

                End If
                'VALIDATION SUR LE 08-
                If itemnumber.Contains("08-") Then
                    foundAss = True
                    myint += 1

                End If
                'VALIDATION SUR Le 09- 

                If itemnumber.Contains("09-") Then
                    foundAss = True
                    myint += 1

                End If


            End While
        Catch ex As Exception
        End Try
        objReader.Close()
        objReader = Nothing
        If foundplasp = True And foundAss = True Then
            'we have a mix of items
            If (myint = mysmallint) Then ' we have equal mount of alluprotect and also plasp
                result = "7145"
            Else
                'we have more alluproctect than plasp
                If myint > 4106 Then result = "7145" Else result = "4106"
            End If
        ElseIf foundplasp = False And foundAss = False Then 'nothing at all
            result = "7145"
        ElseIf foundAss = True Then
            result = "7145"
        Else
            result = "4106"
        End If

        Return result
    End Function

    ''' <summary>
    ''' Group count 1 and the same unpadded group number as GS; GS and GE must match.
    ''' </summary>
    Private Function Format_GE() As String
        Return "GE" & Delimiter & "1" & Delimiter & lEDIGroupControlNumber.ToString & vbCrLf
    End Function
    ''' <summary>
    ''' Group header using CCYYMMDD and HHMM from one Now value; the group control number is not
    ''' padded.
    ''' </summary>
    Private Function Format_GS(ByVal ourID As String, ByVal TheirID As String) As String


        Dim myReturnString As String = ""
        myReturnString = "IN" & Delimiter
        myReturnString &= Condom(ourID, 15) & Delimiter
        myReturnString &= Condom(TheirID, 15) & Delimiter
        Dim mydat As Date
        mydat = Now
        myReturnString &= FromDatetoCCYYMMDD(mydat) & Delimiter
        myReturnString &= FromDatetoHHMM(mydat) & Delimiter
        myReturnString &= Me.lEDIGroupControlNumber.ToString & Delimiter
        myReturnString &= "X" & Delimiter
        myReturnString &= "004010"

        Return "GS" & Me.Delimiter & myReturnString & vbCrLf
    End Function
    ''' <summary>
    ''' Uses the same 9-digit padded interchange number as ISA.
    ''' </summary>
    Private Function Format_IEA() As String
        Return "IEA" & Delimiter & "1" & Delimiter & PadString(Me.lEDIInterchangeControlNumber.ToString, 9, "0"c, True) & vbCrLf
    End Function
    ''' <summary>
    ''' ST and SE share the 9-digit padded transaction number; for example 7 becomes "000000007" in
    ''' both.
    ''' </summary>
    Private Function Format_ST() As String
        Return "ST" & Delimiter & "810" & Delimiter & PadString(Me.lEDITransactionControlNumber.ToString, 9, "0"c, True) & vbCrLf
    End Function
    ''' <summary>
    ''' linecount must already include ST and this SE segment.
    ''' </summary>
    Private Function format_SE(ByVal linecount As Integer) As String
        Return "SE" & Delimiter & linecount.ToString & Delimiter & PadString(Me.lEDITransactionControlNumber.ToString, 9, "0"c, True) & vbCrLf
    End Function
    ''' <summary>
    ''' Writes the invoice date passed in by Create_EDI_file as CCYYMMDD.
    ''' </summary>
    Private Function Format_DTM(ByVal shipdate As DateTime) As String
        Return "DTM" & Delimiter & "011" & Delimiter & Me.FromDatetoCCYYMMDD(shipdate) & vbCrLf
    End Function

    ''' <summary>
    ''' Maps the exact payment terms text (case and punctuation must match) to the ITD elements and
    ''' stores the code in myITD. A text matching no case leaves line empty, so "ITD*" is written
    ''' and myITD is "".
    ''' </summary>
    Private Function Format_ITD(
        ByVal PayTermsCode As String,
        ByVal invoicedate As DateTime,
        ByVal orderdate As DateTime,
        ByVal subtotal As Double,
        Optional ByVal isCredit As Boolean = False) As String

        Dim line As String = ""
        Dim DiscountAmount As Double = subtotal * DiscountPrct
        If isCredit Then
            If DiscountAmount > 0 Then
                DiscountAmount = -1 * DiscountAmount
            End If
        End If


        Select Case PayTermsCode


            Case "2% 25th, Net End MF, C/O 25"
                'can be traited as dealer term
                line = "14"

            Case "2% 25, Net 30"
                line = "14"

            Case "2% 25th MF, Net End MF"
                Dim DueMonth As DateTime
                Dim DueDay As Integer
                Dim end25 As New DateTime(invoicedate.Year, invoicedate.Month, 25)
                'we get the 25 of next month
                end25 = end25.AddMonths(1)
                'we calculate the last day of next month
                DueMonth = New DateTime(end25.Year, end25.Month, 1)
                DueMonth = DueMonth.AddMonths(1).AddDays(-1)
                DueDay = 0
                DueDay = DueMonth.DayOfYear - end25.DayOfYear

                line = "14"
                ' without specific due date
            Case "2% 60, Net 61" ' ihave no due date.
                Dim DueMonth As DateTime
                DueMonth = invoicedate.AddDays(60)
                ' ITD "03" with discount 2, the discount date invoice date + 60 days, and the net
                ' date one day later.
                line = "03" & Delimiter & Delimiter & "2" & Delimiter & Me.FromDatetoCCYYMMDD(DueMonth) & Delimiter & Delimiter & Me.FromDatetoCCYYMMDD(DueMonth.AddDays(1))

            Case "2% 15th MF, Net End MF"
                Dim DueMonth As DateTime
                Dim DueDay As Integer
                Dim end25 As New DateTime(invoicedate.Year, invoicedate.Month, 15)
                'we get the 15 of next month
                end25 = end25.AddMonths(1)
                'we calculate the last day of next month
                DueMonth = New DateTime(end25.Year, end25.Month, 1)
                DueMonth = DueMonth.AddMonths(1).AddDays(-1)
                DueDay = 0
                DueDay = DueMonth.DayOfYear - invoicedate.DayOfYear

                line = "14"

            Case "2% May 15th, Net May 16th."
                Dim M15 As DateTime
                Dim due As Integer



                ' Only orders placed in December, January or February get the dated May terms;
                ' others fall back to "14".
                If orderdate.Month = 12 Or orderdate.Month = 1 Or orderdate.Month = 2 Then
                    M15 = New DateTime(invoicedate.Year, 5, 15)
                    ' The date starts as May 15 of the invoice year and moves one year later when
                    ' it falls before the order date, for example a December order invoiced in
                    ' December.
                    If DateTime.Compare(M15, orderdate) < 0 Then
                        M15 = M15.AddYears(1)
                    End If


                    due = 0
                    due = M15.AddDays(1).DayOfYear - invoicedate.DayOfYear
                    line = "03" & Delimiter & Delimiter & "2" & Delimiter & Me.FromDatetoCCYYMMDD(M15) & Delimiter & Delimiter & Me.FromDatetoCCYYMMDD(M15.AddDays(1))

                Else
                    line = "14"


                End If

                ' Pas de condition dans big due date 6(end of the year  to 15th of may) else go to net
            Case "3% April 15th, Net April 16th."
                Dim M15 As DateTime
                Dim due As Integer

                ' Writing the property changes the field, so later calls on this instance also see
                ' 0.03.
                DiscountPrct = 0.03
                DiscountAmount = subtotal * DiscountPrct

                ' Same seasonal rule as the May case, using April 15 and discount 3.
                If orderdate.Month = 12 Or orderdate.Month = 1 Or orderdate.Month = 2 Then
                    M15 = New DateTime(invoicedate.Year, 4, 15)
                    If DateTime.Compare(M15, orderdate) < 0 Then
                        M15 = M15.AddYears(1)
                    End If


                    due = 0
                    due = M15.AddDays(1).DayOfYear - invoicedate.DayOfYear
                    line = "03" & Delimiter & Delimiter & "3" & Delimiter & Me.FromDatetoCCYYMMDD(M15) & Delimiter & Delimiter & Me.FromDatetoCCYYMMDD(M15.AddDays(1))

                Else
                    line = "14"

                End If

            ' An empty terms code is treated like the default terms.
            Case ""

                line = "14"

        End Select
        myITD = line
        Return "ITD" & Delimiter & line & vbCrLf
    End Function
    'Private Functions

    Private Sub SetControlNumbers(ByVal sqlconn As SqlConnection)
        ' Reads all three counters in one query; a row that is missing leaves that field at its
        ' previous value, which is 0 on a new instance.
        Dim myReader As SqlDataReader = Nothing
        'THE GROUP CONTROL NUMBER IS ASSIGNED WHEN THE FIRST RECORD IS FOUND IN THE -CREDIT_UPLOADINVOICE TABLE FOR THAT EDI PROVIDER
        Dim sqlf As String = "SELECT SequenceNumber, IndexKey FROM SequentialNumbers WHERE IndexKey = 'SolvinoInvoiceEDIGroupControlNumber' or IndexKey = 'SolvinoInvoiceEDIInterchangeControlNumber' or IndexKey = 'SolvinoInvoiceEDITransactionControlNumber'"
        Dim comand As New SqlCommand(sqlf, sqlconn)
        myReader = comand.ExecuteReader
        ' Keys are compared in upper case, so the table's key casing does not matter; Val gives 0
        ' for a non-numeric value.
        While myReader.Read
            Dim myString = myReader.GetValue(1).ToString.ToUpper
            If myString = sTRANSACTIONCONTROLNUMBERFIELDNAME.ToUpper Then
                Me.lEDITransactionControlNumber = Val(myReader.GetValue(0).ToString)
            ElseIf myString = sGROUPCONTROLNUMBERFIELDNAME.ToUpper Then
                Me.lEDIGroupControlNumber = Val(myReader.GetValue(0).ToString)
            ElseIf myString = sINTERCHANGECONTROLNUMBERFIELDNAME.ToUpper Then

                Me.lEDIInterchangeControlNumber = Val(myReader.GetValue(0).ToString)

            End If
        End While
        myReader.Close()
    End Sub

    ''' <summary>
    ''' Truncates first, then pads; ("1234567890", 9, "0", True) gives "123456789", and ("42", 9,
    ''' "0", True) gives "000000042".
    ''' </summary>
    Private Function PadString(ByVal Input As String, ByVal MaxLength As Integer, ByVal PaddingChar As Char, ByVal PadLeft As Boolean) As String
        If Input.Length > MaxLength Then
            Input = Input.Substring(0, MaxLength)
        End If
        If PadLeft Then
            Input = Input.PadLeft(MaxLength, PaddingChar)
        Else
            Input = Input.PadRight(MaxLength, PaddingChar)
        End If
        Return Input
    End Function


    ''' <summary>
    ''' Removes "!" and "*" before measuring, so the cut keeps MaxLenght characters of the cleaned
    ''' text.
    ''' </summary>
    Private Function Condom(ByVal inputstring As String, ByVal MaxLenght As Integer) As String
        Dim myreturn As String = ""
        myreturn = inputstring.Replace("!", "").Replace("*", "")
        If myreturn.Length > MaxLenght Then

            Return myreturn.Substring(0, MaxLenght)


        End If
        Return myreturn
    End Function
    'transforme la date jj/mm/aaa has thh:mm:ss am| pm en aaaammjj cdvb
    Function FromDatetoCCYYMMDD(ByVal x As DateTime) As String
        ' Four-digit year plus two-digit month and day, for example "20240105" style output with
        ' no separators.
        Dim myret As String
        myret = ""
        myret = Format(x.Year, "0000") & Format(x.Month, "00") & Format(x.Day, "00")
        Return myret
    End Function
    'transforme la date jj/mm/aaa has thh:mm:ss am| pm en aammjj cdvb
    Function FromDatetoYYMMDD(ByVal x As DateTime) As String
        ' Keeps only the last two digits of the year, as the ISA date field needs six characters.
        Dim myret As String
        myret = ""
        myret = Right(Format(x.Year, "0000"), 2) & Format(x.Month, "00") & Format(x.Day, "00")
        Return myret
    End Function
    ''' <summary>
    ''' Uses the 24-hour Hour property, so 3:07 PM gives "1507".
    ''' </summary>
    Function FromDatetoHHMM(ByVal x As DateTime) As String
        Return Format(x.Hour, "00") & Format(x.Minute, "00")
    End Function
    ''' <summary>
    ''' Formats with two decimals in the invariant culture and removes the point, giving cents;
    ''' 1234.5 becomes "123450", and -12.5 becomes "-1250".
    ''' </summary>
    Function FromNumberToShortAmountFormat(ByVal x As Double) As String
        Dim temp As String = ""
        temp = x.ToString("0.00", InvariantCulture)
        Return temp.Replace(".", "")
    End Function

End Class
