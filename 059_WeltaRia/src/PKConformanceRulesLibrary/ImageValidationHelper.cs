/*
 * Checks image files referenced by a product-configuration database against configured limits and
 * builds the SQL that finds those references. ValidateInputParamters must run first: it reads the
 * rule parameters into the nullable limit properties and reports missing, wrongly typed, negative
 * or inverted values. Rows from a SqlDataReader or entries from a dictionary are then passed one
 * at a time to ValidateSingleImage, which finds the file under ImageDirectory, decodes it, and
 * counts each failed resolution, DPI or size check. The Get…SqlCommand builders all return the
 * same four columns (ID, qualifier, display name, image path), so their output can be read by the
 * same row loop or combined with UNION. GetGeneralImagesSqlCommand uses them to list files on disk
 * that no table references.
 */
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary;

namespace PKConformanceRulesLibrary
{
    /// <summary>
    /// All limits are nullable floats. C# lifted comparisons such as 50 &lt; null evaluate to
    /// false, so a limit that was never set never fails an image. It does not read as zero. The
    /// same instance carries the parsed limits, ImageDirectory and the brand settings from
    /// validation into every later call.
    /// </summary>
    public class ImageValidationHelper
    {
        /// <summary>
        /// Pixel bounds: the vertical pair is compared with BitmapImage.PixelHeight and the
        /// horizontal pair with PixelWidth. They are filled from the *VerticalResolution and
        /// *HorizontalResolution rule parameters.
        /// </summary>
        public float? MaxHorizontalResolution { get; set; }
        public float? MinHorizontalResolution { get; set; }

        public float? MaxVerticalResolution { get; set; }
        public float? MinVerticalResolution { get; set; }


        /// <summary>
        /// DPI bounds, filled from the MinDPI…/MaxDPI… parameters. They are compared with DpiY and
        /// DpiX after those are rounded to whole numbers.
        /// </summary>
        public float? MaxVerticalDPI { get; set; }
        public float? MinVerticalDPI { get; set; }
        public float? MaxHorizontalDPI { get; set; }
        public float? MinHorizontalDPI { get; set; }

        /// <summary>
        /// Stored in bytes: ValidateInputParamters multiplies the parameter value by 1024 * 1024,
        /// so the limits can be compared directly with FileInfo.Length.
        /// </summary>
        public float? MaxFileSize { get; set; }
        public float? MinFileSize { get; set; }

        /// <summary>
        /// Starts at 1200. When a SqlTimeOut parameter is present, ValidateInputParamters replaces
        /// it with that value multiplied by 60.
        /// </summary>
        public int SqlTimeout { get; set; }

        public bool IgnoreUnansweredAnswers { get; set; }

        /// <summary>
        /// Root for every file lookup. Relative paths are joined onto it by inserting a single
        /// backslash. GetGeneralImagesSqlCommand removes this prefix from full paths to get names
        /// that can be matched against the database.
        /// </summary>
        public string ImageDirectory { get; set; }

        /// <summary>
        /// Set only at the end of ValidateInputParamters: true when that call produced no message
        /// lines.
        /// </summary>
        public bool AreParamtersValid { get; set; }

        public string ParamMessage { get; set; }

        /// <summary>
        /// Upper-case extensions. ValidateSingleImage compares them with
        /// Path.GetExtension(...).ToUpperInvariant(), so "photo.Png" matches ".PNG".
        /// </summary>
        private List<string> ImageExtensions = new List<string> { ".JPG", ".JPEG", ".BMP", ".GIF", ".PNG", ".TIF", ".TIFF" };

        /// <summary>
        /// Used by GetDirectoryFiles only when CurrentBrand gives no usable folder. Brands with a
        /// PKVendorBackendName name subfolders of ImageDirectory that are then skipped.
        /// </summary>
        public BrandList Brands { get; set; }

        /// <summary>
        /// When it is set and has a subfolder of ImageDirectory named after its BackendName,
        /// GetDirectoryFiles scans only that subfolder.
        /// </summary>
        public Brand CurrentBrand { get; set; }

        /// <summary>
        /// True only when a current brand exists and its PKVendorBackendName is non-empty.
        /// GetDirectoryFiles then scans the whole ImageDirectory tree.
        /// </summary>
        public bool IsPKVendorBrand
        {
            get
            {
                return CurrentBrand != null && !string.IsNullOrEmpty(CurrentBrand.PKVendorBackendName);
            }
        }

        /// <summary>
        /// Parameters count as not validated until ValidateInputParamters succeeds. The timeout
        /// default applies until a SqlTimeOut parameter overrides it.
        /// </summary>
        public ImageValidationHelper()
        {
            AreParamtersValid = false;

            SqlTimeout = 1200;
        }

