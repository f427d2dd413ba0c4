/*
 * Writes an encrypted base configuration with two new-quote questions, one required text box and
 * one optional date, plus an empty paradigmIP.config into a temp folder, and loads them into
 * NewQuoteQuestionsGenerator through clsApplicationConfiguration. Validation runs once with no
 * answers and once after answers are loaded from XML, so each result reflects the answers present
 * at that call. The folder is deleted in finally.
 */
using System;
using System.IO;
using Xunit;
using DorroTo.NewQuoteQuestions;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class NewQuoteQuestionsGeneratorTests
    {
        // The new-quote questions of the configuration become inputs; a required one left blank stops the quote, and the answers are written back as XML.
        [Fact]
        public void ConfiguredQuestionsAreAskedCheckedAndAnswered()
        {
            string dir = Path.Combine(Path.GetTempPath(), "nqq-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // the questions stand in the encrypted base configuration, as the program reads them
                new Encryption().Encrypt("<CONFIGURATION><NewQuoteQuestions>" +
                    "<Question><Key>Job</Key><ControlType>TextBox</ControlType><Caption>Job name</Caption><Required>true</Required></Question>" +
                    "<Question><Key>Due</Key><ControlType>Date</ControlType><Caption>Due</Caption><Required>false</Required>" +
                    "<ControlSettings><ControlSetting>FutureOnly</ControlSetting></ControlSettings></Question>" +
                    "</NewQuoteQuestions></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
                // The IP file is present but empty, as nothing here reaches a server.
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
                var generator = new NewQuoteQuestionsGenerator();

                Assert.True(generator.LoadNewQuoteQuestions(new clsApplicationConfiguration(dir)));
                // One control per configured question, the required one and the optional one
                // alike.
                Assert.Equal(2, generator.QuestionsToControls.Count);
                string error = null;
                // With nothing answered only the required Job question fails; the optional Due
                // question is not reported, so the error names the Job caption alone.
                Assert.False(generator.ValidateNewQuoteQuestions(ref error));
                Assert.Equal("Required question: Job name not answered", error);

                // Answers are matched to questions by Key; Due is left out and validation still
                // passes, since it is not required.
                generator.LoadNewQuoteQuestionAnswers("<NewQuoteQuestionValues><Question><Key>Job</Key><Answer>Smith house</Answer></Question></NewQuoteQuestionValues>");
                Assert.True(generator.ValidateNewQuoteQuestions(ref error));
                // The loaded answer appears in the XML the generator writes back.
                Assert.Contains("Smith house", generator.GetNewQuoteQuestionAnswers());
            }
            finally { Directory.Delete(dir, true); }
        }
    }
}
