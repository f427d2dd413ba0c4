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
    /// Conformance Rule to validate Product List Images
    /// </summary>
    public class ProductListImagesMeetSpecifications : ARunPKConformanceRule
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
            // Both outputs are assigned before any throw, so a caller sees an empty message and
            // zero count if validation or the directory check fails.
            message = string.Empty;
            failedRecordCount = 0;
            string paramMessage = string.Empty;
            StringBuilder sb = new StringBuilder();
            List<string> tableNames = new List<string>();

            // The helper is created here as well as in ValidateParameters, so it exists even if
            // the override order changes.
            if (ivHelper == null)
            {
                ivHelper = new ImageValidationHelper();
            }

            // Parameter validation runs before any file system or database access, so a bad rule
            // configuration is reported as InvalidRuleParameterException.
            if (!ValidateParameters(out paramMessage))
            {
                throw(new InvalidRuleParameterException(paramMessage));
            }

            DirectoryInfo di = new DirectoryInfo(Environment.PKImagesPath);

            // A missing image folder stops the rule with an exception instead of reporting every
            // referenced image as a failure.
            if (!di.Exists)
            {
                throw new Exception(Strings.ThePKImagesPathForTheEnvironmentDoesNotExist);
            }

            ivHelper.ImageDirectory = Environment.PKImagesPath;

            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                connection.Open();

                // The false argument is passed through to the helper when the query is built; what
                // it selects is decided inside the helper.
                using (SqlCommand command = new SqlCommand(ivHelper.GetProductListSqlString(false), connection))
                {
                    using (SqlDataReader dataReader = command.ExecuteReader())
                    {
                        // These names are passed with the reader and tell the helper which result
                        // sets the query returns; they must keep the query's result order.
                        tableNames = BuildTableList();

                        ivHelper.ValidateFromDatabase(dataReader, 
                            tableNames, 
                            sb, 
                            out failedRecordCount,
                            true);

                        message = sb.ToString();
                    }
                }
            }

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
            // This rule checks stored product list images and has no per-window-group form, so
            // this overload always throws.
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
        /// Builds the table list.
        /// </summary>
        /// <returns>List of Table Names</returns>
        private List<string> BuildTableList()
        {
            // The order matters: product lists, then tiles, then answers, matching the result sets
            // the product list query returns.
            List<string> tableNames = new List<string>()
                                          {
                                              "Product Lists",
                                              "Product List Tiles",
                                              "Product List Answers",
                                          };
            return tableNames;
        }

        /// <summary>
        /// Image Validation Helper object
        /// </summary>
        private ImageValidationHelper ivHelper { get; set; }
    }
}