        /// <summary>
        /// Fills the limit properties from the parameter list and collects problems in four
        /// dictionaries: missing, wrong type, negative, and max below min. It then writes them out
        /// as one message. Returns true only when no line was written, so any problem at all makes
        /// the call fail. The dictionaries are keyed by parameter name, so each problem is listed
        /// at most once per parameter.
        /// </summary>
        public bool ValidateInputParamters(PKConformanceRuleParameterList Parameters, out string message)
        {
            message = string.Empty;
            StringBuilder messageBuilder = new StringBuilder();
            Dictionary<string, bool> stringParams = new Dictionary<string, bool>();
            Dictionary<string, bool> missingParams = new Dictionary<string, bool>();
            Dictionary<string, bool> invalidValues = new Dictionary<string, bool>();
            Dictionary<string, bool> valuesLessThanZero = new Dictionary<string, bool>();

            decimal value;
            string paramValue;
            bool paramBool;

            // Numeric parameters are recognised by name suffix. "Resolution" also covers the DPI
            // parameters, "Size" covers the file sizes and "TimeOut" covers SqlTimeOut. Any of
            // these stored as NVarChar is reported as an invalid type whether or not its value
            // could be read, and is never also reported as missing. Two such parameters with the
            // same name make Add throw.
            foreach (PKConformanceRuleParameter param in Parameters)
            {
                if (param.Name.EndsWith("Resolution") || param.Name.EndsWith("Size") || param.Name.EndsWith("TimeOut"))
                {
                    if (param.ValueDBType == SqlDbType.NVarChar)
                    {
                        stringParams.Add(param.Name, true);
                    }
                }
            }

            // Defaults to true. It is replaced only when an IgnoreUnansweredAnswers parameter
            // exists and its text parses as a boolean; Boolean.TryParse accepts "true" or "False"
            // in any case. Text such as "yes" leaves it true and produces no message.
            IgnoreUnansweredAnswers = true;

            if (Parameters.TryGetValue("IgnoreUnansweredAnswers", out paramValue))
            {
                if (Boolean.TryParse(paramValue, out paramBool))
                    IgnoreUnansweredAnswers = paramBool;
            }

            // Each limit follows the same pattern. A readable decimal is converted to float and
            // checked for being negative. An absent value is reported as missing unless it was
            // already flagged as a text-typed parameter.
            if (Parameters.TryGetValue("MinVerticalResolution", out value))
            {
                MinVerticalResolution = Convert.ToSingle(value);

                if (MinVerticalResolution < 0)
                {
                    valuesLessThanZero.Add("MinVerticalResolution", true);
                }
            }
            else if (!stringParams.ContainsKey("MinVerticalResolution"))
                missingParams.Add("MinVerticalResolution", true);

            if (Parameters.TryGetValue("MaxVerticalResolution", out value))
            {
                MaxVerticalResolution = Convert.ToSingle(value);

                if (MaxVerticalResolution < 0)
                {
                    valuesLessThanZero.Add("MaxVerticalResolution", true);
                }
                
                // The max/min comparison runs only when the minimum was not reported missing.
                // Example: MinVerticalResolution 800 and MaxVerticalResolution 600 gives 600 <
                // 800, which records MaxVerticalResolution under the min-greater-than-max message.
                // If the minimum is null, the lifted comparison is false and nothing is recorded.
                if(!missingParams.ContainsKey("MinVerticalResolution"))
                {
                    if (MaxVerticalResolution < MinVerticalResolution)
                    {
                        invalidValues.Add("MaxVerticalResolution", true);
                    }
                }
            }
            else if (!stringParams.ContainsKey("MaxVerticalResolution"))
                missingParams.Add("MaxVerticalResolution", true);



            if (Parameters.TryGetValue("MinHorizontalResolution", out value))
            {
                MinHorizontalResolution = Convert.ToSingle(value);

                if (MinHorizontalResolution < 0)
                {
                    valuesLessThanZero.Add("MinHorizontalResolution", true);
                }
            }
            else if (!stringParams.ContainsKey("MinHorizontalResolution"))
                missingParams.Add("MinHorizontalResolution", true);

            if (Parameters.TryGetValue("MaxHorizontalResolution", out value))
            {
                MaxHorizontalResolution = Convert.ToSingle(value);

                if (MaxHorizontalResolution < 0)
                {
                    valuesLessThanZero.Add("MaxHorizontalResolution", true);
                }

                // Same ordering rule as the vertical pair, applied to pixel width. Both values
                // must be read before the comparison, so the minimum's block has to stay before
                // the maximum's.
                if (!missingParams.ContainsKey("MinHorizontalResolution"))
                {
                    if (MaxHorizontalResolution < MinHorizontalResolution)
                    {
                        invalidValues.Add("MaxHorizontalResolution", true);
                    }
                }
            }
            else if (!stringParams.ContainsKey("MaxHorizontalResolution"))
                missingParams.Add("MaxHorizontalResolution", true);


            // The parameter names say DPI…Resolution, but the values go to the *DPI properties.
            // Error messages use the parameter name, not the property name.
            if (Parameters.TryGetValue("MinDPIVerticalResolution", out value))
            {
                MinVerticalDPI = Convert.ToSingle(value);

                if (MinVerticalDPI < 0)
                {
                    valuesLessThanZero.Add("MinDPIVerticalResolution", true);
                }
            }
            else if (!stringParams.ContainsKey("MinDPIVerticalResolution"))
                missingParams.Add("MinDPIVerticalResolution", true);

            if (Parameters.TryGetValue("MaxDPIVerticalResolution", out value))
            {
                MaxVerticalDPI = Convert.ToSingle(value);

                if (MaxVerticalDPI < 0)
                {
                    valuesLessThanZero.Add("MaxDPIVerticalResolution", true);
                }


                // DPI ordering check. A maximum equal to the minimum is accepted, because only a
                // strictly smaller maximum is flagged.
                if (!missingParams.ContainsKey("MinDPIVerticalResolution"))
                {
                    if (MaxVerticalDPI < MinVerticalDPI)
                    {
                        invalidValues.Add("MaxDPIVerticalResolution", true);
                    }
                }
            }
            else if (!stringParams.ContainsKey("MaxDPIVerticalResolution"))
                missingParams.Add("MaxDPIVerticalResolution", true);



            if (Parameters.TryGetValue("MinDPIHorizontalResolution", out value))
            {
                MinHorizontalDPI = Convert.ToSingle(value);

                if (MinHorizontalDPI < 0)
                {
                    valuesLessThanZero.Add("MinDPIHorizontalResolution", true);
                }
            }
            else if (!stringParams.ContainsKey("MinDPIHorizontalResolution"))
                missingParams.Add("MinDPIHorizontalResolution", true);

            if (Parameters.TryGetValue("MaxDPIHorizontalResolution", out value))
            {
                MaxHorizontalDPI = Convert.ToSingle(value);

                if (MaxHorizontalDPI < 0)
                {
                    valuesLessThanZero.Add("MaxDPIHorizontalResolution", true);
                }

                if (!missingParams.ContainsKey("MinDPIHorizontalResolution"))
                {
                    if (MaxHorizontalDPI < MinHorizontalDPI)
                    {
                        invalidValues.Add("MaxDPIHorizontalResolution", true);
                    }
                }
            }
            else if (!stringParams.ContainsKey("MaxDPIHorizontalResolution"))
                missingParams.Add("MaxDPIHorizontalResolution", true);

            if (Parameters.TryGetValue("MinFileSize", out value))
            {
                // The parameter is given in megabytes and stored in bytes. For example, 1.5
                // becomes 1.5 * 1024 * 1024 = 1,572,864. A negative input stays negative after
                // scaling, so the check below still catches it.
                MinFileSize = Convert.ToSingle(value) * 1024 * 1024;

                if (MinFileSize < 0)
                {
                    valuesLessThanZero.Add("MinFileSize", true);
                }
            }
            else if (!stringParams.ContainsKey("MinFileSize"))
                missingParams.Add("MinFileSize", true);

            if (Parameters.TryGetValue("MaxFileSize", out value))
            {
                MaxFileSize = Convert.ToSingle(value) * 1024 * 1024;

                if (MaxFileSize < 0)
                {
                    valuesLessThanZero.Add("MaxFileSize", true);
                }

                // Compares the already scaled byte values. Both sides were multiplied by the same
                // factor, so the result matches a comparison of the raw megabyte values.
                if (!missingParams.ContainsKey("MinFileSize"))
                {
                    if (MaxFileSize < MinFileSize)
                    {
                        invalidValues.Add("MaxFileSize", true);
                    }
                }
            }
            else if (!stringParams.ContainsKey("MaxFileSize"))
                missingParams.Add("MaxFileSize", true);

            // SqlTimeOut is optional: when it is absent, SqlTimeout keeps its current value and
            // nothing is reported as missing. Example: 2.5 becomes Convert.ToInt32(150.0) = 150.
            // Convert.ToInt32 on a decimal rounds to the nearest integer, and halves go to the
            // even neighbour.
            if (Parameters.TryGetValue("SqlTimeOut", out value))
            {
                SqlTimeout = Convert.ToInt32(value * 60);

                if (SqlTimeout < 0)
                {
                    valuesLessThanZero.Add("SqlTimeOut", true);
                }
            }

            // Message lines are grouped by kind, in a fixed order: missing, invalid type,
            // negative, then min greater than max. Each line is produced by AppendLine, so a
            // caller can split the text on line breaks to get one problem per line.
            foreach (string parameter in missingParams.Keys)
            {
                messageBuilder.AppendLine(string.Format("Missing parameter: {0}", parameter));
            }

            foreach (string parameter in stringParams.Keys)
            {
                messageBuilder.AppendLine(string.Format("Invalid Type for: {0}", parameter));
            }

            foreach (string parameter in valuesLessThanZero.Keys)
            {
                messageBuilder.AppendLine(string.Format("A value less than 0 is not allowed for: {0}", parameter));
            }

            foreach (string parameter in invalidValues.Keys)
            {
                messageBuilder.AppendLine(string.Format("The minimum is not allowed to be greater than the maximum for: {0}", parameter));
            }

            // Validity is judged by whether any message line was written, not by a separate flag.
            // A new problem category only affects the result if it appends to messageBuilder.
            AreParamtersValid = messageBuilder.Length == 0;

            message = messageBuilder.ToString();

            return AreParamtersValid;
        }   

        /// <summary>
        /// Checks one image reference and appends a grouped block of problems to message.
        /// failedCount is the number of failed checks, not a 0/1 flag. For example, an image too
        /// short and also too large on disk gives 2. table is accepted but not read here. When
        /// imageValidOnly is true, every existing file is decoded as an image, not only files with
        /// image extensions.
        /// </summary>
        public void ValidateSingleImage(string imagePath, string table, string record, ref StringBuilder message, out int failedCount, bool imageValidOnly)
        {
            failedCount = 0;

            // A row with neither a record label nor a path is ignored entirely: it gives no
            // message and a count of 0.
            if (string.IsNullOrWhiteSpace(record) && string.IsNullOrWhiteSpace(imagePath))
            {
                return;
            }

            try
            {
                // A record with no path counts as one failure. It is reported on a single line,
                // without the per-file header used further down.
                if (string.IsNullOrWhiteSpace(imagePath))
                {
                    message.AppendLine(string.Format("There is no image assigned for {0}.", record));
                    failedCount++;
                    return;
                }

                if (imagePath.StartsWith("http", StringComparison.InvariantCultureIgnoreCase) || imagePath.StartsWith("www.", StringComparison.InvariantCultureIgnoreCase))
                {
                    return;
                }

                // Paths the FileInfo constructor rejects fail here, before any File.Exists call.
                // They are reported without the file name.
                if (HasInvalidFileCharacters(imagePath))
                {
                    message.AppendLine(string.Format("The image path for {0} has invalid characters that cannot be used in file names.", record));
                    failedCount++;
                    return;
                }

                StringBuilder errorMessage = new StringBuilder();

                string spacer = "   ";

                bool failedExist = false;

                string trimmedImagePath = imagePath;

                // Resolves the path in two tries. The first is ImageDirectory + "\" + path. If
                // that fails, StripDuplicateFolder removes a leading folder that repeats the end
                // of ImageDirectory, and the second try uses the stripped path. Only if both tries
                // fail is the file reported missing, and then no decoding or size check runs.
                if (!File.Exists(ImageDirectory + "\\" + imagePath))
                {
                    trimmedImagePath = StripDuplicateFolder(imagePath);

                    if (!File.Exists(ImageDirectory + trimmedImagePath))
                    {
                        errorMessage.Append(spacer).AppendLine("File specified does not exist.");
                        failedCount++;
                        failedExist = true;
                    }
                }
                else if (!imagePath.StartsWith("\\"))
                {
                    // On the first-try success the path gets a leading backslash, so
                    // ImageDirectory + trimmedImagePath builds the same full path again for
                    // decoding and for FileInfo below.
                    trimmedImagePath = "\\" + imagePath;
                }

                BitmapImage image = null;

                // When imageValidOnly is false, files whose extension is not listed in
                // ImageExtensions are not decoded. For example, "spec.pdf" leaves image null, so
                // only the file-size checks apply to it.
                if (!failedExist)
                {
                    if (imageValidOnly)
                    {
                        if (!ConvertToImage(ImageDirectory + trimmedImagePath, out image))
                        {
                            errorMessage.Append(spacer).AppendLine("The file specified is not a valid image.");
                            failedCount++;
                        }
                    }
                    else if (ImageExtensions.Contains(Path.GetExtension(trimmedImagePath).ToUpperInvariant()))
                    {
                        if (!ConvertToImage(ImageDirectory + trimmedImagePath, out image))
                        {
                            errorMessage.Append(spacer).AppendLine("The file specified is not a valid image.");
                            failedCount++;
                        }
                    }
                }

                // Every bound is checked independently, so one image can fail several. Example: a
                // 500x300 image with MinVerticalResolution 400 and MaxHorizontalResolution 450
                // fails "too low vertical" and "too high horizontal", giving 2. Null limits never
                // fail, because of lifted comparison.
                if (image != null)
                {
                    if (image.PixelHeight < MinVerticalResolution)
                    {
                        errorMessage.Append(spacer).AppendLine("Too low of a Vertical Resolution.");
                        failedCount++;
                    }

                    if (image.PixelHeight > MaxVerticalResolution)
                    {
                        errorMessage.Append(spacer).AppendLine("Too high of a Vertical Resolution.");
                        failedCount++;
                    }

                    if (image.PixelWidth < MinHorizontalResolution)
                    {
                        errorMessage.Append(spacer).AppendLine("Too low of a Horizontal Resolution.");
                        failedCount++;
                    }

                    if (image.PixelWidth > MaxHorizontalResolution)
                    {
                        errorMessage.Append(spacer).AppendLine("Too high of a Horizontal Resolution.");
                        failedCount++;
                    }

                    // DPI is rounded before comparing, so tiny differences in the stored value do
                    // not fail an exact limit. Example: 71.99 becomes 72 and passes a minimum of
                    // 72. Math.Round uses banker's rounding, so 72.5 also becomes 72.
                    if (Math.Round(image.DpiX) < MinHorizontalDPI)
                    {
                        errorMessage.Append(spacer).AppendLine("Too low of a DPI Horizontal Resolution.");
                        failedCount++;
                    }

                    if (Math.Round(image.DpiX) > MaxHorizontalDPI)
                    {
                        errorMessage.Append(spacer).AppendLine("Too high of a DPI Horizontal Resolution.");
                        failedCount++;
                    }

                    if (Math.Round(image.DpiY) < MinVerticalDPI)
                    {
                        errorMessage.Append(spacer).AppendLine("Too low of a DPI Vertical Resolution.");
                        failedCount++;
                    }

                    if (Math.Round(image.DpiY) > MaxVerticalDPI)
                    {
                        errorMessage.Append(spacer).AppendLine("Too high of a DPI Vertical Resolution.");
                        failedCount++;
                    }
                }


                // The size check runs for every existing file, whether or not it decoded as an
                // image. FileInfo.Length is in bytes, matching the scaled limits. Example: a
                // 2,000,000-byte file against a 1.5 MB maximum (1,572,864) fails as too large.
                if (!failedExist)
                {
                    FileInfo fileInfo = new FileInfo(ImageDirectory + trimmedImagePath);

                    float fileSize = fileInfo.Length;

                    if (fileSize < MinFileSize)
                    {
                        errorMessage.Append(spacer).AppendLine("Too small of a file size.");
                        failedCount++;
                    }

                    if (fileSize > MaxFileSize)
                    {
                        errorMessage.Append(spacer).AppendLine("Too large of a file size.");
                        failedCount++;
                    }
                }

                // The per-file header is written only when something failed, so passing files add
                // nothing to message. An empty record label selects the header without a record,
                // which is what the dictionary-free single-column path passes.
                if (errorMessage.Length > 0)
                {
                    if (record == string.Empty)
                    {
                        message.AppendLine(string.Format("The following issues exist for file \"{0}\":", imagePath));
                    }
                    else
                    {
                        message.AppendLine(string.Format("The following issues exist for {0} and file \"{1}\":", record, imagePath));
                    }

                    message.Append(errorMessage.ToString());
                }
            }
            catch (Exception ex)
            {
                // Any exception thrown after the early checks is reported under the record label
                // with the exception text, and adds one failure. failedCount keeps any failures
                // counted before the exception.
                message.AppendLine(string.Format("Failed to process the image path for {0}.", record));
                message.AppendLine(ex.Message);
                failedCount++;
            }
        }

