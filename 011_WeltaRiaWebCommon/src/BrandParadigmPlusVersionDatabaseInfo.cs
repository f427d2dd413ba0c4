// BrandParadigmPlusVersionDatabaseInfo: 072's RetrievePPDBBackendInfo sends it and loads the server's answer back into
// the same object; 096's line item options look names up through it, or leave a request in it for the line's row; 216
// fills those rows from the answer.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Xml.Serialization;

namespace WeltaRia.WebCommon
{
    public class BrandParadigmPlusVersionDatabaseInfo : IDisposable
    {
        private readonly SqlConnection m_oConnection;

        public BrandParadigmPlusVersionDatabaseInfo() : this(null, BrandParadigmPlusVersionDatabaseInfoContext.Server) { }

        /// <summary>
        /// Disconnected: the names are looked up at once in the brand's PK database (the connection); any other
        /// context collects the requests (AddInfo) for the server to answer.
        /// </summary>
        public BrandParadigmPlusVersionDatabaseInfo(SqlConnection connection, BrandParadigmPlusVersionDatabaseInfoContext context)
        {
            m_oConnection = connection;
            Context = context;
            DatabaseInfos = new List<BrandedParadigmPlusDatabaseInfo>();
            DatabaseInfosFlat = new List<BrandedParadigmPlusDatabaseInfo>();
        }

        public int BrandID { get; set; }
        public int PKVersion { get; set; }
        public string DatabaseInfo { get; set; }
        [XmlIgnore]
        public BrandParadigmPlusVersionDatabaseInfoContext Context { get; private set; }
        /// <summary>The requests, each once (the server's answer comes back in this order).</summary>
        public List<BrandedParadigmPlusDatabaseInfo> DatabaseInfos { get; set; }
        /// <summary>The same requests, as the rows waiting on them are walked.</summary>
        [XmlIgnore]
        public List<BrandedParadigmPlusDatabaseInfo> DatabaseInfosFlat { get; private set; }

        /// <summary>A lookup is possible: a brand database to ask now, or a server to ask later.</summary>
        public bool IsValid()
        {
            return Context != BrandParadigmPlusVersionDatabaseInfoContext.Disconnected || m_oConnection != null;
        }

        /// <summary>Keeps the row that waits on the request; an equal request already made takes the row.</summary>
        public void AddInfo(BrandedParadigmPlusDatabaseInfo info, DataRow row)
        {
            BrandedParadigmPlusDatabaseInfo same = DatabaseInfos.Find(i => i.InfoType == info.InfoType && i.QuestionID == info.QuestionID
                && i.AnswerID == info.AnswerID && i.IntID == info.IntID && i.AttributeNumber == info.AttributeNumber);
            if (same == null)
            {
                same = info;
                DatabaseInfos.Add(info);
                DatabaseInfosFlat.Add(info);
            }
            same.AffectedDataRows.Add(row);
        }

        // the PK database's names: template attributes 1 series, 2 product type, 3 shape, 4 product configuration
        private static readonly string[] TemplateTables = { null, "Series.SeriesID", "ProductTypes.ProductTypeID", "Shapes.ShapeID", "ProductConfigurations.ProductConfigurationID" };

        public string LoadTemplateDisplayName(int attributeNumber, int id)
        {
            string[] table = TemplateTables[attributeNumber].Split('.');
            return Lookup("SELECT DisplayName FROM " + table[0] + " WHERE " + table[1] + " = @ID", id);
        }

        public string LoadDimensionAnswerDisplayName(BrandedParadigmPlusDatabaseInfoType type, Guid answerID)
        {
            string table = type == BrandedParadigmPlusDatabaseInfoType.WindowSetDimensionDisplayName ? "WindowSetDimensionAnswers" : "WindowDimensionAnswers";
            return Lookup("SELECT DisplayName FROM " + table + " WHERE AnswerID = @ID", answerID);
        }

        public string LoadMullValueDisplayName(Guid mullValueID)
        {
            return Lookup("SELECT DisplayName FROM MullValues WHERE MullValueID = @ID", mullValueID);
        }

        public string LoadMullAnswer(int answerID)
        {
            return Lookup("SELECT BackendName FROM MullAnswers WHERE AnswerID = @ID", answerID);
        }

