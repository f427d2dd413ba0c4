/*
 * Moves translation text between the server's translation tables and a Unicode CSV file, in the
 * one direction chosen when the form is built. The constructor fills one list with the given
 * cultures and another with only the tables the server reports as needing export. The button
 * handler checks that exactly one language and at least one table are checked, asks for a file,
 * disables the controls and hands the file dialog and the UI thread's cultures to a
 * BackgroundWorker. The worker's DoWork runs either RunImport or RunExport, and both report
 * percentages to the progress bar. Import reads the CSV through the Jet text driver, checks its
 * header and table names, saves the rows of each table and then deletes empty rows. Export writes
 * a header line and then one line per translated column per fetched row, and the key and
 * translation column lists are kept in shared fields that are reloaded for each table before its
 * rows are handled.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
    public class FormTranslationsImportExport : Form
    {
        /// <summary>
        /// Created in the constructor rather than by the designer; it ties the form's Help button
        /// to one topic of the compiled help file named below.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        /// <summary>
        /// Name of the column in each fetched export table that holds the locale id of the row;
        /// CleanTableValues compares it with the exported culture.
        /// </summary>
        private const string LCID_COLUMN = "LCID";
        private const string TRANSLATION_TABLE = "TranslationEdit";
        private const string TRANSLATION_SUFFIX = "Translations";
        /// <summary>
        /// Removed from the name of a fetched column to give the FIELD value of an exported line,
        /// so a column named "DefaultName" is written as "Name".
        /// </summary>
        private const string DEFAULT_PREFIX = "Default";

        /// <summary>
        /// Key columns of the table being processed. GetDataTableFromSQL and SaveToDatabase reload
        /// it for every table, and RunExport reads it only after GetDataTableFromSQL, so it
        /// describes the current table.
        /// </summary>
        private List<string> m_lKeyColumn;
        /// <summary>
        /// Set by SaveToDatabase to the upper-case English culture name plus " VALUE", the same
        /// form RunExport uses for the language column header.
        /// </summary>
        private string m_sLanguageImport;
        /// <summary>
        /// Translation columns of the current table, reloaded together with m_lKeyColumn and passed
        /// to the server calls that fetch, save and delete rows.
        /// </summary>
        private List<string> m_lTranslationColumns;

        /// <summary>
        /// False unless the constructor received true; it chooses between Import and Export on
        /// click and between RunImport and RunExport on the worker.
        /// </summary>
        private bool m_bIsImport;
        /// <summary>
        /// Set by ValidateTableFormating when a language column of the file matches no checked
        /// language; RunImport then stops without a second message, because one has already been
        /// shown.
        /// </summary>
        private bool m_bLanguageNotFound;
        /// <summary>
        /// Set when the user declines the prompt about extra tables in the file, so RunImport does
        /// not follow that answer with its own error message.
        /// </summary>
        private bool m_bAlreadyWarned;

        /// <summary>
        /// Gives access to RemoteDataAccessSQL for every server call; it must be assigned before
        /// CheckNeedExport runs in the constructor.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Cleared on each click and set by Export when the user declines to overwrite the chosen
        /// file or the file cannot be deleted.
        /// </summary>
        private bool bCancelExport;

        #region Auto-Generated Code

        private System.ComponentModel.IContainer components;
        private Button btnImportExport;
        private Button btnClose;
        private GroupBox gbxTables;


        /// <summary>
        /// The table list; its checked TranslationTables items drive validation, fetching and
        /// saving in both directions.
        /// </summary>
        private ctlCheckedListBox chklstTables;
        private CheckedListBox checkedListBox2;
        private GroupBox gbxLanguages;
        /// <summary>
        /// The language list; its checked CultureInfo items give the language column of the file
        /// and the culture passed to the server.
        /// </summary>
        private ctlCheckedListBox chklstLanguages;
        private CheckedListBox checkedListBox1;
        private SplitContainer scSplit;
        /// <summary>
        /// Driven by bwImportExport_ProgressChanged and reset to zero when a run completes.
        /// </summary>
        private ProgressBar pbImportExport;
        /// <summary>
        /// Runs RunImport or RunExport off the UI thread; progress reporting is turned on in
        /// InitializeComponent.
        /// </summary>
        private BackgroundWorker bwImportExport;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components is disposed only on an explicit Dispose, not from the finalizer path.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormTranslationsImportExport));
            this.btnImportExport = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.gbxTables = new System.Windows.Forms.GroupBox();
            this.checkedListBox2 = new System.Windows.Forms.CheckedListBox();
            this.gbxLanguages = new System.Windows.Forms.GroupBox();
            this.checkedListBox1 = new System.Windows.Forms.CheckedListBox();
            this.scSplit = new System.Windows.Forms.SplitContainer();
            this.pbImportExport = new System.Windows.Forms.ProgressBar();
            this.bwImportExport = new System.ComponentModel.BackgroundWorker();
            this.chklstTables = new ZALDETIA.AdministrativeUI.ctlCheckedListBox();
            this.chklstLanguages = new ZALDETIA.AdministrativeUI.ctlCheckedListBox();
            this.gbxTables.SuspendLayout();
            this.gbxLanguages.SuspendLayout();
            this.scSplit.Panel1.SuspendLayout();
            this.scSplit.Panel2.SuspendLayout();
            this.scSplit.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnImportExport
            // 
            resources.ApplyResources(this.btnImportExport, "btnImportExport");
            this.btnImportExport.Name = "btnImportExport";
            this.btnImportExport.UseVisualStyleBackColor = true;
            this.btnImportExport.Click += new System.EventHandler(this.btnImportExport_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // gbxTables
            // 
            this.gbxTables.Controls.Add(this.chklstTables);
            this.gbxTables.Controls.Add(this.checkedListBox2);
            resources.ApplyResources(this.gbxTables, "gbxTables");
            this.gbxTables.Name = "gbxTables";
            this.gbxTables.TabStop = false;
            // 
            // checkedListBox2
            // 
            resources.ApplyResources(this.checkedListBox2, "checkedListBox2");
            this.checkedListBox2.FormattingEnabled = true;
            this.checkedListBox2.Name = "checkedListBox2";
            // 
            // gbxLanguages
            // 
            this.gbxLanguages.Controls.Add(this.chklstLanguages);
            this.gbxLanguages.Controls.Add(this.checkedListBox1);
            resources.ApplyResources(this.gbxLanguages, "gbxLanguages");
            this.gbxLanguages.Name = "gbxLanguages";
            this.gbxLanguages.TabStop = false;
            // 
            // checkedListBox1
            // 
            resources.ApplyResources(this.checkedListBox1, "checkedListBox1");
            this.checkedListBox1.FormattingEnabled = true;
            this.checkedListBox1.Name = "checkedListBox1";
            // 
            // scSplit
            // 
            resources.ApplyResources(this.scSplit, "scSplit");
            this.scSplit.Name = "scSplit";
            // 
            // scSplit.Panel1
            // 
            this.scSplit.Panel1.Controls.Add(this.gbxTables);
            // 
            // scSplit.Panel2
            // 
            this.scSplit.Panel2.Controls.Add(this.gbxLanguages);
            // 
            // pbImportExport
            // 
            resources.ApplyResources(this.pbImportExport, "pbImportExport");
            this.pbImportExport.Name = "pbImportExport";
            this.pbImportExport.Step = 1;
            // 
            // bwImportExport
            // 
            this.bwImportExport.WorkerReportsProgress = true;
            this.bwImportExport.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bwImportExport_DoWork);
            this.bwImportExport.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bwImportExport_RunWorkerCompleted);
            this.bwImportExport.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bwImportExport_ProgressChanged);
            // 
            // chklstTables
            // 
            resources.ApplyResources(this.chklstTables, "chklstTables");
            this.chklstTables.Name = "chklstTables";
            // 
            // chklstLanguages
            // 
            resources.ApplyResources(this.chklstLanguages, "chklstLanguages");
            this.chklstLanguages.Name = "chklstLanguages";
            // 
            // FormTranslationsImportExport
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.pbImportExport);
            this.Controls.Add(this.scSplit);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnImportExport);
            this.Name = "FormTranslationsImportExport";
            this.gbxTables.ResumeLayout(false);
            this.gbxLanguages.ResumeLayout(false);
            this.scSplit.Panel1.ResumeLayout(false);
            this.scSplit.Panel2.ResumeLayout(false);
            this.scSplit.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        #endregion

        /// <summary>
        /// Builds the dialog for import or export, fills the language list with every given culture
        /// and the table list with those tables the server marks as needing export.
        /// </summary>
        public FormTranslationsImportExport(List<TranslationTables> translationTables, List<CultureInfo> cultureList, bool isImport, Icon icon, clsApplicationObject appObject)
        {
            // Must run first, because everything below sets text, items and help on controls that
            // InitializeComponent creates.
            this.InitializeComponent();

            hpHelpProvider = new System.Windows.Forms.HelpProvider();

            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // For export the designer resource texts stay in place and m_bIsImport keeps its
            // default of false.
            if (isImport)
            {
                m_bIsImport = isImport;
                this.Text = AdministrativeUIresources.Strings.ImportLanguageTables;
                this.gbxTables.Text = AdministrativeUIresources.Strings.TablesToImport;
                this.gbxLanguages.Text = AdministrativeUIresources.Strings.LanguagesToImport;
                this.btnImportExport.Text = AdministrativeUIresources.Strings.Import;
            }

            this.Icon = icon;
            // Assigned before the table loop, because CheckNeedExport calls the server through
            // this object.
            m_oAppObject = appObject;

            foreach (CultureInfo culture in cultureList)
            {
                this.chklstLanguages.CheckedListBox.Items.Add(culture);
            }
            // Each table costs one server query; a failing query shows an error and leaves that
            // table out of the list.
            foreach (TranslationTables table in translationTables)
            {
                if (CheckNeedExport(table))
                    this.chklstTables.CheckedListBox.Items.Add(table);
            }

            // Hides the control's own check box for the language list and limits selection to one
            // item; checking is separate from selection, so Import and Export still count the
            // checked languages.
            chklstLanguages.CheckBox.Visible = false;
            chklstLanguages.CheckedListBox.SelectionMode = SelectionMode.One;
        }

        #region Import Functions

        /// <summary>
        /// Runs on the worker thread: reads the file, validates its header and table names, then
        /// saves the rows of each checked table for the checked language while passing a running
        /// row count through SaveToDatabase.
        /// </summary>
        private void RunImport(OpenFileDialog openFileDialog)
        {
            // On a read failure a message has been shown and the returned table is empty, with no
            // columns.
            DataTable import = GetDataTableFromCSV(openFileDialog);

            // validate this import
            if (!ValidateTableFormating(import))
            {
                ZALDETIABox.Show(AdministrativeUIresources.Strings.ImportedFileIsNotFormattedProperly,
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Warning);

                return;
            }

            // If language did not exist, stop the import.
            if (m_bLanguageNotFound)
            {
                // ValidateTableFormating returns true in this case after showing its own message,
                // so the run ends here silently.
                return;
            }

            // sort table
            DataView dv = import.DefaultView;
            // The sorted view is copied back with ToTable, so the rows of each table are saved in
            // ID order.
            dv.Sort = "ID, TABLE";
            import = dv.ToTable();

            // validate that the table includes the tables we want to import
            if (!ValidateTablesToImport(import))
            {
                // When the user has just declined the extra-tables prompt, a second message would
                // only repeat that decision.
                if (!m_bAlreadyWarned)
                {
                    ZALDETIABox.Show(AdministrativeUIresources.Strings.ImportedFileDoesNotContainTablesSelectedForImport,
                        AdministrativeUIresources.Strings.TranslationsImport,
                        MessageBoxButtons.OK,
                        SystemIcons.Error);
                }
                return;
            }

            // loop through each table & language to import

            double dRowsCount = import.Rows.Count + 1;
            // The divisor is one more than the row count, so with 9 rows the divisor is 10 and the
            // last report after all rows is 90, never 100.
            double dRowsCompleted = 0;

            // Rows are filtered per checked table by the TABLE column, and each checked language
            // (exactly one, as Import enforces) saves the same rows.
            foreach (TranslationTables table in chklstTables.CheckedListBox.CheckedItems)
            {
                // get only those rows necessary for import
                DataRow[] rowsForImport = import.Select("TABLE = '" + table.ToString() + "'");

                foreach (CultureInfo language in chklstLanguages.CheckedListBox.CheckedItems)
                {
                    dRowsCompleted = SaveToDatabase(rowsForImport, table, language, dRowsCount, dRowsCompleted);
                }
            }
        }

        /// <summary>
        /// Uses the Jet OLE DB text driver, which treats the folder as the database and the file
        /// name as the table in the SELECT.
        /// </summary>
        private DataTable GetDataTableFromCSV(OpenFileDialog openFileDialog)
        {
            DataTable returnTable = new DataTable();

            // Get name of the file selected for import
            string sFilename = openFileDialog.FileName.Replace(Path.GetDirectoryName(openFileDialog.FileName), "");
            // Removing the folder from "C:\Data\t.csv" leaves "\t.csv", and trimming the backslash
            // gives "t.csv", the name used as the table in the query.
            sFilename = sFilename.TrimStart('\\');

            // Attempt to open the file
            try
            {
                // Create provider & connection strings and pull information from the selected file
                string sConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"" + Path.GetDirectoryName(openFileDialog.FileName) +
                                           "\"; Extended Properties='text;HDR=Yes;FMT=Delimited;CharacterSet=Unicode';";
                // HDR=Yes makes the first line the column names, and CharacterSet=Unicode matches
                // the Unicode encoding RunExport writes with.
                System.Data.OleDb.OleDbConnection oConnection = new OleDbConnection(sConnectionString);
                OleDbDataAdapter oDataAdapter = new OleDbDataAdapter("SELECT * FROM [" + sFilename + "]", oConnection);
                DataSet oDataSet = new DataSet();

                // Open the file and send it to a data set, then move it to a data table for ease of use
                oConnection.Open();
                // Fill creates the table under the given name in the new DataSet, so Tables[0] is
                // that table.
                oDataAdapter.Fill(oDataSet, "ImportTables");
                returnTable = oDataSet.Tables[0];
            }
            catch
            {
                // Any failure to open or read the file ends here, and the caller gets the empty
                // table created above.
                ZALDETIABox.Show(AdministrativeUIresources.Strings.ExceptionWasFoundInRetrievalOfFile,
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Error);
            }

            return returnTable;
        }

        /// <summary>
        /// This function validates the header format of the import table
        /// Structure should pass through if import was originally export
        /// </summary>
        /// <param name="import">Table that has been read in via csv</param>
        /// <returns>True if in proper format, false if not</returns>
        private bool ValidateTableFormating(DataTable import)
        {
            // Starts true and is only cleared by a failed check; columns that pass leave it
            // unchanged.
            bool bFormatPass = true;

            string sLanguage = "";
            List<string> sKeyColumn;

            try
            {
                foreach (object item in chklstTables.CheckedListBox.CheckedItems)
                {
                    // The header is checked against the key count of each checked table in turn,
                    // so mixing a table with one key and one with two fails: with header TABLE,
                    // ID, ID2, FIELD..., the one-key table expects FIELD at column 2 but finds
                    // ID2.
                    sKeyColumn = Translator.GetKeyColumnForTranslationTable((TranslationTables)item);

                    for (int i = 0; i < import.Columns.Count; i++)
                    {
                        // For a table with two keys the accepted header is TABLE, ID, ID2, FIELD,
                        // PK VALUE, then language columns such as GERMAN (GERMANY) VALUE.
                        if (i == 0)
                        {
                            if (import.Columns[i].ToString() != "TABLE")
                            {
                                bFormatPass = false;
                                break;
                            }
                        }
                        else if (i <= sKeyColumn.Count)
                        {
                            // Any name containing ID passes, so both ID and ID2 are accepted for
                            // the key columns.
                            if (import.Columns[i].ToString().IndexOf("ID") < 0)
                            {
                                bFormatPass = false;
                                break;
                            }
                        }
                        else if (i == sKeyColumn.Count + 1)
                        {
                            if (import.Columns[i].ToString() != "FIELD")
                            {
                                bFormatPass = false;
                                break;
                            }
                        }
                        else if (i == sKeyColumn.Count + 2)
                        {
                            // Handled before the general VALUE branch below, so PK VALUE is never
                            // taken for a language column.
                            if (import.Columns[i].ToString() != "PK VALUE")
                            {
                                bFormatPass = false;
                                break;
                            }
                        }
                        else if (import.Columns[i].ToString().Contains("VALUE"))
                        {
                            // GERMAN (GERMANY) VALUE becomes GERMAN (GERMANY) and is compared with
                            // the checked culture's EnglishName, German (Germany), ignoring case.
                            sLanguage = import.Columns[i].ToString().Replace(" VALUE", "");
                            m_bLanguageNotFound = true;

                            // go through selected language values
                            foreach (object item2 in chklstLanguages.CheckedListBox.CheckedItems)
                            {
                                if (((CultureInfo)item2).EnglishName.Equals(sLanguage,
                                        StringComparison.OrdinalIgnoreCase))
                                {
                                    m_bLanguageNotFound = false;
                                }
                            }

                            if (m_bLanguageNotFound)
                            {
                                ZALDETIABox.Show(AdministrativeUIresources.Strings.SelectedLanguagesWereNotFoundInImportFile,
                                    AdministrativeUIresources.Strings.TranslationsImport,
                                    MessageBoxButtons.OK,
                                    SystemIcons.Error);

                                // Returning true with m_bLanguageNotFound set lets RunImport stop
                                // without also showing the format message.
                                return true;
                            }
                        }
                        else
                        {
                            // No break here, so the remaining columns are still checked, but the
                            // result stays false.
                            bFormatPass = false;
                        }
                    }
                }
            }
            catch
            {
                // A failure while reading the lists, such as a failed cast of a checked item,
                // counts as a bad format.
                return false;
            }

            return bFormatPass;
        }

        /// <summary>
        /// Checks to make sure all the tables being imported are included for selected languages, language
        /// specific ids
        /// </summary>
        /// <param name="import"> DataTable of the csv imported file </param>
        /// <returns>True if every selected table is present in the imported file</returns>
        private bool ValidateTablesToImport(DataTable import)
        {
            bool blValid;

            // Distinct values of the TABLE column, one row per table named in the file.
            DataTable unique = import.DefaultView.ToTable(true, "TABLE");

            // With A, B and C in the file and only A and B checked, the user is asked whether to
            // go on; Yes leads to the presence check below.
            if (unique.Rows.Count > chklstTables.CheckedListBox.CheckedItems.Count)
            {
                if (ZALDETIABox.Show(AdministrativeUIresources.Strings.WARNING,
                        AdministrativeUIresources.Strings.ImportTranslationWarning,
                        MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    blValid = true;
                }
                else
                {
                    blValid = false;
                    // Recorded so RunImport does not show its own error after this refusal.
                    m_bAlreadyWarned = true;
                }
            }
            else if (unique.Rows.Count == chklstTables.CheckedListBox.CheckedItems.Count)
            {
                blValid = true;
            }
            else
            {
                // Fewer distinct tables than checked tables means at least one checked table
                // cannot be in the file.
                blValid = false;
            }

            // if blValid is still true, we want to make sure that all tables selected are represented in the 
            // imported csv file
            if (blValid)
            {
                // Each checked table must match one distinct TABLE value by its ToString name; the
                // first missing table ends the loop with false.
                foreach (TranslationTables table in chklstTables.CheckedListBox.CheckedItems)
                {
                    blValid = false;
                    foreach (DataRow row in unique.Rows)
                    {
                        if (table.ToString() == row[0].ToString())
                        {
                            blValid = true;
                            break;
                        }
                    }
                    if (!blValid)
                    {
                        break;
                    }
                }
            }

            return blValid;
        }

        /// <summary>
        /// Saves each given row for one table and culture, reports progress after every row, then
        /// asks the server to delete empty rows; it returns the updated running count.
        /// </summary>
        private double SaveToDatabase(DataRow[] rowsForImport, TranslationTables currentTable, CultureInfo culture,
            double dRowsCount, double dRowsCompleted)
        {
            // Save each row of this table and language on the server
            try
            {
                // Reloads the shared column lists for this table before any row is saved.
                m_lKeyColumn = Translator.GetKeyColumnForTranslationTable(currentTable);
                m_lTranslationColumns = Translator.GetTranslationColumnsForTable(currentTable);
                m_sLanguageImport = culture.EnglishName.ToUpper() + " VALUE";

                // save the rows for import
                for (int iRowsForImport = 0; iRowsForImport <= rowsForImport.Length - 1; iRowsForImport++)
                {
                    m_oAppObject.RemoteDataAccessSQL.SaveRowToDatabase(currentTable.ToString(),
                                                                        m_lKeyColumn,
                                                                        m_lTranslationColumns,
                                                                        rowsForImport[iRowsForImport],
                                                                        culture);

                    dRowsCompleted++;
                    // With a divisor of 11 and 5 rows done, 100 × 5 / 11 ≈ 45.45 is rounded by
                    // Convert.ToInt32 to 45.
                    bwImportExport.ReportProgress(Convert.ToInt32(100 * (dRowsCompleted / dRowsCount)));
                }

                // delete any empty rows we may have imported
                m_oAppObject.RemoteDataAccessSQL.DeleteEmptyRows(currentTable.ToString(),
                                                                    m_lTranslationColumns);
            }
            catch (Exception ex)
            {
                // The message names the error, table and culture; the rows saved before the
                // failure are not undone here.
                ZALDETIABox.Show(string.Format(AdministrativeUIresources.Strings.ThereWasAnErrorSavingToTheDatabaseIn,
                        Environment.NewLine, ex.Message, currentTable, culture),
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Error);
            }

            // Returned even after a failure, so the caller's progress keeps counting from the rows
            // done so far.
            return dRowsCompleted;
        }

        #endregion

        #region Export Functions

        /// <summary>
        /// Runs on the worker thread: writes one header line, then for each checked language and
        /// table fetches the rows, blanks rows of other languages and writes one CSV line per
        /// translated column per row.
        /// </summary>
        private void RunExport(SaveFileDialog saveFileDialog)
        {
            // Opened in append mode; Export has already deleted an existing file the user agreed
            // to overwrite, so the lines go into a new file.
            StreamWriter writer = new StreamWriter(new FileInfo(saveFileDialog.FileName).FullName, true,
                                                    Encoding.Unicode);

            int iTotalColumns;

            StringBuilder fileBuilder = new StringBuilder();
            StringBuilder rowBuilder = new StringBuilder();

            // SET BASE COLUMNS
            fileBuilder.Append("\"TABLE\",\"ID\",");
            // The header takes its key count from the first checked table only; with three keys it
            // reads "TABLE","ID","ID2","ID3","FIELD","PK VALUE", followed by the language column.
            int iKeyCount = Translator.GetKeyColumnForTranslationTable((TranslationTables)chklstTables.CheckedListBox.CheckedItems[0]).Count;
            for (int iKey = 2; iKey <= iKeyCount; iKey++)
            {
                fileBuilder.Append("\"ID").Append(iKey).Append("\",");
            }
            fileBuilder.Append("\"FIELD\",\"PK VALUE\",");

            // LANGUAGE COLUMNS
            foreach (CultureInfo language in chklstLanguages.CheckedListBox.CheckedItems)
            {
                // rowBuilder first collects the language column names for the header and is
                // replaced for each data line below.
                if (rowBuilder.Length > 0)
                {
                    rowBuilder.Append(",");
                }
                rowBuilder.Append("\"").Append(language.EnglishName.ToUpper()).Append(" VALUE\"");
            }

            // Append the language columns and write the header line
            fileBuilder.Append(rowBuilder);
            // The header is written before any data, so the file matches what
            // ValidateTableFormating expects on import.
            writer.WriteLine(fileBuilder);

            // Variables for tracking progress of export
            double dCheckedTables = chklstTables.CheckedListBox.CheckedItems.Count;
            double dProcessedTables = 0;
            foreach (CultureInfo language in chklstLanguages.CheckedListBox.CheckedItems)
            {
                foreach (object itemTables in chklstTables.CheckedListBox.CheckedItems)
                {
                    TranslationTables table = (TranslationTables)itemTables;

                    // GetDataTableFromSQL also reloads m_lKeyColumn, which the key loop below
                    // reads for this table.
                    DataTable exportTable = GetDataTableFromSQL(table, language);
                    exportTable = CleanTableValues(exportTable, language);

                    if (exportTable == null)
                        break;

                    // The first iTotalColumns columns hold default values and the next
                    // iTotalColumns hold translations; for an empty table with no columns, (0 - 2)
                    // / 2 is -1 and no lines are written.
                    iTotalColumns = (exportTable.Columns.Count - 2)/2;
                    // One line is written per row per translated column, so 4 rows with 2 columns
                    // give 8 lines.
                    double dTotalRows = (exportTable.Rows.Count*iTotalColumns);
                    double dRowsCompleted = 0;

                    for (int iTranslateColumns = 0; iTranslateColumns <= iTotalColumns - 1; iTranslateColumns++)
                    {
                        string sTranslations = exportTable.Columns[iTranslateColumns].ToString();

                        // The default column's name, minus the prefix, becomes the FIELD value of
                        // every line for that column.
                        if (sTranslations.Contains(DEFAULT_PREFIX))
                        {
                            sTranslations = sTranslations.Replace(DEFAULT_PREFIX, "");
                        }
                        // Add as many rows as there are rows in the requested table to be exported
                        foreach (DataRow row in exportTable.Rows)
                        {
                            rowBuilder = new StringBuilder();
                            // Each line is: table name, key values, FIELD, default value,
                            // translated value, all quoted.
                            rowBuilder.Append("\"").Append(table).Append("\"").Append(",");

                            // Table includes x amount of primary keys
                            for (int iPrimaryKeys = m_lKeyColumn.Count - 1; iPrimaryKeys >= 0; iPrimaryKeys--)
                            {
                                // Guid keys are written upper-case inside braces; other key values
                                // are written upper-case without braces.
                                if (exportTable.Columns[exportTable.Columns.Count - 1 - iPrimaryKeys].DataType.ToString() == "System.Guid")
                                {
                                    rowBuilder.Append("\"").Append("{")
                                        .Append(row[exportTable.Columns.Count - 1 - iPrimaryKeys].ToString().ToUpper())
                                        .Append("}").Append("\"").Append(",");
                                }
                                else
                                {
                                    rowBuilder.Append("\"").Append(row[exportTable.Columns.Count - 1 - iPrimaryKeys].ToString().ToUpper()).Append("\"").Append(",");
                                }
                            }
                            // The value written under PK VALUE is the default value taken from
                            // column iTranslateColumns.
                            rowBuilder.Append("\"").Append(sTranslations).Append("\"").Append(",").Append("\"");

                            // A quote inside a value is doubled, so a"b is written as a""b;
                            // backslashes are doubled only when the value also contains a quote.
                            rowBuilder.Append(row[iTranslateColumns].ToString().Contains("\"")
                                ? row[iTranslateColumns].ToString().Replace("\\", "\\\\").Replace("\"", "\"\"") + "\""
                                : row[iTranslateColumns] + "\"");

                            // The translation sits iTotalColumns to the right of its default
                            // column, so with two columns, default column 0 pairs with translation
                            // column 2.
                            rowBuilder.Append(row[iTranslateColumns + iTotalColumns].ToString().Contains("\"")
                                ? ",\"" + row[iTranslateColumns + iTotalColumns].ToString().Replace("\\", "\\\\").Replace("\"", "\"\"") + "\""
                                : ",\"" + row[iTranslateColumns + iTotalColumns] + "\"");

                            writer.WriteLine(rowBuilder);

                            // With 2 tables and 8 lines in the first, after 4 lines this gives 100
                            // × (4/8 + 0) / 2 = 25, and halfway through the second table 100 ×
                            // (0.5 + 1) / 2 = 75.
                            bwImportExport.ReportProgress(
                                Convert.ToInt32(100*((dRowsCompleted += 1)/dTotalRows + dProcessedTables)/dCheckedTables));
                        }
                    }
                    dProcessedTables++;
                }
            }
            // Closing flushes the buffered lines to the file.
            writer.Close();
        }

        /// <summary>
        /// Asks the server whether a table has anything to export; a failing call shows a network
        /// error and yields false, which keeps the table out of the list.
        /// </summary>
        private bool CheckNeedExport(TranslationTables tables)
        {
            bool blNeedExport = false;

            try
            {
                blNeedExport = m_oAppObject.RemoteDataAccessSQL.IsTableNeedExport(tables.ToString());
            }
            catch
            {
                ZALDETIABox.Show(AdministrativeUIresources.Strings.ExceptionWasFoundInRetrievalOfTablePleaseCheckNetworkConnectionAndTryAgain,
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Error);
            }

            return blNeedExport;
        }

        /// <summary>
        /// This method calls the stored procedure on the SQL database.
        /// </summary>
        /// <param name="tables">Translation table enumeration</param>
        /// <param name="culture">Current culture object</param>
        /// <returns>Data Table returned from procedure for parsing</returns>
        private DataTable GetDataTableFromSQL(TranslationTables tables, CultureInfo culture)
        {
            DataTable dataTable = new DataTable();

            try
            {
                // Sets the shared column lists that RunExport then uses for the key columns of
                // this table.
                m_lKeyColumn = Translator.GetKeyColumnForTranslationTable(tables);
                m_lTranslationColumns = Translator.GetTranslationColumnsForTable(tables);

                dataTable = m_oAppObject.RemoteDataAccessSQL.GetDataTableFromSQL(tables.ToString(), m_lKeyColumn, 
                    m_lTranslationColumns, culture);
            }
            catch
            {
                ZALDETIABox.Show(AdministrativeUIresources.Strings.ExceptionWasFoundInRetrievalOfTablePleaseCheckNetworkConnectionAndTryAgain,
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Error);
            }

            // After a failure this is the empty table created above, which makes RunExport write
            // no lines for this table.
            return dataTable;
        }

        /// <summary>
        /// Any extra records that exist on the data table need to be removed before export
        /// </summary>
        /// <param name="table">Table read from the database</param>
        /// <param name="culture">Language being exported</param>
        /// <returns>The same table with values of other languages blanked</returns>
        private DataTable CleanTableValues(DataTable table, CultureInfo culture)
        {
            foreach (DataRow item in table.Rows)
            {
                // A row whose LCID is set and differs from the culture's locale id, compared as
                // text (for example "1031"), has columns 2 to Count − 3 blanked, so with 8 columns
                // that is columns 2 to 5; rows with an empty LCID keep their values.
                if (item[LCID_COLUMN].ToString() != culture.LCID.ToString() && item[LCID_COLUMN].ToString() != "")
                {
                    for (int i = 2; i <= table.Columns.Count - 3; i++)
                    {
                        item[i] = "";
                    }
                }
            }

            return table;
        }

        #endregion

        #region Events
        /// <summary>
        /// Resets the cancel flag for every click, then starts the import or export path chosen at
        /// construction.
        /// </summary>
        private void btnImportExport_Click(object sender, EventArgs e)
        {
            bCancelExport = false;

            if (m_bIsImport)
            {
                Import();
            }
            else
            {
                Export();
            }
        }

        /// <summary>
        /// Checks that exactly one language and at least one table are checked, asks for the target
        /// file and its overwrite, then starts the worker.
        /// </summary>
        private void Export()
        {
            if (chklstLanguages.CheckedListBox.CheckedItems.Count == 0)
            {
                ZALDETIABox.Show(AdministrativeUIresources.Strings.PleaseCheckAtLeastOneLanguageForExport,
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Error);
            }
            else if (chklstLanguages.CheckedListBox.CheckedItems.Count == 1)
            {
                if (chklstTables.CheckedListBox.CheckedItems.Count > 0)
                {
                    // The dialog's own overwrite prompt is off, because an existing file is
                    // handled by the custom prompt below.
                    SaveFileDialog dialog = new SaveFileDialog
                    {
                        OverwritePrompt = false,
                        DefaultExt = ".csv",
                        RestoreDirectory = true,
                        Filter = "CSV files (*.csv)|*.csv",
                        FilterIndex = 0,
                        Title = AdministrativeUIresources.Strings.LanguageTranslations
                    };

                    if (dialog.ShowDialog(this) == DialogResult.OK)
                    {
                        if (File.Exists(dialog.FileName))
                        {
                            DialogResult res = ZALDETIABox.Show(
                                String.Format(AdministrativeUIresources.Strings.WillBeOverwrittenDoYouWantToContinue, dialog.FileName),
                                AdministrativeUIresources.Strings.OverwriteFile,
                                MessageBoxButtons.YesNo);
                            switch (res)
                            {
                                case DialogResult.Yes:
                                    try
                                    {
                                        // Deleting is needed because RunExport opens the file in
                                        // append mode; a file open elsewhere cannot be deleted and
                                        // cancels the export.
                                        File.Delete(dialog.FileName);
                                        bCancelExport = false;
                                    }
                                    catch
                                    {
                                        ZALDETIABox.Show(String.Format(
                                            AdministrativeUIresources.Strings.CouldNotAccessFileNamePleaseMakeSureThisFileIsNotOpen, dialog.FileName),
                                            AdministrativeUIresources.Strings.TranslationsImport,
                                            MessageBoxButtons.OK,
                                            SystemIcons.Error);
                                        bCancelExport = true;
                                    }
                                    break;
                                case DialogResult.No:
                                    bCancelExport = true;
                                    break;
                            }
                        }

                        if (!bCancelExport)
                        {
                            // Controls are disabled so the checked items cannot change while the
                            // worker reads them.
                            Cursor = Cursors.WaitCursor;
                            this.btnClose.Enabled = false;
                            this.btnImportExport.Enabled = false;
                            this.chklstLanguages.Enabled = false;
                            this.chklstTables.Enabled = false;

                            // set the current thread culture and culture UI info in the current background thread and pass it to the DoWork event.
                            ThreadCultureParameters oThreadCulture = new ThreadCultureParameters();
                            // The UI thread's cultures are passed on, so resource strings and
                            // formatting on the worker thread match the UI.
                            oThreadCulture.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                            oThreadCulture.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                            // The array order, dialog first and cultures second, must match how
                            // bwImportExport_DoWork unpacks it.
                            bwImportExport.RunWorkerAsync(new object[] { dialog, oThreadCulture });
                        }
                    }
                }
                else
                {
                    ZALDETIABox.Show(AdministrativeUIresources.Strings.PleaseCheckAtLeastOneTableForExport,
                        AdministrativeUIresources.Strings.TranslationsImport,
                        MessageBoxButtons.OK,
                        SystemIcons.Error);
                }
            }
            else
            {
                ZALDETIABox.Show(AdministrativeUIresources.Strings.PleaseCheckOnlyOneLanguageForExport,
                    AdministrativeUIresources.Strings.TranslationsImport, MessageBoxButtons.OK, SystemIcons.Error);
            }
        }

        /// <summary>
        /// Checks that exactly one language and at least one table are checked, asks for the CSV
        /// file, shows the import warning and starts the worker only on Yes.
        /// </summary>
        private void Import()
        {
            if (chklstLanguages.CheckedListBox.CheckedItems.Count > 0)
            {
                if (chklstLanguages.CheckedListBox.CheckedItems.Count == 1)
                {
                    if (chklstTables.CheckedListBox.CheckedItems.Count > 0)
                    {
                        OpenFileDialog dialog = new OpenFileDialog();
                        StringBuilder warningMessage = new StringBuilder();
                        dialog.DefaultExt = ".csv";
                        dialog.RestoreDirectory = true;
                        dialog.Filter = "CSV files (*.csv)|*.csv";
                        dialog.FilterIndex = 0;

                        if (dialog.ShowDialog(this) == DialogResult.OK)
                        {
                            // Nothing happens if the chosen file does not exist.
                            if (File.Exists(dialog.FileName))
                            {
                                warningMessage.Append(AdministrativeUIresources.Strings.WarningWithStar).Append(Environment.NewLine)
                                    .Append(Environment.NewLine)
                                    .Append(AdministrativeUIresources.Strings.AllCurrentRecordsOnTheTablesWillBeDeleted).Append(Environment.NewLine)
                                    .Append(AdministrativeUIresources.Strings.MakeSureThatNoOneElseIsWorkingOnTheTablesYouWillBeImporting).Append(Environment.NewLine)
                                    .Append(AdministrativeUIresources.Strings.TheIDFieldMustBeAssigned).Append(Environment.NewLine)
                                    .Append(AdministrativeUIresources.Strings.IfTheColumnNamesInRowHaveChangedTheImportWillFail).Append(Environment.NewLine)
                                    .Append(AdministrativeUIresources.Strings.BlankValuesAreIgnoredOnImportIfAFieldIsBlankItWillNotBeWrittenToTheDatabase).Append(Environment.NewLine)
                                    .Append(AdministrativeUIresources.Strings.AreYouSUREYouWantToContinue);

                                // Only a Yes answer starts the worker; any other answer leaves the
                                // form unchanged.
                                if (ZALDETIABox.Show(warningMessage.ToString(), 
                                    AdministrativeUIresources.Strings.ImportTranslationWarning, 
                                    MessageBoxButtons.YesNo) == DialogResult.Yes)
                                {
                                    Cursor = Cursors.WaitCursor;
                                    this.btnClose.Enabled = false;
                                    this.btnImportExport.Enabled = false;
                                    this.chklstLanguages.Enabled = false;
                                    this.chklstTables.Enabled = false;

                                    // set the current thread culture and culture UI info in the current background thread and pass it to the DoWork event.
                                    ThreadCultureParameters oThreadCulture = new ThreadCultureParameters();
                                    oThreadCulture.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                                    oThreadCulture.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                                    // Same argument layout as in Export, so DoWork can unpack both
                                    // paths the same way.
                                    bwImportExport.RunWorkerAsync(new object[] { dialog, oThreadCulture });
                                }
                            }
                        }
                    }
                    else
                    {
                        ZALDETIABox.Show(AdministrativeUIresources.Strings.PleaseCheckAtLeastOneTableForImport,
                            AdministrativeUIresources.Strings.TranslationsImport,
                            MessageBoxButtons.OK,
                            SystemIcons.Error);
                    }
                }
                else
                {
                    ZALDETIABox.Show(AdministrativeUIresources.Strings.PleaseCheckOnlyOneLanguageForImport,
                        AdministrativeUIresources.Strings.TranslationsImport,
                        MessageBoxButtons.OK,
                        SystemIcons.Error);
                }
            }
            else
            {
                ZALDETIABox.Show(AdministrativeUIresources.Strings.PleaseCheckAtLeastOneLanguageForImport,
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Error);
            }
        }

        /// <summary>
        /// Calls the actual export, import functions and updates the progress status bar.
        /// </summary>
        private void bwImportExport_DoWork(object sender, DoWorkEventArgs e)
        {
            // Both branches unpack the dialog and cultures from the argument array, set the worker
            // thread's cultures, then run the chosen direction.
            if (m_bIsImport)
            {
                object[] tempAr = (object[])e.Argument;
                OpenFileDialog openFileDialog = (OpenFileDialog)tempAr[0];
                // set the thread culture and thread UI culture for the background thread
                ThreadCultureParameters oThreadCulture = (ThreadCultureParameters)tempAr[1];
                // Must run before RunImport, so the messages and resource strings shown during the
                // run use the UI cultures.
                SetWorkerThreadCultureInfo(oThreadCulture);

                RunImport(openFileDialog);
            }
            else
            {
                object[] tempAr = (object[])e.Argument;
                SaveFileDialog saveFileDialog = (SaveFileDialog)tempAr[0];
                // set the thread culture and thread UI culture for the background thread
                ThreadCultureParameters oThreadCulture = (ThreadCultureParameters)tempAr[1];
                SetWorkerThreadCultureInfo(oThreadCulture);

                RunExport(saveFileDialog);
            }
        }

        /// <summary>
        /// Updates the progress bar with the reported percentage.
        /// </summary>
        private void bwImportExport_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // Raised on the UI thread, because the worker was started from it; the value must lie
            // within the bar's Minimum and Maximum or the assignment throws.
            pbImportExport.Value = e.ProgressPercentage;
        } 

        /// <summary>
        /// Enables form once export/import is complete.  Removes wait cursor.
        /// </summary>
        private void bwImportExport_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // Runs after both import and export, including runs that ended with an exception, so
            // the form becomes usable again.
            this.btnClose.Enabled = true;
            this.btnImportExport.Enabled = true;
            this.chklstLanguages.Enabled = true;
            this.chklstTables.Enabled = true;

            this.pbImportExport.Value = 0;
            Cursor = Cursors.Default;

            // An exception not caught inside RunImport or RunExport reaches this point as e.Error
            // and is shown as its message.
            if (e.Error != null)
            {
                ZALDETIABox.Show(e.Error.Message,
                    AdministrativeUIresources.Strings.TranslationsImport,
                    MessageBoxButtons.OK,
                    SystemIcons.Error);
            }
        }

        /// <summary>
        /// Copies the given cultures onto the current thread; a null argument leaves the thread
        /// unchanged.
        /// </summary>
        private void SetWorkerThreadCultureInfo(ThreadCultureParameters oApplicationCulture)
        {
            if (oApplicationCulture != null)
            {
                // CultureInfo has no equality operator of its own, so this compares references,
                // and each culture is assigned only when a different instance is set.
                if (System.Threading.Thread.CurrentThread.CurrentCulture != oApplicationCulture.ThreadCulture)
                {
                    System.Threading.Thread.CurrentThread.CurrentCulture = oApplicationCulture.ThreadCulture;
                }
                if (System.Threading.Thread.CurrentThread.CurrentUICulture != oApplicationCulture.ThreadUICulture)
                {
                    System.Threading.Thread.CurrentThread.CurrentUICulture = oApplicationCulture.ThreadUICulture;
                }
            }
        }

        #endregion
    }
}
