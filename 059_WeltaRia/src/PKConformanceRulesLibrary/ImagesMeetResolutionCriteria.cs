/*
 * Checks each image referenced in the product knowledge database that is present in the
 * environment's images folder, and reports the ones whose DPI falls outside the configured bounds
 * or that cannot be opened as a bitmap. ValidateParameters fills the four nullable resolution
 * bounds from the rule's parameters, and Conforms calls it before anything else, so the bounds are
 * always current when images are checked. Conforms reads one de-duplicated list of image names
 * from many tables, loads each existing non-empty file, and sorts failures into three text
 * sections that are joined into the returned message. Only the database-wide form of the rule is
 * supported; the window-group overload always throws.
 */
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia;
using System;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Text;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// Check to see if the images in the input directory mentioned in the KIC that are 
    /// referenced within the PK meet the configured resolution criteria 
    /// and can be loaded
    /// </summary>
    public class ImagesMeetResolutionCriteria : ARunPKConformanceRule
    {


        #region Constructors

        /// <summary>
        /// Constructor.
        /// </summary>
        public ImagesMeetResolutionCriteria()
        {
            // A null bound means that side of the range is not checked; ValidateParameters assigns
            // only the bounds whose parameter key is present.
            MinVerticalResolution = null;
            MaxVerticalResolution = null;
            MinHorizontalResolution = null;
            MaxHorizontalResolution = null;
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
        /// The Min Vertical Resolution
        /// </summary>
        private float? MinVerticalResolution
        { get; set; }

        /// <summary>
        /// The Max Vertical Resolution
        /// </summary>
        private float? MaxVerticalResolution
        { get; set; }

        /// <summary>
        /// The Min Horizontal Resolution
        /// </summary>
        private float? MinHorizontalResolution
        { get; set; }

        /// <summary>
        /// The Max Horizontal Resolution
        /// </summary>
        private float? MaxHorizontalResolution
        { get; set; }
        #endregion



        #region Public Methods

        /// <summary>
        /// Check that all the images referenced in the PK that exist in the PK Images Path 
        /// meet the resolution criteria and can be loaded.
        /// </summary>
        /// <param name="message">The message returned from this rule evaluation</param>
        /// <param name="failedRecordCount">Error count to hold the number of errors reported</param>
        /// <returns>True if Conformance Rule check succeeds on the library</returns>
        public override bool Conforms(out string message, out int failedRecordCount)
        {
            message = string.Empty;
            failedRecordCount = 0;

            string errorParameters = null;

            // Parsing the parameters is what fills the resolution bounds used below; when none of
            // the four keys is supplied the rule throws InvalidRuleParameterException carrying the
            // list of accepted names.
            if (!ValidateParameters(out errorParameters))
            {
                throw new InvalidRuleParameterException(errorParameters);
            }

            // resolutionLog receives the criteria header once, on the first failure;
            // resolutionIssues and loadingIssues each get their own heading on their first entry,
            // so an empty builder means that section has nothing to report.
            StringBuilder resolutionLog = new StringBuilder();
            StringBuilder resolutionIssues = new StringBuilder();
            StringBuilder loadingIssues = new StringBuilder();

            bool conforms = false;

            // A single connection and reader serve the whole scan; each image file is opened and
            // checked while the reader is still positioned on its row.
            using (SqlConnection connection = new SqlConnection(Environment.ParadigmPlusConnectionString))
            {
                connection.Open();

                // Builds one query that lists every image name in the tables. UNION without ALL
                // drops names repeated within or across tables, so an image shared by several
                // tables is loaded and counted only once.
                StringBuilder selectCommand = new StringBuilder();

                // build the select command
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.Answers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.DimensionAnswers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.GrilleAppAnswer ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.GrilleApp ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.GrillePatternAnswer ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.GrillePattern ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.MullAnswers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.Mulls ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.MullValues ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.RoomAnswers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.WindowDimensionAnswers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.WindowGroupDimensionAnswers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.WrappingAnswers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                // Tree, QuickCode, FullyConfiguredQuickCodes, ProductLists and ProductListTiles
                // keep their images in other columns; aliasing each as HelpImage lets the union
                // and the reader below use one column name.
                selectCommand.AppendLine("SELECT DISTINCT ImageLocation AS HelpImage ");
                selectCommand.AppendLine("FROM dbo.Tree ");
                selectCommand.AppendLine("WHERE ImageLocation IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT ProductTreeImageLocation AS HelpImage ");
                selectCommand.AppendLine("FROM dbo.QuickCode ");
                selectCommand.AppendLine("WHERE ProductTreeImageLocation IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT ProductTreeImageLocation AS HelpImage ");
                selectCommand.AppendLine("FROM dbo.FullyConfiguredQuickCodes ");
                selectCommand.AppendLine("WHERE ProductTreeImageLocation IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT ImageLocation AS HelpImage ");
                selectCommand.AppendLine("FROM dbo.ProductLists ");
                selectCommand.AppendLine("WHERE ImageLocation IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT ImageLocation AS HelpImage ");
                selectCommand.AppendLine("FROM dbo.ProductListTiles ");
                selectCommand.AppendLine("WHERE ImageLocation IS NOT NULL ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("UNION ");
                selectCommand.AppendLine();
                selectCommand.AppendLine("SELECT DISTINCT HelpImage ");
                selectCommand.AppendLine("FROM dbo.ProductListAnswers ");
                selectCommand.AppendLine("WHERE HelpImage IS NOT NULL ");
                // ORDER BY applies to the whole union, so failing images appear in each section
                // sorted by name.
                selectCommand.AppendLine("ORDER BY HelpImage ");

                using (SqlCommand selectImagesCommand = new SqlCommand(selectCommand.ToString(), connection))
                {
                    using (SqlDataReader dr = selectImagesCommand.ExecuteReader())
                    {
                        // Each row holds one distinct image name.
                        while (dr.Read())
                        {
                            // NULLs are already filtered out in SQL; this also skips names that
                            // are empty or only whitespace.
                            if (dr["HelpImage"] != System.DBNull.Value && ((string)dr["HelpImage"]).Trim().Length > 0)
                            {
                                // The untrimmed name is used to build the file path.
                                string helpImage = (string)dr["HelpImage"];

                                //check if the file exists
                                DirectoryInfo selectedFolder = new DirectoryInfo(Environment.PKImagesPath);

                                // The path is the folder, a backslash, and the stored name, so a
                                // name that contains subfolders resolves beneath the images
                                // folder. A missing image, or a folder that does not exist, is
                                // passed over without being counted, so only files present on disk
                                // can fail this rule.
                                if (selectedFolder.Exists && File.Exists(selectedFolder.FullName + "\\" + helpImage))
                                {
                                    bool issue = false;
                                    bool loadingIssue = false;

                                    // THIS IS THE ONLY WAY I SEE AT THIS TIME TO GET THE DPI (full resolution!)
                                    FileInfo fInfo = new FileInfo(selectedFolder.FullName + "\\" + helpImage);

                                    // A zero-length file is also passed over silently and is never
                                    // counted as a loading failure.
                                    if (fInfo.Length > 0)
                                    {
                                        Bitmap bm = null;

                                        // Any exception from the Bitmap constructor, such as an
                                        // unsupported or corrupt file, marks the image as
                                        // unloadable instead of ending the run.
                                        try
                                        {
                                            bm = new Bitmap(selectedFolder.FullName + "\\" + helpImage);
                                        }
                                        catch
                                        {
                                            loadingIssue = true;
                                        }

                                        if (bm != null && !loadingIssue)
                                        {
                                            // The checks form an else-if chain, so each image
                                            // raises at most one issue and the first failing bound
                                            // decides it. A comparison against a null bound would
                                            // already be false; the explicit null test makes that
                                            // visible. Example: with MinVerticalResolution 96, an
                                            // image with 72 DPI vertically sets issue in this
                                            // first branch.
                                            if (MinVerticalResolution != null
                                                &&
                                                bm.VerticalResolution < MinVerticalResolution)
                                            {
                                                issue = true;
                                            }
                                            else if (MaxVerticalResolution != null
                                                &&
                                                bm.VerticalResolution > MaxVerticalResolution)
                                            {
                                                issue = true;
                                            }
                                            else if (MinHorizontalResolution != null
                                                &&
                                                bm.HorizontalResolution < MinHorizontalResolution)
                                            {
                                                issue = true;
                                            }
                                            else if (MaxHorizontalResolution != null
                                                &&
                                                bm.HorizontalResolution > MaxHorizontalResolution)
                                            {
                                                issue = true;
                                            }

                                            // The bitmap is released as soon as its resolution has
                                            // been read, because a Bitmap created from a file
                                            // keeps that file open.
                                            bm.Dispose();
                                        }

                                        if (issue || loadingIssue)
                                        {
                                            // The criteria header lists only the bounds that were
                                            // configured, and it is written once no matter how
                                            // many images fail.
                                            if (resolutionLog.Length == 0)
                                            {
                                                resolutionLog.AppendLine(Strings.ResolutionCriteria);
                                                resolutionLog.AppendLine();
                                                if (MinVerticalResolution != null)
                                                {
                                                    resolutionLog.AppendLine(Strings.MinVerticalResolutionColon + " " + MinVerticalResolution);
                                                }

                                                if (MaxVerticalResolution != null)
                                                {
                                                    resolutionLog.AppendLine(Strings.MaxVerticalResolutionColon + " " + MaxVerticalResolution);
                                                }
                                                if (MinHorizontalResolution != null)
                                                {
                                                    resolutionLog.AppendLine(Strings.MinHorizontalResolutionColon + " " + MinHorizontalResolution);
                                                }
                                                if (MaxHorizontalResolution != null)
                                                {
                                                    resolutionLog.AppendLine(Strings.MaxHorizontalResolutionColon + " " + MaxHorizontalResolution);
                                                }
                                            }

                                            // A loaded image can only set issue, and an unloadable
                                            // one only loadingIssue, so each failing image is
                                            // listed in exactly one section.
                                            if (issue == true)
                                            {
                                                if (resolutionIssues.Length == 0)
                                                {
                                                    resolutionIssues.AppendLine();
                                                    resolutionIssues.AppendLine(Strings.TheFollowingImagesDoNotMeetTheAboveCriteria);
                                                    resolutionIssues.AppendLine();
                                                }

                                                resolutionIssues.AppendLine(helpImage);
                                            }
                                            else if (loadingIssue == true)
                                            {
                                                if (loadingIssues.Length == 0)
                                                {
                                                    loadingIssues.AppendLine();
                                                    loadingIssues.AppendLine(Strings.TheFollowingImagesCouldNotBeLoaded);
                                                    loadingIssues.AppendLine();
                                                }

                                                loadingIssues.AppendLine(helpImage);
                                            }

                                            // Counted once per failing image, whether the cause is
                                            // resolution or loading.
                                            failedRecordCount++;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // The rule conforms only when no image failed; images skipped as missing or empty do
            // not affect the result.
            conforms = (failedRecordCount == 0);

            // The sections are joined with line breaks even when they are empty, so a conforming
            // run returns a message made of two line breaks rather than an empty string.
            message = resolutionLog?.ToString() + System.Environment.NewLine
                + resolutionIssues?.ToString() + System.Environment.NewLine
                + loadingIssues?.ToString();

            return conforms;
        }

        /// <summary>
        /// Window-group evaluation is not supported by this rule; every call throws and leaves the
        /// outputs unset.
        /// </summary>
        public override bool Conforms(AWindowGroup windowGroup, out string message, out int failedRecordCount)
        {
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

            // Becomes true as soon as any one of the four keys is found.
            bool returnValue = false;

            // The parameters are read as decimals and each is converted to float to match the type
            // of Bitmap's resolution properties.
            decimal outValue;

            // find the min/max parameters
            if (ConformanceRule.Parameters.TryGetValue("MinVerticalResolution", out outValue))
            {
                // A bound whose key is absent is not reset here, so on a reused instance it keeps
                // any value set by an earlier call.
                this.MinVerticalResolution = Convert.ToSingle(outValue);
                returnValue = true;
            }

            if (ConformanceRule.Parameters.TryGetValue("MaxVerticalResolution", out outValue))
            {
                this.MaxVerticalResolution = Convert.ToSingle(outValue);
                returnValue = true;
            }

            if (ConformanceRule.Parameters.TryGetValue("MinHorizontalResolution", out outValue))
            {
                this.MinHorizontalResolution = Convert.ToSingle(outValue);
                returnValue = true;
            }

            if (ConformanceRule.Parameters.TryGetValue("MaxHorizontalResolution", out outValue))
            {
                this.MaxHorizontalResolution = Convert.ToSingle(outValue);
                returnValue = true;
            }

            // The error message follows the localized lead-in with the four accepted key names,
            // one per line.
            if (!returnValue)
            {
                message = Strings.ThereMustBeAtLeastOneNumericImageResolutionParameterForTheRule
                + System.Environment.NewLine + System.Environment.NewLine
                + "MinVerticalResolution" + System.Environment.NewLine
                + "MaxVerticalResolution" + System.Environment.NewLine
                + "MinHorizontalResolution" + System.Environment.NewLine
                + "MaxHorizontalResolution" + System.Environment.NewLine;
            }

            // Returns false only when none of the four keys is present; the values themselves are
            // not checked against each other, so a minimum above its maximum is accepted.
            return returnValue;
        }
        #endregion
    }
}
