/*
 * Checks the images named by visualization records and by drawing rules against the rule's image
 * parameters and sums the failures from both checks. After validating the parameters and
 * confirming the image directory exists, it runs two queries in turn on one connection.
 * Visualization names are checked as a dictionary, then each drawing-rule name is checked on its
 * own. All results are appended to one shared StringBuilder. The message is taken from that
 * builder, with a directory header added when only the drawing-rule stage wrote anything.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// Conformance Rule to validate Visualization Leaf Answer and Answer Images
    /// </summary>
    public class VisualizationImagesMeetSpecifications : ARunPKConformanceRule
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
            message = string.Empty;
            failedRecordCount = 0;
            string paramMessage = string.Empty;
            Dictionary<string, string> visualizationImages = new Dictionary<string, string>();
            StringBuilder sb = new StringBuilder();

            // Creating the helper here, as well as in ValidateParameters, means it exists before
            // the parameter check runs.
            if (ivHelper == null)
            {
                ivHelper = new ImageValidationHelper();
            }

            // Invalid parameters and a missing directory throw rather than return false.
            if (!ValidateParameters(out paramMessage))
            {
                throw(new InvalidRuleParameterException(paramMessage));
            }

            DirectoryInfo di = new DirectoryInfo(Environment.PKImagesPath);

            if (!di.Exists)
            {
                throw new Exception(Strings.ThePKImagesPathForTheEnvironmentDoesNotExist);
            }

            ivHelper.ImageDirectory = Environment.PKImagesPath;

            // Both commands share this connection. The first reader is disposed before the second
            // command executes, since a SqlConnection allows only one open reader by default.
            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                connection.Open();

                using (SqlCommand command = new SqlCommand(ivHelper.GetVisualizationSqlCommand(), connection))
                {
                    using (SqlDataReader dataReader = command.ExecuteReader())
                    {
                        visualizationImages = ivHelper.GetVisualizationImageList(dataReader);

                        // sb is passed by ref and reused by the drawing-rule stage, so the message
                        // captured just after this call holds only the visualization results. It
                        // is replaced at the end if the builder holds any text.
                        ivHelper.ValidateFromDictionary(visualizationImages,
                                                        "Visualization",
                                                        ref sb,
                                                        out failedRecordCount,
                                                        true);

                        message = sb.ToString();
                    }
                }

                using (SqlCommand command = new SqlCommand(ivHelper.GetDrawingRuleImagesSqlCommand(), connection))
                {
                    using (SqlDataReader dataReader = command.ExecuteReader())
                    {
                        List<string> drawingRuleImages = ivHelper.GetDrawingImageList(dataReader);

                        // Each call overwrites tmpFailedCount, so it is added to the running total
                        // right after every image.
                        int tmpFailedCount = 0;

                        foreach (string imageName in drawingRuleImages)
                        {

                            ivHelper.ValidateSingleImage(imageName,
                                               string.Empty, string.Empty,
                                               ref sb,
                                               out tmpFailedCount,
                                               true);

                            // Example: the dictionary check reports 2 failures and three drawing
                            // images report 0, 1 and 1, giving a total of 4 and a false return.
                            failedRecordCount += tmpFailedCount;
                        }

                        // An empty builder means neither stage wrote text, and message keeps the
                        // empty value from the first stage.
                        if (sb.Length > 0)
                        {
                            // An empty message here means the visualization stage wrote nothing,
                            // so the header naming ivHelper.ImageDirectory is put in front of the
                            // drawing-rule text.
                            if (message.Length == 0)
                            {
                                StringBuilder strb = new StringBuilder();

                                strb.AppendLine("Using Image Directory: " + ivHelper.ImageDirectory);
                                strb.AppendLine();
                                strb.Append(sb.ToString());
                                message = strb.ToString();
                            }
                            else
                            {
                                // Otherwise the whole builder, holding both stages' text in order,
                                // becomes the message without a new header.
                                message = sb.ToString();
                            }
                        }
                    }
                }
            }

            // The result depends only on the summed count, not on whether any text was written.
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
            // Only the environment-wide overload is supported, and this one always throws.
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
    }
}