        /// <summary>The backend names of a question's group, the question and its answer.</summary>
        public void LoadQnA(BrandedParadigmPlusDatabaseInfoType type, Guid questionID, Guid answerID, ref string groupBackendName, ref string questionBackendName, ref string answerBackendName)
        {
            string questions, groups, answers;
            switch (type)
            {
                case BrandedParadigmPlusDatabaseInfoType.GrilleAppQnA: questions = "GrilleAppQuestion"; groups = null; answers = "GrilleAppAnswer"; break;
                case BrandedParadigmPlusDatabaseInfoType.WrappingQnA: questions = "WrappingQuestions"; groups = "WrappingQuestionGroups"; answers = "WrappingAnswers"; break;
                case BrandedParadigmPlusDatabaseInfoType.WindowDimensionBackendNames: questions = "WindowDimensions"; groups = null; answers = "WindowDimensionAnswers"; break;
                case BrandedParadigmPlusDatabaseInfoType.WindowSetDimensionBackendNames: questions = "WindowSetDimensions"; groups = null; answers = "WindowSetDimensionAnswers"; break;
                default: questions = "Questions"; groups = "QuestionGroups"; answers = "Answers"; break;
            }
            string key = questions.EndsWith("Dimensions") ? "DimensionID" : "QuestionID";
            questionBackendName = Lookup("SELECT BackendName FROM " + questions + " WHERE " + key + " = @ID", questionID);
            if (groups != null)
                groupBackendName = Lookup("SELECT G.BackendName FROM " + groups + " G INNER JOIN " + questions + " Q ON Q.GroupID = G.GroupID WHERE Q.QuestionID = @ID", questionID);
            if (answerID != Guid.Empty)
                answerBackendName = Lookup("SELECT BackendName FROM " + answers + " WHERE AnswerID = @ID", answerID);
        }

        private string Lookup(string sql, object id)
        {
            if (m_oConnection == null)
                return string.Empty;
            if (m_oConnection.State != ConnectionState.Open)
                m_oConnection.Open();
            using (SqlCommand command = new SqlCommand(sql, m_oConnection))
            {
                command.Parameters.AddWithValue("@ID", id);
                object value = command.ExecuteScalar();
                return value == null || value == DBNull.Value ? string.Empty : value.ToString();
            }
        }

        public void Dispose()
        {
            if (m_oConnection != null)
                m_oConnection.Dispose();
        }

        /// <summary>
        /// The object's XML; forHashing is kept for the callers' form (the object holds nothing it would leave out).
        /// </summary>
        public string GetSerialization(bool forHashing)
        {
            return XmlPropertySerialization.GetSerialization(this);
        }

        /// <summary>
        /// The server's answer: each request's names, in the order they were sent; the rows waiting on them stay.
        /// </summary>
        public static void LoadSerialization(string xml, BrandParadigmPlusVersionDatabaseInfo data)
        {
            BrandParadigmPlusVersionDatabaseInfo answer = XmlPropertySerialization.LoadSerialization<BrandParadigmPlusVersionDatabaseInfo>(xml);
            if (answer == null)
                return;
            data.BrandID = answer.BrandID;
            data.PKVersion = answer.PKVersion;
            data.DatabaseInfo = answer.DatabaseInfo;
            for (int i = 0; i < answer.DatabaseInfos.Count && i < data.DatabaseInfos.Count; i++)
            {
                data.DatabaseInfos[i].QuestionGroupOutput = answer.DatabaseInfos[i].QuestionGroupOutput;
                data.DatabaseInfos[i].QuestionOutput = answer.DatabaseInfos[i].QuestionOutput;
                data.DatabaseInfos[i].AnswerOutput = answer.DatabaseInfos[i].AnswerOutput;
            }
        }
    }

    /// <summary>
    /// One name asked of the brand's PK database (a question and answer, a template attribute, a dimension option, a
    /// mull value), the names it gets back, and the line item option rows that wait on them.
    /// </summary>
    public class BrandedParadigmPlusDatabaseInfo
    {
        public BrandedParadigmPlusDatabaseInfo()
        {
            AffectedDataRows = new List<DataRow>();
        }

        public BrandedParadigmPlusDatabaseInfo(BrandedParadigmPlusDatabaseInfoType type, Guid questionID, Guid answerID) : this()
        {
            InfoType = type;
            QuestionID = questionID;
            AnswerID = answerID;
        }

        public BrandedParadigmPlusDatabaseInfo(BrandedParadigmPlusDatabaseInfoType type, Guid answerID) : this(type, Guid.Empty, answerID) { }

        public BrandedParadigmPlusDatabaseInfo(BrandedParadigmPlusDatabaseInfoType type, int attributeNumber, int id) : this()
        {
            InfoType = type;
            AttributeNumber = attributeNumber;
            IntID = id;
        }

        public BrandedParadigmPlusDatabaseInfo(BrandedParadigmPlusDatabaseInfoType type, int id) : this(type, 0, id) { }

        public BrandedParadigmPlusDatabaseInfoType InfoType { get; set; }
        public Guid QuestionID { get; set; }
        public Guid AnswerID { get; set; }
        public int AttributeNumber { get; set; }
        public int IntID { get; set; }
        public string QuestionGroupOutput { get; set; }
        public string QuestionOutput { get; set; }
        public string AnswerOutput { get; set; }
        [XmlIgnore]
        public List<DataRow> AffectedDataRows { get; private set; }
    }
}
