// Web methods of the QuoteService service that the data access calls and the proxy lacks: written from their calls
// (parameters in the order and with the types the calls pass, return value at 0, then the ref/out values).
namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    public partial class QuoteService {
        /// <summary>
        /// Client-side SOAP stubs for the QuoteService web service. Each method copies its request
        /// arguments into an object array in signature order, leaving out out parameters, and hands
        /// that array with the operation name to Invoke. It then unpacks the returned object array
        /// by casting each slot. Every method carries the same two attributes, so every call is
        /// document/literal, wrapped, under the tempuri.org namespace, and sends and reads back the
        /// SOAP header held in the ZALDETIASoapHeaderValue member. That header member is the only
        /// state the calls share. No method checks a result code or catches an exception, so
        /// transport and cast failures reach the caller unchanged.
        /// </summary>
        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/AddContact", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddContact(string data, System.Guid userID)
        {
            // Invoke looks up the operation by this string, which equals the method's own name,
            // and takes its SOAP settings from the attributes above, so the string and the method
            // name must change together. In the wrapped literal style the parameter names become
            // the element names inside the request wrapper. Renaming or reordering data and userID
            // therefore changes the XML sent, even though the C# callers would still compile.
            object[] results = this.Invoke("AddContact", new object[] {data, userID});
            // With no ref or out parameters, slot 0 is the only value read. The cast throws
            // InvalidCastException if the deserialized value is not a ReturnCodes.
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/AddOrSaveProject", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddOrSaveProject(string data, out int projectID, out System.DateTime lastServerUpdate, out bool success)
        {
            // Only data is sent. Out parameters have no value on entry in C#, so projectID,
            // lastServerUpdate and success never appear in the request array.
            object[] results = this.Invoke("AddOrSaveProject", new object[] {data});
            // Out values follow the result in the order the out parameters are declared. A
            // response array of {code, 42, t, true} sets projectID to 42, lastServerUpdate to t
            // and success to true. Unboxing a null slot to int would throw NullReferenceException
            // instead of giving 0.
            projectID = ((int)(results[1]));
            lastServerUpdate = ((System.DateTime)(results[2]));
            success = ((bool)(results[3]));
            // Slot 0 is read last, but that order has no effect. C# only requires every out
            // parameter to be assigned before the method returns normally, and all three are
            // assigned above.
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/AddPKTest", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes AddPKTest(string data, out int iPKTestID)
        {
            // The new identifier is not part of the request because iPKTestID is an out parameter.
            // The request array therefore holds just data.
            object[] results = this.Invoke("AddPKTest", new object[] {data});
            // Slot 1 carries the out integer; slot 0 still carries the code returned below.
            iPKTestID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/AddToImportQueue", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int AddToImportQueue(string sIntegrationID, ref string sReturnMessage)
        {
            // sReturnMessage is ref, so its current value goes out as the second argument. If the
            // caller passes null, null is what sits in that position of the request array.
            object[] results = this.Invoke("AddToImportQueue", new object[] {sIntegrationID, sReturnMessage});
            // The service's message in slot 1 always replaces the caller's variable, whatever
            // value was sent.
            sReturnMessage = ((string)(results[1]));
            // This operation's result is a plain int rather than ReturnCodes. The unboxing cast
            // requires the deserialized value to be exactly an int.
            return ((int)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/CheckProcessQueue", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CheckProcessQueue(System.Guid[] value, out System.Guid[] QTCA)
        {
            // The Guid array named value is the only input. QTCA is an out parameter and is not
            // sent.
            object[] results = this.Invoke("CheckProcessQueue", new object[] {value});
            // The array from slot 1 is assigned as it is, with no length check against value, so
            // its size need not match the input array.
            QTCA = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/ClientQuotes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes ClientQuotes(ZALDETIA.RemoteDataAccess.sQuote.Clients[] arrClients, string QuoteNumber, System.Guid UserID, System.Guid MachineID, ref string[] arrSerializedQuotes, bool AllQuotes)
        {
            // Six arguments go out in signature order. They include the current
            // arrSerializedQuotes array because it is ref; it is the fifth element, followed by
            // AllQuotes.
            object[] results = this.Invoke("ClientQuotes", new object[] {arrClients, QuoteNumber, UserID, MachineID, arrSerializedQuotes, AllQuotes});
            // Only the ref array comes back, in slot 1. The caller's variable is rebound to
            // whatever array the response carries, possibly null.
            arrSerializedQuotes = ((string[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/CompressedQuoteCertify3", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CompressedQuoteCertify3(long[] arrQuoteChunkIDList, System.Guid UserID, System.Guid MachineID, System.Guid QuotationID, string data, string strOutbound, ref string certify, System.Guid gKey, string QuoteNumber, bool UpdateQuoteStatus)
        {
            // Ten arguments are sent in declaration order. certify, the seventh, is ref and so is
            // both sent and read back, while data, strOutbound, gKey, QuoteNumber and
            // UpdateQuoteStatus are inputs only.
            object[] results = this.Invoke("CompressedQuoteCertify3", new object[] {arrQuoteChunkIDList, UserID, MachineID, QuotationID, data, strOutbound, certify, gKey, QuoteNumber, UpdateQuoteStatus});
            // certify is the single ref value, so it sits in slot 1; none of the other nine
            // arguments has a response slot.
            certify = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/CompressedQuoteLeadTime2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CompressedQuoteLeadTime2(long[] arrQuoteChunkIDList, System.Guid UserID, System.Guid MachineID, System.Guid QuotationID, string data, string strOutbound, ref string leadtime, System.Guid gKey, string QuoteNumber)
        {
            // Same shape as the certify call minus the trailing bool: nine arguments, with the ref
            // string leadtime seventh in the array.
            object[] results = this.Invoke("CompressedQuoteLeadTime2", new object[] {arrQuoteChunkIDList, UserID, MachineID, QuotationID, data, strOutbound, leadtime, gKey, QuoteNumber});
            // The lead-time string from slot 1 overwrites the caller's leadtime variable.
            leadtime = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/CompressedQuoteOrder3", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes CompressedQuoteOrder3(long[] newlocks, System.Guid UserID, System.Guid MachineID, System.Guid QuotationID, string data, string errorMessage, ref string order, System.Guid newlock, string QuoteNumber, bool UpdateQuoteStatus)
        {
            // errorMessage is an ordinary input here and is not read back. Only order, the seventh
            // argument, is ref. newlocks is a long array and newlock a single Guid; both are sent
            // as they stand.
            object[] results = this.Invoke("CompressedQuoteOrder3", new object[] {newlocks, UserID, MachineID, QuotationID, data, errorMessage, order, newlock, QuoteNumber, UpdateQuoteStatus});
            // order is the one ref value, so slot 1 carries it, and the caller's string is
            // replaced.
            order = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DeleteClientDisclaimer", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteClientDisclaimer(int id)
        {
            // The int id is boxed into the request array. Nothing is written back to the caller,
            // so the value in slot 0 is all this call yields.
            object[] results = this.Invoke("DeleteClientDisclaimer", new object[] {id});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DeleteContact", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteContact(System.Guid contactID, System.Guid UserID)
        {
            // contactID and UserID are both Guids, so passing them in swapped order compiles
            // without complaint and sends them under each other's element names.
            object[] results = this.Invoke("DeleteContact", new object[] {contactID, UserID});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DeleteFavorite", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteFavorite(string sInput)
        {
            // sInput is a single string carrying the whole request. Its content is passed through
            // untouched here.
            object[] results = this.Invoke("DeleteFavorite", new object[] {sInput});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DeleteMessage", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeleteMessage(System.Guid messageID)
        {
            // A single Guid is sent. The reply yields only the code in slot 0.
            object[] results = this.Invoke("DeleteMessage", new object[] {messageID});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DeletePKTest", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes DeletePKTest(int id)
        {
            // Same shape as DeleteClientDisclaimer: one int in and the code in slot 0 out.
            object[] results = this.Invoke("DeletePKTest", new object[] {id});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DoAdvanceSearchBinary2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public byte[] DoAdvanceSearchBinary2(byte[] arySearchFccSerialization, System.Guid userID, bool searchArchive)
        {
            // Three inputs: the serialized byte array, the user Guid and the archive flag. Literal
            // XML carries byte arrays as base64 text, so the request grows by about a third over
            // the raw array size.
            object[] results = this.Invoke("DoAdvanceSearchBinary2", new object[] {arySearchFccSerialization, userID, searchArchive});
            // The result is raw bytes in slot 0 rather than a code. A null slot casts to a null
            // array without throwing, so an empty reply shows up as null, not as an exception.
            return ((byte[])(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/DoAdvanceSearchWithParams", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public byte[] DoAdvanceSearchWithParams(string data)
        {
            // A string goes in and a byte array comes back, unlike the Binary2 variant, which
            // takes bytes plus two separate arguments.
            object[] results = this.Invoke("DoAdvanceSearchWithParams", new object[] {data});
            // As with the other byte-array results, a null in slot 0 reaches the caller as null.
            return ((byte[])(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/FindQuoteForWarrantyInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes FindQuoteForWarrantyInfo(string poNumber, out System.Guid quoteID, out string originalWarrantyInfoOrderNumber)
        {
            // poNumber is the only input; both out parameters come from the response alone.
            object[] results = this.Invoke("FindQuoteForWarrantyInfo", new object[] {poNumber});
            // quoteID is in slot 1 and originalWarrantyInfoOrderNumber in slot 2. Unboxing a null
            // slot to Guid would throw, whereas the string cast would simply give null.
            quoteID = ((System.Guid)(results[1]));
            originalWarrantyInfoOrderNumber = ((string)(results[2]));
            // The code in slot 0 is read after both out values have been set.
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllABTests", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllABTests(string parametersCompressed, out string serializedTestsList)
        {
            // parametersCompressed is sent as a plain string; this method neither compresses nor
            // decompresses anything.
            object[] results = this.Invoke("GetAllABTests", new object[] {parametersCompressed});
            // The test list arrives as one serialized string in slot 1. Parsing it is left to the
            // caller.
            serializedTestsList = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients(int number, out string data)
        {
            // number is the sole input, and the client list comes back as one string in slot 1.
            // The numbered variants below vary only in which extra inputs they send.
            object[] results = this.Invoke("GetAllClients", new object[] {number});
            // The out string named data is filled from slot 1 and is never sent.
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients2(int number, string data, out string data2)
        {
            // Here data is an input, the second request element, and the result comes back
            // separately in data2 from slot 1.
            object[] results = this.Invoke("GetAllClients2", new object[] {number, data});
            data2 = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients3", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients3(int number, bool CheckForSubAccounts, out string data)
        {
            // Adds the CheckForSubAccounts flag after number; the result string still arrives in
            // slot 1.
            object[] results = this.Invoke("GetAllClients3", new object[] {number, CheckForSubAccounts});
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients4", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients4(int number, System.Guid ParentClientID, out string data)
        {
            // Sends number and ParentClientID, in that order; the output string is again in slot
            // 1.
            object[] results = this.Invoke("GetAllClients4", new object[] {number, ParentClientID});
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients5", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients5(int number, System.Guid ParentClientID, bool ExcludeParent, out string data)
        {
            // Three inputs: number, ParentClientID and ExcludeParent. The single output string is
            // read from slot 1.
            object[] results = this.Invoke("GetAllClients5", new object[] {number, ParentClientID, ExcludeParent});
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients6", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients6(int number, string data, bool CheckForSubAccounts, out string data2)
        {
            // Combines the input string data with CheckForSubAccounts; the output lands in data2.
            object[] results = this.Invoke("GetAllClients6", new object[] {number, data, CheckForSubAccounts});
            data2 = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients7", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients7(int number, string data, bool CheckForSubAccounts, bool SearchShipAddresses, out string data2)
        {
            // Adds SearchShipAddresses as a fourth input after CheckForSubAccounts. The two bools
            // sit next to each other, so swapping them at a call site compiles silently.
            object[] results = this.Invoke("GetAllClients7", new object[] {number, data, CheckForSubAccounts, SearchShipAddresses});
            data2 = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllClients8", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllClients8(int number, string data, System.Guid ParentClientID, bool ExcludeParent, out string data2)
        {
            // Sends number, data, ParentClientID and ExcludeParent. The result, as in every
            // variant of this family, comes back in slot 1.
            object[] results = this.Invoke("GetAllClients8", new object[] {number, data, ParentClientID, ExcludeParent});
            data2 = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllLinesForWarrantyInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllLinesForWarrantyInfo(System.Guid quoteID, out string quoteWarrantyLineItemInfo)
        {
            // quoteID goes in; the line-item information comes back as one string in slot 1.
            object[] results = this.Invoke("GetAllLinesForWarrantyInfo", new object[] {quoteID});
            quoteWarrantyLineItemInfo = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllMessages", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllMessages(System.Guid gMachineID, System.Guid gUserID, out ZALDETIA.RemoteDataAccess.sQuote.NameGUID[] names)
        {
            // gMachineID precedes gUserID in the request. Both are Guids, so their order at the
            // call site matters but is not checked by the compiler.
            object[] results = this.Invoke("GetAllMessages", new object[] {gMachineID, gUserID});
            // The cast expects an array of NameGUID from slot 1. A null slot yields a null array
            // for the caller.
            names = ((ZALDETIA.RemoteDataAccess.sQuote.NameGUID[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllPKTests", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllPKTests(ref System.Guid[] quotePackageIDs, System.Guid UserID, System.Guid MachineID, int ID)
        {
            // quotePackageIDs is ref and comes first, so the caller's current array is sent as the
            // first element and replaced by the array from slot 1.
            object[] results = this.Invoke("GetAllPKTests", new object[] {quotePackageIDs, UserID, MachineID, ID});
            // Only the array reference is reassigned. The int ID and the two Guids have no
            // response slot.
            quotePackageIDs = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllPKTestsLimitedInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllPKTestsLimitedInfo(ref System.Guid[] quotePackageIDs, System.Guid UserID, System.Guid MachineID, int PKTestGroupID, bool includePriceMods)
        {
            // Same pattern as GetAllPKTests, with PKTestGroupID and includePriceMods as the last
            // two inputs; the ref Guid array is again sent first.
            object[] results = this.Invoke("GetAllPKTestsLimitedInfo", new object[] {quotePackageIDs, UserID, MachineID, PKTestGroupID, includePriceMods});
            quotePackageIDs = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllPOLineItemStatusIDsForQuote", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public byte[] GetAllPOLineItemStatusIDsForQuote(System.Guid QuoteID)
        {
            // Returns raw bytes in slot 0 rather than a code plus out values.
            object[] results = this.Invoke("GetAllPOLineItemStatusIDsForQuote", new object[] {QuoteID});
            return ((byte[])(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetAllRelatedQuoteIDs", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllRelatedQuoteIDs(out System.Guid[] QIDs, System.Guid quoteID)
        {
            // QIDs is declared first but is out, so quoteID is the only element in the request
            // array.
            object[] results = this.Invoke("GetAllRelatedQuoteIDs", new object[] {quoteID});
            // The Guid array in slot 1 becomes QIDs; its length depends only on the response.
            QIDs = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetApplicationVersion", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetApplicationVersion()
        {
            // The operation takes no arguments, so the request array is empty. The version string
            // arrives in slot 0.
            object[] results = this.Invoke("GetApplicationVersion", new object[] {});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetBaseCampDealerIntegrationStrayInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetBaseCampDealerIntegrationStrayInfo(string data, out string OutputSerialized)
        {
            // data in, one serialized string out in slot 1, with the code in slot 0.
            object[] results = this.Invoke("GetBaseCampDealerIntegrationStrayInfo", new object[] {data});
            OutputSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetClientGroupsIntegration", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool GetClientGroupsIntegration(System.Guid ClientID)
        {
            // The answer is a bare bool in slot 0, so a failed call surfaces only as an exception
            // and never as a false produced here.
            object[] results = this.Invoke("GetClientGroupsIntegration", new object[] {ClientID});
            return ((bool)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetContact", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetContact(System.Guid contactID, out string o)
        {
            // The contact comes back as a string in the out parameter o, read from slot 1.
            object[] results = this.Invoke("GetContact", new object[] {contactID});
            o = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetCurrentPKVersionForBrands", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetCurrentPKVersionForBrands(ref int pkVersion, string brandsXml, System.Guid configuratorID, System.Guid UserID)
        {
            // pkVersion is ref and goes first, so its current int value is sent ahead of
            // brandsXml, configuratorID and UserID.
            object[] results = this.Invoke("GetCurrentPKVersionForBrands", new object[] {pkVersion, brandsXml, configuratorID, UserID});
            // Slot 1 replaces pkVersion. A null slot would throw when unboxed to int instead of
            // leaving the old value.
            pkVersion = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetDisclaimersForClient", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetDisclaimersForClient(System.Guid clientID, out string xmlSerialization)
        {
            // clientID is the only input; the disclaimers arrive in slot 1 as one string.
            object[] results = this.Invoke("GetDisclaimersForClient", new object[] {clientID});
            xmlSerialization = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetLockUserNameAndTime", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLockUserNameAndTime(System.Guid QuoteID, ref string LockName, ref string LockTime)
        {
            // Both LockName and LockTime are ref strings and are sent with their current values
            // after QuoteID.
            object[] results = this.Invoke("GetLockUserNameAndTime", new object[] {QuoteID, LockName, LockTime});
            // Ref values come back in declaration order, LockName in slot 1 and LockTime in slot
            // 2. LockTime stays a string; nothing here parses it as a date.
            LockName = ((string)(results[1]));
            LockTime = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetMessage", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetMessage(System.Guid gMessageID, ref string Message)
        {
            // Message is ref, so whatever it holds is sent alongside gMessageID and then
            // overwritten from slot 1.
            object[] results = this.Invoke("GetMessage", new object[] {gMessageID, Message});
            Message = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetNomenclatureTestResultData", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetNomenclatureTestResultData(int id, out string value)
        {
            // The int id in, and the result data string out in slot 1.
            object[] results = this.Invoke("GetNomenclatureTestResultData", new object[] {id});
            value = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetPKTest", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKTest(int ID, ref string Serialization)
        {
            // Serialization is ref, so its current content is sent after ID and replaced from slot
            // 1.
            object[] results = this.Invoke("GetPKTest", new object[] {ID, Serialization});
            Serialization = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetPKTestByName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPKTestByName(string Name, int GroupID, ref string Serialization)
        {
            // Name and GroupID precede the ref Serialization string, which takes the third
            // position in the request.
            object[] results = this.Invoke("GetPKTestByName", new object[] {Name, GroupID, Serialization});
            Serialization = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetPOOrderDate", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetPOOrderDate(string PONumber, System.Guid ClientID)
        {
            // Returns the string in slot 0 directly. PONumber is sent before ClientID.
            object[] results = this.Invoke("GetPOOrderDate", new object[] {PONumber, ClientID});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetQuotesNotIntegratedForClient", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetQuotesNotIntegratedForClient(System.Guid ClientID, bool AllQuotes)
        {
            // This and the next three methods each send one Guid and the AllQuotes flag, and
            // return a bare string from slot 0.
            object[] results = this.Invoke("GetQuotesNotIntegratedForClient", new object[] {ClientID, AllQuotes});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetQuotesNotIntegratedForClientInclCertified", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetQuotesNotIntegratedForClientInclCertified(System.Guid ClientID, bool AllQuotes)
        {
            // Differs from the previous call only in the operation name; the argument shape is
            // identical.
            object[] results = this.Invoke("GetQuotesNotIntegratedForClientInclCertified", new object[] {ClientID, AllQuotes});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetQuotesNotIntegratedForUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetQuotesNotIntegratedForUser(System.Guid UserID, bool AllQuotes)
        {
            // Takes a user Guid instead of a client Guid. Both are Guids, so passing the wrong one
            // compiles without error.
            object[] results = this.Invoke("GetQuotesNotIntegratedForUser", new object[] {UserID, AllQuotes});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetQuotesNotIntegratedForUserInclCertified", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetQuotesNotIntegratedForUserInclCertified(System.Guid UserID, bool AllQuotes)
        {
            // Same two inputs as the user variant, sent under this operation's own name.
            object[] results = this.Invoke("GetQuotesNotIntegratedForUserInclCertified", new object[] {UserID, AllQuotes});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUpdatePKResultsForQuote", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUpdatePKResultsForQuote(string data, out string outputXml)
        {
            // data in; the output text arrives in slot 1 as outputXml.
            object[] results = this.Invoke("GetUpdatePKResultsForQuote", new object[] {data});
            outputXml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUser", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUser(ref ZALDETIA.RemoteDataAccess.sQuote.UserData UserData)
        {
            // UserData is ref and sent whole. Afterwards the caller's variable refers to the
            // UserData read from slot 1, which is a distinct object from the one passed in.
            object[] results = this.Invoke("GetUser", new object[] {UserData});
            UserData = ((ZALDETIA.RemoteDataAccess.sQuote.UserData)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUserFavorite", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserFavorite(string sInput, out string sOutput)
        {
            // One input string, one output string in slot 1, plus the code.
            object[] results = this.Invoke("GetUserFavorite", new object[] {sInput});
            sOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUserFavoriteCount", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserFavoriteCount(string sInput, out string sOutput)
        {
            // Same shape as GetUserFavorite under a different operation name.
            object[] results = this.Invoke("GetUserFavoriteCount", new object[] {sInput});
            sOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUserName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserName(System.Guid UserID, ref string UserName)
        {
            // UserName is ref, so its current value is sent after UserID and replaced from slot 1.
            object[] results = this.Invoke("GetUserName", new object[] {UserID, UserName});
            UserName = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUsersAssociatedWith", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetUsersAssociatedWith(string data)
        {
            // Takes a string and returns a string directly in slot 0, with no code.
            object[] results = this.Invoke("GetUsersAssociatedWith", new object[] {data});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUsersToClients", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUsersToClients(out string data)
        {
            // No inputs, so the request array is empty. The single out string comes from slot 1.
            object[] results = this.Invoke("GetUsersToClients", new object[] {});
            data = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUserSyncFavorites", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserSyncFavorites(string sInput, out string sOutput)
        {
            // One string in, one string out in slot 1.
            object[] results = this.Invoke("GetUserSyncFavorites", new object[] {sInput});
            sOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/GetUserVersioned", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetUserVersioned(string data, out string serializedOutput)
        {
            // data is sent; serializedOutput is filled from slot 1.
            object[] results = this.Invoke("GetUserVersioned", new object[] {data});
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/ImportQuote", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes ImportQuote(System.Guid QuoteID, System.Guid UserID, System.Guid MachineID)
        {
            // Three Guids in the order QuoteID, UserID, MachineID. All are Guids, so mixing up
            // their order compiles silently.
            object[] results = this.Invoke("ImportQuote", new object[] {QuoteID, UserID, MachineID});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeLineitemMasterPackage3", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeLineitemMasterPackage3(ref System.Guid[] chunkid, System.Guid UserID, System.Guid MachineID, System.Guid LimID, System.Guid QuoteID, ref string chunk, string data, string data2, bool RoundPricesBeforeStoring, int PercentRoundingPrecision)
        {
            // Ten arguments are sent. chunkid is the first element and chunk the sixth; both are
            // ref, so their current values go out with the rest.
            object[] results = this.Invoke("InitializeLineitemMasterPackage3", new object[] {chunkid, UserID, MachineID, LimID, QuoteID, chunk, data, data2, RoundPricesBeforeStoring, PercentRoundingPrecision});
            // Ref values return in declaration order: chunkid in slot 1 and chunk in slot 2, even
            // though the request places them first and sixth.
            chunkid = ((System.Guid[])(results[1]));
            chunk = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeUnitConfigurationHashCodes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeUnitConfigurationHashCodes(ref System.Guid[] arrIdsSent, string data, System.Guid UserID, System.Guid MachineID)
        {
            // arrIdsSent is ref and leads the request array, ahead of data, UserID and MachineID.
            object[] results = this.Invoke("InitializeUnitConfigurationHashCodes", new object[] {arrIdsSent, data, UserID, MachineID});
            // The caller's arrIdsSent is rebound to the array in slot 1.
            arrIdsSent = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/InitializeUnitDrawingHashCodes", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes InitializeUnitDrawingHashCodes(ref System.Guid[] arrIdsSent, string data, System.Guid UserID, System.Guid MachineID)
        {
            // Same shape as the configuration variant: the ref Guid array goes first and is
            // replaced from slot 1.
            object[] results = this.Invoke("InitializeUnitDrawingHashCodes", new object[] {arrIdsSent, data, UserID, MachineID});
            arrIdsSent = ((System.Guid[])(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/ImportLineItem", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes ImportLineItem(ref string LIMSerialization, ZALDETIA.RemoteDataAccess.ImportLineTypes eImportLineType, string sImportCriteria, ref string sReturnMessage)
        {
            // Two ref strings surround the inputs: LIMSerialization first and sReturnMessage
            // fourth. eImportLineType and sImportCriteria are inputs only.
            object[] results = this.Invoke("ImportLineItem", new object[] {LIMSerialization, eImportLineType, sImportCriteria, sReturnMessage});
            // Slot 1 maps to LIMSerialization and slot 2 to sReturnMessage, following the ref
            // parameters' declaration order.
            LIMSerialization = ((string)(results[1]));
            sReturnMessage = ((string)(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/IsAlive", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsAlive()
        {
            // No arguments, and a bare bool in slot 0. When the service is unreachable, Invoke
            // throws rather than this method returning false.
            object[] results = this.Invoke("IsAlive", new object[] {});
            return ((bool)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/IsClientOnCreditHold", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool IsClientOnCreditHold(System.Guid ClientID)
        {
            // One Guid in and a bool back in slot 0, with no code to inspect.
            object[] results = this.Invoke("IsClientOnCreditHold", new object[] {ClientID});
            return ((bool)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/IsFavoriteNameUnique", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes IsFavoriteNameUnique(string sInput, out string sOutput)
        {
            // sInput in; the answer comes back as a string in slot 1, not as a bool.
            object[] results = this.Invoke("IsFavoriteNameUnique", new object[] {sInput});
            sOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/IsQuoteLocked", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes IsQuoteLocked(System.Guid QuoteID, ref int LockedStatus)
        {
            // LockedStatus is ref, so its current int is sent after QuoteID and replaced by the
            // value in slot 1.
            object[] results = this.Invoke("IsQuoteLocked", new object[] {QuoteID, LockedStatus});
            LockedStatus = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/LoadProject", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadProject(int projectID, out string psXMLSerialization)
        {
            // projectID in; the serialized project comes back in slot 1.
            object[] results = this.Invoke("LoadProject", new object[] {projectID});
            psXMLSerialization = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/LoadProjectQuestionsConfig", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadProjectQuestionsConfig(out string psXMLSerialization)
        {
            // No inputs. The configuration string is the single out value in slot 1.
            object[] results = this.Invoke("LoadProjectQuestionsConfig", new object[] {});
            psXMLSerialization = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/LoadTouchQuoteForWindowsQuotesToDownload", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes LoadTouchQuoteForWindowsQuotesToDownload(string data, out string OutputsSerialized)
        {
            // data in; OutputsSerialized is filled from slot 1.
            object[] results = this.Invoke("LoadTouchQuoteForWindowsQuotesToDownload", new object[] {data});
            OutputsSerialized = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/ModifyUpdatePKResults", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes ModifyUpdatePKResults(string data, out string outputXml)
        {
            // Same shape as GetUpdatePKResultsForQuote: one string in, outputXml from slot 1.
            object[] results = this.Invoke("ModifyUpdatePKResults", new object[] {data});
            outputXml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/MovePKTest", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes MovePKTest(int PKTestID, int GroupID)
        {
            // PKTestID and GroupID are both ints, so swapping them at a call site compiles and
            // sends each under the other's element name.
            object[] results = this.Invoke("MovePKTest", new object[] {PKTestID, GroupID});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/PerformContactSearch2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes PerformContactSearch2(string data, System.Guid UserID, System.Guid MachineID, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage, out System.Guid[] ids)
        {
            // Eight of the nine parameters are sent. maxPage, eighth, is ref, while ids is out and
            // excluded, so the array has eight elements.
            object[] results = this.Invoke("PerformContactSearch2", new object[] {data, UserID, MachineID, currentPage, contactsPerPage, orderBy, ascending, maxPage});
            // maxPage, the first ref/out parameter, maps to slot 1. The caller's value is replaced
            // even if it was only a placeholder.
            maxPage = ((int)(results[1]));
            // ids follows in slot 2 as a Guid array, possibly null.
            ids = ((System.Guid[])(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/PostData", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes PostData(System.Guid UserID, System.Guid MachineID, string data)
        {
            // UserID, MachineID and data are sent in that order, and only the code comes back.
            object[] results = this.Invoke("PostData", new object[] {UserID, MachineID, data});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/RetrievePPDBBackendInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes RetrievePPDBBackendInfo(int brandID, int pkVersion, ref string dataSerialized, ref string[] brandPKVersionInfo)
        {
            // brandID and pkVersion are inputs. dataSerialized and brandPKVersionInfo are ref and
            // sent with their current values third and fourth.
            object[] results = this.Invoke("RetrievePPDBBackendInfo", new object[] {brandID, pkVersion, dataSerialized, brandPKVersionInfo});
            // Slot 1 replaces dataSerialized.
            dataSerialized = ((string)(results[1]));
            // Slot 2 replaces the brandPKVersionInfo array reference.
            brandPKVersionInfo = ((string[])(results[2]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SaveClientDisclaimer", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveClientDisclaimer(string data)
        {
            // A single string in and only the code in slot 0.
            object[] results = this.Invoke("SaveClientDisclaimer", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SavePreferences", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SavePreferences(string data)
        {
            // Same shape as SaveClientDisclaimer under its own operation name.
            object[] results = this.Invoke("SavePreferences", new object[] {data});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SaveQuotePayment", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveQuotePayment(System.Guid gQuoteID, string data, out int iPaymentID)
        {
            // gQuoteID and data are sent; iPaymentID is out and not part of the request.
            object[] results = this.Invoke("SaveQuotePayment", new object[] {gQuoteID, data});
            // The payment identifier comes from slot 1. A null there would throw when unboxed to
            // int.
            iPaymentID = ((int)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SendUploadQuoteLoggingInfo", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SendUploadQuoteLoggingInfo(string data, ref string error)
        {
            // error is ref, so its current value is sent after data and replaced by the string in
            // slot 1.
            object[] results = this.Invoke("SendUploadQuoteLoggingInfo", new object[] {data, error});
            error = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SeperateCallsForEachLine", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool SeperateCallsForEachLine()
        {
            // No arguments; the bool in slot 0 is returned as it arrives.
            object[] results = this.Invoke("SeperateCallsForEachLine", new object[] {});
            return ((bool)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/SetClientDisclaimerAsDefault", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SetClientDisclaimerAsDefault(int ID, int value)
        {
            // ID and value are both ints, so reversing them at a call site compiles silently.
            object[] results = this.Invoke("SetClientDisclaimerAsDefault", new object[] {ID, value});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/UpdateProjectName", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateProjectName(int projectID, string projectName, out bool success)
        {
            // projectID and projectName are sent; success is out only.
            object[] results = this.Invoke("UpdateProjectName", new object[] {projectID, projectName});
            // success is read from slot 1 and can differ from what the code in slot 0 suggests,
            // since each is taken separately.
            success = ((bool)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/UpdateQuoteDealerIntegrationFlag2", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateQuoteDealerIntegrationFlag2(System.Guid UserID, System.Guid QuoteID, int DealerIntegrationFlag, ref string ErrorMessage)
        {
            // UserID precedes QuoteID, and both are Guids. DealerIntegrationFlag is an int, and
            // ErrorMessage is ref and sent fourth.
            object[] results = this.Invoke("UpdateQuoteDealerIntegrationFlag2", new object[] {UserID, QuoteID, DealerIntegrationFlag, ErrorMessage});
            // ErrorMessage is overwritten from slot 1 whether or not the code signals a problem.
            ErrorMessage = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/UpdateTerminalServerLoginFlag", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UpdateTerminalServerLoginFlag(System.Guid userID, bool terminalLogin)
        {
            // A Guid and a bool go in; only the code in slot 0 comes back.
            object[] results = this.Invoke("UpdateTerminalServerLoginFlag", new object[] {userID, terminalLogin});
            return ((ReturnCodes)(results[0]));
        }

        [System.Web.Services.Protocols.SoapHeader("ZALDETIASoapHeaderValue", Direction = System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethod("http://tempuri.org/UnlockQuote", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes UnlockQuote(System.Guid UserID, System.Guid QuoteID)
        {
            // UserID is sent before QuoteID. Since both are Guids, the compiler cannot catch a
            // swapped call.
            object[] results = this.Invoke("UnlockQuote", new object[] {UserID, QuoteID});
            return ((ReturnCodes)(results[0]));
        }
    }
}
