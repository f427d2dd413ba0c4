namespace WeltaRia
{
    using System;
    using System.Collections.Generic;
    using System.Text;
    using System.Xml;

    /// <summary>
    /// This class encompases the output from the PK rebuild process. 
    /// </summary>
    public class PKTestingReconstructConfigurationOutput
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public PKTestingReconstructConfigurationOutput()
        {
            // All parts are created here so the CSV and XML exports can read UnitInformation and
            // the metrics without checking for null first.
            this.UnitInformation = new PKTestingUnitInformation();
            this.UXMetrics = new PKTestingReconstructUXMetrics();
            this.Errors = new List<PKTestingReconstructError>();
            this.PerformanceMetrics = new PKTestingPerformanceMetrics();
            this.QuestionsAnswered = new List<ReconstructAnsweredQuestionInformation>();
        }

        /// <summary>
        /// unit details
        /// </summary>
        public PKTestingUnitInformation UnitInformation { get; set; }

        /// <summary>
        /// Gets or sets the UXMetrics
        /// </summary>
        public PKTestingReconstructUXMetrics UXMetrics { get; set; }

        /// <summary>
        /// Gets or sets the Performance Metrics
        /// </summary>
        public PKTestingPerformanceMetrics PerformanceMetrics { get; set; }

        /// <summary>
        /// Gets or sets the errors
        /// </summary>
        public List<PKTestingReconstructError> Errors { get; set; }

        /// <summary>
        /// Gets or sets the questions answered in this configuration
        /// </summary>
        public List<ReconstructAnsweredQuestionInformation> QuestionsAnswered { get; set; }

        /// <summary>
        /// Gets or sets the group name.
        /// </summary>
        public string GroupName { get; set; }

        /// <summary>
        /// Gets the errors in a CSV string format
        /// </summary>
        /// <param name="includeHeaders">should include the CSV headers</param>
        /// <returns>csv string</returns>
        public string GetErrorsCSV(bool includeHeaders)
        {
            StringBuilder output = new StringBuilder();
            if (includeHeaders)
            {
                // The header has eight columns: six for the unit, then the error type and message
                // written by PKTestingReconstructError.GetCSVString.
                output.AppendLine("\"PKTestID\",\"Series\",\"Product Type\",\"Base Product Type\",\"Product Configuration\",\"Shape\",\"Error Type\",\"Error Message\"");
            }
            // With no errors, the result is only the header line, or an empty string when
            // includeHeaders is false.
            if ((Errors != null) && (Errors.Count > 0))
            {
                foreach (PKTestingReconstructError errorItem in Errors)
                {
                    // The six unit columns are repeated on every error row so that each row stands
                    // alone, in the same order as PKTestingUnitInformation.GetCSVString. The two
                    // error columns follow, giving eight columns to match the header.
                    output.AppendLine("\"" + this.UnitInformation.PKTestID.ToString() + "\",\"" + this.UnitInformation.Series + "\",\"" + this.UnitInformation.ProductType + "\",\"" + this.UnitInformation.BaseProductType + "\",\"" + this.UnitInformation.ProductConfiguration + "\",\"" + this.UnitInformation.Shape + "\"," + errorItem.GetCSVString());
                }
            }
            return output.ToString();
        }

        /// <summary>
        /// Gets the performance metrics as a csv string
        /// </summary>
        /// <param name="includeHeaders">should include the CSV header information</param>
        /// <returns>CSV contents</returns>
        public string GetPerformanceCSV(bool includeHeaders)
        {
            StringBuilder outputString = new StringBuilder();
            if (includeHeaders)
            {
                // The two header parts make twelve columns together: six for the unit, then six
                // from PKTestingPerformanceMetrics.GetCSVString. The second part is appended
                // without a break so they form one line.
                outputString.Append("\"PKTestID\",\"Series\",\"Product Type\",\"Base Product Type\",\"Product Configuration\",\"Shape\",\"Average Dimension Time\",\"Average Grille Time\"");
                outputString.AppendLine(",\"Average Window & Other Time\",\"Overall Average\",\"Load DEC\",\"Accept Configuration\"");
            }
            // A row is written only when LoadDECTime is above zero. A run that recorded no DEC
            // load time gives the header alone, or an empty string.
            if ((this.PerformanceMetrics != null) && (this.PerformanceMetrics.LoadDECTime > 0))
            {
                outputString.AppendLine(this.UnitInformation.GetCSVString() + "," + this.PerformanceMetrics.GetCSVString());
            }
            return outputString.ToString();
        }

        /// <summary>
        /// Gets the UX metrics as a csv string
        /// </summary>
        /// <param name="includeHeaders">should include the CSV header information</param>
        /// <returns>CSV contents</returns>
        public string GetUXMetricsCSVString(bool includeHeaders)
        {
            StringBuilder output = new StringBuilder();
            if (includeHeaders)
            {
                // The header has 23 columns: six for the unit, one product selection total, then
                // four each for dimension, grille, window and others, and overall. This must match
                // PKTestingReconstructUXMetrics.GetCSVString.
                output.Append("\"PKTestID\",\"Series\",\"Product Type\",\"Base Product Type\",\"Product Configuration\",\"Shape\",\"ProductSelectionTotalQuestions\",");
                output.Append("\"DimensionTotalQuestions\",\"DimensionDefaultMismatch\",\"DimensionsUnanswered\",\"DimensionsLocked\"");
                output.Append(",\"GrilleTotalQuestions\",\"GrilleDefaultMismatch\",\"GrilleUnanswered\",\"GrilleLocked\"");
                output.Append(",\"WindowAndOthersTotalQuestions\",\"WindowAndOthersDefaultMismatch\",\"WindowAndOthersUnanswered\",\"WindowAndOthersLocked\"");
                output.AppendLine(",\"OverallTotalQuestions\",\"OverallDefaultMismatch\",\"OverallUnanswered\",\"OverallLocked\"");
            }
            // A row is written only when the product selection step counted at least one question.
            // ProductSelectionUXMetrics itself is not checked for null here.
            if ((this.UXMetrics != null) && (this.UXMetrics.ProductSelectionUXMetrics.TotalNumberOfQuestions > 0))
            {
                output.AppendLine(this.UnitInformation.GetCSVString() + "," + this.UXMetrics.GetCSVString());
            }
            return output.ToString();
        }

        /// <summary>
        /// Gets the Question Mismatch / Unanswered Details in a CSV format
        /// </summary>
        /// <param name="includeHeaders">include the header details</param>
        /// <returns>CSV string</returns>
        public string GetQuestionMismatchUnansweredDetailsCSV(bool includeHeaders)
        {
            StringBuilder outputString = new StringBuilder();
            if (includeHeaders)
            {
                // The header has 15 columns: six for the unit, six from
                // PKTestingMismatchQuestionDetails.GetCSVString, and three flag columns.
                outputString.Append("\"PKTestID\",\"Series\",\"Product Type\",\"Base Product Type\",\"Product Configuration\",\"Shape\",");
                outputString.Append("\"Top level section name\",\"Parent section name\",\"Question name\"");
                outputString.AppendLine(",\"Differs index\",\"Defaulted Answer\",\"Chosen Answer\",\"Default match\",\"Default mismatch\",\"Unanswered\"");
            }

            // Rows come out in a fixed order: mismatched defaults, then unanswered, then matched
            // defaults. The sets are HashSets, so the order within each group is not defined.
            if ((this.UXMetrics.DefaultMismatchQuestions != null) && (this.UXMetrics.DefaultMismatchQuestions.Count > 0))
            {
                foreach (PKTestingMismatchQuestionDetails itemDetails in this.UXMetrics.DefaultMismatchQuestions)
                {
                    outputString.Append(this.UnitInformation.GetCSVString() + "," + itemDetails.GetCSVString());
                    // The three flags are in the order match, mismatch, unanswered. Exactly one is
                    // "1" on each row, and this row marks a default mismatch.
                    outputString.AppendLine(",\"0\",\"1\",\"0\"");
                }
            }
            if ((this.UXMetrics.UnansweredQuestions != null) && (this.UXMetrics.UnansweredQuestions.Count > 0))
            {
                foreach (PKTestingMismatchQuestionDetails itemDetails in this.UXMetrics.UnansweredQuestions)
                {
                    outputString.Append(this.UnitInformation.GetCSVString() + "," + itemDetails.GetCSVString());
                    // This flag row marks an unanswered question.
                    outputString.AppendLine(",\"0\",\"0\",\"1\"");
                }
            }
            if ((this.UXMetrics.DefaultMatchQuestions != null) && (this.UXMetrics.DefaultMatchQuestions.Count > 0))
            {
                foreach (PKTestingMismatchQuestionDetails itemDetails in this.UXMetrics.DefaultMatchQuestions)
                {
                    outputString.Append(this.UnitInformation.GetCSVString() + "," + itemDetails.GetCSVString());
                    // This flag row marks a default match.
                    outputString.AppendLine(",\"1\",\"0\",\"0\"");
                }
            }

            return outputString.ToString();
        }

        /// <summary>
        /// Gets the questions answered in xml format
        /// </summary>
        /// <returns>xml string</returns>
        public string GetQuestionsAnsweredXML()
        {
            StringBuilder outputString = new StringBuilder();

            // enable indentation for the final output string. 
            XmlWriterSettings writerSettings = new XmlWriterSettings();
            writerSettings.Indent = true;
            // The XML declaration is left out so the result can be placed inside a larger
            // document.
            writerSettings.OmitXmlDeclaration = true;

            // Disposing the writer at the end of the using block flushes it into the
            // StringBuilder. ToString must therefore run after the block, or the output may be cut
            // short.
            using (XmlWriter xmlWriter = XmlWriter.Create(outputString, writerSettings))
            {
                xmlWriter.WriteStartElement("QuestionAnsweredInfo");
                {
                    xmlWriter.WriteStartElement("BaseProductType");
                    xmlWriter.WriteString(this.UnitInformation.BaseProductType);
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteStartElement("BrandID");
                    xmlWriter.WriteString(this.UnitInformation.BrandID.ToString());
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteStartElement("ClientID");
                    xmlWriter.WriteString(this.UnitInformation.ClientID.ToString());
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteStartElement("PKTestID");
                    xmlWriter.WriteString(this.UnitInformation.PKTestID.ToString());
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteStartElement("ProductType");
                    xmlWriter.WriteString(this.UnitInformation.ProductType);
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteStartElement("Series");
                    xmlWriter.WriteString(this.UnitInformation.Series);
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteStartElement("Shape");
                    xmlWriter.WriteString(this.UnitInformation.Shape);
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteStartElement("WindowsetID");
                    xmlWriter.WriteString(this.UnitInformation.WindowsetID.ToString());
                    xmlWriter.WriteEndElement();

                    // The QuestionsAnswered element is left out entirely when there are no
                    // answered questions, not written empty.
                    if (this.QuestionsAnswered != null && this.QuestionsAnswered.Count>0)
                    {
                        xmlWriter.WriteStartElement("QuestionsAnswered");
                        foreach(ReconstructAnsweredQuestionInformation question in this.QuestionsAnswered)
                        {
                            // Each question writes its own Question element under
                            // QuestionsAnswered.
                            question.GetSerialization(xmlWriter);
                        }
                        xmlWriter.WriteEndElement();
                    }
                }
                xmlWriter.WriteEndElement();
            }
            return outputString.ToString();
        }
    }

    /// <summary>
    /// Information about a question answered during the rebuild
    /// </summary>
    public class ReconstructAnsweredQuestionInformation
    {
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="questionID">question id</param>
        /// <param name="questionType">question type</param>
        /// <param name="selectedAnswerID">selected answer id</param>
        /// <param name="usingDifferentAnswers">is using different answers</param>
        /// <param name="unitIndex">unit index</param>
        /// <param name="questionClassification">classification</param>
        /// <param name="isDECLoadedQuestion">loaded via a DEC file</param>
        /// <param name="questionText">question text content</param>
        /// <param name="answerText">selected answer text</param>
        public ReconstructAnsweredQuestionInformation(Guid questionID, int questionType, string selectedAnswerID, bool usingDifferentAnswers,
            int? unitIndex, string questionClassification, bool isDECLoadedQuestion, string questionText, string answerText)
        {
            this.QuestionID = questionID;
            this.QuestionType = questionType;
            this.SelectedAnswerID = selectedAnswerID;
            this.UsingDifferentAnswers = usingDifferentAnswers;
            this.UnitIndex = unitIndex;
            this.QuestionClassification = questionClassification;
            this.IsDECLoadedQuestion = isDECLoadedQuestion;
            this.QuestionText = questionText;
            this.AnswerText = answerText;
        }
        /// <summary>
        /// question id
        /// </summary>
        public Guid QuestionID { get; set; }

        /// <summary>
        /// question type
        /// </summary>
        public int QuestionType { get; set; }

        /// <summary>
        /// question text content
        /// </summary>
        public string QuestionText { get; set; }

        /// <summary>
        /// selected answer id
        /// </summary>
        public string SelectedAnswerID { get; set; }

        /// <summary>
        /// selected answer text
        /// </summary>
        public string AnswerText { get; set; }

        /// <summary>
        /// is using different answers
        /// </summary>
        public bool UsingDifferentAnswers { get; set; }

        /// <summary>
        /// unit index for global asssit
        /// </summary>
        public int? UnitIndex { get; set; }

        /// <summary>
        /// classification
        /// </summary>
        public string QuestionClassification { get; set; }

        /// <summary>
        /// If the question was loaded via a DEC file.
        /// </summary>
        public bool IsDECLoadedQuestion { get; set; }

        /// <summary>
        /// serialize the record
        /// </summary>
        /// <param name="writer">the writer</param>
        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("Question");
            {
                writer.WriteStartElement("QuestionID");
                writer.WriteString(this.QuestionID.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("QuestionType");
                writer.WriteString(this.QuestionType.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("QuestionText");
                writer.WriteString(this.QuestionText);
                writer.WriteEndElement();

                writer.WriteStartElement("AnswerText");
                writer.WriteString(this.AnswerText);
                writer.WriteEndElement();

                writer.WriteStartElement("SelectedAnswerID");
                writer.WriteString(this.SelectedAnswerID);
                writer.WriteEndElement();

                writer.WriteStartElement("UsingDifferentAnswers");
                // A bool is written as "True" or "False".
                writer.WriteString(this.UsingDifferentAnswers.ToString());
                writer.WriteEndElement();

                // The UnitIndex element is present only when a unit index was set. Readers must
                // treat it as optional.
                if (this.UnitIndex.HasValue)
                {
                    writer.WriteStartElement("UnitIndex");
                    writer.WriteString(this.UnitIndex.Value.ToString());
                    writer.WriteEndElement();
                }

                writer.WriteStartElement("QuestionClassification");
                writer.WriteString(this.QuestionClassification);
                writer.WriteEndElement();

                writer.WriteStartElement("IsDECLoadedQuestion");
                writer.WriteString(this.IsDECLoadedQuestion.ToString());
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
        }
    }

    /// <summary>
    /// This class encompasses general unit information.
    /// </summary>
    public class PKTestingUnitInformation
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public PKTestingUnitInformation()
        {
            // Strings start as empty rather than null, so the CSV rows show "" for fields that
            // were never set.
            this.Series = string.Empty;
            this.ProductType = string.Empty;
            this.BaseProductType = string.Empty;
            this.ProductConfiguration = string.Empty;
            this.Shape = string.Empty;
        }
        /// <summary>
        /// Gets or sets the pk test id for the unit
        /// </summary>
        public int PKTestID { get; set; }

        /// <summary>
        /// Gets or sets the series
        /// </summary>
        public string Series { get; set; }

        /// <summary>
        /// Gets or sets the product type
        /// </summary>
        public string ProductType { get; set; }

        /// <summary>
        /// Gets or sets the base product type
        /// </summary>
        public string BaseProductType { get; set; }

        /// <summary>
        /// Gets or sets the product configuration / type. (TRUE SINGLE's here, not CASEMENT
        /// </summary>
        public string ProductConfiguration { get; set; }

        /// <summary>
        /// Gets or sets the Shape of this unit.
        /// </summary>
        public string Shape { get; set; }

        /// <summary>
        /// Gets or sets the Windowset ID of created window.
        /// </summary>
        public int WindowsetID { get; set; }

        /// <summary>
        /// Gets or sets the Clientid
        /// </summary>
        public Guid ClientID { get; set; }

        /// <summary>
        /// Gets or sets the Brand ID
        /// </summary>
        public int BrandID { get; set; }

        /// <summary>
        /// Gets the csv string
        /// </summary>
        /// <returns>returns the csv string</returns>
        public string GetCSVString()
        {
            // The output is six quoted columns, used as the leading columns of every unit-level
            // CSV row. Values are placed between the quotes as they stand.
            return "\"" + this.PKTestID.ToString() + "\",\"" + this.Series + "\",\"" + this.ProductType + "\",\"" + this.BaseProductType + "\",\"" + this.ProductConfiguration + "\",\"" + this.Shape + "\"";
        }
    }

    /// <summary>
    /// Performance metrics from the application. 
    /// </summary>
    public class PKTestingPerformanceMetrics
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public PKTestingPerformanceMetrics()
        {
            this.DimensionQuestionTimings = new List<PKTestingMismatchQuestionDetails>();
            this.GrilleQuestionTimings = new List<PKTestingMismatchQuestionDetails>();
            this.WindowAndOtherQuestionTimings = new List<PKTestingMismatchQuestionDetails>();
        }

        /// <summary>
        /// Gets or sets the dimension question timings
        /// </summary>
        public List<PKTestingMismatchQuestionDetails> DimensionQuestionTimings { get; set; }

        /// <summary>
        /// get or sets the grille question timings
        /// </summary>
        public List<PKTestingMismatchQuestionDetails> GrilleQuestionTimings { get; set; }

        /// <summary>
        /// Gets or sets the window and other question timings
        /// </summary>
        public List<PKTestingMismatchQuestionDetails> WindowAndOtherQuestionTimings { get; set; }

        /// <summary>
        /// Gets or sets the load dec time
        /// </summary>
        public double LoadDECTime { get; set; }

        /// <summary>
        /// Gets or sets the accept configuration time (this includes the configuring widget
        /// </summary>
        public double AcceptConfigurationTime { get; set; }

        /// <summary>
        /// Gets the averages from the window building with an out parameters
        /// </summary>
        /// <param name="averageDimensionChange">average dimension change</param>
        /// <param name="averageGrilleChange">average grille change</param>
        /// <param name="averageWindowChange">average window and other change</param>
        /// <param name="overallAverage">Overall average</param>
        public void GetAverages(out double averageDimensionChange, out double averageGrilleChange, out double averageWindowChange, out double overallAverage)
        {
            // The outputs start at zero, so an empty or null list gives an average of 0 for that
            // group.
            averageDimensionChange = 0;
            averageGrilleChange = 0;
            averageWindowChange = 0;
            overallAverage = 0;

            // overallItemCount runs across all three lists, while itemCount is reset after each
            // list. This makes the overall figure weighted by the number of questions, not a mean
            // of the three group averages. For example, dimension times 2 and 4 and grille time 6
            // give a dimension average of 3 and a grille average of 6. The overall average is 12 /
            // 3 = 4, not (3 + 6) / 2 = 4.5.
            int overallItemCount = 0;
            int itemCount = 0;

            if (this.DimensionQuestionTimings != null && this.DimensionQuestionTimings.Count > 0)
            {
                foreach (PKTestingMismatchQuestionDetails question in this.DimensionQuestionTimings)
                {
                    averageDimensionChange = averageDimensionChange + question.QuestionChangeTime;
                    overallAverage = overallAverage + question.QuestionChangeTime;
                    overallItemCount++;
                    itemCount++;
                }
                // The division is safe because the Count > 0 check above ensures itemCount is at
                // least 1.
                averageDimensionChange = averageDimensionChange / itemCount;
                itemCount = 0;
            }
            if (this.GrilleQuestionTimings != null && this.GrilleQuestionTimings.Count > 0)
            {
                foreach (PKTestingMismatchQuestionDetails question in this.GrilleQuestionTimings)
                {
                    averageGrilleChange = averageGrilleChange + question.QuestionChangeTime;
                    overallAverage = overallAverage + question.QuestionChangeTime;
                    overallItemCount++;
                    itemCount++;
                }
                averageGrilleChange = averageGrilleChange / itemCount;
                itemCount = 0;
            }
            if (this.WindowAndOtherQuestionTimings != null && this.WindowAndOtherQuestionTimings.Count > 0)
            {
                foreach (PKTestingMismatchQuestionDetails question in this.WindowAndOtherQuestionTimings)
                {
                    averageWindowChange = averageWindowChange + question.QuestionChangeTime;
                    overallAverage = overallAverage + question.QuestionChangeTime;
                    overallItemCount++;
                    itemCount++;
                }
                averageWindowChange = averageWindowChange / itemCount;
                itemCount = 0;
            }
            // When all lists are empty, overallAverage stays 0 instead of dividing by zero.
            if (overallItemCount > 0)
            {
                overallAverage = overallAverage / overallItemCount;
            }
        }

        /// <summary>
        /// Gets the performance metrics in a csv format
        /// </summary>
        /// <returns>csv string</returns>
        public string GetCSVString()
        {
            double averageDimensionChange = 0;
            double averageGrilleChange = 0;
            double averageWindowChange = 0;
            double overallAverage = 0;

            // The averages are recomputed on every call from the current lists.
            this.GetAverages(out averageDimensionChange, out averageGrilleChange, out averageWindowChange, out overallAverage);

            StringBuilder output = new StringBuilder();
            // The six columns are dimension, grille, window and other, overall, load DEC and
            // accept configuration times. Doubles are formatted with the current culture, so the
            // decimal separator follows the machine settings.
            output.Append("\"" + averageDimensionChange.ToString() + "\",\"" + averageGrilleChange.ToString() + "\"");
            output.Append(",\"" + averageWindowChange.ToString() + "\",\"" + overallAverage.ToString() + "\"");
            output.Append(",\"" + this.LoadDECTime.ToString() + "\",\"" + this.AcceptConfigurationTime.ToString() + "\"");

            return output.ToString();
        }
    }

    /// <summary>
    /// Class to hold detailed information about a mismatch question
    /// </summary>
    public class PKTestingMismatchQuestionDetails
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="topLevelSectionName">Top level section name</param>
        /// <param name="parentSectionName">Parent section name</param>
        /// <param name="questionName">Question name</param>
        /// <param name="differsIndex">differs index</param>
        /// <param name="defaultedAnswer">Defaulted answer</param>
        /// <param name="chosenAnswer">Chosen Answer</param>
        public PKTestingMismatchQuestionDetails(string topLevelSectionName, string parentSectionName,
            string questionName, int differsIndex, string defaultedAnswer, string chosenAnswer)
        {
            this.TopLevelSectionName = topLevelSectionName;
            this.ParentSectionName = parentSectionName;
            this.QuestionName = questionName;
            this.DiffersIndex = differsIndex;
            this.DefaultedAnswer = defaultedAnswer;
            this.ChosenAnswer = chosenAnswer;
        }

        /// <summary>
        /// Gets or sets the top level section name
        /// </summary>
        public string TopLevelSectionName { get; set; }

        /// <summary>
        /// Gets or sets the parent section name
        /// </summary>
        public string ParentSectionName { get; set; }

        /// <summary>
        /// Gets the question name
        /// </summary>
        public string QuestionName { get; set; }

        /// <summary>
        /// Gets or sets the defaulted answer
        /// </summary>
        public string DefaultedAnswer { get; set; }

        /// <summary>
        /// Gets or sets the chosen answer
        /// </summary>
        public string ChosenAnswer { get; set; }

        /// <summary>
        /// Gets or sets the differs index
        /// </summary>
        public int DiffersIndex { get; set; }

        /// <summary>
        /// Gets or sets the time taken to change the question.
        /// </summary>
        public double QuestionChangeTime { get; set; }

        /// <summary>
        /// Gets the csv string representation
        /// </summary>
        /// <returns>csv string</returns>
        public string GetCSVString()
        {
            StringBuilder outputString = new StringBuilder();
            // The text fields pass through MakeCSVSafe, so quotes inside them are doubled.
            // DiffersIndex is an int and needs no escaping.
            outputString.Append("\"" + this.MakeCSVSafe(this.TopLevelSectionName) + "\",\"" + this.MakeCSVSafe(this.ParentSectionName) + "\"");
            outputString.Append(",\"" + this.MakeCSVSafe(this.QuestionName) + "\",\"" + this.DiffersIndex.ToString() + "\"");
            outputString.Append(",\"" + this.MakeCSVSafe(this.DefaultedAnswer) + "\",\"" + this.MakeCSVSafe(this.ChosenAnswer) + "\"");
            return outputString.ToString();
        }

        /// <summary>
        /// Escapes double quotes within values
        /// </summary>
        /// <param name="inputValue">value for the insert</param>
        /// <returns>empty string, or updated string</returns>
        private string MakeCSVSafe(string inputValue)
        {
            if (!string.IsNullOrEmpty(inputValue))
            {
                // Doubling each quote is the standard CSV escape inside a quoted field. For
                // example, 5" becomes 5"".
                return inputValue.Replace("\"", "\"\"");
            }
            // Both null and empty become an empty string, so a missing answer is written as "".
            return string.Empty;
        }

        /// <summary>
        /// Overriden to get the Hash Code
        /// </summary>
        /// <returns>hashcode value</returns>
        override public int GetHashCode()
        {
            string delineator = "####";
            // The hash uses the same four fields as Equals: DiffersIndex, ParentSectionName,
            // QuestionName and TopLevelSectionName. DefaultedAnswer, ChosenAnswer and
            // QuestionChangeTime are left out, so a HashSet keeps only the first of two entries
            // that differ only in those fields. The separator keeps the fields apart, so "ab" +
            // "c" hashes differently from "a" + "bc".
            return ((this.DiffersIndex.ToString() + delineator + this.ParentSectionName + delineator + this.QuestionName + delineator + this.TopLevelSectionName).GetHashCode());
        }

        /// <summary>
        /// compares the equals
        /// </summary>
        /// <param name="firstItem">first item for compare</param>
        /// <param name="secondItem">second item for compare</param>
        /// <returns>true if equal</returns>
        public bool Equals(PKTestingMismatchQuestionDetails firstItem, PKTestingMismatchQuestionDetails secondItem)
        {
            // Strings are compared with ==, which is ordinal and case-sensitive, and two null
            // names count as equal.
            return ((firstItem.DiffersIndex == secondItem.DiffersIndex)
                && (firstItem.ParentSectionName == secondItem.ParentSectionName)
                && (firstItem.QuestionName == secondItem.QuestionName)
                && (firstItem.TopLevelSectionName == secondItem.TopLevelSectionName));
        }

        /// <summary>
        /// compares the equals
        /// </summary>
        /// <param name="other">second item for compare</param>
        /// <returns>true if equal</returns>
        override public bool Equals(object other)
        {
            // This delegates to the two-argument overload so equality stays in step with
            // GetHashCode.
            return this.Equals(this, (PKTestingMismatchQuestionDetails)other);
        }
    }

    /// <summary>
    /// class that stores the configuration UX metrics
    /// </summary>
    public class PKTestingReconstructUXMetrics
    {
        /// <summary>
        /// Constructory
        /// </summary>
        public PKTestingReconstructUXMetrics()
        {
            this.ProductSelectionUXMetrics = new PKTestingReconstructUXMetricsDetails();
            this.DimensionUXMetrics = new PKTestingReconstructUXMetricsDetails();
            this.GrilleUXMetrics = new PKTestingReconstructUXMetricsDetails();
            this.WindowAndOtherUXMetrics = new PKTestingReconstructUXMetricsDetails();

            // HashSets are used so a question recorded twice in the same category appears only
            // once in the detail CSV.
            this.DefaultMismatchQuestions = new HashSet<PKTestingMismatchQuestionDetails>();
            this.UnansweredQuestions = new HashSet<PKTestingMismatchQuestionDetails>();
            this.DefaultMatchQuestions = new HashSet<PKTestingMismatchQuestionDetails>();
        }

        /// <summary>
        /// Gets or sets the Product Selection Metrics
        /// </summary>
        public PKTestingReconstructUXMetricsDetails ProductSelectionUXMetrics { get; set; }

        /// <summary>
        /// Gets or sets the dimension selection ux metrics
        /// </summary>
        public PKTestingReconstructUXMetricsDetails DimensionUXMetrics { get; set; }

        /// <summary>
        /// Gets or sets the grille selection ux metrics
        /// </summary>
        public PKTestingReconstructUXMetricsDetails GrilleUXMetrics { get; set; }

        /// <summary>
        /// Gets or sets the window and other selection ux metrics
        /// </summary>
        public PKTestingReconstructUXMetricsDetails WindowAndOtherUXMetrics { get; set; }

        /// <summary>
        /// Gets or Sets the default mismatch list
        /// </summary>
        public HashSet<PKTestingMismatchQuestionDetails> DefaultMismatchQuestions { get; set; }

        /// <summary>
        /// Gets or Sets the unanswered mismatch list
        /// </summary>
        public HashSet<PKTestingMismatchQuestionDetails> UnansweredQuestions { get; set; }

        /// <summary>
        /// Gets or Sets the default match list
        /// </summary>
        public HashSet<PKTestingMismatchQuestionDetails> DefaultMatchQuestions { get; set; }

        /// <summary>
        /// Gets the CSV String representation
        /// </summary>
        /// <returns>the csv string details</returns>
        public string GetCSVString()
        {
            StringBuilder outputString = new StringBuilder();

            // Product selection contributes only its total, one column. Each of the other three
            // groups then adds four columns, each starting with its own comma.
            outputString.Append("\"" + this.ProductSelectionUXMetrics.TotalNumberOfQuestions.ToString() + "\"");
            outputString.Append(this.DimensionUXMetrics.GetCSVString());
            outputString.Append(this.GrilleUXMetrics.GetCSVString());
            outputString.Append(this.WindowAndOtherUXMetrics.GetCSVString());

            // overall metric counts
            int overallTotal = this.ProductSelectionUXMetrics.TotalNumberOfQuestions
                + this.DimensionUXMetrics.TotalNumberOfQuestions + this.GrilleUXMetrics.TotalNumberOfQuestions
                + this.WindowAndOtherUXMetrics.TotalNumberOfQuestions;
            // The overall mismatch, unanswered and locked counts leave out product selection,
            // while the overall total includes it.
            int overallDefaultMismatch = this.DimensionUXMetrics.NumberOfMismatchDefaults + this.GrilleUXMetrics.NumberOfMismatchDefaults
                + this.WindowAndOtherUXMetrics.NumberOfMismatchDefaults;
            int overallUnanswered = this.DimensionUXMetrics.NumberOfUnansweredQuestions
                + this.GrilleUXMetrics.NumberOfUnansweredQuestions + this.WindowAndOtherUXMetrics.NumberOfUnansweredQuestions;
            int overallLocked = this.DimensionUXMetrics.NumberOfLockedQuestions
                + this.GrilleUXMetrics.NumberOfLockedQuestions + this.WindowAndOtherUXMetrics.NumberOfLockedQuestions;

            outputString.Append(",\"" + overallTotal.ToString() + "\",\"" + overallDefaultMismatch.ToString() + "\"");
            outputString.Append(",\"" + overallUnanswered.ToString() + "\",\"" + overallLocked.ToString() + "\"");

            return outputString.ToString();
        }
    }

    /// <summary>
    /// Details about a level of UX metrics (individual counts of select questions for example)
    /// </summary>
    public class PKTestingReconstructUXMetricsDetails
    {
        /// <summary>
        /// Gets or sets the number of unanswered questions
        /// </summary>
        public int NumberOfUnansweredQuestions { get; set; }

        /// <summary>
        /// Gets or sets the number of mismatch defaults
        /// </summary>
        public int NumberOfMismatchDefaults { get; set; }

        /// <summary>
        /// Gets or sets the number of match defaults
        /// </summary>
        public int NumberOfMatchDefaults { get; set; }

        /// <summary>
        /// Gets or sets the total number of questions
        /// </summary>
        public int TotalNumberOfQuestions { get; set; }

        /// <summary>
        /// Gets or sets the number of locked questions
        /// </summary>
        public int NumberOfLockedQuestions { get; set; }

        /// <summary>
        /// Gets the csv string representation
        /// </summary>
        /// <returns>csv string</returns>
        public string GetCSVString()
        {
            StringBuilder outputString = new StringBuilder();
            // The output starts with a comma because it is always appended after an earlier
            // column.
            outputString.Append(",\"" + this.TotalNumberOfQuestions.ToString() + "\",\"" + this.NumberOfMismatchDefaults.ToString() + "\"");
            outputString.Append(",\"" + this.NumberOfUnansweredQuestions.ToString() + "\",\"" + this.NumberOfLockedQuestions.ToString() + "\"");

            return outputString.ToString();
        }
    }

    /// <summary>
    /// class to store information about reconstruct of windows errors
    /// </summary>
    public class PKTestingReconstructError
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="errorType">the type of error (dimenstion, grille, window & other)</param>
        /// <param name="errorMessage"> a string containing details of the error</param>
        public PKTestingReconstructError(PKTestingReconstructErrorType errorType, string errorMessage)
        {
            this.ErrorType = errorType;
            this.ErrorMessage = errorMessage;
        }

        /// <summary>
        /// Gets/Sets the error type
        /// </summary>
        public PKTestingReconstructErrorType ErrorType { get; set; }

        /// <summary>
        /// Gets/Sets the error message (details)
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// Gets a csv string of the error details
        /// </summary>
        /// <returns>returns the error in csv format</returns>
        public string GetCSVString()
        {
            return "\"" + this.ErrorType.ToString() + "\",\"" + this.ErrorMessage + "\"";
        }
    }
}