        /// <summary>
        /// Walks a multi-result-set reader, one result set per entry in tables, in the same order.
        /// After each set it moves on with NextResult, so the number and order of SELECTs must
        /// match the list. Failures are summed into FailedCount. For each table with problems, a
        /// titled section is appended to message, and the image directory line is written once,
        /// before the first section.
        /// </summary>
        public void ValidateFromDatabase(SqlDataReader Reader, List<string> tables, StringBuilder message, out int FailedCount, bool ImageValidOnly)
        {
            FailedCount = 0;
            string record = string.Empty;
            string imagePath = string.Empty;
            string tableName = string.Empty;
            int thisFailed;

            var errorMessage = new StringBuilder();

            if (message == null)
            {
                message = new StringBuilder();
            }

            // The using block disposes the reader when all tables are processed, so the caller
            // must not use it afterwards.
            using (SqlDataReader reader = Reader)
            {
                foreach (string table in tables)
                {
                    errorMessage = new StringBuilder();

                    while (Reader.Read())
                    {
                        // A four-column row has the shape built by the Get…SqlCommand methods: ID,
                        // qualifier, display name, image path. Column 0 (the ID) is not read. The
                        // qualifier is used as the table-name part of the label.
                        if (Reader.FieldCount == 4)
                        {
                            if (!Reader.IsDBNull(1))
                                tableName = reader.GetString(1);

                            if (!Reader.IsDBNull(2))
                                record = reader.GetString(2);

                            if (!Reader.IsDBNull(3))
                                imagePath = reader.GetString(3);

                            thisFailed = 0;

                            // The label becomes "qualifier - name" only when both parts are
                            // non-blank. Otherwise it is whichever value was read, possibly empty,
                            // which changes the header ValidateSingleImage writes.
                            if (record.Trim().Length != 0 && tableName.Trim().Length != 0)
                            {
                                record = tableName.Trim() + " - " + record.Trim();
                            }

                            ValidateSingleImage(imagePath, table, record, ref errorMessage, out thisFailed, ImageValidOnly);

                            FailedCount += thisFailed;

                            // Reset after every row. A NULL column in the next row then leaves its
                            // value empty, instead of repeating the previous row's value.
                            record = string.Empty;
                            imagePath = string.Empty;
                            tableName = string.Empty;
                        }
                        else
                        {
                            // Any other column count is treated as a single image-path column, as
                            // produced by GetDrawingRuleImagesSqlCommand or the ImageFile query
                            // from GetGeneralImagesSqlCommand. These rows have no record label.
                            if (!Reader.IsDBNull(0))
                                imagePath = reader.GetString(0);

                            thisFailed = 0;

                            ValidateSingleImage(imagePath, table, string.Empty, ref errorMessage, out thisFailed, ImageValidOnly);

                            FailedCount += thisFailed;

                            imagePath = string.Empty;
                        }
                    }

                    // Each table gets its own errorMessage buffer, created at the top of the loop.
                    // A table without problems therefore adds no heading.
                    if (errorMessage.Length > 0)
                    {
                        if (message.Length == 0)
                        {
                            message.AppendLine(string.Format("Using Image Directory: {0}", ImageDirectory));
                            message.AppendLine();
                        }

                        message.AppendLine(string.Format("The following issues have been found within {0}:", table));
                        message.Append(errorMessage.ToString());
                        message.AppendLine();
                        message.AppendLine();
                    }

                    Reader.NextResult();
                }
            }

        }

        /// <summary>
        /// Validates every entry of a path-to-label dictionary, such as the one built by
        /// GetVisualizationImageList, as a single group titled with Table. The output has the same
        /// layout as one table section of ValidateFromDatabase.
        /// </summary>
        public void ValidateFromDictionary(Dictionary<string, string> Images, string Table, ref StringBuilder message, out int FailedCount, bool ImageValidOnly)
        {
            FailedCount = 0;
            string record = string.Empty;
            string imagePath = string.Empty;
            int thisFailed;

            StringBuilder errorMessage = new StringBuilder();

            if (message == null)
            {
                message = new StringBuilder();
            }

            errorMessage = new StringBuilder();

            foreach (var image in Images)
            {
                // Repeated paths are made unique as keys by a "|n" suffix in
                // GetVisualizationImageList. Everything from the first pipe on is dropped here to
                // recover the real path. For example, "door.png|2" is checked as "door.png".
                if (image.Key.Contains("|"))
                {
                    imagePath = image.Key.Split('|')[0];
                }
                else
                {
                    imagePath = image.Key;
                }

                record = image.Value;

                thisFailed = 0;

                ValidateSingleImage(imagePath, Table, record, ref errorMessage, out thisFailed, ImageValidOnly);

                FailedCount += thisFailed;

                record = string.Empty;
                imagePath = string.Empty;
            }

            if (errorMessage.Length > 0)
            {
                if (message.Length == 0)
                {
                    message.AppendLine("Using Image Directory: " + ImageDirectory);
                    message.AppendLine();
                }

                message.AppendLine("The following issues have been found within " + Table);
                message.Append(errorMessage.ToString());
                message.AppendLine();
                message.AppendLine();
            }
        }

        /// <summary>
        /// Returns column 0 of every row, trimmed. GetString throws on a NULL value; the query from
        /// GetDrawingRuleImagesSqlCommand filters NULL image names out.
        /// </summary>
        public List<string> GetDrawingImageList(SqlDataReader oReader)
        {
            var items = new List<string>();

            while (oReader.Read())
            {
                items.Add(oReader.GetString(0).Trim());
            }

            return items;
        }

