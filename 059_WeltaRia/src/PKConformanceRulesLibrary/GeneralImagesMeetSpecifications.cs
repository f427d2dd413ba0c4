/*
 * Checks the files listed from the environment's image directory against the rule's image
 * parameters and reports the failures as one message. It first validates the rule parameters,
 * which also creates the helper, then confirms the directory exists and sets the helper's
 * directory and brand settings. Two queries on one connection collect visualization and
 * drawing-rule image names. After that connection closes, the file list and both name sets go into
 * a third generated query, whose reader is validated under the single table name from
 * BuildTableList.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// Conformance Rule to validate the images in the image directory
    /// </summary>
    public class GeneralImagesMeetSpecifications : ARunPKConformanceRule
    {
        /// <summary>
        /// Datamember for environment
        /// </summary>
        public override ZALDETIA.CommonLibrary.PKConformanceRules.PKEnvironment Environment { get; set; }

        /// <summary>
        /// Datamember for ConformanceRule
        /// </summary>
        public override ZALDETIA.CommonLibrary.PKConformanceRules.PKConformanceRule ConformanceRule { get; set; }

        /// <summary>
        /// Checks the conformance.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="failedRecordCount">The failed record count.</param>
        /// <returns>
        /// true if conforms; otherwise false
        /// </returns>
        public override bool Conforms(out string message, out int failedRecordCount)
        {
            string paramMessage = string.Empty;
            List<string> tableNames = new List<string>();
            List<string> allImages = new List<string>();
            List<string> duplicateImages = new List<string>();
            Dictionary<string, string> visualizationImages = new Dictionary<string, string>();
            StringBuilder sb = new StringBuilder();
            message = string.Empty;
            failedRecordCount = 0;

            // ValidateParameters must run before any ivHelper property is set, because in this
            // class it is the only place that creates the helper. Skipping it leaves ivHelper null
            // on the lines below.
            if (!ValidateParameters(out paramMessage))
            {
                throw(new InvalidRuleParameterException(paramMessage));
            }

            // Bad parameters and a missing image directory both throw, so a false return only ever
            // means records failed validation.
            DirectoryInfo di = new DirectoryInfo(Environment.PKImagesPath);

            if (!di.Exists)
            {
                throw new Exception(Strings.ThePKImagesPathForTheEnvironmentDoesNotExist);
            }

            ivHelper.ImageDirectory = Environment.PKImagesPath;
            ivHelper.Brands = Environment.Brands;
            ivHelper.CurrentBrand = Environment.CurrentBrand;
            // These settings are assigned on every run, so values left on the helper by an earlier
            // run of the same instance are replaced.
            ivHelper.IgnoreUnansweredAnswers = false;

            // The two lookups run in turn on this connection. Each reader is disposed before the
            // next command executes, since a SqlConnection allows only one open reader by default.
            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                connection.Open();

                using (SqlCommand command = new SqlCommand(ivHelper.GetVisualizationSqlCommand(), connection))
                {
                    using (SqlDataReader dataReader = command.ExecuteReader())
                    {
                        visualizationImages = ivHelper.GetVisualizationImageList(dataReader);
                    }
                }

                // duplicateImages receives the drawing-rule image names from this query and is
                // passed as the third argument to GetGeneralImagesSqlCommand.
                using (SqlCommand command = new SqlCommand(ivHelper.GetDrawingRuleImagesSqlCommand(), connection))
                {
                    using (SqlDataReader dataReader = command.ExecuteReader())
                    {
                        duplicateImages = ivHelper.GetDrawingImageList(dataReader);
                    }
                }
            }

            // The directory listing runs after the first connection is closed and receives sb, so
            // any text it writes appears ahead of the validation results in the final message.
            allImages = ivHelper.GetDirectoryFiles(sb);

            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                connection.Open();
                using (SqlCommand command =
                    new SqlCommand(
                        ivHelper.GetGeneralImagesSqlCommand(
                            allImages,
                            visualizationImages,
                            duplicateImages), connection))
                {
                    // Only this command gets the helper's SqlTimeout. Its text is built from the
                    // whole file list, while the earlier lookups keep the command default.
                    command.CommandTimeout = ivHelper.SqlTimeout;
                    using (SqlDataReader dataReader = command.ExecuteReader())
                    {
                        tableNames = BuildTableList();

                        ivHelper.ValidateFromDatabase(dataReader, 
                            tableNames, 
                            sb, 
                            out failedRecordCount,
                            false);

                        message = sb.ToString();
                    }
                }
            }

            // The count comes solely from ValidateFromDatabase: for example, 0 failures returns
            // true, while 3 returns false with the details in message.
            return failedRecordCount == 0;
        }

        /// <summary>
        /// Checks the conformance for a window group.
        /// </summary>
        /// <param name="windowGroup">The window group.</param>
        /// <param name="message">The message.</param>
        /// <param name="failedRecordCount">The failed record count.</param>
        /// <returns>
        /// true if conforms; otherwise false
        /// </returns>
        public override bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount)
        {
            // This rule runs only against the whole environment, and this overload always throws.
            throw (new Exception(Strings.TheConformanceRuleIsNotSupportedInThisContext));
        }

        /// <summary>
        /// Validates the parameters.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <returns>true or false</returns>
        public override bool ValidateParameters(out string message)
        {
            message = string.Empty;

            if (ivHelper == null)
            {
                ivHelper = new ImageValidationHelper();
            }

            return ivHelper.ValidateInputParamters(ConformanceRule.Parameters, out message);
        }

        /// <summary>
        /// Image Validation Helper object
        /// </summary>
        private ImageValidationHelper ivHelper { get; set; }

        /// <summary>
        /// Builds the table list.
        /// </summary>
        /// <returns>List of Table Names</returns>
        private List<string> BuildTableList()
        {
            List<string> tableNames = new List<string>()
                                          {
                                              "PK Image Directory"
                                          };
            return tableNames;
        }
    }
}
