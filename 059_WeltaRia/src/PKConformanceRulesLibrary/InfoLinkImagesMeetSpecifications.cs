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
    /// Check to see if the input directory mentioned in the KIC has all the  
    /// images referenced in the Info-Links within the PK
    /// </summary>
    public class InfoLinkImagesMeetSpecifications : ARunPKConformanceRule
    {
        #region Constructors
        /// <summary>
        /// Default ctor
        /// </summary>
        public InfoLinkImagesMeetSpecifications()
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

        #region Public Methods
        /// <summary>
        /// Check to see if the PK Images Path folder has all the images required for infolinks.
        /// </summary>
        /// <param name="message">The message returned from this rule evaluation</param>
        /// <param name="failedRecordCount">The number of records that failed validation</param>
        /// <returns>true/false if there are an failures</returns>
        public override bool Conforms(out string message, out int failedRecordCount)
        {
            List<string> tableNames = new List<string>();
            StringBuilder imagesNotFound = new StringBuilder();

            string errorParameters = string.Empty;

            // ValidateParameters creates ivHelper, so it must run before the folder is assigned to
            // it below.
            if (!ValidateParameters(out errorParameters))
            {
                throw new InvalidRuleParameterException(errorParameters);
            }

            //Check to see if the image path exists
            DirectoryInfo dirInfo = new DirectoryInfo(Environment.PKImagesPath);

            // A missing folder is raised as an exception rather than reported, so that every link
            // is not counted as a failure.
            if (!dirInfo.Exists)
            {
                throw new Exception(Strings.ThePKImagesPathForTheEnvironmentDoesNotExist);
            }

            ivHelper.ImageDirectory = Environment.PKImagesPath;

            // The out values are set only after the checks, so a throw above leaves them
            // unassigned for the caller.
            message = string.Empty;
            failedRecordCount = 0;

            //Open a connection to database
            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                connection.Open();

                //Get All the Distinct info links
                using (SqlCommand selectInfoLinksCommand = new SqlCommand(ivHelper.GetInfoLinksSqlCommand(false), connection))
                {
                    //Execute the query and get the reader
                    using (SqlDataReader dr = selectInfoLinksCommand.ExecuteReader())
                    {
                        tableNames = BuildTableList();

                        // Unlike the answer and product tree rules, the final argument here is
                        // false.
                        ivHelper.ValidateFromDatabase(dr, tableNames, imagesNotFound, out failedRecordCount, false);
                        message = imagesNotFound.ToString();
                    }
                }
            }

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
            // Info-link images are checked only against the database, so a window group cannot be
            // used.
            throw new Exception(Strings.TheConformanceRuleIsNotSupportedInThisContext);
        }

        /// <summary>
        /// This function will validate the input parameters
        /// </summary>
        /// <param name="message">Error message returned</param>
        /// <returns>true if validation is passed</returns>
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

        #region Private Methods

        /// <summary>
        /// Create the table list for the error handling
        /// </summary>
        /// <returns>The list of tables with info links</returns>
        private List<string> BuildTableList()
        {
            // These labels go into the missing image report; the order is passed to the helper
            // together with the query rows.
            return new List<string>() {"Window Dimension Answers",
            "Window Dimensions",
            "Windowsets",
            "Window Group Dimension Answers",
            "Window Group Dimensions",
            "Answers",
            "Questions",
            "Layout Questions",
            "Layout Answers",
            "Wrapping Answers",
            "Wrapping Questions",
            "Wrapping Question Groups",
            "Product Tree",
            "Brands",
            "Dimension Answers",
            "Dimensions",
            "Question Groups",
            "Answer Display Property Overrides",
            "Product List Tiles",
            "Product List Answers",
            "Product List Questions"
            };
        }
        #endregion
    }
}
