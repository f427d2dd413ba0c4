using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Text;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// Check to see if the input directory mentioned in the KIC has all the images referenced in the Product Tree and the 
    /// Quick Codes within the PK
    /// </summary>
    public class ProductTreeNodesAndQuickCodesHaveValidImage : ARunPKConformanceRule
    {
        #region Constructors
        /// <summary>
        /// Default ctor
        /// </summary>
        public ProductTreeNodesAndQuickCodesHaveValidImage()
        {
            //do nothing
        }
        #endregion

        #region Properties
        /// <summary>
        /// Allows return
        /// </summary>
        public override PKEnvironment Environment { get; set; }

        /// <summary>
        /// Get or Set the conformance rule. 
        /// </summary>
        public override PKConformanceRule ConformanceRule { get; set; }

        /// <summary>
        /// Holds the image validation helper object used during evaluation of the rule
        /// </summary>
        private ImageValidationHelper ivHelper
        { get; set; }
        #endregion

        #region Private Method
        /// <summary>
        /// Create a list of table names used for validation reporting
        /// </summary>
        /// <returns>List of strings containing table name</returns>
        private List<string> BuildTables()
        {
            // The labels are used in the error message and are handed to the helper together with
            // the query rows.
            return new List<string>() { "Product Tree", "Quick Codes", "Fully Configured Quick Codes" };
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Check to see if the image path folder has all the images required for the product tree and quick codes.
        /// </summary>
        /// <param name="message">The message returned from this rule evaluation</param>
        /// <param name="failedRecordCount">Error count to hold the number of errors reported</param>
        /// <returns>true/false if there are an failures</returns>
        public override bool Conforms(out string message, out int failedRecordCount)
        {
            string errorParameters = string.Empty;

            List<string> tableNames = new List<String>();
            message = string.Empty;
            failedRecordCount = 0;

            StringBuilder imagesNotFound = new StringBuilder();

            // ValidateParameters also creates ivHelper, so it must run before ImageDirectory is
            // set below.
            if (!ValidateParameters(out errorParameters))
            {
                throw new InvalidRuleParameterException(errorParameters);
            }

            // Unlike the other rules, the folder is not checked for existence here, so a missing
            // folder is left to the helper.
            ivHelper.ImageDirectory = Environment.PKImagesPath;

            //Open a connection to database
            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                connection.Open();

                //Get all the image locations in Tree.ImageLocation and QuickCodes.ProductTreeImageLocation columns,
                //that are not null or empty
                using (SqlCommand queryCommand = new SqlCommand(ivHelper.GetProductTreeSqlCommand(false), connection))
                {
                    //Execute the query and get the reader
                    using (SqlDataReader dr = queryCommand.ExecuteReader())
                    {
                        tableNames = BuildTables();

                        // The final argument is true here, matching the answers rule and differing
                        // from the info-link rule.
                        ivHelper.ValidateFromDatabase(dr, tableNames, imagesNotFound, out failedRecordCount, true);
                        message = imagesNotFound.ToString();
                    }
                }

            }
            // Conformance depends only on the failure count, not on the message text.
            return failedRecordCount == 0;
        }
        /// <summary>
        /// This rule is not supported against a window group and always throws an exception
        /// </summary>
        /// <param name="windowGroup">AWindowGroup to run the PK conformance check against</param>
        /// <param name="message">The message returned from this rule evaluation</param>
        /// <param name="failedRecordCount">The number of records that failed validation</param>
        /// <returns>Never returns</returns>
        public override bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount)
        {
            // Product tree and quick code images are checked only against the database, so a
            // window group cannot be used.
            throw new Exception(Strings.TheConformanceRuleIsNotSupportedInThisContext);
        }
        /// <summary>
        /// This method creates the helper on first use, so both Conforms and outside callers can
        /// rely on it being set afterwards.
        /// </summary>
        public override bool ValidateParameters(out string message)
        {
            message = string.Empty;

            if (ivHelper == null)
            {
                ivHelper = new ImageValidationHelper();
            }

            return ivHelper.ValidateInputParamters(ConformanceRule.Parameters, out message);
        }

        #endregion
    }
}
