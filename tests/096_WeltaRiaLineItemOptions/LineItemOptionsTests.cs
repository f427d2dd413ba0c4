using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Xml;
using WeltaRia.LineItemOptions;
using WeltaRia.WebCommon;
using Xunit;

namespace Suite.Tests
{
    // The line item options as the dealer integration (216) extracts them: its configuration node read into a
    // LineItemOptionsConfig, the unit configuration processed into the disconnected options table, the brand's names asked
    // of the server through a BrandParadigmPlusVersionDatabaseInfo.
    public class LineItemOptionsTests
    {
        private static readonly Guid Line = Guid.NewGuid(), OtherLine = Guid.NewGuid(), Question = Guid.NewGuid();

        private static LineItemOptionsConfig Config(string attributes)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml("<LineItemOptionsConfiguration " + attributes + "/>");
            LineItemOptionsConfig config = new LineItemOptionsConfig(null, true, true);
            config.ProcessConfigXML(doc.DocumentElement);
            return config;
        }

        // A line's window grouping: its installation question (visible) and a hidden one; the other line's grouping.
        private static XmlDocument Unit(string version)
        {
            string questions =
                "<question><id Value=\"" + Question + "\"/><displayname Value=\"Installer\"/><visible Value=\"true\"/>" +
                "<backendname Value=\"INSTALLER\"/><answerbackendname Value=\"CREW_A\"/><answername Value=\"Crew A\"/></question>" +
                "<question><id Value=\"" + Guid.NewGuid() + "\"/><displayname Value=\"Crate\"/><visible Value=\"false\"/><answername Value=\"Yes\"/></question>";
            XmlDocument doc = new XmlDocument();
            doc.LoadXml("<unitconfiguration" + version + "><windowgroupings>" +
                "<windowgrouping><id Value=\"" + Line + "\"/><questiongroups><questiongroup><name Value=\"Installation\"/>" +
                "<backendname Value=\"INSTALL\"/><questions>" + questions + "</questions></questiongroup></questiongroups></windowgrouping>" +
                "<windowgrouping><id Value=\"" + OtherLine + "\"/><questiongroups><questiongroup><name Value=\"Other\"/><questions>" +
                questions + "</questions></questiongroup></questiongroups></windowgrouping></windowgroupings></unitconfiguration>");
            return doc;
        }

        private static DataTable Extract(LineItemOptionsConfig config, XmlDocument unit, BrandParadigmPlusVersionDatabaseInfo names)
        {
            DataTable options = LineItemOptions.GetLineItemOptionsDataTableForDisconnectedContext().Clone();
            LineItemOptions.ProcessLineItemOptions(new List<Guid> { Line }, unit, config, 3, names, options);
            return options;
        }

        // A unit configuration that carries its backend names: one row for the line's visible question, with its group,
        // answer, names and the quote's status; hidden questions and the other line's questions give none.
        [Fact]
        public void TheLinesVisibleQuestionsBecomeItsOptionRows()
        {
            var names = new BrandParadigmPlusVersionDatabaseInfo(null, BrandParadigmPlusVersionDatabaseInfoContext.DealerIntegration);
            DataTable options = Extract(Config(""), Unit(" Version=\"2\""), names);

            DataRow row = Assert.Single(options.Rows.Cast<DataRow>());
            Assert.Equal(Line, row["lineItemID"]);
            Assert.Equal(new object[] { "Installation", "Installer", "Crew A", "INSTALL", "INSTALLER", "CREW_A", 3 },
                new[] { row["QuestionGroup"], row["Question"], row["Answer"], row["QuestionGroupBackendName"], row["QuestionBackendName"], row["AnswerBackendName"], row["QuoteStatus"] });
            Assert.Equal(Question, row["QuestionID"]);
            Assert.Empty(names.DatabaseInfos);
        }

        // A hidden question the configuration names is extracted too; an older unit configuration has no backend names, so
        // each row waits on a request for them (the window grouping's question and answer), which the server answers.
        [Fact]
        public void NamedHiddenQuestionsAreExtractedAndOldUnitsAskForTheirBackendNames()
        {
            var names = new BrandParadigmPlusVersionDatabaseInfo(null, BrandParadigmPlusVersionDatabaseInfoContext.DealerIntegration);
            DataTable options = Extract(Config("InvisibleQuestions=\"crate; size\" InvisibleQuestionDelimiter=\";\""), Unit(""), names);

            Assert.Equal(new[] { "Installer", "Crate" }, options.Rows.Cast<DataRow>().Select(r => (string)r["Question"]).ToArray());
            Assert.All(options.Rows.Cast<DataRow>(), r => Assert.Equal(DBNull.Value, r["QuestionBackendName"]));
            BrandedParadigmPlusDatabaseInfo asked = names.DatabaseInfos.First(i => i.QuestionID == Question);
            Assert.Equal(BrandedParadigmPlusDatabaseInfoType.WrappingQnA, asked.InfoType);
            Assert.Same(options.Rows[0], Assert.Single(asked.AffectedDataRows));
            Assert.Equal(2, names.DatabaseInfos.Count);
        }

        // The other window data of a window with a sub unit: the sub unit's type and name are written for it.
        [Fact]
        public void ASubUnitsTypeAndNameAreWrittenWithTheWindowData()
        {
            Guid window = Guid.NewGuid();
            XmlDocument unit = new XmlDocument();
            unit.LoadXml("<unitconfiguration Version=\"2\"><windowgroupings><windowgrouping><id Value=\"" + Line + "\"/><windows><window><id Value=\"" + window +
                "\"/></window></windows></windowgrouping></windowgroupings><windowsets><windowset><id Value=\"" + Guid.NewGuid() + "\"/><wsname Value=\"TWIN\"/>" +
                "<wsdisplayname Value=\"Twin\"/><wsid Value=\"5\"/><windows><window><id Value=\"" + window + "\"/><subunits><subunit>" +
                "<subunittype Value=\"Sidelite\"/><subunitname Value=\"Left\"/></subunit></subunits></window></windows></windowset></windowsets></unitconfiguration>");
            var names = new BrandParadigmPlusVersionDatabaseInfo(null, BrandParadigmPlusVersionDatabaseInfoContext.DealerIntegration);

            DataTable options = Extract(Config(""), unit, names);

            Assert.Equal(new object[] { "Sidelite", "Left" }, options.Rows.Cast<DataRow>().Where(r => new[] { "Subunit Type", "Subunit Name" }.Contains(r["Question"] as string)).Select(r => r["Answer"]).ToArray());
        }
    }
}
