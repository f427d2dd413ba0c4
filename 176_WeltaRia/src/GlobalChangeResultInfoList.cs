namespace WeltaRia 
{
    using System.Collections.ObjectModel;
    using System.Xml;
    using System.Text;



    /// <summary>
    /// Class that holds the result infos
    /// passed tot eh configurator
    /// </summary>
    public class GlobalChangesResultInfoList : ObservableCollection<GlobalChangesResultInfo>
    {
        /// <summary>
        /// Serializes the result chart to out
        /// </summary>
        /// <returns>the serialized xml</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();

            XmlWriterSettings writerSettings = new XmlWriterSettings();
            writerSettings.Indent = true;
            writerSettings.OmitXmlDeclaration = true;
            // The writer writes into sb. Flush and Close must run before sb.ToString, or buffered
            // output is lost.
            XmlWriter Writer = XmlWriter.Create(sb, writerSettings);
            
            this.GetSerialization(Writer);
            Writer.Flush();
            Writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Gets the XML serlization toe dit
        /// </summary>
        /// <param name="Writer">object to write to</param>
        public void GetSerialization(XmlWriter Writer)
        {
            Writer.WriteStartElement("Results");

            foreach (GlobalChangesResultInfo ResultInfo in this)
            {
                ResultInfo.GetSerialization(Writer);
            }

            Writer.WriteEndElement();
        }

        /// <summary>
        /// Loads the actual serlization
        /// </summary>
        /// <param name="Serialization">the xml to load</param>
        public void LoadSerialization(string Serialization)
        {

            XmlDocument XmlDoc = new XmlDocument();
            // LoadXml throws on malformed XML before anything is added. The list is not cleared
            // first, so loaded results are appended to any results already present.
            XmlDoc.LoadXml(Serialization);

            this.LoadSerialization(XmlDoc.DocumentElement);
        }

        /// <summary>
        /// Loads it from a serilziation
        /// </summary>
        /// <param name="RootNode">node to load from</param>
        public void LoadSerialization(XmlNode RootNode)
        {
            // Only element children are read. Whitespace, comments and text under the root are
            // skipped.
            foreach (XmlNode ChildNode in RootNode.ChildNodes)
            {
                if (ChildNode.NodeType == XmlNodeType.Element)
                {
                    this.Add(new GlobalChangesResultInfo(ChildNode));
                }
            }
        }

        /// <summary>
        /// Adds a result
        /// </summary>
        /// <param name="sQuestionName">the question</param>
        /// <param name="sQuestionValue">the answer</param>
        /// <param name="ResultCode">the result</param>
        /// <param name="sQuestionMessage">the message</param>
        /// <param name="Unit">the unit</param>
        /// <param name="skipWriteSuccess">do not include messages if was successful</param>
        public void AddGlobalChangeResult(string sQuestionName, string sQuestionValue, CommonLibrary.GlobalChangeResult ResultCode, string sQuestionMessage, string Unit, bool skipWriteSuccess)
        {
            // When skipWriteSuccess is false every result is kept. When it is true, only
            // non-success results are kept.
            if (!skipWriteSuccess || ResultCode != CommonLibrary.GlobalChangeResult.Success)
            {
                this.Add(new GlobalChangesResultInfo(sQuestionName, sQuestionValue, ResultCode, sQuestionMessage, Unit));
            }
        }
    }

    /// <summary>
    /// Holds
    /// </summary>
    public class GlobalChangesResultInfo
    {
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="Root">node to load from</param>
        public GlobalChangesResultInfo(XmlNode Root)
        {

            // The question is read from the first attribute by position. This matches the single
            // "value" attribute written in GetSerialization, and fails if the node has no
            // attributes.
            this.Question = Root.Attributes[0].Value;

            foreach (XmlNode ChildNode in Root.ChildNodes)
            {
                if (ChildNode.NodeType == XmlNodeType.Element)
                {
                    string sValue = ChildNode.InnerText;
                    switch (ChildNode.Name)
                    {
                        case "Answer":
                            this.Answer = sValue;
                            break;
                        case "Result":
                            // The result is stored as its integer value. Convert.ToInt32 throws if
                            // the text is not a number.
                            this.ResultCode = (CommonLibrary.GlobalChangeResult)System.Convert.ToInt32(sValue);
                            break;
                        case "Message":
                            this.Message = sValue;
                            break;
                        case "Unit":
                            this.Unit = sValue;
                            break;
                    }
                }
            }
            // Empty messages are left out when serializing, so on reload the standard status
            // message for the result code is regenerated here.
            if (string.IsNullOrEmpty(this.Message))
            {
                this.Message = CommonLibrary.GlobalChangeResultStatic.GetStatusMessage(this.ResultCode, this.Message);
            }

        }

        /// <summary>
        /// Creates a result info obejct
        /// </summary>
        /// <param name="Question">the question</param>
        /// <param name="Answer">the answer</param>
        /// <param name="ResultCode">the result</param>
        /// <param name="Message">the message</param>
        /// <param name="Unit">the unit</param>
        public GlobalChangesResultInfo(string Question, string Answer, CommonLibrary.GlobalChangeResult ResultCode, string Message, string Unit)
        {
            this.Question = Question;
            this.Answer = Answer;
            this.ResultCode = ResultCode;
            this.Message = Message;
            this.Unit = Unit;
                        
            // A missing message is replaced by the standard status message for the result code, so
            // a stored result always carries some message text.
            if (string.IsNullOrEmpty(this.Message))
            {
                this.Message = CommonLibrary.GlobalChangeResultStatic.GetStatusMessage(this.ResultCode, this.Message);
            }

        }

        /// <summary>
        /// The question being sent to the import
        /// </summary>
        public string Question { get; set; }

        /// <summary>
        /// the Value to use
        /// </summary>
        public string Answer { get; set; }

        /// <summary>
        /// the result that came back
        /// </summary>
        public CommonLibrary.GlobalChangeResult ResultCode { get; set; }

        /// <summary>
        /// Simple yes or no for success
        /// </summary>
        public string IsSuccessString
        {
            get
            {
                string sRet = "No";
                if (this.ResultCode == CommonLibrary.GlobalChangeResult.Success)
                {
                    sRet = "Yes";
                }
                return sRet;
            }
        }

        /// <summary>
        /// A message from the process with more details
        /// </summary>
        public string Message { get; set; }

        /// <summary>
        /// The infod on which unit that found on, may be null
        /// </summary>
        public string Unit { get; set; }

        /// <summary>
        /// What produced the result: a global change (the default; every producer in this checkout), or the
        /// assessment configurator's evaluation (a configuration without defaults, missing part numbers), whose
        /// results the touch quote treats as critical.
        /// </summary>
        public GlobalChangeResultSource SourceType { get; set; }

        /// <summary>
        /// Gets the serilaziont of this object
        /// </summary>
        /// <param name="Writer">object to write to</param>
        public void GetSerialization(XmlWriter Writer)
        {

            Writer.WriteStartElement("Question");

            // The question goes in an attribute, which the loading constructor reads back as the
            // first attribute.
            Writer.WriteAttributeString("value", this.Question);

            Writer.WriteStartElement("Answer");
            Writer.WriteString(this.Answer);
            Writer.WriteEndElement();

            Writer.WriteStartElement("Result");
            // The result code is written as its integer value, the form the loading constructor
            // parses.
            Writer.WriteString(System.Convert.ToInt32(this.ResultCode).ToString());
            Writer.WriteEndElement();

            if (!string.IsNullOrEmpty(this.Message))
            {
                Writer.WriteStartElement("Message");
                Writer.WriteString(this.Message);
                Writer.WriteEndElement();

            }
            // The Unit element is written only when a unit is set. A reloaded entry without it
            // keeps Unit as null.
            if (!string.IsNullOrEmpty(this.Unit))
            {
                Writer.WriteStartElement("Unit");
                Writer.WriteString(this.Unit);
                Writer.WriteEndElement();

            }

            Writer.WriteEndElement();
        }

    }

    /// <summary>
    /// Where a global changes result came from (GlobalChangesResultInfo.SourceType).
    /// </summary>
    public enum GlobalChangeResultSource
    {
        GlobalChange,
        ConfigurationWithoutDefaults,
        MissingPartNumbers
    }
}
