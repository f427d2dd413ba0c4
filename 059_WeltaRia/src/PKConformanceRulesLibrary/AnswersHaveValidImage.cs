using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Text;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// Check to see if the input directory mentioned in the KIC has all the images referenced by the answers within the PK
    /// </summary>
    public class AnswersHaveValidImage : ARunPKConformanceRule
    {
        #region Constructors
        public AnswersHaveValidImage()
        {
            //do nothing
        }
        #endregion

        #region Properties

        /// <summary>
        /// Get or Set the conformance rule. 
        /// </summary>
        public override PKConformanceRule ConformanceRule { get; set; }

        /// <summary>
        /// Allows return
        /// </summary>
        public override PKEnvironment Environment { get; set; }

        #region Private Properties

        /// <summary>
        /// Holds the image validation helper object used during evaluation of the rule
        /// </summary>
        private ImageValidationHelper ivHelper
        { get; set; }

        #endregion

        #endregion

        #region Public Methods

        /// <summary>
        /// Check to see if the PK Images Path folder has all the images required for all in the answers tables.
        /// </summary>
        /// <param name="message">The message returned from this rule evaluation</param>
        /// <param name="failedRecordCount">The number of records that failed validation</param>
        /// <returns>true/false if there are an failures</returns>
        public override bool Conforms(out string message, out int failedRecordCount)
        {
            message = string.Empty;
            failedRecordCount = 0;

            string errorParameters = string.Empty;

            // The helper is created lazily because ValidateParameters, which also creates it, may
            // not have run before this method.
            if (ivHelper == null)
            {
                ivHelper = new ImageValidationHelper();
            }

            // Parameters are checked before any directory or database access so a bad rule
            // configuration fails fast with InvalidRuleParameterException.
            if (!ValidateParameters(out errorParameters))
            {
                throw new InvalidRuleParameterException(errorParameters);
            }

            //used to indicate whether the grille pattern tables are skipped
            bool checkUnanswered = true;

            //Check to see if the image path exists
            DirectoryInfo dirInfo = new DirectoryInfo(Environment.PKImagesPath);

            // A missing image folder is raised as an exception rather than reported as failed
            // records, since every image would otherwise be counted as missing.
            if (!dirInfo.Exists)
            {
                throw new Exception(Strings.ThePKImagesPathForTheEnvironmentDoesNotExist);
            }

            // The helper resolves each image name against this folder, so it must be set before
            // ValidateFromDatabase runs.
            ivHelper.ImageDirectory = Environment.PKImagesPath;

            string AnswerName;
            string DimensionName;

            //create a StringBuilder to track any images not found
            StringBuilder imagesNotFound = new StringBuilder();

            //create a list to store all possible table names that we are validating
            List<string> tableNames = new List<string>();

            //Open a connection to database
            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                // The connection stays open for all three commands below, and each reader is
                // disposed before the next command runs on it.
                connection.Open();

                // check whether grille patterns are in use
                using (SqlCommand checkGrillePatternCommand = new SqlCommand(
                    @"Select COUNT(WindowID) from GrillePatternToWindow Where GPI > 1200",
                    connection))
                {
                    using (SqlDataReader dr = checkGrillePatternCommand.ExecuteReader())
                    {
                        // The count is read only if a row came back and is not null; a count of
                        // zero leaves checkUnanswered true.
                        if (dr.Read() && !dr.IsDBNull(0) && dr.GetInt32(0) > 0)
                        {
                            //grillepattern is in use so we need to validate images on grillepattern
                            checkUnanswered = false;
                        }
                    }
                }

                //Retrieve the overrides for wild cards used in the PK Script 2 for answers and dimensions
                RetrieveConstantOverrides(connection, out AnswerName, out DimensionName);

                //Get all the answers that are referenced in a table and that table contains the unanswered Answer.
                //This function will take care of ignoring the check for GrillePatternAnswer if there are no GP entries
                //found in the GrillePatternToWindow table for any windows. This is checked above.
                using (SqlCommand selectAnswersCommand =
                    new SqlCommand(ivHelper.GetAnswersSqlCommand(false, checkUnanswered), connection))
                {
                    //Need to add the overrides as parameters since they contain {} and cannot contain wrappers
                    selectAnswersCommand.Parameters.AddWithValue("@Answer", AnswerName);
                    // The override names are passed as parameters rather than spliced into the SQL
                    // text, because they may contain braces.
                    selectAnswersCommand.Parameters.AddWithValue("@Dimension", DimensionName);

                    //Execute the query and get the reader
                    using (SqlDataReader dr = selectAnswersCommand.ExecuteReader())
                    {
                        //Get the table names for the error message
                        tableNames = BuildTableList(checkUnanswered);

                        // The helper appends one line per missing image to imagesNotFound and
                        // reports the failure count through failedRecordCount.
                        ivHelper.ValidateFromDatabase(dr, tableNames, imagesNotFound, out failedRecordCount, true);
                        message = imagesNotFound.ToString();
                    }

                }
            }

            // The rule conforms only when no record failed, whatever text ended up in the message.
            return failedRecordCount == 0;
        }

        /// <summary>
        /// Run the conformance check against the AWindowGroup
        /// </summary>
        /// <param name="windowGroup">AWindowGroup to run the PK conformance check against</param>
        /// <param name="message">The message returned from this rule evaluation</param>
        /// <param name="failedRecordCount">The record count from the evaluation</param>
        /// <returns>true/false if there are any failures</returns>
        public override bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount)
        {
            message = string.Empty;
            failedRecordCount = 0;

            string errorParameters = string.Empty;

            bool validate = true;
            string value = string.Empty;
            // These defaults match RetrieveConstantOverrides and are used unchanged when no SQL
            // Server connection string is configured.
            string answerName = "Unanswered";
            string dimensionName = "Unanswered-1";

            if (ivHelper == null)
            {
                ivHelper = new ImageValidationHelper();
            }

            if (!ValidateParameters(out errorParameters))
            {
                throw new InvalidRuleParameterException(errorParameters);
            }

            //Check to see if the image path exists
            DirectoryInfo dirInfo = new DirectoryInfo(Environment.PKImagesPath);

            if (!dirInfo.Exists)
            {
                throw new Exception(Strings.ThePKImagesPathForTheEnvironmentDoesNotExist);
            }

            StringBuilder imagesNotFound = new StringBuilder();
            ivHelper.ImageDirectory = Environment.PKImagesPath;

            //try to get the overrides for the constant answers
            if (Environment.ParadigmPlusConnectionString.ToLower().StartsWith("server"))
            {
                //Open a connection to database
                using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
                {
                    connection.Open();

                    //Retrieve the overrides for wild cards used in the PK Script 2 for answers and dimensions
                    RetrieveConstantOverrides(connection, out answerName, out dimensionName);
                }
            }
            else
            {
                // The fallback note is added only when unanswered answers are being validated,
                // because only then do the defaults affect the result.
                if (ivHelper.IgnoreUnansweredAnswers == false)
                {
                    imagesNotFound.AppendLine();
                    imagesNotFound.AppendLine("Unable to load PK Script 2 to check for Unanswered Constant Overrides.");
                    imagesNotFound.AppendLine("Using the default of 'Unanswered' for answers and 'Unanswered-1' for dimensions.");
                    imagesNotFound.AppendLine();
                }
            }

            //Iterate through the windowgroup
            foreach (AWindowset windowSet in (System.Collections.ArrayList)windowGroup.WindowSets)
            {
                foreach (AWindow window in (System.Collections.ArrayList)windowSet.Windows)
                {
                    foreach (QuestionGroup questionGroup in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)window.QuestionGroups)
                    {
                        foreach (Question question in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)questionGroup.Questions)
                        {
                            QuestionTypes questionType = question.QuestionType;

                            //just check standard and DimQuestions
                            if (questionType == QuestionTypes.Standard || questionType == QuestionTypes.Dimension)
                            {
                                // Only visible answers are checked, so images on hidden answers
                                // are never reported here.
                                foreach (Answer answer in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)question.GetVisibleAnswers())
                                {
                                    validate = true;

                                    //Check if we need to match backendname or displayname
                                    if (answer.BackendName == answerName)
                                    {
                                        value = answer.BackendName;
                                    }
                                    else
                                    {
                                        value = answer.DisplayName;
                                    }

                                    //check if we should read answers that contain "Unanswered" or "Unanswered--1"
                                    if (ivHelper.IgnoreUnansweredAnswers &&
                                        answer.BackendName == answerName)
                                    {
                                        validate = false;
                                    }

                                    if (validate)
                                    {
                                        int count = 0;

                                        // Each answer adds its own failure count, so one image
                                        // shared by several answers can be counted more than once.
                                        ivHelper.ValidateSingleImage(answer.HelpImage, " ", value, ref imagesNotFound, out count, true);
                                        failedRecordCount = failedRecordCount + count;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // The image directory heading is added only when there is something to report, so a
            // clean run returns an empty message.
            if (imagesNotFound.Length > 0)
            {
                message = "Using Image Directory: " + ivHelper.ImageDirectory;

                message = message + System.Environment.NewLine;
                message = message + imagesNotFound.ToString();
            }

            return failedRecordCount == 0;
        }

        /// <summary>
        /// This function will validate the input parameters
        /// </summary>
        /// <param name="message">Error message returned</param>
        /// <returns>true if validation is passed</returns>
        public override bool ValidateParameters(out string message)
        {
            message = string.Empty;

            // This method is also the public entry point for parameter checks, so it creates the
            // helper itself if needed.
            if (ivHelper == null)
            {
                ivHelper = new ImageValidationHelper();
            }

            return ivHelper.ValidateInputParamters(ConformanceRule.Parameters, out message);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Build the table list for error messages
        /// </summary>
        /// <param name="SkipGrillePattern">Determine if we should skip GrillePattern</param>
        /// <returns>Table names</returns>
        private List<string> BuildTableList(bool SkipGrillePattern)
        {
            List<string> tableNames = new List<string>();

            tableNames.Add(Strings.Answers);
            tableNames.Add(Strings.DimensionAnswers);
            tableNames.Add(Strings.GrilleAppAnswers);
            tableNames.Add(Strings.GrilleApps);
            // The grille pattern label is added only when the caller did not ask to skip it, so
            // the labels follow the same choice as the query.
            if (!SkipGrillePattern)
            {
                tableNames.Add(Strings.GrillePatterns);
            }
            tableNames.Add(Strings.LayoutAnswers);
            tableNames.Add(Strings.MullAnswers);
            tableNames.Add(Strings.Mulls);
            tableNames.Add(Strings.MullValues);
            tableNames.Add(Strings.RoomAnswers);
            tableNames.Add(Strings.WindowDimensionAnswers);
            tableNames.Add(Strings.WindowGroupDimensionAnswers);
            tableNames.Add(Strings.WrappingAnswers);
            tableNames.Add("Answer Display Property Overrides");

            return tableNames;
        }

        /// <summary>
        /// Query the database for the constant answer and dimensions override wildcards the PK may be using
        /// </summary>
        /// <param name="connection">Active database connection</param>
        /// <param name="answerOverride">Output for the Answer override</param>
        /// <param name="dimensionOverride">Output for the Dimension override</param>
        private void RetrieveConstantOverrides(SqlConnection connection, out string answerOverride, out string dimensionOverride)
        {
            // These defaults stand when script row 2 is missing or does not name an override.
            answerOverride = "Unanswered";
            dimensionOverride = "Unanswered-1";

            using (SqlCommand selectCommand = new SqlCommand("SELECT Script FROM PKLibrary WHERE ID = 2", connection))
            {
                using (SqlDataReader dr = selectCommand.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        // GetString throws if the Script column is null.
                        string script = dr.GetString(0);

                        if (script.Contains("UnansweredQuestionAnswerName"))
                        {
                            // The Contains check comes first because ParseConstant assumes the
                            // constant is present in the script.
                            answerOverride = ParseConstant(script, "UnansweredQuestionAnswerName");
                        }

                        if (script.Contains("UnansweredDimensionAnswerName"))
                        {
                            dimensionOverride = ParseConstant(script, "UnansweredDimensionAnswerName");
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Parse out the Constant value 
        /// </summary>
        /// <param name="script">Script row</param>
        /// <param name="constant">Constant we are looking for the override</param>
        /// <returns>The override value for the provided constant</returns>
        private string ParseConstant(string script, string constant)
        {
            // find the index of the answer wildcard
            int index = script.IndexOf(constant);

            // find the end of the line
            int endline = script.IndexOf("\r\n", index);

            // the constant may be on the last line of the script
            if (endline < 0)
            {
                // With no line break after the constant, the end is the last character, so
                // Substring below takes everything up to the end of the script.
                endline = script.Length - 1;
            }

            // For the line UnansweredQuestionAnswerName = "None" followed by CRLF, the substring
            // keeps the carriage return, and the text after '=' becomes None once quotes are
            // removed and Trim runs.
            string wildCard = script.Substring(index, endline - index + 1);
            index = wildCard.IndexOf("=");

            return wildCard.Substring(index + 1).Replace("\"", "").Trim();
        }
       
        #endregion
    }
}
