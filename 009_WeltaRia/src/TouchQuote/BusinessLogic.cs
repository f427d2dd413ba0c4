/*
 * Collects assessment answers for each line of the attention-needed grid, and runs the batch
 * project and quote operations behind it. DetermineProductTypeForLine matches a line item to a
 * configured product in one of two ways: by its product id (standard catalog) or by the first
 * windowset id in its XML unit configuration (custom). GenerateGridInformationForLine then builds
 * a question-to-answer map, either from that unit configuration or from the line's stored
 * assessment grid. GenerateColumnData turns such a map into one list per product column. The
 * remaining methods upload, save and load quotes one at a time while reporting progress and
 * honouring cancellation, check whether pricing is incomplete, and copy project-level fields onto
 * a quote.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.QuoteManagement;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;

namespace WeltaRia.TouchQuote
{
    internal static class BusinessLogic
    {
        /// <summary>
        /// Generates the data used to populate the various columns in the attention needed grid.
        /// </summary>
        /// <param name="QuestionData">Key is column question, value is the answer for that question.</param>
        /// <param name="Product">The product that the data is for.</param>
        /// <returns>Element is a row of the info, conflict descriptions are separated by | characters.  Element is null if there were no conflicts for that product.</returns>
        internal static List<List<string>> GenerateColumnData(Dictionary<AssessmentTQQuestion, string> QuestionData, AssessmentTQProduct Product)
        {
            // One element is added per entry in Product.Columns, in the same order, so index i of
            // the result lines up with column i. Example: columns A {q1, q2} and B {q3}, with
            // QuestionData holding only q2, give [[answer of q2], null].
            List<List<string>> answer = new List<List<string>>();

            for (int i = 0; i < Product.Columns.Count; i++)
            {
                // Stays null until the column's first answered question, so a column with no
                // answers contributes a null element instead of an empty list.
                List<string> column = null;

                foreach (AssessmentTQQuestion question in Product.Columns[i].Questions)
                {
                    string entry;

                    // Questions missing from QuestionData are skipped, and the answers keep the
                    // order of the column's Questions list.
                    if (QuestionData.TryGetValue(question, out entry))
                    {
                        if (column == null)
                            column = new List<string>();

                        column.Add(entry);
                    }
                }

                // Added even when null, to keep the index alignment with Product.Columns.
                answer.Add(column);
            }

            return answer;
        }

        /// <summary>
        /// Determines the product for a line to be used in the attention needed grid.
        /// </summary>
        /// <param name="AssessmentTQGridConfiguration">The assessment grid configuration</param>
        /// <param name="LIM">The line to determine the product type for.</param>
        /// <param name="standardCatalog">True if the product is standard catalog.  False if the product is custom or LIM.TouchQuote.HasAssessmentUnitConfiguration() is false.</param>
        internal static void DetermineProductTypeForLine(AssessmentTQGridConfiguration AssessmentTQGridConfiguration, clsLineItemMaster LIM, out AssessmentTQProduct Product, out XmlDocument UnitConfig, out bool standardCatalog)
        {
            // All outputs start at their defaults. A line that is empty, deleted, a dealer vendor
            // line, without TouchQuote data or without an assessment unit configuration returns
            // Product null, UnitConfig null and standardCatalog false.
            Product = null;
            UnitConfig = null;
            standardCatalog = false;

            // Standard catalog lines are recognised by a positive ProductId. standardCatalog is
            // set true even if no configured product carries that id, in which case Product stays
            // null.
            if (LIM.LineItems.Count > 0 && LIM.TouchQuote != null && LIM.TouchQuote.HasAssessmentUnitConfiguration() && !LIM.Deleted &&
                                   !LIM.IsDealerVendorLine && LIM.TouchQuote.ProductId > 0)
            {
                standardCatalog = true;

                //Determine product id, find product.
                foreach (AssessmentTQProduct product in AssessmentTQGridConfiguration.Products)
                {
                    // The first product with a matching id wins.
                    if (product.ProductId == LIM.TouchQuote.ProductId)
                    {
                        Product = product;
                        break;
                    }
                }
            }
            else if (LIM.LineItems.Count > 0 && LIM.TouchQuote != null && LIM.TouchQuote.HasAssessmentUnitConfiguration() && !LIM.Deleted &&
                                             !LIM.IsDealerVendorLine)
            {
                // Reached when every other condition holds but ProductId is zero or negative. The
                // product is then found through the uncompressed unit configuration XML, and
                // standardCatalog stays false.
                string xml = LIM.TouchQuote.GetUncompressedAssessmentUnitConfiguration();
                if (!string.IsNullOrEmpty(xml))
                {
                    UnitConfig = new XmlDocument();
                    // LoadXml throws on malformed XML. UnitConfig is handed back, and
                    // GenerateGridInformationForLine reads the windowsets from it again.
                    UnitConfig.LoadXml(xml);
                }

                // UnitConfig is read only when the uncompressed xml was not empty.
                if (UnitConfig != null)
                foreach (XmlNode node in UnitConfig.DocumentElement.SelectSingleNode("windowsets").ChildNodes)
                {
                    // The windowset id comes from the Value attribute of its wsid element and is
                    // compared with each product's WSID.
                    int wsid = Convert.ToInt32(node.SelectSingleNode("wsid").Attributes["Value"].Value);

                    foreach (AssessmentTQProduct product in AssessmentTQGridConfiguration.Products)
                    {
                        if (product.WSID == wsid)
                        {
                            Product = product;
                            break;
                        }
                    }

                    // Only the first windowset is examined. If its wsid matches no product,
                    // Product stays null even when a later windowset would match.
                    break;
                }
            }
        }

        /// <summary>
        /// Builds a map from configured question to answer text for one line and returns the
        /// matched product through Product. An unmatched line gives an empty map and a null
        /// Product. When a question is answered more than once, the first answer found is kept.
        /// </summary>
        internal static Dictionary<AssessmentTQQuestion, string> GenerateGridInformationForLine(AssessmentTQGridConfiguration AssessmentTQGridConfiguration, clsLineItemMaster LIM, out AssessmentTQProduct Product)
        {
            Dictionary<AssessmentTQQuestion, string> QuestionValues = new Dictionary<AssessmentTQQuestion, string>();

            XmlDocument UnitConfig;
            bool standardCatalog;
            DetermineProductTypeForLine(AssessmentTQGridConfiguration, LIM, out Product, out UnitConfig, out standardCatalog);

            // Product is only set with standardCatalog false in the XML branch of
            // DetermineProductTypeForLine, after UnitConfig was loaded, so UnitConfig is non-null
            // here.
            if (Product != null && !standardCatalog)
            {
                //Find each window in each windowset.  Windows in a windowset could have different answers, as the product was not required be included into the assessment.
                //For custom assessments, there will only be a single windowset.
                foreach (XmlNode node in UnitConfig.DocumentElement.SelectSingleNode("windowsets").ChildNodes)
                {
                    //Dimensions are stored in the windowset level, not the window level.
                    XmlNode dimensions = node.SelectSingleNode("dimensions");
                    // Dimension answers are read before the question groups. Existing keys are
                    // never overwritten, so a question appearing in both keeps the dimension
                    // value.
                    AssessmentTQColumn DimensionsColumn = Product.DimensionsColumn;
                    if (dimensions != null && DimensionsColumn != null)
                        ProcessDimensions(dimensions, QuestionValues, DimensionsColumn);

                    //Only a single window is used for custom in the unit config.
                    XmlNode windows = node.SelectSingleNode("windows");
                    foreach (XmlNode window in windows.ChildNodes)
                    {
                        //LM4 Dimensions are stored here, but for custom assessments that's not used.
                        XmlNode QuestionGroups = window.SelectSingleNode("questiongroups");

                        // A first window without questiongroups ends the work for the whole line,
                        // since both loops stop after their first element anyway.
                        if (QuestionGroups == null)
                            break;

                        foreach (XmlNode QuestionGroup in QuestionGroups.ChildNodes)
                            ProcessQuestionGroup(QuestionGroup, QuestionValues, Product);
                        break;
                    }
                    // Only the first windowset is processed, the same one
                    // DetermineProductTypeForLine used to choose the product.
                    break;
                }
            }
            else if (Product != null && LIM.TouchQuote.HasAssessmentGrid())
            {
                // Standard catalog path: each header of the stored assessment grid is mapped to a
                // product column. Header id 0 goes to the column whose ColumnID is
                // Product_Selection_Guid; any other id goes to the column whose ColumnID equals
                // ToGuid(id). Headers with no matching column are ignored.
                foreach (AssessmentGridHeader Header in LIM.TouchQuote.AssessmentGrid.Headers)
                {
                    AssessmentTQColumn Column = null;

                    if (Header.Id == 0)
                    {
                        //This is an empty guid.  this is the Position header.
                        foreach (AssessmentTQColumn column in Product.Columns)
                        {
                            if (column.ColumnID == TouchQuoteConstants.Product_Selection_Guid)
                            {
                                Column = column;
                                break;
                            }
                        }
                    }
                    else
                    {
                        foreach (AssessmentTQColumn column in Product.Columns)
                        {
                            if (ToGuid(Header.Id) == column.ColumnID)
                            {
                                Column = column;
                                break;
                            }
                        }
                    }

                    if (Column != null)
                    {
                        foreach (AssessmentGridEntry entry in Header.Entries)
                        {
                            // Blank and whitespace-only entries are skipped, so they neither
                            // create questions nor take a slot in the map.
                            if (!string.IsNullOrWhiteSpace(entry.Value))
                            {
                                AssessmentTQQuestion question = Column.FindQuestion(entry.Id, entry.Name);

                                if (question == null)
                                {
                                    // A grid entry the column does not know yet is appended to
                                    // that column's Questions list. This changes the shared
                                    // product configuration, so later lookups and
                                    // GenerateColumnData see the new question.
                                    question = new AssessmentTQQuestion()
                                    {
                                        QuestionID = entry.Id,
                                        QuestionName = entry.Name,
                                    };
                                    Column.Questions.Add(question);
                                }

                                // The first non-blank value for a question wins; later entries for
                                // the same question are ignored.
                                if (question != null && !QuestionValues.ContainsKey(question))
                                    QuestionValues[question] = entry.Value;
                            }
                        }
                    }
                }
            }

            return QuestionValues;
        }

        /// <summary>
        /// Places the four bytes BitConverter gives for the int at the start of a 16-byte array and
        /// leaves the other twelve bytes zero. On a little-endian machine, value 1 gives bytes 01
        /// 00 00 00 followed by zeros, which Guid reads as 00000001-0000-0000-0000-000000000000.
        /// Value 0 gives Guid.Empty.
        /// </summary>
        private static Guid ToGuid(int value)
        {
            byte[] bytes = new byte[16];
            BitConverter.GetBytes(value).CopyTo(bytes, 0);
            return new Guid(bytes);
        }

        /// <summary>
        /// Finds the product column for one question group of the unit configuration. It then
        /// stores the answer of each visible question in that group that maps to a question of the
        /// column.
        /// </summary>
        private static void ProcessQuestionGroup(XmlNode QuestionGroupNode, Dictionary<AssessmentTQQuestion, string> QuestionValues, AssessmentTQProduct Product)
        {
            //Column names are effectively invariant at this level.  Find the column.
            Guid ColumnID = Guid.Empty;

            {
                XmlNode id = QuestionGroupNode.SelectSingleNode("id");
                // new Guid throws FormatException when the Value is not a valid GUID string. A
                // missing id element leaves Guid.Empty, which never matches below.
                if (id != null)
                    ColumnID = new Guid(id.Attributes["Value"].Value);
            }

            string ColumnName = null;
            {
                XmlNode name = QuestionGroupNode.SelectSingleNode("name");
                if (name != null)
                    ColumnName = name.Attributes["Value"].Value;
            }

            AssessmentTQColumn Column = null;
            // An id match takes priority and ends the loop at once, while a header-name match is
            // only remembered, so a later column with the same id still replaces it. Example: take
            // columns X (header "Fabric") and Y (id G). A group carrying id G and name "Fabric"
            // picks Y; without an id it picks X, the first name match.
            foreach (AssessmentTQColumn column in Product.Columns)
            {
                if (ColumnID != Guid.Empty && ColumnID == column.ColumnID)
                {
                    Column = column;
                    break;
                }

                if (Column == null && !string.IsNullOrEmpty(ColumnName) && string.Equals(ColumnName, column.Header))
                    Column = column;
            }

            // A group that maps to no column is ignored entirely.
            if (Column != null)
            {
                //Find all of the questions, skip the Dimensions questions.
                XmlNode Questions = QuestionGroupNode.SelectSingleNode("questions");
                if (Questions != null)
                {
                    foreach (XmlNode Question in Questions.ChildNodes)
                    {
                        // A question without a visible element, or whose value does not parse as a
                        // boolean, counts as hidden and is skipped.
                        bool visible = false;

                        XmlNode visibleNode = Question.SelectSingleNode("visible");
                        if (visibleNode != null)
                            Boolean.TryParse(visibleNode.Attributes["Value"].Value, out visible);

                        if (visible)
                        {
                            //Either have a curent string value or answer name, prefer the currentstringvalue.
                            string stringAnswer = null;
                            XmlNode currentStringValue = Question.SelectSingleNode("currentstringvalue");
                            XmlNode currentAnswerName = Question.SelectSingleNode("answername");

                            // Answer sources are tried in order: currentstringvalue, then
                            // answername, then currentfloatvalue.
                            if (currentStringValue != null)
                            {
                                string test = currentStringValue.Attributes["Value"].Value;
                                if (!string.IsNullOrEmpty(test))
                                {
                                    // A currentstringvalue of "Unanswered" or only whitespace
                                    // skips the question entirely, without trying the other
                                    // sources. An empty attribute instead falls through to
                                    // answername.
                                    if (test != "Unanswered" && !string.IsNullOrEmpty(test.Trim()))
                                        stringAnswer = test.Trim();
                                    else
                                        continue;
                                }
                            }

                            if (stringAnswer == null && currentAnswerName != null)
                            {
                                // answername is trimmed and used only when something remains.
                                string test = currentAnswerName.Attributes["Value"].Value.Trim();
                                if (!string.IsNullOrEmpty(test))
                                    stringAnswer = test;
                            }

                            if (stringAnswer == null)
                            {
                                //This is a float.
                                XmlNode currentFloatValue = Question.SelectSingleNode("currentfloatvalue");

                                if (currentFloatValue != null)
                                {
                                    string floatValue = currentFloatValue.Attributes["Value"].Value;

                                    if (floatValue.Length > 0)
                                    {
                                        float fValue;
                                        // The float is parsed with invariant culture, and only
                                        // positive values count, so 0 and negatives leave the
                                        // question unanswered. The result is formatted with the
                                        // current culture: "12.5" is stored as 12.5 under a
                                        // period-decimal culture and as 12,5 under a comma-decimal
                                        // one.
                                        if (float.TryParse(floatValue, NumberStyles.Float, CultureInfo.InvariantCulture, out fValue) && fValue > 0)
                                            stringAnswer = fValue.ToString();
                                    }
                                }
                            }

                            if (stringAnswer != null && !string.IsNullOrEmpty(stringAnswer))
                            {
                                Guid questionID = Guid.Empty;
                                XmlNode id = Question.SelectSingleNode("id");

                                if (id != null)
                                    questionID = new Guid(id.Attributes["Value"].Value);

                                string name = null;
                                XmlNode displayname = Question.SelectSingleNode("displayname");
                                if (displayname != null)
                                    name = displayname.Attributes["Value"].Value;

                                // Unlike the grid path, a question the column does not know is
                                // dropped rather than added to the configuration. A question that
                                // already has an answer keeps it.
                                AssessmentTQQuestion question = Column.FindQuestion(questionID, name);
                                if (question != null && !QuestionValues.ContainsKey(question))
                                    QuestionValues[question] = stringAnswer;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Stores the trimmed value of each visible dimension under the matching question of the
        /// dimensions column.
        /// </summary>
        private static void ProcessDimensions(XmlNode DimensionsNode, Dictionary<AssessmentTQQuestion, string> QuestionValues, AssessmentTQColumn DimensionsColumn)
        {
            foreach (XmlNode dimension in DimensionsNode.ChildNodes)
            {
                bool visible = false;

                XmlNode visibleNode = dimension.SelectSingleNode("visible");
                if (visibleNode != null)
                    Boolean.TryParse(visibleNode.Attributes["Value"].Value, out visible);

                if (visible)
                {
                    //LM5 stores dimensions in CurrentAnswerDisplayName.  LMTablet stores this as value.
                    string value = null;
                    // The CurrentAnswerDisplayName element is preferred; the value element is used
                    // only when it is absent.
                    XmlNode CurrentAnswerDisplayName = dimension.SelectSingleNode("CurrentAnswerDisplayName");

                    if (CurrentAnswerDisplayName == null)
                        CurrentAnswerDisplayName = dimension.SelectSingleNode("value");

                    if (CurrentAnswerDisplayName != null)
                        value = CurrentAnswerDisplayName.Attributes["Value"].Value;

                    if (!string.IsNullOrEmpty(value))
                        value = value.Trim();

                    if (!string.IsNullOrEmpty(value))
                    {
                        float fValue;
                        // Only values that parse as a negative number are rejected. Non-numeric
                        // text and numbers of zero or more are kept as the trimmed text, not
                        // reformatted. Example: "36" and "36 1/2" are stored, while "-1" is
                        // dropped.
                        if (!float.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out fValue) || !(fValue < 0))
                        {
                            Guid questionID = Guid.Empty;
                            XmlNode id = dimension.SelectSingleNode("id");

                            if (id != null)
                                questionID = new Guid(id.Attributes["Value"].Value);

                            string name = null;
                            XmlNode displayname = dimension.SelectSingleNode("displayname");
                            if (displayname != null)
                                name = displayname.Attributes["Value"].Value;

                            // Questions the column does not know are dropped, and a question
                            // already answered keeps its earlier value.
                            AssessmentTQQuestion question = DimensionsColumn.FindQuestion(questionID, name);
                            if (question != null && !QuestionValues.ContainsKey(question))
                                QuestionValues[question] = value;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles each quote id in order under a local exclusive lock owned by a key created once
        /// per call. A quote queued for ordering is ordered, a quote with a positive upload count
        /// is saved to the server, and any other quote is only locked and unlocked. Quotes already
        /// locked, or whose lock cannot be taken, are skipped without any record.
        /// </summary>
        internal static void UploadProjectsAndQuotes(List<Guid> IDs, clsApplicationObject AppObject, IProgress<ProgressCountInformation> ProgressReporter, ProgressCountInformation ProgressObject)
        {
            Guid key = System.Guid.NewGuid();

            for (int i = 0; i < IDs.Count; i++)
            {
                // Progress is reported 1-based before each id is handled, so the last report shows
                // Current equal to IDs.Count.
                ProgressObject.Current = i + 1;
                ProgressReporter.Report(ProgressObject);

                Guid ID = IDs[i];

                QuoteServerSave serverSave = new QuoteServerSave(AppObject);
                QuoteOrder OrderHandler = new QuoteOrder(AppObject);
                if (!AppObject.LocalDataAccess.QuoteIsLocked(ID) && AppObject.LocalDataAccess.LockQuoteExclusive(ID, key))
                {
                    try
                    {
                        Guid freeThreadQuoteID = Guid.Empty;
                        int UploadCount = 0;
                        QueueBackgroundProcess queueBackgroundProcess = AppObject.LocalDataAccess.GetQuoteBackgroundProcess(ID, out freeThreadQuoteID, out UploadCount);

                        // PlaceOrder is true only for the Order background process. Otherwise
                        // LoadSaveQuote is set when UploadCount is positive. With neither set, the
                        // quote is not loaded.
                        bool? PlaceOrder = (queueBackgroundProcess == QueueBackgroundProcess.Order) ? (bool?)true : null;
                        bool? LoadSaveQuote = null;

                        if (PlaceOrder == null)
                        {
                            if (UploadCount > 0)
                                LoadSaveQuote = true;
                        }

                        if (PlaceOrder != null || LoadSaveQuote != null)
                        {
                            //Obtain exclusive lock (force release)
                            clsQuotation quote = AppObject.LocalDataAccess.LoadQuote(ID, true, false, true);
                            if (quote != null)
                            {
                                string additionalInformation = string.Empty;
                                bool success;

                                if (PlaceOrder == true)
                                {
                                    string sErrorMsg = "";
                                    string sDirectoryName = "";
                                    int? nOrderNumber = null;
                                    success = OrderHandler.DoOrder(quote, true, out sErrorMsg, out sDirectoryName, out nOrderNumber);
                                    if (success)
                                    {
                                        if (!string.IsNullOrEmpty(quote.PONumber))
                                        {
                                            // The remote duplicate PO number call runs only after
                                            // a successful order of a quote that has a PO number.
                                            // It also requires that PO numbers are stored on save,
                                            // that the purchase order header entry exists with
                                            // duplicate checking on, and that the quote is not
                                            // Ordered or that entry does not lock once ordered.
                                            if (AppObject.AppConfig.StorePONumberONSave &&
                                                AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(TextDeliveryMethodsEnum.PurchaseOrder.ToString()) &&
                                                AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues[TextDeliveryMethodsEnum.PurchaseOrder.ToString()].CheckForDuplicate &&
                                                (quote.Status != QuoteStatus.Ordered || !AppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues[TextDeliveryMethodsEnum.PurchaseOrder.ToString()].LockIfOrdered))
                                            {
                                                AppObject.RemoteDataAccess.DuplicatePONumberClass(quote.PONumber, quote.ClientID, quote.UserQuoteNumber);
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    success = serverSave.DoServerSave(quote, ref additionalInformation, true);
                                }

                                if (success)
                                {
                                    if (quote.Status == QuoteStatus.QuoteTemplate) //Quote is a template, must be saved again so changes are to the template table they are based upon.  Template Designer Hack.
                                    {
                                        clsTemplate template = new clsTemplate();
                                        template = AppObject.LocalDataAccess.GetTemplateByQuoteID(quote.QuotationID);

                                        //Save template
                                        bool UseAllWindowCoverings = false;
                                        AppObject.RemoteDataAccess.SaveTemplate(template, out UseAllWindowCoverings);
                                    }

                                    AppObject.LocalDataAccess.AddSmartQuote(quote, quote.PIT.gUserID);

                                    //Cache quote
                                    LocalQuoteDirtyBit dirtyBits = 0; // No data changes
                                    if (AppObject.AppConfig.RunInRetailMode && AppObject.AppConfig.AllowDataCaching &&
                                        AppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
                                    {
                                        bool CachedSuccessfully = AppObject.LocalDataAccess.SaveQuoteToCache(quote, false);
                                        if (CachedSuccessfully == false)
                                            dirtyBits = LocalQuoteDirtyBit.CacheQuoteFailed;
                                    }

                                    AppObject.LocalDataAccess.UpdateQuoteDirtyBit(quote.QuotationID, dirtyBits); // will reset the upload count also
                                    // The queued background process is cleared only after success.
                                    if (queueBackgroundProcess != QueueBackgroundProcess.None)
                                        AppObject.LocalDataAccess.SetQuoteBackgroundProcess(quote.QuotationID, QueueBackgroundProcess.None, Guid.Empty);
                                }
                                else
                                {
                                    // A failure calls IncreaseUploadCount instead of updating the
                                    // dirty bit, and the queued background process is left as it
                                    // was.
                                    AppObject.LocalDataAccess.IncreaseUploadCount(ID);
                                }
                            }
                        }
                    }
                    finally
                    {
                        // Runs even when ordering or saving throws, releasing the lock with the
                        // same key that took it.
                        AppObject.LocalDataAccess.UnlockQuote(ID, key);
                    }
                }

                // Cancellation is checked only after the current quote is finished, so an
                // in-progress order or save is never cut short.
                if (ProgressObject.IsCancelled) //User hit cancel.  don't have to test (i == IDs.Count - 1) since we are already done.
                    break;
            }
        }

        /// <summary>
        /// Saves each quote in order and returns the ids whose save failed. When ObtainLocalLock is
        /// true, it also returns the ids whose exclusive lock under the current user id could not
        /// be taken after a successful save. An empty SaveInfo returns an empty list, and
        /// ProgressInfo.Max is not changed here.
        /// </summary>
        internal static List<System.Guid> SaveProjectAndQuotes(clsApplicationObject AppObject, List<SaveProjectOrQuoteInfo> SaveInfo,
                                                        bool ObtainLocalLock, IProgress<ProgressCountInformation> ProgressReporter, ProgressCountInformation ProgressInfo)
        {
            List<System.Guid> LocalLocksFailed = new List<System.Guid>();
            int CurrentIndex = 1;

            foreach (SaveProjectOrQuoteInfo info in SaveInfo)
            {
                ProgressInfo.Current = CurrentIndex;
                ProgressReporter.Report(ProgressInfo);

                Guid quoteID = info.ProjectOrQuote.QuotationID;

                SimpleQuoteOperations ops = new SimpleQuoteOperations(AppObject);
                ops.DisablePopUps = true;  //These popups must be handled differently.  The status message just interferes with the display.
                bool LocalLockFailure = false;

                if (ops.SaveQuote(info.ProjectOrQuote, true, false, true, false))
                {
                    if (ObtainLocalLock)
                    {
                        // The lock is only attempted after a successful save; a failed save is
                        // listed without trying to lock.
                        if (!AppObject.DataAccess.LockQuoteExclusive(quoteID, AppObject.DataAccess.UserID))
                            LocalLockFailure = true;
                    }
                }
                else
                    LocalLockFailure = true;

                if (LocalLockFailure)
                    LocalLocksFailed.Add(quoteID);

                CurrentIndex++;
            }

            return LocalLocksFailed;
        }

        /// <summary>
        /// Loads a project and, when LoadQuotes is true, each child quote in ChildQuotes order,
        /// reporting 1-based progress with Max set to the child count. If the project fails to load
        /// or cancellation is already set, Project stays null and both lists stay empty.
        /// </summary>
        internal static LoadProjectResults LoadProjectAndQuotes(clsApplicationObject AppObject, Guid ProjectID, ProgressCountInformation ProgressInfo, IProgress<ProgressCountInformation> ProgressReporter, bool LoadQuotes)
        {
            LoadProjectResults answer = new LoadProjectResults();
            clsQuotation Project = LoadProjectOrQuote(AppObject, ProjectID);
            if (Project != null && !ProgressInfo.IsCancelled)
            {
                answer.Project = Project;

                if (LoadQuotes)
                {
                    int iCount = Project.ChildQuotes.Count;
                    if (iCount > 0)
                    {
                        int CurrentIndex = 1;
                        ProgressInfo.Max = iCount;

                        foreach (QuoteRelationShip relationship in Project.ChildQuotes)
                        {
                            //User hit cancel in the progress dialog.
                            if (ProgressInfo.IsCancelled)
                                break;

                            ProgressInfo.Current = CurrentIndex;
                            ProgressReporter.Report(ProgressInfo);

                            // A child that fails to load is recorded by its id, and the loop
                            // carries on with the next one.
                            clsQuotation loadedQuote = LoadProjectOrQuote(AppObject, relationship.ChildID);
                            if (loadedQuote == null)
                                answer.FailedQuotes.Add(relationship.ChildID);
                            else
                                answer.Quotes.Add(loadedQuote);

                            CurrentIndex++;
                        }
                    }
                }
            }

            // Reflects the flag at the end, so cancelling after the last child loaded still
            // reports UserCancelled true even though every quote is present.
            answer.UserCancelled = ProgressInfo.IsCancelled;
            return answer;
        }

        internal static clsQuotation LoadProjectOrQuote(clsApplicationObject AppObject, Guid ProjectOrQuoteID)
        {
            // Loads with pop-ups disabled; callers treat a null result as a failed load.
            return (new SimpleQuoteOperations(AppObject) { DisablePopUps = true }).LoadQuote(ProjectOrQuoteID, true, false, AppObject.AppConfig.ApplicationName, false);
        }

        internal static bool DeterminePricingIncomplete(clsQuotation quote)
        {
            // Walks every line item master, including nested ones, and skips masters whose lines
            // are all canceled or deleted. The first incomplete one returns true; a quote with
            // none returns false.
            foreach (clsLineItemMaster LIM in quote.LineItemMasters.EnumerateRecursively())
            {
                if (!LIM.AllLinesCanceledOrDeleted() && DeterminePricingIncomplete(LIM))
                    return true;
            }

            return false;
        }

        internal static bool DeterminePricingIncomplete(clsLineItemMaster line)
        {
            // Because && binds tighter than ||, the first test is true for any StopType other than
            // None and NagtoCorrect. A NagtoCorrect line is still incomplete if either of the
            // other checks holds.
            if (line.StopType != StopTypeEnum.None && line.StopType != StopTypeEnum.NagtoCorrect ||
                line.HasAssessmentWithoutConfiguration() ||
                line.HasHardStopLimitations())
                return true;

            return false;
        }

        internal static void CopyProjectInfoToQuote(clsQuotation Project, clsQuotation Quote)
        {
            //Can't use copyproject data, it does to much.  It shouldn't be changing the team member.  The data is different.

            Quote.ProjectName = Project.ProjectName;
            Quote.ProjectID = Project.ProjectID;
            Quote.ClientID = Project.ClientID;
            Quote.BusinessSegment = Project.BusinessSegment;
            Quote.SiteMeasurementDate = Project.SiteMeasurementDate;
            Quote.TouchQuote.FollowupDate = Project.TouchQuote.FollowupDate;
            Quote.TeamMember = Project.TeamMember;

            ClientsStruct cs = Project.clientinfo;
            ClientsStruct qs = Quote.clientinfo;
            qs.JobAddress = cs.JobAddress;
            qs.JobAddress2 = cs.JobAddress2;
            qs.JobBusinessPhone = cs.JobBusinessPhone;
            qs.JobBusinessPhone2 = cs.JobBusinessPhone2;
            qs.JobMobilePhone = cs.JobMobilePhone;
            qs.JobMobilePhone2 = cs.JobMobilePhone2;
            qs.JobCity = cs.JobCity;
            qs.JobEmail = cs.JobEmail;
            qs.JobName = cs.JobName;
            qs.JobName2 = cs.JobName2;
            qs.JobPhone = cs.JobPhone;
            qs.JobState = cs.JobState;
            qs.JobZip = cs.JobZip;

            // Product categories are taken from Clone() rather than assigned by reference like the
            // other fields.
            Quote.TouchQuote.ProductCategories = Project.TouchQuote.ProductCategories.Clone();
            Quote.TouchQuote.YearBuilt = Project.TouchQuote.YearBuilt;
            Quote.TouchQuote.SpecialConsiderations = Project.TouchQuote.SpecialConsiderations;
            Quote.TouchQuote.Notes = Project.TouchQuote.Notes;
        }
    }
}