        /// <summary>
        /// Reads rows shaped like GetVisualizationSqlCommand: column 0 is the lookup-table name,
        /// columns 1–3 are attributes, and column 4 holds one or more image names. Returns a map
        /// from each image path to a "Name - Attr1 Attr2 Attr3" label. Entries within a row are
        /// filtered and de-duplicated. Repeats across rows are kept as separate keys with a numeric
        /// suffix.
        /// </summary>
        public Dictionary<string, string> GetVisualizationImageList(SqlDataReader Reader)
        {
            string fieldName = string.Empty;
            string item;
            string imageString = string.Empty;
            string[] imageList;
            Dictionary<string, string> records = new Dictionary<string, string>();
            Dictionary<string, string> imageItems;

            // Lower-case extensions, compared with the lower-cased text from the last dot onward.
            // For example, "Frame.JPG" yields ".jpg" and is accepted.
            ArrayList validFileTypes = new ArrayList
            {
                ".bmp",
                ".gif",
                ".jpg",
                ".png",
                ".tif",
                ".jpeg",
                ".tiff"
            };

            while (Reader.Read())
            {
                if (!Reader.IsDBNull(4))
                {
                    imageString = Reader.GetString(4).Trim();
                }

                // The label is built from whichever columns are not NULL. For example, a row with
                // "Colors", "White" and "Large" and a NULL Attr3 gives "Colors - White Large".
                if (!Reader.IsDBNull(0))
                {
                    fieldName = Reader.GetString(0).Trim() + " - ";
                }

                if (!Reader.IsDBNull(1))
                {
                    fieldName += Reader.GetString(1).Trim();
                }

                if (!Reader.IsDBNull(2))
                {
                    fieldName += " " + Reader.GetString(2).Trim();
                }

                if (!Reader.IsDBNull(3))
                {
                    fieldName += " " + Reader.GetString(3).Trim();
                }

                if (imageString.Length > 0)
                {
                    // Splitting on the pipe character with empty entries removed turns
                    // "a.png||b.png" into ["a.png", "b.png"]. Values without a double pipe are
                    // kept whole, even if they contain a single pipe.
                    if (imageString.Contains("||"))
                    {

                        imageList = imageString.Split(new char[] { '|', '|' }, StringSplitOptions.RemoveEmptyEntries);
                    }
                    else
                    {
                        imageList = new string[1] { imageString };
                    }
                }
                else
                {
                    imageList = new string[0];
                }

                imageItems = new Dictionary<string, string>();

                // An entry containing a backslash is kept as a path whatever its extension. Any
                // other entry needs a dot and a listed extension, so "notes.txt" or a plain word
                // is dropped. The same name twice in one row is kept once.
                foreach (string image in imageList)
                {
                    if (image.Contains(@"\"))
                    {
                        if (!imageItems.ContainsKey(image))
                            imageItems.Add(image, fieldName);
                    }
                    else if (image.Contains(".") && validFileTypes.Contains(image.ToLower().Substring(image.LastIndexOf("."))))
                    {
                        if (!imageItems.ContainsKey(image))
                            imageItems.Add(image, fieldName);
                    }
                }

                // A path already taken by an earlier row gets the first free suffix. The second
                // "a.png" becomes "a.png|1" and the third becomes "a.png|2", so no row's label is
                // lost. ValidateFromDictionary removes the suffix again.
                foreach (KeyValuePair<string, string> imageItem in imageItems)
                {
                    fieldName = imageItem.Value;
                    item = imageItem.Key;

                    if (!records.ContainsKey(item))
                    {
                        records.Add(item, fieldName);
                    }
                    else
                    {
                        string unique;
                        int iCount = 1;

                        do
                        {
                            unique = item + "|" + iCount.ToString();

                            iCount++;
                        } while (records.ContainsKey(unique));

                        records.Add(unique, fieldName);
                    }
                }
            }

            return records;
        }

        /// <summary>
        /// Builds one SELECT per answer-like table, each returning ID as nvarchar(50), qualifier,
        /// display name and HelpImage. With UnionTables false, each block ends in its own ORDER BY
        /// and the result is a batch of separate result sets, the form ValidateFromDatabase reads
        /// with NextResult. With UnionTables true, the blocks are joined by UNION and nothing is
        /// ordered. SkipGrillePattern leaves out the grille pattern block.
        /// </summary>
        public string GetAnswersSqlCommand(bool UnionTables, bool SkipGrillePattern)
        {

            StringBuilder sb = new StringBuilder();

            //Normal Answers
            sb.AppendLine("select  Distinct Cast(WindowQuestionsToAnswers.AnswerID as nvarchar(50)) as ID, (QuestionGroups.GroupName + N' - ' + Questions.DisplayName) as Qualifer, " +
                    @"CASE 
                     WHEN Answers.DisplayName IS NULL THEN Answers.BackendName
                     WHEN Answers.DisplayName = N' ' THEN Answers.BackendName
                     ELSE Answers.DisplayName
                    END AS DisplayName, Answers.HelpImage ");
            // The CASE above shows BackendName when DisplayName is NULL or a single space. SQL
            // Server ignores trailing spaces in = comparisons, so an empty DisplayName also falls
            // back.
            sb.AppendLine("From Answers ");
            sb.AppendLine("join WindowQuestionsToAnswers on WindowQuestionsToAnswers.AnswerID = Answers.AnswerID ");
            sb.AppendLine("join Questions on Questions.QuestionID = WindowQuestionsToAnswers.QuestionID ");
            sb.AppendLine("join QuestionGroups on QuestionGroups.GroupID = Questions.GroupID ");
            // Adds a filter on the @Answer parameter, so the command text can only run with that
            // parameter supplied. The dimension blocks use @Dimension in the same way.
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where Answers.Backendname <> @Answer");
            // ORDER BY is allowed only after the last SELECT of a UNION, so it is emitted only
            // when each block stands alone as its own statement.
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName ");
            }
            sb.AppendLine();

            // UNION, not UNION ALL, so identical rows from different blocks appear once in the
            // combined result.
            if (UnionTables)
                sb.AppendLine("union");

            //Dimensions
            sb.AppendLine("SELECT Distinct Cast(DimensionAnswers.AnswerID as nvarchar(50)), Dimensions.DisplayName as Qualifer, " +
                    @"CASE 
                     WHEN DimensionAnswers.DisplayName IS NULL THEN DimensionAnswers.BackendName
                     WHEN DimensionAnswers.DisplayName = N' ' THEN DimensionAnswers.BackendName
                     ELSE DimensionAnswers.DisplayName
                    END AS DisplayName, DimensionAnswers.HelpImage ");
            sb.AppendLine("FROM dbo.DimensionAnswers ");
            sb.AppendLine("join DimensionsToDimensionAnswers on DimensionsToDimensionAnswers.AnswerID = DimensionAnswers.AnswerID ");
            sb.AppendLine("join Dimensions on Dimensions.DimensionID =  DimensionsToDimensionAnswers.DimensionID ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where DimensionAnswers.Backendname <> @Dimension");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Grilles Answers
            sb.AppendLine("SELECT Distinct CAST(GrilleAppAnswer.AnswerID as nvarchar(50)), null as Qualifer, " +
                    @"CASE 
                     WHEN GrilleAppAnswer.DisplayName IS NULL THEN GrilleAppAnswer.BackendName
                     WHEN GrilleAppAnswer.DisplayName = N' ' THEN GrilleAppAnswer.BackendName
                     ELSE GrilleAppAnswer.DisplayName
                    END AS DisplayName, HelpImage  ");
            sb.AppendLine("FROM dbo.GrilleAppAnswer ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where GrilleAppAnswer.Backendname <> @Answer");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Grilles
            sb.AppendLine("SELECT Distinct Cast(GrilleApp.GAI as nvarchar(50)), null as Qualifer, " +
                    @"CASE 
                     WHEN GrilleApp.DisplayName IS NULL THEN Cast(GrilleApp.GAI AS nvarchar(50))
                     WHEN GrilleApp.DisplayName = N' ' THEN Cast(GrilleApp.GAI AS nvarchar(50))
                     ELSE GrilleApp.DisplayName
                    END AS DisplayName, GrilleApp.HelpImage  ");
            sb.AppendLine("FROM dbo.GrilleApp ");
            // The grille blocks filter on fixed ID values instead of @Answer, so they need no
            // parameter.
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("WHERE GrilleApp.GAI <> 1000");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            // When this block is skipped, the "union" that follows it is skipped too, so the chain
            // of blocks stays joined correctly.
            if (!SkipGrillePattern)
            {
                //Grille Patterns
                sb.AppendLine("SELECT Distinct Cast(GrillePattern.GPI as nvarchar(50)), null as Qualifer, " +
                    @"CASE 
                     WHEN GrillePattern.DisplayName IS NULL THEN Cast(GrillePattern.GPI AS nvarchar(50))
                     WHEN GrillePattern.DisplayName = N' ' THEN Cast(GrillePattern.GPI AS nvarchar(50))
                     ELSE GrillePattern.DisplayName
                    END AS DisplayName, GrillePattern.HelpImage  ");
                sb.AppendLine("FROM dbo.GrillePattern ");
                if (IgnoreUnansweredAnswers)
                    sb.AppendLine("WHERE GrillePattern.GPI <> 100");
                if (!UnionTables)
                {
                    sb.AppendLine("ORDER BY DisplayName  ");
                }
                sb.AppendLine();

                if (UnionTables)
                    sb.AppendLine("union");
            }

            //Layout Answers
            sb.AppendLine("SELECT Distinct Cast(LayoutAnswers.AnswerID as nvarchar(50)), LayoutQuestions.DisplayName as Qualifer, " +
                    @"CASE 
                     WHEN LayoutAnswers.DisplayName IS NULL THEN LayoutAnswers.BackendName
                     WHEN LayoutAnswers.DisplayName = N' ' THEN LayoutAnswers.BackendName
                     ELSE LayoutAnswers.DisplayName
                    END AS DisplayName, LayoutAnswers.HelpImage  ");
            sb.AppendLine("FROM dbo.LayoutAnswers ");
            sb.AppendLine("join LayoutQuestionsToAnswers on LayoutQuestionsToAnswers.AnswerID = LayoutAnswers.AnswerID  ");
            sb.AppendLine("join LayoutQuestions on LayoutQuestions.QuestionID = LayoutQuestionsToAnswers.QuestionID ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where LayoutAnswers.Backendname <> @Answer");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Mull Answers
            sb.AppendLine("SELECT Distinct Cast(MullAnswers.AnswerID as nvarchar(50)), MullQuestions.DisplayName as Qualifer,  " +
                    @"CASE 
                     WHEN MullAnswers.DisplayName IS NULL THEN MullAnswers.BackendName
                     WHEN MullAnswers.DisplayName = N' ' THEN MullAnswers.BackendName
                     ELSE MullAnswers.DisplayName
                    END AS DisplayName, MullAnswers.HelpImage  ");
            sb.AppendLine("FROM dbo.MullAnswers ");
            sb.AppendLine("join MullQuestionsToMullAnswers on MullQuestionsToMullAnswers.AnswerID = MullAnswers.AnswerID ");
            sb.AppendLine("join MullQuestions on MullQuestions.QuestionID = MullQuestionsToMullAnswers.QuestionID ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where MullAnswers.Backendname <> @Answer");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Mulls
            sb.AppendLine("SELECT Distinct Cast(Mulls.MullID as nvarchar(50)), null as Qualifer,  " +
                    @"CASE 
                     WHEN Mulls.DisplayName IS NULL THEN Mulls.BackendName
                     WHEN Mulls.DisplayName = N' ' THEN Mulls.BackendName
                     ELSE Mulls.DisplayName
                    END AS DisplayName, Mulls.HelpImage  ");
            sb.AppendLine("FROM dbo.Mulls ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where Mulls.Backendname <> @Answer");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Mull Values
            sb.AppendLine("SELECT Distinct Cast(MullValues.MullID as nvarchar(50)), null as Qualifer, " +
                    @"CASE 
                     WHEN MullValues.DisplayName IS NULL THEN MullValues.BackendName
                     WHEN MullValues.DisplayName = N' ' THEN MullValues.BackendName
                     ELSE MullValues.DisplayName
                    END AS DisplayName, MullValues.HelpImage  ");
            sb.AppendLine("FROM dbo.MullValues ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where MullValues.Backendname <> @Answer");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Room Answers
            sb.AppendLine("SELECT Distinct Cast(RoomAnswers.AnswerID as nvarchar(50)), RoomQuestions.DisplayName as Qualifer, " +
                    @"CASE 
                     WHEN RoomAnswers.DisplayName IS NULL THEN RoomAnswers.BackendName
                     WHEN RoomAnswers.DisplayName = N' ' THEN RoomAnswers.BackendName
                     ELSE RoomAnswers.DisplayName
                    END AS DisplayName, RoomAnswers.HelpImage  ");
            sb.AppendLine("FROM dbo.RoomAnswers ");
            sb.AppendLine("join RoomQuestionsToRoomAnswers on RoomQuestionsToRoomAnswers.AnswerID = RoomAnswers.AnswerID ");
            sb.AppendLine("join RoomQuestions on RoomQuestions.QuestionID = RoomQuestionsToRoomAnswers.QuestionID  ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where RoomAnswers.Backendname <> @Answer");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Window Dimension Answers
            sb.AppendLine("SELECT Distinct CAST(WindowDimensionAnswers.AnswerID as nvarchar(50)), WindowDimensions.DisplayName as Qualifer, " +
                    @"CASE 
                     WHEN WindowDimensionAnswers.DisplayName IS NULL THEN WindowDimensionAnswers.BackendName
                     WHEN WindowDimensionAnswers.DisplayName = N' ' THEN WindowDimensionAnswers.BackendName
                     ELSE WindowDimensionAnswers.DisplayName
                    END AS DisplayName, WindowDimensionAnswers.HelpImage  ");
            sb.AppendLine("FROM dbo.WindowDimensionAnswers ");
            sb.AppendLine("join WindowDimensionsToDimensionAnswers on WindowDimensionsToDimensionAnswers.AnswerID = WindowDimensionAnswers.AnswerID ");
            sb.AppendLine("join WindowDimensions on WindowDimensions.DimensionID = WindowDimensionsToDimensionAnswers.DimensionID ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where WindowDimensionAnswers.Backendname <> @Dimension");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Window Group Dimension Answers
            sb.AppendLine("SELECT Distinct CAST(WindowGroupDimensionAnswers.AnswerID as nvarchar(50)), WindowGroupDimensions.DisplayName as Qualifer, " +
                    @"CASE 
                     WHEN WindowGroupDimensionAnswers.DisplayName IS NULL THEN WindowGroupDimensionAnswers.BackendName
                     WHEN WindowGroupDimensionAnswers.DisplayName = N' ' THEN WindowGroupDimensionAnswers.BackendName
                     ELSE WindowGroupDimensionAnswers.DisplayName
                    END AS DisplayName, WindowGroupDimensionAnswers.HelpImage  ");
            sb.AppendLine("FROM dbo.WindowGroupDimensionAnswers ");
            sb.AppendLine("join WindowGroupDimensionsToDimensionAnswers on WindowGroupDimensionsToDimensionAnswers.AnswerID = WindowGroupDimensionAnswers.AnswerID ");
            sb.AppendLine("join WindowGroupDimensions on WindowGroupDimensions.DimensionID = WindowGroupDimensionsToDimensionAnswers.DimensionID ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where WindowGroupDimensionAnswers.Backendname <> @Dimension");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Wrapping Answers
            sb.AppendLine("SELECT Distinct CAST(WrappingAnswers.AnswerID as nvarchar(50)), (WrappingQuestionGroups.GroupName + N' - ' + WrappingQuestions.DisplayName), " +
                    @"CASE 
                     WHEN WrappingAnswers.DisplayName IS NULL THEN WrappingAnswers.BackendName
                     WHEN WrappingAnswers.DisplayName = N' ' THEN WrappingAnswers.BackendName
                     ELSE WrappingAnswers.DisplayName
                    END AS DisplayName, WrappingAnswers.HelpImage  ");
            sb.AppendLine("FROM dbo.WrappingAnswers ");
            sb.AppendLine("join WrapQuestionsToAnswers on WrapQuestionsToAnswers.AnswerID = WrappingAnswers.AnswerID ");
            sb.AppendLine("join WrappingQuestions on WrappingQuestions.QuestionID = WrapQuestionsToAnswers.QuestionID ");
            sb.AppendLine("join WrappingQuestionGroups on WrappingQuestionGroups.GroupID = WrappingQuestions.GroupID ");
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("where WrappingAnswers.Backendname <> @Answer");
            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY DisplayName  ");
            }
            sb.AppendLine();

            if (UnionTables)
                sb.AppendLine("union");

            //Custom Image Imports
            sb.AppendLine("select DISTINCT CAST(ra.[TargetQuestionID] as nvarchar(50)),  coalesce(Attr1, ga.DisplayName, gp.DisplayName, AnswerBackendName) as Qualifer, ra.[TargetPropertyName], coalesce(attr.AttrValue, ra.TargetPropertyValue) as HelpImage");
            // The RuleLookupTables/Attributes pair is inner-joined first (the ON for the outer
            // join comes after). The pair is then left-joined to RuleActions, so actions without a
            // lookup table still return a row. The image name is the attribute value when one
            // exists, otherwise the action's own property value.
            sb.AppendLine("from dbo.RuleActions ra");
            sb.AppendLine("left join [dbo].[RuleLookupTables] rlt");
            sb.AppendLine("inner join Attributes attr on attr.GroupID = rlt.GroupID");
            sb.AppendLine("on ra.RuleLookupTableID = rlt.ID");
            sb.AppendLine("left join SimpleRuleQuestions srq on srq.ID = ra.TargetQuestionID");
            sb.AppendLine("left join GrilleApp ga on ga.GAI = srq.GrilleAppID");
            sb.AppendLine("left join GrillePattern gp on ga.GAI = srq.GrillePatternID");
            sb.AppendLine("where TargetPropertyName = N'Image File Name'");
            // This last block adds neither an ORDER BY nor a trailing union, so the command always
            // ends on it whatever UnionTables is.
            if (IgnoreUnansweredAnswers)
                sb.AppendLine("AND coalesce(attr.AttrValue, ra.TargetPropertyValue) <> @Answer");

            // When IgnoreUnansweredAnswers is false, the text has no @Answer or @Dimension
            // reference and needs no parameters.
            return sb.ToString();
        }

        /// <summary>
        /// Returns glass-definition images and slab-definition images in the same four-column
        /// shape. Without UnionTables, the two SELECTs run as two result sets.
        /// </summary>
        public string GetEDSSqlCommand(bool UnionTables)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendLine("SELECT Distinct CAST(EntryDoorGlassDefinitions.ID as nvarchar(50)), null as Qualifer, EntryDoorGlassDefinitions.Name, EntryDoorGlassDefinitionToImage.ImageFileName as HelpImage");
            sb.AppendLine("FROM EntryDoorGlassDefinitionToImage");
            sb.AppendLine("INNER JOIN EntryDoorGlassDefinitions on EntryDoorGlassDefinitionToImage.GlassDefinitionID = EntryDoorGlassDefinitions.ID");

            if (UnionTables)
                sb.AppendLine("union");

            sb.AppendLine("Select Distinct CAST(EntryDoorSlabDefinitions.ID as nvarchar(50)), null as Qualifer, EntryDoorSlabDefinitions.Name, EntryDoorSlabDefinitions.ImageFileName as HelpImage");
            sb.AppendLine("from EntryDoorSlabDefinitions");

            return sb.ToString();
        }

        /// <summary>
        /// Builds a batch that lists files on disk that no database row refers to. It loads
        /// candidate relative names into a table variable, then left-joins them to the union of all
        /// image-reference queries and keeps rows with no match. Files already present in the
        /// visualization or drawing lists are never inserted, so they can never be reported.
        /// </summary>
        public string GetGeneralImagesSqlCommand(List<string> DirectoryImages, Dictionary<string, string> VisualizationImages, List<string> drawingImages)
        {
            var sql = new StringBuilder();

            // With both lists empty, every directory file becomes a candidate and the two lookups
            // are skipped.
            bool ignoreTables = VisualizationImages.Count + drawingImages.Count == 0;

            sql.AppendLine("Declare @tempTable table (ImageFile nvarchar(255))");

            foreach (string image in DirectoryImages)
            {
                // Removing the ImageDirectory prefix turns a full path into a relative one with a
                // leading backslash. For example, ImageDirectory "D:\img" and "D:\img\doors\a.png"
                // give "\doors\a.png".
                var imageName = ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementSafeQuotesAllowed(image.Replace(ImageDirectory, ""));

                // Names of 256 characters or more are left out, because the ImageFile column holds
                // at most 255.
                if ((ignoreTables || (!VisualizationImages.ContainsKey(imageName) && !drawingImages.Contains(imageName))) && imageName.Length < 256)
                {
                    sql.Append("Insert @tempTable values ('");
                    sql.Append(imageName);
                    sql.Append("')");
                    sql.AppendLine();
                }
            }

            sql.AppendLine();
            // The anti-join: ImageFile is matched against the fourth column of the union. That
            // column is named HelpImage because UNION takes column names from its first SELECT,
            // the Answers block.
            sql.AppendLine("Select ImageFile from @tempTable");
            sql.AppendLine("left join (");

            sql.Append(GetAnswersSqlCommand(true, false));

            sql.AppendLine("union");

            sql.Append(GetEDSSqlCommand(true));

            sql.AppendLine("union");

            sql.Append(GetInfoLinksSqlCommand(true));

            sql.AppendLine("union");

            sql.Append(GetProductTreeSqlCommand(true));

            sql.AppendLine("union");

            sql.Append(GetSeriesFamilyImageSqlCommand());

            sql.AppendLine("union");

            sql.Append(GetProductListSqlString(true));

            sql.AppendLine(") tbl");
            // Database values are usually stored without a leading backslash. The second
            // comparison lets "\doors\a.png" match a stored "doors\a.png".
            sql.AppendLine("on ImageFile = tbl.HelpImage or ImageFile = N'\\' + tbl.HelpImage");
            sql.AppendLine("where tbl.HelpImage is null");

            return sql.ToString();
        }

        /// <summary>
        /// Collects InfoLinkURL values from question, answer, dimension, tree, brand and
        /// product-list tables in the four-column shape, keeping only non-blank values. The results
        /// are combined with the image queries in GetGeneralImagesSqlCommand, so files used as info
        /// links are not reported as unreferenced.
        /// </summary>
        public string GetInfoLinksSqlCommand(bool UnionTables)
        {
            StringBuilder sb = new StringBuilder();

            //Window Dimension Answers
            sb.AppendLine("Select Distinct CAST(WindowDimensionAnswers.AnswerID as nvarchar(50)), WindowDimensions.DisplayName as Qualifer, WindowDimensionAnswers.DisplayName, WindowDimensionAnswers.InfoLinkURL ");
            sb.AppendLine("FROM dbo.WindowDimensionAnswers ");
            sb.AppendLine("join WindowDimensionsToDimensionAnswers on WindowDimensionsToDimensionAnswers.AnswerID = WindowDimensionAnswers.AnswerID");
            sb.AppendLine("join WindowDimensions on WindowDimensions.DimensionID = WindowDimensionsToDimensionAnswers.DimensionID");
            sb.AppendLine("Where WindowDimensionAnswers.InfoLinkURL is not null AND LEN(RTRIM(WindowDimensionAnswers.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Window Dimensions
            sb.AppendLine("Select Distinct CAST(WindowDimensions.DimensionID as nvarchar(50)), null as Qualifer, WindowDimensions.DisplayName, WindowDimensions.InfoLinkURL ");
            sb.AppendLine("From WindowDimensions");
            sb.AppendLine("Where WindowDimensions.InfoLinkURL is not null AND LEN(RTRIM(WindowDimensions.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Window Sets
            sb.AppendLine("Select distinct CAST(WindowSets.WindowSetID as nvarchar(50)), null as Qualifer, WindowSets.DISPNAME, WindowSets.InfoLinkURL as HelpImage");
            sb.AppendLine("From WindowSets");
            sb.AppendLine("Where WindowSets.InfoLinkURL is not null AND LEN(RTRIM(WindowSets.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Window Group Dimension Answers
            sb.AppendLine("Select Distinct CAST(WindowGroupDimensionAnswers.AnswerID as nvarchar(50)), WindowGroupDimensions.DisplayName as Qualifer, WindowGroupDimensionAnswers.DisplayName, WindowGroupDimensionAnswers.InfoLinkURL as HelpImage");
            sb.AppendLine("From WindowGroupDimensionAnswers");
            sb.AppendLine("join WindowGroupDimensionsToDimensionAnswers on WindowGroupDimensionsToDimensionAnswers.AnswerID = WindowGroupDimensionAnswers.AnswerID");
            sb.AppendLine("join WindowGroupDimensions on WindowGroupDimensions.DimensionID = WindowGroupDimensionsToDimensionAnswers.DimensionID");
            sb.AppendLine("Where WindowGroupDimensionAnswers.InfoLinkURL is not null AND LEN(RTRIM(WindowGroupDimensionAnswers.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Window Group Dimensions
            sb.AppendLine("Select Distinct CAST(WindowGroupDimensions.DimensionID as nvarchar(50)), WindowGroupDimensions.DisplayName as Qualifer, WindowGroupDimensions.DisplayName, WindowGroupDimensions.InfoLinkURL as HelpImage");
            sb.AppendLine("From WindowGroupDimensions");
            sb.AppendLine("Where WindowGroupDimensions.InfoLinkURL is not null AND LEN(RTRIM(WindowGroupDimensions.InfoLinkURL)) > 0");
            
            if (UnionTables)
                sb.AppendLine("union");

            //Window Question Answers
            sb.AppendLine("Select Distinct CAST(WindowQuestionsToAnswers.AnswerID as nvarchar(50)), (QuestionGroups.GroupName + N' - ' + Questions.DisplayName) as Qualifer, Answers.DisplayName, Answers.InfoLinkURL as HelpImage");
            sb.AppendLine("From Answers");
            sb.AppendLine("join WindowQuestionsToAnswers on WindowQuestionsToAnswers.AnswerID = Answers.AnswerID");
            sb.AppendLine("join Questions on Questions.QuestionID = WindowQuestionsToAnswers.QuestionID");
            sb.AppendLine("join QuestionGroups on QuestionGroups.GroupID = Questions.GroupID");
            sb.AppendLine("Where Answers.InfoLinkURL is not null AND LEN(RTRIM(Answers.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Window Questions
            sb.AppendLine("Select Distinct CAST(Questions.QuestionID as nvarchar(50)), null as Qualifer, Questions.DisplayName, Questions.InfoLinkURL as HelpImage");
            sb.AppendLine("From Questions");
            sb.AppendLine("join QuestionGroups on QuestionGroups.GroupID = Questions.GroupID");
            sb.AppendLine("Where Questions.InfoLinkURL is not null AND LEN(RTRIM(Questions.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Layout Questions
            sb.AppendLine("Select Distinct CAST(LayoutQuestions.QuestionID as nvarchar(50)), null as Qualifer, LayoutQuestions.DisplayName, LayoutQuestions.InfoLinkURL as HelpImage");
            sb.AppendLine("From LayoutQuestions");
            sb.AppendLine("Where LayoutQuestions.InfoLinkURL is not null AND LEN(RTRIM(LayoutQuestions.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Layout Answers
            sb.AppendLine("Select Distinct CAST(LayoutAnswers.AnswerID as nvarchar(50)), (LayoutQuestions.DisplayName) as Qualifer, LayoutAnswers.DisplayName, LayoutAnswers.InfoLinkURL as HelpImage");
            sb.AppendLine("From LayoutAnswers");
            sb.AppendLine("join LayoutQuestionsToAnswers on LayoutQuestionsToAnswers.AnswerID = LayoutAnswers.AnswerID ");
            sb.AppendLine("join LayoutQuestions on LayoutQuestions.QuestionID = LayoutQuestionsToAnswers.QuestionID");
            sb.AppendLine("Where LayoutAnswers.InfoLinkURL is not null AND LEN(RTRIM(LayoutAnswers.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Wrapping Answers
            sb.AppendLine("Select Distinct CAST(WrappingAnswers.AnswerID as nvarchar(50)), (WrappingQuestionGroups.GroupName + N' - ' + WrappingQuestions.DisplayName) as Qualifer, WrappingAnswers.DisplayName, WrappingAnswers.InfoLinkURL as HelpImage");
            sb.AppendLine("From WrappingAnswers");
            sb.AppendLine("join WrapQuestionsToAnswers on WrapQuestionsToAnswers.AnswerID = WrappingAnswers.AnswerID");
            sb.AppendLine("join WrappingQuestions on WrappingQuestions.QuestionID = WrapQuestionsToAnswers.QuestionID");
            sb.AppendLine("join WrappingQuestionGroups on WrappingQuestionGroups.GroupID = WrappingQuestions.GroupID");
            sb.AppendLine("Where WrappingAnswers.InfoLinkURL is not null AND LEN(RTRIM(WrappingAnswers.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Wrapping Questions
            sb.AppendLine("Select Distinct CAST(WrappingQuestions.QuestionID as nvarchar(50)), WrappingQuestionGroups.GroupName as Qualifer, WrappingQuestions.DisplayName, WrappingQuestions.InfoLinkURL as HelpImage");
            sb.AppendLine("From WrappingQuestions");
            sb.AppendLine("join WrappingQuestionGroups on WrappingQuestionGroups.GroupID = WrappingQuestions.GroupID");
            sb.AppendLine("Where WrappingQuestions.InfoLinkURL is not null AND LEN(RTRIM(WrappingQuestions.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Question Group
            sb.AppendLine("Select Distinct CAST(WrappingQuestionGroups.GroupID as nvarchar(50)), null as Qualifer, WrappingQuestionGroups.GroupName, WrappingQuestionGroups.InfoLinkURL as HelpImage");
            sb.AppendLine("From WrappingQuestionGroups");
            sb.AppendLine("Where WrappingQuestionGroups.InfoLinkURL is not null AND LEN(RTRIM(WrappingQuestionGroups.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Product Tree
            sb.AppendLine("Select CAST(tree.ID as nvarchar(50)), T2.NAME as Qualifer, tree.NAME, tree.InfoLinkURL as HelpImage");
            sb.AppendLine("From tree");
            sb.AppendLine("join tree T2 on T2.ID = tree.PARENT");
            sb.AppendLine("Where tree.InfoLinkURL is not null AND LEN(RTRIM(tree.InfoLinkURL)) > 0");
            sb.AppendLine("union");
            sb.AppendLine("select cast(tree.ID as nvarchar(50)), null as Qualifer, tree.NAME, tree.InfoLinkIconURL as HelpImage");
            sb.AppendLine("from tree");
            sb.AppendLine("where tree.PARENT = 0 and tree.InfoLinkURL is not null AND LEN(RTRIM(tree.InfoLinkURL)) > 0");
            sb.AppendLine("union");

            //Product Tree Child
            sb.AppendLine("Select cast(tree.ID as nvarchar(50)), T2.NAME as Qualifer, tree.NAME, tree.InfoLinkURL_Child as HelpImage");
            sb.AppendLine("From tree");
            sb.AppendLine("join tree T2 on T2.ID = tree.PARENT");
            sb.AppendLine("Where tree.InfoLinkURL_Child is not null AND LEN(RTRIM(tree.InfoLinkURL_Child)) > 0");
            sb.AppendLine("union");
            sb.AppendLine("select cast(tree.ID as nvarchar(50)), null as Qualifer, tree.NAME, tree.InfoLinkURL_Child as HelpImage");
            sb.AppendLine("from tree");
            sb.AppendLine("where tree.PARENT = 0 and tree.InfoLinkURL_Child is not null AND LEN(RTRIM(tree.InfoLinkURL_Child)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Brands
            sb.AppendLine("Select CAST(Brands.BrandID as nvarchar(50)), null as Qualifer, Brands.DisplayName, Brands.InfoLinkURL as HelpImage");
            sb.AppendLine("From Brands");
            sb.AppendLine("Where Brands.InfoLinkURL is not null AND LEN(RTRIM(Brands.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Dimension Answers
            sb.AppendLine("Select Distinct CAST(DimensionAnswers.AnswerID as nvarchar(50)), Dimensions.DisplayName as Qualifer, DimensionAnswers.DisplayName, DimensionAnswers.InfoLinkURL as HelpImage");
            sb.AppendLine("From DimensionAnswers");
            sb.AppendLine("join DimensionsToDimensionAnswers on DimensionsToDimensionAnswers.AnswerID = DimensionAnswers.AnswerID");
            sb.AppendLine("join Dimensions on Dimensions.DimensionID =  DimensionsToDimensionAnswers.DimensionID");
            sb.AppendLine("Where DimensionAnswers.InfoLinkURL is not null AND LEN(RTRIM(DimensionAnswers.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Dimension
            sb.AppendLine("Select CAST(Dimensions.DimensionID as nvarchar(50)), null as Qualifer, Dimensions.DisplayName, Dimensions.InfoLinkURL as HelpImage");
            sb.AppendLine("From Dimensions");
            sb.AppendLine("Where Dimensions.InfoLinkURL is not null AND LEN(RTRIM(Dimensions.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Group
            sb.AppendLine("Select CAST(QuestionGroups.GroupID as nvarchar(50)), null as Qualifer, QuestionGroups.GroupName, QuestionGroups.InfoLinkURL as HelpImage");
            sb.AppendLine("From QuestionGroups");
            sb.AppendLine("Where QuestionGroups.InfoLinkURL is not null AND LEN(RTRIM(QuestionGroups.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Custom Info Icon Imports
            sb.AppendLine("select DISTINCT CAST(ra.[TargetQuestionID] as nvarchar(50)), coalesce(Attr1, ga.DisplayName, gp.DisplayName, AnswerBackendName) as Qualifer, ra.[TargetPropertyName], coalesce(attr.AttrValue, ra.TargetPropertyValue) as HelpImage");
            sb.AppendLine("from dbo.RuleActions ra");
            sb.AppendLine("left join [dbo].[RuleLookupTables] rlt");
            sb.AppendLine("inner join Attributes attr on attr.GroupID = rlt.GroupID");
            sb.AppendLine("on ra.RuleLookupTableID = rlt.ID");
            sb.AppendLine("left join SimpleRuleQuestions srq on srq.ID = ra.TargetQuestionID");
            sb.AppendLine("left join GrilleApp ga on ga.GAI = srq.GrilleAppID");
            sb.AppendLine("left join GrillePattern gp on ga.GAI = srq.GrillePatternID");
            sb.AppendLine("where TargetPropertyName = N'Info Link Icon'");

            if (UnionTables)
                sb.AppendLine("union");

            //Product List Tile
            sb.AppendLine("SELECT CAST(ProductListTiles.ID AS NVARCHAR(50)), NULL AS Qualifier, ProductListTiles.BackendName, ProductListTiles.InfoLinkURL AS HelpImage ");
            sb.AppendLine("FROM dbo.ProductListTiles ");
            sb.AppendLine("Where ProductListTiles.InfoLinkURL is not null AND LEN(RTRIM(ProductListTiles.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Product List Answer
            sb.AppendLine("SELECT CAST(ProductListAnswers.AnswerID AS NVARCHAR(50)), NULL AS Qualifier, ProductListAnswers.BackendName, ProductListAnswers.InfoLinkURL AS HelpImage ");
            sb.AppendLine("FROM dbo.ProductListAnswers ");
            sb.AppendLine("Where ProductListAnswers.InfoLinkURL is not null AND LEN(RTRIM(ProductListAnswers.InfoLinkURL)) > 0");

            if (UnionTables)
                sb.AppendLine("union");

            //Product List Question
            sb.AppendLine("SELECT CAST(ProductListQuestions.QuestionID AS NVARCHAR(50)), NULL AS Qualifier, ProductListQuestions.BackendName, ProductListQuestions.InfoLinkURL AS HelpImage ");
            sb.AppendLine("FROM dbo.ProductListQuestions ");
            sb.AppendLine("Where ProductListQuestions.InfoLinkURL is not null AND LEN(RTRIM(ProductListQuestions.InfoLinkURL)) > 0");

            return sb.ToString();
        }

        /// <summary>
        /// Returns tree node images (children with their parent name, then roots) followed by the
        /// quick-code image locations, all in the four-column shape.
        /// </summary>
        public string GetProductTreeSqlCommand(bool UnionTables)
        {
            var sb = new StringBuilder();

            sb.AppendLine("Select Cast(tree.ID as nvarchar(50)), T2.NAME as Qualifer, tree.NAME, tree.ImageLocation as HelpImage");
            sb.AppendLine("From tree");
            sb.AppendLine("join tree T2 on T2.ID = tree.PARENT");

            sb.AppendLine("union");

            sb.AppendLine("select CAST(tree.ID as nvarchar(50)), null as Qualifer, tree.NAME, tree.ImageLocation as HelpImage");
            sb.AppendLine("from tree");
            sb.AppendLine("where tree.PARENT = 0");

            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY Name ");
            }

            if (UnionTables)
                sb.AppendLine("union");

            sb.AppendLine();

            // Both quick-code tables are always joined by UNION, whatever UnionTables is. Only the
            // outer separator and the ORDER BY depend on it.
            sb.AppendLine("SELECT cast(QuickCode.ID as nvarchar(50)), null as Qualifer, QuickCode.Code, QuickCode.ProductTreeImageLocation as HelpImage ");
            sb.AppendLine("FROM dbo.QuickCode ");

            sb.AppendLine("UNION ");

            sb.AppendLine("SELECT cast(FullyConfiguredQuickCodes.ID as nvarchar(50)), null as Qualifer,  FullyConfiguredQuickCodes.QuickCode AS Code, FullyConfiguredQuickCodes.ProductTreeImageLocation as HelpImage");
            sb.AppendLine("FROM dbo.FullyConfiguredQuickCodes ");

            if (!UnionTables)
            {
                sb.AppendLine("ORDER BY Code ");
            }

            return sb.ToString();
        }

        /// <summary>
        /// Template images, limited to rows with the fixed Type value used in the WHERE clause.
        /// </summary>
        public string GetSeriesFamilyImageSqlCommand()
        {
            var sb = new StringBuilder();

            sb.AppendLine("SELECT cast(ID as nvarchar(50)), null as Qualifer, DisplayName, ImageLocation as HelpImage ");
            sb.AppendLine("FROM Templates ");
            sb.AppendLine("WHERE Type = 7 ");

            return sb.ToString();
        }

        /// <summary>
        /// One distinct, non-NULL ImageName column. This is the single-column shape that
        /// GetDrawingImageList reads and that ValidateFromDatabase handles in its non-four-column
        /// branch.
        /// </summary>
        public string GetDrawingRuleImagesSqlCommand()
        {
            var sb = new StringBuilder();

            sb.AppendLine("SELECT DISTINCT ImageName FROM RuleActions_Drawing ");
            sb.AppendLine("WHERE ImageName IS NOT NULL ");

            return sb.ToString();
        }

        /// <summary>
        /// Five columns in the exact order GetVisualizationImageList reads by index. Changing the
        /// column order here changes the labels and image strings built there.
        /// </summary>
        public string GetVisualizationSqlCommand()
        {
            var sb = new StringBuilder();

            sb.AppendLine("Select DrawingParameterLookupTables.Name, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue");
            sb.AppendLine("from Attributes");
            sb.AppendLine("inner join DrawingParameterLookupTables on Attributes.GroupID = DrawingParameterLookupTables.GroupID");
            sb.AppendLine("order by DrawingParameterLookupTables.Name, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3");

            return sb.ToString();
        }

        /// <summary>
        /// Product list, tile and answer images. The third SELECT keeps the HelpImage column name,
        /// while the first two alias ImageLocation to it.
        /// </summary>
        public string GetProductListSqlString(bool unionTables)
        {
            var sb = new StringBuilder();

            sb.AppendLine("SELECT CAST(ProductLists.ID AS NVARCHAR(50)), NULL AS Qualifier, ProductLists.BackendName, ProductLists.ImageLocation AS HelpImage ");
            sb.AppendLine("FROM dbo.ProductLists ");

            if (unionTables)
                sb.AppendLine("UNION ");

            sb.AppendLine("SELECT CAST(ProductListTiles.ID AS NVARCHAR(50)), NULL AS Qualifier, ProductListTiles.BackendName, ProductListTiles.ImageLocation AS HelpImage ");
            sb.AppendLine("FROM dbo.ProductListTiles ");

            if (unionTables)
                sb.AppendLine("UNION ");

            sb.AppendLine("SELECT CAST(ProductListAnswers.AnswerID AS NVARCHAR(50)), NULL AS Qualifier, ProductListAnswers.BackendName, ProductListAnswers.HelpImage ");
            sb.AppendLine("FROM dbo.ProductListAnswers ");

            return sb.ToString();
        }

        /// <summary>
        /// Picks which part of ImageDirectory to scan, returns full file paths and notes the choice
        /// in message. Branches, in order: the whole tree for a vendor brand; only the current
        /// brand's subfolder when it exists; with a brand list, every subfolder except vendor
        /// folders plus top-level files; otherwise the whole tree.
        /// </summary>
        public List<string> GetDirectoryFiles(StringBuilder message)
        {
            List<string> files = new List<string>();

            Dictionary<string, string> pkVendorFolders = new Dictionary<string, string>();

            if (IsPKVendorBrand)
            {
                files.AddRange(Directory.GetFiles(ImageDirectory, "*", SearchOption.AllDirectories));
                message.AppendLine(string.Format("Using SOLNEVO vendor image directory: {0}.", ImageDirectory));
            }
            else if (CurrentBrand != null && Directory.Exists(ImageDirectory + @"\" + CurrentBrand.BackendName))
            {
                // The brand subfolder is used only when it already exists. Otherwise the checks
                // fall through to the brand-list or whole-directory branches.
                string brandImageDirectory = ImageDirectory + @"\" + CurrentBrand.BackendName;

                files.AddRange(Directory.GetFiles(brandImageDirectory, "*", SearchOption.AllDirectories));
                message.AppendLine(string.Format("Using brand subfolder in the image directory: {0}.", brandImageDirectory));
            }
            else if (Brands != null)
            {
                string brandDirectory = ImageDirectory;
                string pkVendorDirectory;

                // Vendor folder paths are built exactly as Directory.GetDirectories returns them
                // (ImageDirectory + "\" + name), because the exclusion below is an exact,
                // case-sensitive string match. The dictionary holds each folder once, even when
                // several brands share a vendor name.
                foreach (var brand in Brands)
                {
                    if (!string.IsNullOrEmpty(brand.PKVendorBackendName))
                    {
                        pkVendorDirectory = brandDirectory + @"\" + brand.PKVendorBackendName;

                        if (!pkVendorFolders.ContainsKey(pkVendorDirectory))
                        {
                            pkVendorFolders.Add(pkVendorDirectory, pkVendorDirectory);
                        }
                    }
                }

                // Only first-level subfolders are compared. A vendor-named folder deeper in the
                // tree is still scanned, as part of its parent.
                foreach (var folderName in Directory.GetDirectories(ImageDirectory))
                {
                    if (!pkVendorFolders.ContainsKey(folderName))
                    {
                        files.AddRange(Directory.GetFiles(folderName, "*", SearchOption.AllDirectories));
                    }
                }

                // Files directly in ImageDirectory are added separately, because only subfolders
                // were scanned above.
                files.AddRange(Directory.GetFiles(ImageDirectory, "*", SearchOption.TopDirectoryOnly));

                if (pkVendorFolders.Count == 0)
                {
                    message.AppendLine(string.Format("Using full image directory: {0}.", ImageDirectory));
                }
                else
                {
                    message.AppendLine(string.Format("Using full image directory except subfolders from SOLNEVO vendors: {0}.", ImageDirectory));
                }
            }
            else
            {
                files.AddRange(Directory.GetFiles(ImageDirectory, "*", SearchOption.AllDirectories));
                message.AppendLine(string.Format("Using full image directory: {0}.", ImageDirectory));
            }

            message.AppendLine();

            return files;
        }

        /// <summary>
        /// Reports true only when building a FileInfo for the joined path throws ArgumentException.
        /// The file is never opened or checked for existence here.
        /// </summary>
        private bool HasInvalidFileCharacters(string imagePath)
        {
            try
            {
                FileInfo testValid = new FileInfo(ImageDirectory + "\\" + imagePath);
                return false;
            }
            catch (ArgumentException)
            {
                return true;
            }
        }

        //This checks to see if the image path specified has the "base" directory listed as well
        //as part of it.  If that happens, it will strip out the extra directory, and return the
        //new image path
        private string StripDuplicateFolder(string ImagePath)
        {
            // Example: ImageDirectory "C:\Images" and path "Images\a.png". The second backslash
            // search finds index 6, the base folder "Images" matches the end of the directory, and
            // the result is "\a.png". Without such a match the path is returned with a leading
            // backslash added.
            int endIndex;
            string baseFolder, fixedImagePath;

            if (!ImagePath.StartsWith(@"\"))
            {
                fixedImagePath = "\\" + ImagePath;
            }
            else
            {
                fixedImagePath = ImagePath;
            }

            // The search starts at index 1, so a leading backslash does not end the base folder.
            // "\Images\a.png" finds index 7 and the base folder "\Images".
            endIndex = ImagePath.IndexOf("\\", 1);

            if (endIndex > 0)
            {
                baseFolder = ImagePath.Substring(0, endIndex);

                // The base folder is taken from the original path. When it had a leading
                // backslash, the comparison also requires that separator before the folder name at
                // the end of ImageDirectory.
                if (ImageDirectory.EndsWith(baseFolder))
                {
                    fixedImagePath = ImagePath.Substring(endIndex);
                }
            }

            return fixedImagePath;

        }

        //Determines if the file path specified is a valid image file
        private bool ConvertToImage(string filePath, out BitmapImage ReturnImage)
        {
            // Returns the decoded image through ReturnImage, or null with false when anything
            // fails.
            ReturnImage = null;
            bool isValidImage = true;

            try
            {
                ReturnImage = new BitmapImage();

                // The file is opened read-only with FileShare.ReadWrite, so files another process
                // has open for writing can still be checked.
                using (Stream fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    ReturnImage.BeginInit();
                    ReturnImage.StreamSource = fileStream;
                    ReturnImage.EndInit();
                }

                // Freeze makes the decoded bitmap immutable, so it can be read from threads other
                // than the one that created it.
                ReturnImage.Freeze();
            }
            catch
            {
                // Any exception from opening or decoding counts as "not a valid image".
                // ValidateSingleImage then adds one failure and skips the resolution and DPI
                // checks.
                isValidImage = false;
                ReturnImage = null;
            }

            return isValidImage;
        }
    }
}
