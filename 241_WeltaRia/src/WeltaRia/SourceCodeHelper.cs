/*
 * Moves the VB script and project XML of each PKDLLTypes object between its SQL Server table and a
 * local folder, and keeps check-out locks and version history for them. The Get...SourceCodeInfo
 * methods read rows into SourceCodeInfo and attach a local folder, a DLL folder and a
 * brand-prefixed assembly name. WriteDLLScriptsAndProjects then downloads, normalises and upgrades
 * the script and project, or writes defaults when the database has none. Check-out sets
 * CheckOutUserID only while it is null; check-in saves changed files, logs gzipped copies to
 * ScriptVersions and clears the lock. Connection strings, the cached schema version and the grille
 * pattern table from GetGrilleParentIDs are shared state.
 */
using System;
using System.IO;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Diagnostics;
using System.Xml;
using System.ComponentModel;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using Constants = ZALDETIA.CommonLibrary.Constants;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for SourceCodeHelper.
    /// </summary>
    public class SourceCodeHelper : MarshalByRefObject 
    {
        /// <summary>
        /// MSBuild project namespace. XPath queries bind it to the prefix def, and elements added
        /// to project XML are created in it so they match their siblings instead of being
        /// serialised with an empty xmlns.
        /// </summary>
        private const string VISUAL_STUDIO_PROJECT_NAMESPACE = "http://schemas.microsoft.com/developer/msbuild/2003";

        private const string m_sSourceCodePathKey = "SourceCodePath";

        private const string m_sEditorKey = @"Software\FENMERO\FENMEROEditor";

        /// <summary>
        /// Root element marker of the old VSA project format. GetProject rebuilds project text
        /// containing it as an MSBuild project, and AddRequiredReferences handles it in a separate
        /// branch.
        /// </summary>
        private const string m_sVSAProject = "<VisualStudioProject>";
        /// <summary>
        /// Main database connection string, after the constructor has appended a connection timeout
        /// when none was given; every GetSqlConnection call opens a new connection with it.
        /// </summary>
        private string m_sSQLConnection;
        /// <summary>
        /// Seconds. Used both as the connection timeout appended to connection strings that lack
        /// one and as the command timeout of most queries here.
        /// </summary>
        private const int m_iCommandTimeout = 240;

        /// <summary>
        /// Schema version from which the object tables carry AllowUpgrade and ScriptNotes.
        /// GetSourceCodeInfoQuery and ReadSourceCodeInfo both test it, so the columns selected and
        /// the ordinals read stay in step.
        /// </summary>
        private const int SCHEMA_VERSION_SCRIPTNOTES = 18;
        /// <summary>
        /// Schema version from which CheckOutUserID, CheckOutLockDate and the ScriptVersions
        /// backups exist; below it, both SaveScriptBackup overloads write nothing.
        /// </summary>
        private const int SCHEMA_VERSION_SCRIPTBACKUP = 22;

        /// <summary>
        /// Zero means not read yet. GetDBSchema fills it on first use and returns the cached value
        /// afterwards for the life of this instance.
        /// </summary>
        private int m_iCurrentSchemaVersion = 0;

        /// <summary>
        /// Base folder for compiled DLLs: this assembly's folder, then the brand output directory
        /// or pk-1, then the brand name as a subfolder when one is set. Each type appends its own
        /// subfolder to it.
        /// </summary>
        private string m_sTestFolderPath = string.Empty;
        /// <summary>
        /// Folder of this assembly, always ending in a backslash; written as ReferencePath in
        /// generated user files.
        /// </summary>
        private string m_sReferencePath = string.Empty;
        /// <summary>
        /// Install root: the reference path cut just before a Configurators\PP\PP1 segment, or the
        /// reference path unchanged when that segment is absent.
        /// </summary>
        private string m_sAppFolder = string.Empty;
        private string m_sTestHarnessEXE = string.Empty;
        /// <summary>
        /// Brand backend name, or empty when there is no brand or the brand is the hot-fix main
        /// database. It drives the DLL prefix, the output subfolder and the renaming of dynamic
        /// references.
        /// </summary>
        private string m_sBrandName;
        /// <summary>
        /// Either empty or the brand name plus a dot, so brand B1 and Parametric 12 give assembly
        /// B1.P12, while no brand gives P12.
        /// </summary>
        private string m_sBrandDllPrefix;

        /// <summary>
        /// Unbranded helper that keeps history in the main database and outputs to the pk-1 folder.
        /// </summary>
        public SourceCodeHelper(string SQLConnection) : this(SQLConnection, null, false, String.Empty)
        { }

        /// <summary>
        /// All paths and the brand prefix are derived here once and not recomputed, so every later
        /// call on this instance uses the folders fixed at construction.
        /// </summary>
        public SourceCodeHelper(string SQLConnection, Brand oBrand, bool usePKHistoryDB, string debugAppPath)
        {
            // SqlConnectionStringBuilder reports the default timeout when the keyword is missing,
            // so comparing with a fresh builder's value detects absence. A string that explicitly
            // sets the default value is treated the same way and also gets the suffix.
            SqlConnectionStringBuilder sqlConnStrBuilder = new SqlConnectionStringBuilder(SQLConnection);
            if (sqlConnStrBuilder.ConnectTimeout == new SqlConnectionStringBuilder().ConnectTimeout) // doesnt have a connection timeout
                SQLConnection = SQLConnection + ";connection timeout=" + m_iCommandTimeout;
            m_sSQLConnection = SQLConnection;

            // A hot-fix main database is treated as unbranded for names and prefixes, although the
            // brand object still picks the output directory below.
            if (oBrand != null && !oBrand.IsHotFixMainDB)
            {
                m_sBrandName = oBrand.BackendName;
            }
            else
            {
                m_sBrandName = string.Empty;
            }

            m_sBrandDllPrefix = string.IsNullOrEmpty(m_sBrandName) ? string.Empty : m_sBrandName + ".";

            // Assembly.Location is where this DLL was loaded from; the trailing backslash lets
            // later code append file and folder names directly.
            m_sReferencePath = Path.GetDirectoryName(this.GetType().Assembly.Location) + @"\";
            m_sTestFolderPath = m_sReferencePath;
            if (oBrand != null)
                m_sTestFolderPath += BrandsHelper.GetEditorOutputPathDirectory(oBrand);
            else
                m_sTestFolderPath += "pk-1"; // if no brand, just go into pk-1 for now

            m_sAppFolder = m_sReferencePath;
            // Case-insensitive search for the configurator subfolder. When it is found, everything
            // from that segment on is dropped, so C:\App\Configurators\PP\PP1\ becomes C:\App.
            int substringIndex = m_sReferencePath.LastIndexOf(@"\Configurators\PP\PP1", StringComparison.InvariantCultureIgnoreCase);
            if (substringIndex >= 0)
                m_sAppFolder = m_sAppFolder.Substring(0, substringIndex);

            // The test harness sits in the install root and is started by the debug settings that
            // GetDefaultUserFile writes.
            m_sTestHarnessEXE = m_sAppFolder + @"\PKTestHarness.exe";

            // the brand is added as a sub directory of the output directories
            if (!string.IsNullOrEmpty(m_sBrandName))
                m_sTestFolderPath = Path.Combine(m_sTestFolderPath, m_sBrandName);

            // A separate history connection string is built only when the flag is set; otherwise
            // GetPKHistorySqlConnection falls back to the main database.
            m_bUsePKHistoryDB = usePKHistoryDB;
            if (m_bUsePKHistoryDB)
            {
                this.SetPKHistoryDatabaseConnectionString();
            }

            // UI suppression is on for every new instance; callers change it through SuppressUI.
            m_bSuppressUI = true;
        }

        /// <summary>
        /// A null lease means remoting never expires this object, so clients holding a proxy keep a
        /// live reference for as long as the hosting process runs.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            // This will prevent 3rd party code(ex.VSA)from loosing its' reference to this class.
            return null;
        }

        /// <summary>
        /// Hands the .vbproj path to the shell, so the program associated with project files opens
        /// it; nothing waits for that program to exit.
        /// </summary>
        public void RunSourceEditor(SourceCodeInfo ssi)
        {
            ProcessStartInfo ps = new ProcessStartInfo(ssi.ProjectFilePath);
            Process.Start(ps);
        }

        private bool m_bSuppressUI;
        public bool SuppressUI
        {
            get { return m_bSuppressUI; }
            set { m_bSuppressUI = value; }
        }

        /// <summary>
        /// Compares the Script column of one object in the main database, whose name is read from
        /// the connection string, with the same row in another database on the same server, using
        /// three-part names.
        /// </summary>
        public bool IsScriptDifferent(SourceCodeInfo info, string databaseName)
        {
            string mainDBName = SQLHelper.GetConnectionStringField(m_sSQLConnection, "database");

            string tableName = GetTableName(info.PKDLLType);
            string idColumnName = GetIDColumnName(info.PKDLLType);
            StringBuilder sb = new StringBuilder();
            // The batch declares both scripts, loads them by ID and selects 1 when they differ.
            // The extra null tests are needed because <> against null is unknown, so one null and
            // one non-null script would otherwise count as equal.
            sb.AppendLine("declare @OldScript as varchar(max), @NewScript as varchar(max)");
            sb.Append("set @NewScript = (select Script from ");
            sb.Append(mainDBName + ".dbo." + tableName);
            sb.AppendLine(" where " + idColumnName + " = " + info.ID + ")");

            sb.Append("set @OldScript = (select Script from ");
            sb.Append(databaseName + ".dbo." + tableName);
            sb.AppendLine(" where " + idColumnName + " = " + info.ID + ")");

            // When both are null, which includes a row missing from both databases, the batch
            // selects 0. SQL Server ignores trailing spaces when comparing strings, so scripts
            // that differ only in trailing spaces also select 0.
            sb.AppendLine("if (@NewScript <> @OldScript or (@NewScript is null and @OldScript is not null) or (@NewScript is not null and @OldScript is null))");
            sb.AppendLine("	select 1");
            sb.AppendLine("else");
            sb.AppendLine("	select 0");

            SqlConnection dc = GetSqlConnection();
            try
            {
                SqlCommand cmd = new SqlCommand(sb.ToString(), dc);
                // The batch always ends by selecting 1 or 0, so the scalar is an int.
                object retVal = cmd.ExecuteScalar();
                if (retVal != null && retVal != DBNull.Value)
                {
                    return ((int)retVal == 1);
                }
            }
            catch (SqlException e)
            {
                // Only SqlException is wrapped, with the whole batch text attached for diagnosis;
                // other exceptions pass through unchanged.
                throw new ApplicationException("IsScriptDifferent failed for query:" + Environment.NewLine + sb.ToString(), e);
            }
            finally
            {
                // Runs after the return inside the try as well, so the connection is closed
                // whether the comparison succeeds or throws.
                dc.Close();
            }

            // assume they're different if something goes wrong
            return true;
        }

        /// <summary>
        /// Detects the newline style from the first line break only. Unless that style already
        /// matches Environment.NewLine, the text is rebuilt line by line with that newline. Text
        /// with no line break is returned unchanged, and null returns null.
        /// </summary>
        public static string FixNewlines(string text)
        {
            if (text == null)
                return null;

            string OldNewLine = null;

            // The scan stops at the first \r or \n, so a file whose first break is \r\n is
            // returned as it is, even if later lines end in a bare \n.
            for (int i = 0; i < text.Length; i++)
            {
                char c = text[i];
                if (c == '\r')
                {
                    // first \n we hit is \r, must be Mac
                    // p.s. if there's an \r and no \n at all it's Mac

                    // Except, if there's one after the \r, then it's a Windows \r\n because we got there first
                    if (text.Length > i + 1 && text[i + 1] == '\n')
                        OldNewLine = "\r\n";
                    else
                        OldNewLine = "\r"; // Would someone really have an \r followed by a Unix \n?  No, I don't think so.
                    break;
                }
                else if (c == '\n')
                {
                    // first \n we hit is \n, must be Unix
                    // note that if it's \r then the if above catches \r\n AND \r, so this is safe
                    OldNewLine = "\n";
                    break;
                }
            }

            // Environment.NewLine is the Windows \r\n
            string NewNewLine = Environment.NewLine;

            // if we have to change it, change it
            if (OldNewLine != null && !OldNewLine.Equals(NewNewLine))
            {
                StringBuilder sb = new StringBuilder();

                // app that created the data may or may not be aware of designer code
                // have to parse it like this
                TextReader reader = new StringReader(text);
                // ReadLine splits on \r\n, \r and \n alike, so every break becomes NewNewLine, not
                // just the detected style. A newline is also appended after the last line, so a\nb
                // becomes a\r\nb\r\n.
                string currentLine = reader.ReadLine();
                while (currentLine != null)
                {
                    sb.Append(currentLine);
                    sb.Append(NewNewLine);

                    currentLine = reader.ReadLine();
                }
                reader.Close();

                return sb.ToString();
            }

            // don't have to change it, return as is
            return text;
        }

        /// <summary>
        /// Finds that index just past where commented-out or whitespace lines end at the beginning of the script
        /// </summary>
        /// <param name="script">Script to search in</param>
        /// <returns>Character index just past beginning of script's comments and whitespace, or -1 if no class definition found</returns>
        public static int IndexOfInsideFirstClass(string script)
        {
            // Running character offset. It assumes every line ended in Environment.NewLine, which
            // holds after FixNewlines; GetSourceCode runs that before AddRequiredImports.
            int index = 0;
            int pendingWhitespaceAndComments = 0; // keep track of trailing comments and blank lines and in case they belong to the class,
                                                  // at which point add it back on properly
            TextReader reader = new StringReader(script);
            string line;
            bool foundClassDefinitionStart = false;
            // Before the first inherits or implements line, every line counts toward the offset.
            // After it, blank and comment lines are held back and added only if another inherits
            // or implements line follows, and the first other line ends the scan.
            while ((line = reader.ReadLine()) != null)
            {
                // Environment.NewLine is two characters on Windows, so a 14-character line
                // advances the offset by 16.
                int lineLengthWithNewLine = line.Length + Environment.NewLine.Length;

                if (LineIsEmptyOrCommented(line))
                {
                    if (foundClassDefinitionStart == false)
                        index += lineLengthWithNewLine;
                    else
                        pendingWhitespaceAndComments += lineLengthWithNewLine;
                }
                // VB club template hasn't been updated in ages
                else if (line.ToLower().Contains("inherits") || line.ToLower().Contains("implements"))
                {
                    // found an inherits or implements statement, count any previously pending
                    // chunk as actually being within the script, since it's after the location of inheritance
                    foundClassDefinitionStart = true;
                    // The match is a case-insensitive substring test, so any line containing those
                    // words counts. Pending lines are folded in here because they sit between two
                    // inheritance lines.
                    index += lineLengthWithNewLine;
                    index += pendingWhitespaceAndComments;
                    pendingWhitespaceAndComments = 0;
                }
                else
                {
                    // Code after the inheritance block ends the scan; before it, lines such as
                    // Imports and the Class header are part of the prefix.
                    if (foundClassDefinitionStart == true)
                        break;

                    index += lineLengthWithNewLine;

                }
            }
            if (foundClassDefinitionStart == false)
                return -1; // didn't find location to insert imports, it's probably not VB code since the template doesn't cover this case

            // Example: the lines Imports System, Public Class A, Inherits B, a blank line and Sub
            // X() give 16 + 16 + 12 = 44, the offset just after Inherits B. The blank line stays
            // pending and is dropped.
            return index;
        }

        /// <summary>
        /// True for an empty or whitespace-only line, or for one whose first non-whitespace
        /// character is an apostrophe, the VB comment mark; REM comments count as code.
        /// </summary>
        private static bool LineIsEmptyOrCommented(string line)
        {
            for (int i = 0; i < line.Length; i++)
            {
                char c = line[i];
                switch (c)
                {
                    case '\t':
                    case '\n':
                    case '\r':
                    case ' ':
                        // whitespace important to overall goodness to scrips, but doesn't denote the beginning of code
                        break;
                    case '\'':
                        // comment, not important
                        return true;
                    default:
                        return false;
                }
            }

            // got to end of line and it's all whitespace
            return true;
        }

        /// <summary>
        /// Adds required imports to the beginning of vb source script, in the same location at which it would put them if an update were performed using VSA
        /// </summary>
        /// <param name="script">VB source code</param>
        /// <returns>script with new source at the beginning, or the original script if it would have been unmodified</returns>
        public static string AddRequiredImports(string script)
        {
            // Null and empty scripts come back unchanged.
            if (string.IsNullOrEmpty(script))
                return script; // don't add anything, then nothing we do will change anything

            // find the location to insert imports in the script.  This location is where they belong according to VSA DotNet upgrade estimation
            int insertLocation = SourceCodeHelper.IndexOfInsideFirstClass(script);

            // The offset only limits where existing Imports are searched for; missing ones are
            // always prepended at the very start of the script. Without an inheritance line, the
            // whole script is searched.
            string module;
            if (insertLocation < 0)
                module = script; // no class found, nowhere to insert
            else
                module = script.Substring(0, insertLocation);

            StringBuilder insert = new StringBuilder();
            // Each test needs the exact Imports line followed by Environment.NewLine and is
            // case-sensitive, so a longer Imports line that merely starts with the same namespace
            // does not count.
            if (!module.Contains("Imports Microsoft.VisualBasic" + Environment.NewLine))
                insert.AppendLine("Imports Microsoft.VisualBasic");
            if (!module.Contains("Imports WeltaRia" + Environment.NewLine))
                insert.AppendLine("Imports WeltaRia");
            if (!module.Contains("Imports ZALDETIA" + Environment.NewLine))
                insert.AppendLine("Imports ZALDETIA");

            // module is unchanged if all imports exist
            if (insert.Length == 0)
                return script;

            // The missing lines go first, in the order tested, each ending with
            // Environment.NewLine, followed by the untouched script.
            return insert.Append(script).ToString();
        }

        /// <summary>
        /// Clears the lock columns of one row, whichever user holds it. UserID is not part of the
        /// statement, so the callers UndoCheckOutSourceCode and CheckInSourceCode check the owner
        /// through GetLockID first.
        /// </summary>
        public bool UnlockCode(SourceCodeInfo info, Guid UserID)
        {
            bool retVal = false;
            string sql = "";
            // Each type has its own table and key column. An unlisted type leaves the text empty,
            // and ExecuteNonQuery then throws because CommandText is not set.
            switch (info.PKDLLType)
            {
                case PKDLLTypes.Common:
                    sql = "update common set CheckOutUserID = null, CheckOutLockDate = null where id = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleApp:
                    sql = "update grilleapp set CheckOutUserID = null, CheckOutLockDate = null where GAI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleEngine:
                    sql = "update GrilleEngine set CheckOutUserID = null, CheckOutLockDate = null where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrillePattern:
                    sql = "update GrillePattern set CheckOutUserID = null, CheckOutLockDate = null where GPI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Library:
                    sql = "update Library set CheckOutUserID = null, CheckOutLockDate = null where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Parametric:
                    sql = "update Parametrics set CheckOutUserID = null, CheckOutLockDate = null where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.PKLibrary:
                    sql = "update PKLibrary set CheckOutUserID = null, CheckOutLockDate = null where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Window:
                    sql = "update Windows set CheckOutUserID = null, CheckOutLockDate = null where windowID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.WindowGroup:
                    sql = "update WindowGroup set CheckOutUserID = null, CheckOutLockDate = null where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Windowset:
                    sql = "update windowsets set CheckOutUserID = null, CheckOutLockDate = null where windowsetID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Wrap:
                    sql = "update wrapping set CheckOutUserID = null, CheckOutLockDate = null where wrapID = " + info.ID.ToString();
                    break;
            }

            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            int retVal2 = cmd.ExecuteNonQuery();
            // True only when exactly one row changed; an ID with no row returns false.
            if (retVal2 == 1)
                retVal = true;
            dc.Close();
            return retVal;

        }

        /// <summary>
        /// Takes the lock by writing the user and the server time, but only where CheckOutUserID is
        /// still null, so two users racing for the same object cannot both succeed.
        /// </summary>
        public bool LockCode(SourceCodeInfo info, Guid UserID)
        {
            bool retVal = false;
            string sql = "";
            // The is-null guard makes the check and the write a single statement. A row that is
            // already locked, even by the same user, updates nothing.
            switch (info.PKDLLType)
            {
                case PKDLLTypes.Common:
                    sql = "update common set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where id = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.GrilleApp:
                    sql = "update grilleapp set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where GAI = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.GrilleEngine:
                    sql = "update GrilleEngine set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where ID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.GrillePattern:
                    sql = "update GrillePattern set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where GPI = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.Library:
                    sql = "update Library set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where ID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.Parametric:
                    sql = "update Parametrics set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where ID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.PKLibrary:
                    sql = "update PKLibrary set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where ID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.Window:
                    sql = "update Windows set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where windowID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.WindowGroup:
                    sql = "update WindowGroup set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where ID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.Windowset:
                    sql = "update windowsets set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where windowsetID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
                case PKDLLTypes.Wrap:
                    sql = "update wrapping set CheckOutUserID = '" + UserID.ToString() + "', CheckOutLockDate = GetDate() where wrapID = " + info.ID.ToString()
                        + " and CheckOutUserID is null";
                    break;
            }

            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            int retVal2 = cmd.ExecuteNonQuery();
            // Exactly one affected row means this call took the lock.
            if (retVal2 == 1)
                retVal = true;
            dc.Close();
            return retVal;
        }

        /// <summary>
        /// Reads the current lock holder with NOLOCK, so a lock another session has not yet
        /// committed can be seen. Guid.Empty means either no lock or no row.
        /// </summary>
        public Guid GetLockID(SourceCodeInfo info)
        {
            Guid retVal = Guid.Empty;
            string sql = "";
            switch (info.PKDLLType)
            {
                case PKDLLTypes.Common:
                    sql = "select CheckOutUserID from Common WITH (NOLOCK) where id = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleApp:
                    sql = "select CheckOutUserID from GrilleApp WITH (NOLOCK) where GAI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleEngine:
                    sql = "select CheckOutUserID from GrilleEngine WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrillePattern:
                    sql = "select CheckOutUserID from GrillePattern  WITH (NOLOCK) where GPI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Library:
                    sql = "select CheckOutUserID from Library WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Parametric:
                    sql = "select CheckOutUserID from Parametrics WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.PKLibrary:
                    sql = "select CheckOutUserID from PKLibrary WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Window:
                    sql = "select CheckOutUserID from Windows WITH (NOLOCK) where windowID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.WindowGroup:
                    sql = "select CheckOutUserID from WindowGroup WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Windowset:
                    sql = "select CheckOutUserID from windowsets WITH (NOLOCK) where windowsetID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Wrap:
                    sql = "select CheckOutUserID from wrapping WITH (NOLOCK) where wrapID = " + info.ID.ToString();
                    break;
            }

            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            SqlDataReader dr = cmd.ExecuteReader();

            if (dr.Read())
            {
                // A null CheckOutUserID leaves Guid.Empty, which CheckOutSourceCode treats as
                // unlocked.
                if (!dr.IsDBNull(0))
                    retVal = dr.GetGuid(0);
            }
            dr.Close();
            dc.Close();

            return retVal;
        }

        /// <summary>
        /// Convenience overload with no cancellation and the default timeout.
        /// </summary>
        public void GetSourceCode(SourceCodeInfo info, Guid UserID, bool KeepUserSettings)
        {
            GetSourceCode(info, UserID, KeepUserSettings, null, null);
        }

        public void GetSourceCode(SourceCodeInfo info, Guid UserID, bool KeepUserSettings, BackgroundWorker BackgroundThread, int? SourceRetrievalTimeoutSeconds)
        {
            // Downloads unless, according to info, the caller already holds the lock and the local
            // source file exists, so a user working on a checked-out object keeps local edits.
            // LockID reflects the moment info was read, not a fresh query.
            if ((info.LockID != UserID) || !info.SourceCodeFileExists())
                WriteDLLScriptsAndProjects(info, KeepUserSettings, BackgroundThread, SourceRetrievalTimeoutSeconds);
        }

        /// <summary>
        /// Loads one backup from ScriptVersions in the history database by its row ID.
        /// </summary>
        public string GetSourceCodeVersion(int ID)
        {
            string retVal = null;
            byte[] zippedData = null;
            using (SqlConnection connection = GetPKHistorySqlConnection())
            using (SqlCommand cmd = new SqlCommand("SELECT ScriptBackupComp,ScriptBackupText FROM ScriptVersions WHERE ID=@ID", connection))
            {
                cmd.Parameters.AddWithValue("@ID", ID);
                cmd.CommandTimeout = m_iCommandTimeout;
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        // Plain text in ScriptBackupText wins; otherwise the gzipped
                        // ScriptBackupComp bytes are kept for decompression below.
                        if (!reader.IsDBNull(1))
                            retVal = reader[1].ToString();
                        else if (!reader.IsDBNull(0))
                            zippedData = (byte[])reader[0];
                    }
                }
            }

            // An empty text column also falls through to decompression; rows written by
            // SaveScriptBackup fill only the compressed column.
            if (string.IsNullOrEmpty(retVal))
                retVal = Zip.GUnZipData(zippedData);

            return retVal;
        }

        /// <summary>
        /// Lists the backups of one object, newest first. Only metadata is read here; the content
        /// of each entry is fetched by ID through GetSourceCodeVersion.
        /// </summary>
        public ScriptBackupList GetSourceCodeVersions(SourceCodeInfo info)
        {
            ScriptBackupList retVal = new ScriptBackupList();

            using (SqlConnection connection = GetPKHistorySqlConnection())
            using (SqlCommand cmd = new SqlCommand("SELECT ID, ScriptBackupType, LastScriptModified, CheckInUserID, Comments FROM ScriptVersions WHERE PKDLLType=@PKDLLType AND ObjectID=@ObjectID ORDER BY LastScriptModified DESC", connection))
            {
                cmd.Parameters.AddWithValue("@PKDLLType", info.PKDLLType);
                cmd.Parameters.AddWithValue("@ObjectID", info.ID);
                cmd.CommandTimeout = m_iCommandTimeout;
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        ScriptBackup item = new ScriptBackup();
                        item.ID = reader.GetInt32(0);
                        // ScriptBackupType is a tinyint read with GetByte; nullable columns that
                        // are null keep the ScriptBackup defaults.
                        if (!reader.IsDBNull(1))
                            item.ScriptBackupType = (ScriptBackupTypes)reader.GetByte(1);
                        if (!reader.IsDBNull(2))
                            item.LastScriptModified = (DateTime)reader.GetDateTime(2);
                        if (!reader.IsDBNull(3))
                            item.UserID = (Guid)reader.GetGuid(3);
                        if (!reader.IsDBNull(4))
                            item.Comments = reader.GetString(4);
                        retVal.Add(item);
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Returns the script as GetSourceCode leaves it: newlines normalised and required Imports
        /// added, or empty when the row or script is missing.
        /// </summary>
        public string GetSourceCodeFromDB(SourceCodeInfo info)
        {
            return GetSourceCode(info, null, null);
        }

        /// <summary>
        /// Returns the project after conversion and upgrade, which may differ from the stored text.
        /// </summary>
        public string GetProjectFromDB(SourceCodeInfo info)
        {
            return GetProject(info, true);
        }

        /// <summary>
        /// Releases the lock only when the caller holds it; local files are left as they are.
        /// </summary>
        public bool UndoCheckOutSourceCode(SourceCodeInfo info, Guid UserID)
        {
            bool retVal = false;
            Guid id = GetLockID(info);
            if (id == UserID)
            {
                if (UnlockCode(info, UserID))
                    retVal = true;
            }
            return retVal;
        }

        /// <summary>
        /// Check-in needs the caller to hold the lock and a local source file to exist. CheckInCode
        /// then saves changes and backups before the lock is cleared.
        /// </summary>
        public bool CheckInSourceCode(SourceCodeInfo info, Guid UserID, string comment)
        {
            bool retVal = false;
            Guid id = GetLockID(info);
            if (id == UserID)
            {
                if (info.SourceCodeFileExists())
                {
                    // CheckInCode returns true unless it throws, so the result depends on
                    // UnlockCode. An exception while saving leaves the object locked.
                    if (CheckInCode(info, UserID, comment))
                        if (UnlockCode(info, UserID))
                            retVal = true;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Locks only an unlocked object. LockCode can still return false if another user locks the
        /// object between this read and the update.
        /// </summary>
        public bool CheckOutSourceCode(SourceCodeInfo info, Guid UserID, bool GetLatestSource, bool KeepUserSettings)
        {
            bool retVal = false;
            Guid id = GetLockID(info);
            if (id == Guid.Empty) // not locked
            {
                if (LockCode(info, UserID))
                {
                    // Files are written only after the lock is taken, and only when fresh source
                    // is requested or the local file is missing.
                    if (GetLatestSource || !info.SourceCodeFileExists())
                        WriteDLLScriptsAndProjects(info, KeepUserSettings, null, null);
                    retVal = true;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Stores true as 1 and false as NULL, never 0. ReadSourceCodeInfo leaves AllowUpgrade at
        /// its default for NULL.
        /// </summary>
        public void SaveAllowUpgradeFlag(SourceCodeInfo info, bool NewValue)
        {
            string sql = "update " + GetTableName(info.PKDLLType) + " set AllowUpgrade = ";
            if (NewValue)
                sql += "1";
            else
                sql += "NULL";
            // Example: Window 8 with true gives update Windows set AllowUpgrade = 1 where WindowID
            // = 8.
            sql += " where " + GetIDColumnName(info.PKDLLType) + " = " + info.ID;

            SqlConnection dc = null;
            try
            {
                dc = GetSqlConnection();
                SqlCommand cmd = new SqlCommand(sql, dc);
                cmd.CommandTimeout = m_iCommandTimeout;
                cmd.ExecuteNonQuery();
                dc.Close();
                // Clearing the reference after a normal close means the finally block closes the
                // connection only when an exception skipped this line.
                dc = null;
            }
            finally
            {
                if (dc != null && dc.State != System.Data.ConnectionState.Closed)
                {
                    try { dc.Close(); }
                    catch { }
                }
            }
        }

        /// <summary>
        /// Optimistic concurrency on notes: the new value is written only if the database still
        /// holds the notes this caller loaded into info.Notes. Otherwise it returns false and
        /// changes nothing.
        /// </summary>
        public bool SaveNotes(SourceCodeInfo info, string NewValue, Guid UserID)
        {
            bool success = false;
            string tableName = GetTableName(info.PKDLLType);

            string whereClause = " where " + GetIDColumnName(info.PKDLLType) + " = " + info.ID;
            string currentNoteQuery = "select ScriptNotes from " + tableName + whereClause;
            // An empty NewValue is stored as NULL by SQLValueForNullableString.
            string updateNotesQuery = "update " + tableName + " set ScriptNotes  = "
                + SQLValueForNullableString(NewValue) + whereClause;

            SqlConnection dc = null;
            try
            {
                dc = GetSqlConnection();
                SqlCommand cmd = new SqlCommand(currentNoteQuery, dc);
                cmd.CommandTimeout = m_iCommandTimeout;
                object retVal = cmd.ExecuteScalar();
                // A NULL column matches a null or empty info.Notes. A stored value must equal
                // info.Notes exactly, so an empty string in the database never matches a null in
                // info.
                if (retVal == null || retVal == DBNull.Value)
                {
                    if (info.Notes == null || info.Notes == string.Empty)
                        success = true;
                }
                else // not null
                {
                    if (info.Notes != null)
                        success = info.Notes == (string)retVal;
                }

                if (success)
                {
                    cmd.CommandText = updateNotesQuery;
                    cmd.ExecuteNonQuery();

                    // Each accepted notes change is also logged as a ScriptNotes backup with an
                    // empty comment, when the schema supports backups.
                    SaveScriptBackup(info, ScriptBackupTypes.ScriptNotes, UserID, NewValue, string.Empty);
                }

                dc.Close();
                dc = null;
            }
            finally
            {
                if (dc != null && dc.State != System.Data.ConnectionState.Closed)
                {
                    try { dc.Close(); }
                    catch { }
                }
            }

            return success;
        }

        /// <summary>
        /// Rewrites the .user settings file from defaults, optionally keeping the old file as
        /// .backup.
        /// </summary>
        public void RecreateUserFile(SourceCodeInfo info, bool bMakeBackupFile)
        {
            WriteFile(info.Path, info.UserSettingsFileName, GetDefaultUserFile(info), bMakeBackupFile);
        }

        private int GetDBSchema()
        {
            // only look this up once per run since it can't change while we're using it
            if (m_iCurrentSchemaVersion == 0)
            {
                SqlConnection dc = null;
                try
                {
                    dc = GetSqlConnection();
                    // DBSchema is read without locks, and the (int) cast needs an int column.
                    SqlCommand cmd = new SqlCommand("select SchemaVersion from DBSchema with (NOLOCK) ", dc);
                    cmd.CommandTimeout = m_iCommandTimeout;
                    object result = cmd.ExecuteScalar();
                    // A missing row or NULL counts as version 1, below every gated feature, so
                    // such a database is treated as having the oldest schema.
                    if (result == null || result == DBNull.Value)
                        m_iCurrentSchemaVersion = 1;
                    else
                        m_iCurrentSchemaVersion = (int)result;
                    dc.Close();
                    dc = null;
                }
                finally
                {
                    if (dc != null && dc.State != System.Data.ConnectionState.Closed)
                    {
                        try { dc.Close(); }
                        catch { }
                    }
                }
            }

            return m_iCurrentSchemaVersion;
        }

        /// <summary>
        /// Builds a SQL literal: NULL for null or empty input, otherwise the text in single quotes
        /// after SQLHelper has processed it.
        /// </summary>
        private string SQLValueForNullableString(string s)
        {
            if (s == null || s.Length == 0)
                return "NULL";
            else
                return "'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(s) + "'";
        }
        /// <summary>
        /// Maps a type to its table. An unlisted type gives null, which concatenates into SQL text
        /// as an empty string.
        /// </summary>
        private string GetTableName(PKDLLTypes Type)
        {
            string TableName = null;
            switch (Type)
            {
                case PKDLLTypes.Common:
                    TableName = "Common";
                    break;
                case PKDLLTypes.GrilleApp:
                    TableName = "GrilleApp";
                    break;
                case PKDLLTypes.GrilleEngine:
                    TableName = "GrilleEngine";
                    break;
                case PKDLLTypes.GrillePattern:
                    TableName = "GrillePattern";
                    break;
                case PKDLLTypes.Library:
                    TableName = "Library";
                    break;
                case PKDLLTypes.Parametric:
                    TableName = "Parametrics";
                    break;
                case PKDLLTypes.PKLibrary:
                    TableName = "PKLibrary";
                    break;
                case PKDLLTypes.Window:
                    TableName = "Windows";
                    break;
                case PKDLLTypes.WindowGroup:
                    TableName = "WindowGroup";
                    break;
                case PKDLLTypes.Windowset:
                    TableName = "Windowsets";
                    break;
                case PKDLLTypes.Wrap:
                    TableName = "Wrapping";
                    break;
            }
            return TableName;
        }
        /// <summary>
        /// Key column per type: five types have their own key names and the other six use ID.
        /// </summary>
        private string GetIDColumnName(PKDLLTypes Type)
        {
            string IDCol = null;
            switch (Type)
            {
                case PKDLLTypes.Window:
                    IDCol = "WindowID";
                    break;
                case PKDLLTypes.GrilleApp:
                    IDCol = "GAI";
                    break;
                case PKDLLTypes.GrillePattern:
                    IDCol = "GPI";
                    break;
                case PKDLLTypes.Windowset:
                    IDCol = "WindowsetID";
                    break;
                case PKDLLTypes.Wrap:
                    IDCol = "WrapID";
                    break;
                case PKDLLTypes.Common:
                case PKDLLTypes.Library:
                case PKDLLTypes.Parametric:
                case PKDLLTypes.WindowGroup:
                case PKDLLTypes.PKLibrary:
                case PKDLLTypes.GrilleEngine:
                    IDCol = "ID";
                    break;
            }
            return IDCol;
        }
        /// <summary>
        /// Returns either a column name or a quoted string literal. In the literal cases every row
        /// gets the same name, so ReadSourceCodeInfo shows a Wrap row with ID 7 as 7 - Wrapping.
        /// </summary>
        private string GetNameColumnName(PKDLLTypes Type)
        {
            string NameCol = null;
            switch (Type)
            {
                case PKDLLTypes.Common:
                    NameCol = "'Common'";
                    break;
                case PKDLLTypes.GrilleApp:
                case PKDLLTypes.GrillePattern:
                    NameCol = "DisplayName";
                    break;
                case PKDLLTypes.GrilleEngine:
                    NameCol = "'GrilleEngine'";
                    break;
                case PKDLLTypes.Library:
                    NameCol = "'Library'";
                    break;
                case PKDLLTypes.Window:
                case PKDLLTypes.Windowset:
                case PKDLLTypes.Parametric:
                case PKDLLTypes.PKLibrary:
                    NameCol = "Name";
                    break;
                case PKDLLTypes.WindowGroup:
                    NameCol = "'WindowGroup'"; ;
                    break;
                case PKDLLTypes.Wrap:
                    NameCol = "'Wrapping'";
                    break;
            }
            return NameCol;
        }
        /// <summary>
        /// Writes the file without keeping a backup.
        /// </summary>
        private void WriteFile(string Path, string FileName, string Data)
        {
            WriteFile(Path, FileName, Data, false);
        }
        /// <summary>
        /// Creates the folder when it is missing, in which case there is nothing to back up.
        /// Otherwise, with Backup set, an existing file is first copied to name.backup, overwriting
        /// any older backup.
        /// </summary>
        private void WriteFile(string Path, string FileName, string Data, bool Backup)
        {
            string FullPath = Path + "\\" + FileName;
            if (!Directory.Exists(Path))
            {
                Directory.CreateDirectory(Path);
            }
            else if (Backup && File.Exists(FullPath))
            {
                File.Copy(FullPath, FullPath + ".backup", true);
            }
            // Overwrites rather than appends, in the system's default ANSI code page, the same
            // encoding GetSourceCode uses for its temporary file.
            using (StreamWriter sw = new StreamWriter(FullPath, false, System.Text.Encoding.Default))
            {
                sw.Write(Data);
                sw.Close();
            }
        }

        /// <summary>
        /// Set by the constructor; decides whether GetPKHistorySqlConnection opens the history
        /// database.
        /// </summary>
        private bool m_bUsePKHistoryDB;

        /// <summary>
        /// Main connection string with the catalog renamed; set only when the history flag is on.
        /// </summary>
        private string m_sHistorySqlConnection;

        private void SetPKHistoryDatabaseConnectionString()
        {
            m_sHistorySqlConnection = m_sSQLConnection;

            SqlConnectionStringBuilder sqlConnStr = new SqlConnectionStringBuilder(m_sHistorySqlConnection);
            // Appends History to the catalog name, so catalog PK becomes PKHistory, while the
            // server, credentials and appended timeout stay the same.
            sqlConnStr.InitialCatalog = sqlConnStr.InitialCatalog + "History";
            m_sHistorySqlConnection = sqlConnStr.ToString();
        }

        // for updating parent grille save grillepattern backup method
        private void GetGrilleParentIDs()
        {
            string sql = string.Empty;

            // Loads the ID, parent ID and backend name of every grille pattern into
            // m_dGrillePatternTable. InsertDynamicReferences and UpdateGrillePatternSourceCode
            // read this table and need it filled first.
            sql = @"select GPI,ParentGrillePatternID,BackendName from GrillePattern ";

            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            SqlDataAdapter adapter = new SqlDataAdapter(cmd);

            DataSet dsGrillePattern = new DataSet();
            new SqlCommandBuilder(adapter);

            // Only Fill is used. The table is a snapshot taken at this call and is replaced on the
            // next one.
            adapter.Fill(dsGrillePattern, "GrillePattern");
            dc.Close();

            m_dGrillePatternTable = dsGrillePattern.Tables[0];

        } // method -  GetGrilleParentIDs()

        /// <summary>
        /// Null until GetGrilleParentIDs runs; WriteDLLScriptsAndProjects calls that before
        /// creating any default file.
        /// </summary>
        private DataTable m_dGrillePatternTable = null;

        /// <summary>
        /// Adds to a grille pattern's project a Reference to the GP assembly of every ancestor
        /// pattern, found by following parent IDs in m_dGrillePatternTable.
        /// </summary>
        private void InsertDynamicReferences(ref string strProject, SourceCodeInfo ssi)
        {
            List<int> lisGPI = new List<int>();

            // A pattern without a parent needs no references. The Select expects a row for ssi.ID
            // and throws IndexOutOfRangeException if there is none.
            if (m_dGrillePatternTable.Select("GPI= " + ssi.ID)[0]["ParentGrillePatternID"] == System.DBNull.Value)
                return;
            int gpi = Convert.ToInt32(m_dGrillePatternTable.Select("GPI= " + ssi.ID)[0]["ParentGrillePatternID"]);
            string query;
            DataRow[] gpiList;
            // Walks up the chain and stops at a NULL parent, at a parent that is not exactly one
            // row, or at a repeated ID, so a cycle cannot loop forever. Example: 5 with parent 3,
            // and 3 with parent 1, where 1 has no parent, collects 3 and then 1.
            do
            {
                lisGPI.Add(gpi);
                query = "GPI = " + gpi;
                gpiList = m_dGrillePatternTable.Select(query);
                gpi = 0;
                if (gpiList.Length == 1)
                    if (gpiList[0]["ParentGrillePatternID"] != System.DBNull.Value)
                        gpi = Convert.ToInt32(gpiList[0]["ParentGrillePatternID"]);

                // This check runs before the loop condition, so a parent seen earlier ends the
                // walk instead of being added twice.
                if (lisGPI.Contains(gpi))
                    gpi = 0;

            } while (gpi > 0);


            XmlDocument xmlProject = new XmlDocument();
            // PreserveWhitespace keeps the generated layout when the XML is written back.
            xmlProject.PreserveWhitespace = true;

            xmlProject.LoadXml(strProject);
            foreach (int id in lisGPI)
            {
                // Each reference is a fresh element with Private False and DynamicReference True,
                // the marker that IsReferenceDynamic and the Get...ReferencesFromProject methods
                // look for.
                XmlNode newNode = xmlProject.CreateNode(XmlNodeType.Element, "Reference", "");
                XmlAttribute attrID = xmlProject.CreateAttribute("Include");
                attrID.Value = "GP" + id.ToString();
                newNode.Attributes.Append(attrID);

                newNode.InnerXml = string.Format(@"<Private>False</Private><DynamicReference>True</DynamicReference>");

                // The reference goes to the end of the first ItemGroup whose inner XML mentions
                // Reference; in a project from CreateVBNETProject, that is the references group.
                foreach (XmlNode ig in xmlProject.GetElementsByTagName("ItemGroup"))
                {
                    if (ig.InnerXml.Contains("Reference"))
                    {
                        ig.InsertAfter(newNode, ig.LastChild);
                        break;
                    }

                }

            }

            // The new elements were created with no namespace inside a namespaced project, so
            // serialising adds xmlns=""; removing that text puts them in the project namespace
            // when the XML is next parsed.
            strProject = xmlProject.InnerXml.Replace(" xmlns=\"\"", "");

        }

        /// <summary>
        /// Returns true for a base pattern with no parent. Otherwise it stores the parent's backend
        /// name in strCurrentName, as the class to inherit, and returns false.
        /// </summary>
        private bool UpdateGrillePatternSourceCode(SourceCodeInfo ssi, ref string strCurrentName)
        {
            if (m_dGrillePatternTable.Select("GPI= " + ssi.ID)[0]["ParentGrillePatternID"] == System.DBNull.Value)
                return true;

            int gpi = Convert.ToInt32(m_dGrillePatternTable.Select("GPI= " + ssi.ID)[0]["ParentGrillePatternID"]);
            strCurrentName = m_dGrillePatternTable.Select("GPI= " + gpi)[0]["BackendName"].ToString();
            return false;
        }

        /// <summary>
        /// Builds info for every Parametric row. For ID 12 under source path S, the folder is
        /// S\Parametric\12, the DLL folder is the p subfolder of the test folder, and the assembly
        /// is the brand prefix plus P12.
        /// </summary>
        public SourceCodeInfoList GetParametricSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.Parametric);
            foreach (SourceCodeInfo ssi in ssiList)
            {
                ssi.Path = sSourcePath + "\\Parametric\\" + ssi.ID.ToString();
                ssi.DLLPath = Path.Combine(m_sTestFolderPath, "p");
                ssi.AssemblyName = m_sBrandDllPrefix + "P" + ssi.ID.ToString();
            }
            return ssiList;
        }

        /// <summary>
        /// Single-row variant with the same layout. A missing row still gets paths, with only the
        /// type and ID set.
        /// </summary>
        public SourceCodeInfo GetParametricSourceCodeInfo(string sSourcePath, int ID)
        {
            SourceCodeInfo ssi = GetGenericSourceCodeInfo(PKDLLTypes.Parametric, ID);
            ssi.Path = sSourcePath + "\\Parametric\\" + ssi.ID.ToString();
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "p");
            ssi.AssemblyName = m_sBrandDllPrefix + "P" + ssi.ID.ToString();
            return ssi;
        }

        /// <summary>
        /// Grille apps use the GrilleApp folder, the ga DLL folder and the assembly form GA plus
        /// the ID.
        /// </summary>
        public SourceCodeInfo GetGrilleAppSourceCodeInfo(string sSourcePath, int ID)
        {
            SourceCodeInfo ssi = GetGenericSourceCodeInfo(PKDLLTypes.GrilleApp, ID);
            ssi.Path = sSourcePath + "\\GrilleApp\\" + ssi.ID.ToString();
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "ga");
            ssi.AssemblyName = m_sBrandDllPrefix + "GA" + ssi.ID.ToString();
            return ssi;
        }
        /// <summary>
        /// List variant that applies the same GrilleApp folder, ga DLL folder and GA assembly name
        /// to every row.
        /// </summary>
        public SourceCodeInfoList GetGrilleAppsSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.GrilleApp);
            foreach (SourceCodeInfo ssi in ssiList)
            {
                ssi.Path = sSourcePath + "\\GrilleApp\\" + ssi.ID.ToString();
                ssi.DLLPath = Path.Combine(m_sTestFolderPath, "ga");
                ssi.AssemblyName = m_sBrandDllPrefix + "GA" + ssi.ID.ToString();
            }
            return ssiList;
        }

        /// <summary>
        /// Grille patterns use the GrillePattern folder, the gp DLL folder and GP plus the ID, the
        /// same name form that InsertDynamicReferences puts in dynamic references.
        /// </summary>
        public SourceCodeInfo GetGrillePatternSourceCodeInfo(string sSourcePath, int ID)
        {
            SourceCodeInfo ssi = GetGenericSourceCodeInfo(PKDLLTypes.GrillePattern, ID);
            ssi.Path = sSourcePath + "\\GrillePattern\\" + ssi.ID.ToString();
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "gp");
            ssi.AssemblyName = m_sBrandDllPrefix + "GP" + ssi.ID.ToString();
            return ssi;
        }

        /// <summary>
        /// Lists every grille pattern, without the compile filter.
        /// </summary>
        public SourceCodeInfoList GetGrillePatternsSourceCodeInfo(string sSourcePath)
        {
            return GetGrillePatternsSourceCodeInfo(sSourcePath, false);
        }

        /// <summary>
        /// When bForCompile is set, keeps only the patterns GetUsedGrillePatterns returns. If none
        /// match, the full list is kept rather than an empty one.
        /// </summary>
        public SourceCodeInfoList GetGrillePatternsSourceCodeInfo(string sSourcePath, bool bForCompile)
        {
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.GrillePattern);

            if (bForCompile)
            {
                List<int> ListGPIs = GetUsedGrillePatterns();
                SourceCodeInfoList ssiCompileList = new SourceCodeInfoList();
                foreach (SourceCodeInfo ssi in ssiList)
                {
                    if (ListGPIs.Contains(ssi.ID))
                        ssiCompileList.Add(ssi);
                }
                if (ssiCompileList.Count > 0)
                    ssiList = ssiCompileList;
            }

            foreach (SourceCodeInfo ssi in ssiList)
            {
                ssi.Path = sSourcePath + "\\GrillePattern\\" + ssi.ID.ToString();
                ssi.DLLPath = Path.Combine(m_sTestFolderPath, "gp");
                ssi.AssemblyName = m_sBrandDllPrefix + "GP" + ssi.ID.ToString();
            }
            return ssiList;
        }

        /// <summary>
        /// Collects the grille patterns to compile: those attached to a window, plus every
        /// non-standard pattern, plus all of their ancestors.
        /// </summary>
        private List<int> GetUsedGrillePatterns()
        {
            // One connection serves both queries. Each reader is disposed before the next command
            // runs, because a connection allows only one open reader by default.
            SqlConnection connection = GetSqlConnection();
            SqlCommand oCommand;

            StringBuilder sqlCommand = new StringBuilder();
            List<int> lstGPIs = new List<int>();
            // get attached GPIs to window
            sqlCommand.Append(@"SELECT DISTINCT(GPI) FROM GrillePatternToWindow WITH (NOLOCK)");
            oCommand = new SqlCommand(sqlCommand.ToString(), connection);
            oCommand.CommandType = CommandType.Text;
            using (IDataReader oReader = oCommand.ExecuteReader())
            {
                while (oReader.Read())
                {
                    lstGPIs.Add(Convert.ToInt32(oReader["GPI"]));
                }
            }

            // get unattached GPIs
            sqlCommand = new StringBuilder();
            sqlCommand.Append(@"SELECT DISTINCT(GPI) FROM GrillePattern WITH (NOLOCK) WHERE IsStandardPattern = 0");
            oCommand = new SqlCommand(sqlCommand.ToString(), connection);
            oCommand.CommandType = CommandType.Text;
            using (IDataReader oReader = oCommand.ExecuteReader())
            {
                while (oReader.Read())
                {
                    // Patterns already found through windows are skipped, so the list holds no
                    // duplicates.
                    if (!lstGPIs.Contains(Convert.ToInt32(oReader["GPI"])))
                    {
                        lstGPIs.Add(Convert.ToInt32(oReader["GPI"]));
                    }
                }
            }

            // Closed before GetParentGPI opens its own connection.
            connection.Close();

            // find parents of attached GPIs
            List<int> lstParentGPIs = GetParentGPI(lstGPIs);
            // GetParentGPI excludes IDs already in the list, so appending its result keeps the IDs
            // unique.
            lstGPIs.AddRange(lstParentGPIs);

            return lstGPIs;
        }

        /// <summary>
        /// Finds all ancestors of the given patterns, one generation per query, returning only IDs
        /// not in FindGPIs. Example: for [5] where 5's parent is 3 and 3's is 1, the first level
        /// finds 3, the call with [5, 3] finds 1, and [5, 3, 1] finds none, giving [3, 1].
        /// </summary>
        private List<int> GetParentGPI(List<int> FindGPIs)
        {
            SqlConnection connection = GetSqlConnection();
            SqlCommand oCommand;

            StringBuilder sqlCommand = new StringBuilder();
            List<int> lstGPIs = new List<int>();
            StringBuilder sb = new StringBuilder();
            foreach (int GPI in FindGPIs)
            {
                if (sb.Length > 0)
                    sb.Append(",");
                sb.Append(GPI.ToString());
            }
            // An empty input list runs no query and returns an empty list.
            if (sb.Length > 0)
            {
                sqlCommand.Append(string.Format(@"SELECT GPI, ParentGrillePatternID FROM GrillePattern WITH (NOLOCK) WHERE GPI IN ({0})", sb.ToString()));
                oCommand = new SqlCommand(sqlCommand.ToString(), connection);
                oCommand.CommandType = CommandType.Text;
                using (IDataReader oReader = oCommand.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        int parentGPI = 0;
                        // NULL parents map to -1 and are dropped. Parents already searched or
                        // already found are skipped, which also ends the recursion on a cycle.
                        parentGPI = oReader["ParentGrillePatternID"] == DBNull.Value ? -1 : Convert.ToInt32(oReader["ParentGrillePatternID"]);
                        if (parentGPI >= 0 && !lstGPIs.Contains(parentGPI) && !FindGPIs.Contains(parentGPI))
                            lstGPIs.Add(parentGPI);
                    }
                }
                connection.Close();
                if (lstGPIs.Count > 0)
                {
                    // Recurses on the searched IDs together with the parents found so far, until a
                    // level finds none that are new.
                    List<int> lstSearched = new List<int>(FindGPIs);
                    lstSearched.AddRange(lstGPIs);
                    lstGPIs.AddRange(GetParentGPI(lstSearched));
                }
            }

            // SqlConnection.Close can be called again after the earlier close without error; on
            // the empty-input path, this is the only close.
            connection.Close();
            return lstGPIs;
        }

        /// <summary>
        /// Wrap objects use S\Wrap\ID, the wrap DLL folder and the assembly form WRAP plus the ID.
        /// </summary>
        public SourceCodeInfoList GetWrappingSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.Wrap);
            foreach (SourceCodeInfo ssi in ssiList)
            {
                ssi.Path = sSourcePath + "\\Wrap\\" + ssi.ID.ToString();
                ssi.DLLPath = Path.Combine(m_sTestFolderPath, "wrap");
                ssi.AssemblyName = m_sBrandDllPrefix + "WRAP" + ssi.ID.ToString();
            }
            return ssiList;
        }

        public SourceCodeInfo GetWrappingSourceCodeInfo(string sSourcePath, int ID)
        {
            SourceCodeInfo ssi = GetGenericSourceCodeInfo(PKDLLTypes.Wrap, ID);
            ssi.Path = sSourcePath + "\\Wrap\\" + ssi.ID.ToString();
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "wrap");
            ssi.AssemblyName = m_sBrandDllPrefix + "WRAP" + ssi.ID.ToString();
            return ssi;
        }

        /// <summary>
        /// Window layout: S\Window\ID, DLL folder w, assembly W plus the ID; the list variant below
        /// sets the same values on every row.
        /// </summary>
        public SourceCodeInfo GetWindowSourceCodeInfo(string sSourcePath, int ID)
        {
            SourceCodeInfo ssi = GetGenericSourceCodeInfo(PKDLLTypes.Window, ID);
            ssi.Path = sSourcePath + "\\Window\\" + ssi.ID.ToString();
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "w");
            ssi.AssemblyName = m_sBrandDllPrefix + "W" + ssi.ID.ToString();
            return ssi;
        }
        public SourceCodeInfoList GetWindowsSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.Window);
            foreach (SourceCodeInfo ssi in ssiList)
            {
                ssi.Path = sSourcePath + "\\Window\\" + ssi.ID.ToString();
                ssi.DLLPath = Path.Combine(m_sTestFolderPath, "w");
                ssi.AssemblyName = m_sBrandDllPrefix + "W" + ssi.ID.ToString();
            }
            return ssiList;
        }

        /// <summary>
        /// Windowsets use the WindowSet folder, the ws DLL folder and WS plus the ID, the same
        /// assembly form that UpdateProjectForCopy writes.
        /// </summary>
        public SourceCodeInfoList GetWindowsetsSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.Windowset);
            foreach (SourceCodeInfo ssi in ssiList)
            {
                ssi.Path = sSourcePath + "\\WindowSet\\" + ssi.ID.ToString();
                ssi.DLLPath = Path.Combine(m_sTestFolderPath, "ws");
                ssi.AssemblyName = m_sBrandDllPrefix + "WS" + ssi.ID.ToString();
            }
            return ssiList;
        }
        public SourceCodeInfo GetWindowsetSourceCodeInfo(string sSourcePath, int ID)
        {
            SourceCodeInfo ssi = GetGenericSourceCodeInfo(PKDLLTypes.Windowset, ID);
            ssi.Path = sSourcePath + "\\WindowSet\\" + ssi.ID.ToString();
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "ws");
            ssi.AssemblyName = m_sBrandDllPrefix + "WS" + ssi.ID.ToString();
            return ssi;
        }

        /// <summary>
        /// PKLibrary folders sit inside the Library folder as S\Library\ID and share the library
        /// DLL folder with the Library object; the PK plus ID assembly names keep their outputs
        /// apart.
        /// </summary>
        public SourceCodeInfo GetPKLibrarySourceCodeInfo(string sSourcePath, int ID)
        {
            SourceCodeInfo ssi = GetGenericSourceCodeInfo(PKDLLTypes.PKLibrary, ID);
            ssi.Path = sSourcePath + "\\Library\\" + ssi.ID.ToString();
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "library");
            ssi.AssemblyName = m_sBrandDllPrefix + "PK" + ssi.ID.ToString();
            return ssi;
        }
        public SourceCodeInfoList GetPKLibrarySourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.PKLibrary);
            foreach (SourceCodeInfo ssi in ssiList)
            {
                ssi.Path = sSourcePath + "\\Library\\" + ssi.ID.ToString();
                ssi.DLLPath = Path.Combine(m_sTestFolderPath, "library");
                ssi.AssemblyName = m_sBrandDllPrefix + "PK" + ssi.ID.ToString();
            }
            return ssiList;
        }

        /// <summary>
        /// GrilleEngine is a single object: the first row is taken, or an ID-0 placeholder when the
        /// table is empty, and neither its folder nor its assembly name carries an ID.
        /// </summary>
        public SourceCodeInfo GetGrilleEngineSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfo ssi;
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.GrilleEngine);
            if (ssiList.Count == 0)
            {
                ssi = new SourceCodeInfo();
                ssi.PKDLLType = PKDLLTypes.GrilleEngine;
                // Matches the ID - name display form that ReadSourceCodeInfo builds.
                ssi.DisplayName = "0 - GrilleEngine";
            }
            else
                ssi = ssiList[0];

            // Replaces the ID-based Name from ReadSourceCodeInfo, so the default files are named
            // GrilleEngine.vb and GrilleEngine.vbproj rather than after an ID.
            ssi.Name = "GrilleEngine";
            ssi.Path = sSourcePath + "\\GrilleEngine";
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "ge"); ;
            ssi.AssemblyName = m_sBrandDllPrefix + "GrilleEngine";

            return ssi;
        }

        /// <summary>
        /// Same single-object pattern as GrilleEngine, with WindowGroup folders and the assembly
        /// name WindowGroup.
        /// </summary>
        public SourceCodeInfo GetWindowGroupSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfo ssi;
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.WindowGroup);
            if (ssiList.Count == 0)
            {
                ssi = new SourceCodeInfo();
                ssi.PKDLLType = PKDLLTypes.WindowGroup;
                ssi.DisplayName = "0 - WindowGroup";
            }
            else
                ssi = ssiList[0];

            ssi.Name = "WindowGroup";
            ssi.Path = sSourcePath + "\\WindowGroup";
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "windowgroup"); ;
            ssi.AssemblyName = m_sBrandDllPrefix + "WindowGroup";

            return ssi;
        }

        /// <summary>
        /// Same single-object pattern, with Common folders; default files become Common.vb and
        /// Common.vbproj.
        /// </summary>
        public SourceCodeInfo GetCommonSourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfo ssi;
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.Common);
            if (ssiList.Count == 0)
            {
                ssi = new SourceCodeInfo();
                ssi.PKDLLType = PKDLLTypes.Common;
                ssi.DisplayName = "0 - Common";
            }
            else
                ssi = ssiList[0];

            ssi.Name = "Common";
            ssi.Path = sSourcePath + "\\Common";
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "common"); ;
            ssi.AssemblyName = m_sBrandDllPrefix + "Common";

            return ssi;
        }

        /// <summary>
        /// Same single-object pattern. It uses the library DLL folder that PKLibrary objects share,
        /// and its source folder is the parent of theirs.
        /// </summary>
        public SourceCodeInfo GetLibrarySourceCodeInfo(string sSourcePath)
        {
            SourceCodeInfo ssi;
            SourceCodeInfoList ssiList = GetGenericSourceCodeInfo(PKDLLTypes.Library);
            if (ssiList.Count == 0)
            {
                ssi = new SourceCodeInfo();
                ssi.PKDLLType = PKDLLTypes.Library;
                ssi.DisplayName = "0 - Library";
            }
            else
                ssi = ssiList[0];

            ssi.Name = "Library";
            ssi.Path = sSourcePath + "\\Library";
            ssi.DLLPath = Path.Combine(m_sTestFolderPath, "library");
            ssi.AssemblyName = m_sBrandDllPrefix + "Library";

            return ssi;
        }

        /// <summary>
        /// Builds the info select. Column order is fixed because ReadSourceCodeInfo reads by
        /// position: 0 ID, 1 DisplayName, 2 LockID, 3 LockDate, 4 LastScriptModified, 5
        /// LastReleased, 6 AllowUpgrade, 7 ScriptNotes, 8 CheckOutUserID, 9 CheckOutLockDate, 10
        /// DevelopmentType.
        /// </summary>
        private string GetSourceCodeInfoQuery(PKDLLTypes Type, bool GetAll, int ID)
        {
            string IDCol = GetIDColumnName(Type);

            string sql = "SELECT " + IDCol + @" as ID, "
                + GetNameColumnName(Type) + @" as DisplayName, LockID, LockDate, LastScriptModified, LastReleased";
            // Version 22 is above 18, so whenever the lock columns are added, the notes columns
            // are already present and positions 8 to 10 hold.
            if (GetDBSchema() >= SCHEMA_VERSION_SCRIPTNOTES)
                sql += ", AllowUpgrade, ScriptNotes";

            if (GetDBSchema() >= SCHEMA_VERSION_SCRIPTBACKUP)
            {
                sql += ", CheckOutUserID, CheckOutLockDate ";
                if (Type == PKDLLTypes.PKLibrary)
                    sql += ", DevelopmentType ";
            }

            sql += " FROM " + GetTableName(Type);
            // Example: Window 4 on schema 22 gives SELECT WindowID as ID, Name as DisplayName,
            // ..., CheckOutUserID, CheckOutLockDate FROM Windows WHERE WindowID = 4.
            if (!GetAll)
                sql += " WHERE " + IDCol + " = " + ID;

            return sql;
        }

        private SourceCodeInfo GetGenericSourceCodeInfo(PKDLLTypes Type, int ID)
        {
            SourceCodeInfo ssi;
            string sql = GetSourceCodeInfoQuery(Type, false, ID);

            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            SqlDataReader dr = cmd.ExecuteReader();

            // Only the first row is read. A missing row yields an info with only its type and ID,
            // so Name and DisplayName stay unset.
            if (dr.Read())
            {
                ssi = ReadSourceCodeInfo(dr, Type);
            }
            else
            {
                ssi = new SourceCodeInfo();
                ssi.PKDLLType = Type;
                ssi.ID = ID;
            }
            dr.Close();
            dc.Close();
            return ssi;
        }

        /// <summary>
        /// Reads every row of the type's table in whatever order the database returns, with no
        /// sort.
        /// </summary>
        private SourceCodeInfoList GetGenericSourceCodeInfo(PKDLLTypes Type)
        {
            SourceCodeInfoList ssiList = new SourceCodeInfoList();

            string sql = GetSourceCodeInfoQuery(Type, true, 0);

            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            SqlDataReader dr = cmd.ExecuteReader();

            while (dr.Read())
            {
                ssiList.Add(ReadSourceCodeInfo(dr, Type));
            }
            dr.Close();
            dc.Close();

            return ssiList;
        }

        private SourceCodeInfo ReadSourceCodeInfo(SqlDataReader r, PKDLLTypes Type)
        {
            SourceCodeInfo ssi = new SourceCodeInfo();
            ssi.PKDLLType = Type;
            ssi.ID = r.GetInt32(0);

            // Name starts as the ID text, which the single-object getters replace. DisplayName
            // becomes, for example, 12 - Sample when a name exists, and just 12 otherwise.
            ssi.Name = ssi.ID.ToString();
            ssi.DisplayName = ssi.Name;
            if (!r.IsDBNull(1))
            {
                ssi.DisplayName = ssi.DisplayName + " - " + r.GetString(1);
            }

            // The legacy LockID and LockDate columns are read first. From schema 22 on,
            // CheckOutUserID and CheckOutLockDate replace them, with null meaning Guid.Empty and
            // DateTime.MinValue.
            if (!r.IsDBNull(2))
                ssi.LockID = r.GetGuid(2);
            if (!r.IsDBNull(3))
                ssi.LockTime = r.GetDateTime(3);
            if (!r.IsDBNull(4))
                ssi.LastScriptModified = r.GetDateTime(4);
            if (!r.IsDBNull(5))
                ssi.LastReleased = r.GetDateTime(5);
            if (GetDBSchema() >= SCHEMA_VERSION_SCRIPTNOTES)
            {
                // AllowUpgrade is a byte column where any nonzero value means true. NULL, which
                // SaveAllowUpgradeFlag writes for false, leaves the default.
                if (!r.IsDBNull(6))
                    ssi.AllowUpgrade = Convert.ToBoolean(r.GetByte(6));
                if (!r.IsDBNull(7))
                    ssi.Notes = r.GetString(7);
            }

            if (GetDBSchema() >= SCHEMA_VERSION_SCRIPTBACKUP)
            {
                if (!r.IsDBNull(8))
                    ssi.LockID = r.GetGuid(8);
                else
                    ssi.LockID = Guid.Empty;
                if (!r.IsDBNull(9))
                    ssi.LockTime = r.GetDateTime(9);
                else
                    ssi.LockTime = DateTime.MinValue;
                // Convert accepts whatever integer width the DevelopmentType column has before the
                // enum cast.
                if (Type == PKDLLTypes.PKLibrary && !r.IsDBNull(10))
                    ssi.PKDevelopmentType = (DevelopmentTypes)Convert.ToInt32(r[10]);
            }

            return ssi;
        }

        /// <summary>
        /// Reads the stored project text, or empty when the row or value is missing. With
        /// ConvertToLatest the text is converted and upgraded; CheckInCode asks for the raw text so
        /// its comparison sees what is stored.
        /// </summary>
        private string GetProject(SourceCodeInfo info, bool ConvertToLatest)
        {
            string retVal = "";
            string sql = "";
            switch (info.PKDLLType)
            {
                case PKDLLTypes.Common:
                    sql = "select Project from Common  WITH (NOLOCK) where id = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleApp:
                    sql = "select Project from GrilleApp  WITH (NOLOCK) where GAI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleEngine:
                    sql = "select Project from GrilleEngine  WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrillePattern:
                    sql = "select Project from GrillePattern  WITH (NOLOCK) where GPI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Library:
                    sql = "select Project from Library  WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Parametric:
                    sql = "select Project from Parametrics  WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.PKLibrary:
                    sql = "select Project from PKLibrary  WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Window:
                    sql = "select Project from Windows  WITH (NOLOCK) where windowID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.WindowGroup:
                    sql = "select Project from WindowGroup  WITH (NOLOCK) where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Windowset:
                    sql = "select Project from windowsets  WITH (NOLOCK) where windowsetID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Wrap:
                    sql = "select Project from wrapping  WITH (NOLOCK) where wrapID = " + info.ID.ToString();
                    break;
            }
            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            SqlDataReader dr = cmd.ExecuteReader();

            if (dr.Read())
            {
                if (!dr.IsDBNull(0))
                    retVal = dr.GetString(0);
            }

            dr.Close();
            dc.Close();

            if (ConvertToLatest)
            {
                // Old VSA projects are rebuilt from their namespace and references. MSBuild
                // projects that hold a hard-coded projects path lose the per-user settings that
                // the generated .user file supplies. Both tests are case-sensitive.
                if (retVal.Contains(m_sVSAProject))
                    retVal = ConvertToVBNetProject(retVal, info.Name, info.DLLPath, info.AssemblyName);
                else if (retVal.Contains(@"c:\PROJECTS\") || retVal.Contains(Constants.GeneralConstants.DEBUGProjectsDirectory))
                    retVal = RemoveUserSettingsFromProject(retVal);

                // Empty text skips the upgrade, so a missing project stays empty and
                // WriteDLLScriptsAndProjects writes a default one.
                if (!string.IsNullOrEmpty(retVal)) retVal = UpdateVBNetProject(retVal, info);
            }

            return retVal;
        } // method - GetProject(SourceCodeInfo info, bool ConvertToLatest)

        /******86024 Must be able to Pull Down Source in VS 2015 after brands merge*******
        *  We need to make sure that the .vbproj file is fully compatible with the VS 2015 MSBuild environment.
        *  If a brand originally checked in their project from an old version of PP1, they would never be able to build in VS 2015 at all!
        *  "An abort message "CSC is an unexpected switch" error appears while building it.
        */
        private string UpdateVBNetProject(string projectXML, SourceCodeInfo info)
        {
            string newProjectXML;

            try
            {
                bool modified = false;

                XmlDocument projectDoc = new XmlDocument();
                projectDoc.LoadXml(projectXML);

                XmlNamespaceManager xmlns = new XmlNamespaceManager(projectDoc.NameTable);
                xmlns.AddNamespace("def", VISUAL_STUDIO_PROJECT_NAMESPACE);

                // Written as X ? true : modified rather than with || so that each helper always
                // runs; once true, modified stays true.
                modified = AddRequiredReferencesVBNet(projectDoc) ? true : modified;
                modified = SetBrandInformationForProject(projectDoc, info.AssemblyName) ? true : modified;

                //fix the ToolsVersion, as it might be less than 12.0 for brand projects
                XmlAttribute xmlAttribute = projectDoc.DocumentElement.Attributes["ToolsVersion"];
                // A missing ToolsVersion attribute is added as 12.0 and counts as a modification.
                if (xmlAttribute == null)
                {
                    xmlAttribute = projectDoc.CreateAttribute("ToolsVersion");
                    xmlAttribute.Value = "12.0";
                    projectDoc.DocumentElement.Attributes.Append(xmlAttribute);
                    modified = true;
                }
                else
                {
                    //update the tools version if it's less than 12.0 -
                    //Version will never be unspecified here. If it's not a valid version #, this will fail and continue
                    Version toolsVersion;
                    // Example: 4.0 becomes 12.0, 14.0 is kept, and a value Version cannot parse is
                    // left as it is.
                    if (Version.TryParse(xmlAttribute.Value, out toolsVersion) && toolsVersion < new Version(12, 0))
                    {
                        xmlAttribute.Value = "12.0";
                        modified = true;
                    }
                }

                //update the TargetFrameworkVersion, setting it to a minimum of 4.5.2
                //Look for a value to update first
                bool isFrameworkVersionPresent = false;
                // The def prefix binds the MSBuild namespace, so a project outside that namespace
                // matches nothing here or in the PropertyGroup search below and gets no framework
                // change.
                XmlNodeList xmlNodeList = projectDoc.DocumentElement.SelectNodes("def:PropertyGroup/def:TargetFrameworkVersion", xmlns);
                foreach (XmlNode targetFrameworkNode in xmlNodeList)
                {
                    //there should never be more than 1 TargetFrameworkVersion node present under PropertyGroup elements,
                    //but loop through anyway to be safe.
                    if (targetFrameworkNode.NodeType == XmlNodeType.Element)
                    {
                        isFrameworkVersionPresent = true;

                        string version = targetFrameworkNode.InnerText;
                        Version frameworkVersion;
                        // Only values with a leading v are compared: v4.0 becomes v4.5.2 and
                        // v4.6.1 is kept. A value without the v is left alone but still counts as
                        // present, so no second element is added.
                        if (!String.IsNullOrEmpty(version) && version[0] == 'v' && Version.TryParse(version.Substring(1), out frameworkVersion) && frameworkVersion < new Version(4, 5, 2))
                        {
                            targetFrameworkNode.InnerText = "v4.5.2";
                            modified = true;
                        }
                    }
                }

                //If no TargetFrameworkVersion element is present, add a new one (PropertyGroup cannot have a Condition attribute)
                if (!isFrameworkVersionPresent)
                {
                    //find the first PropertyGroup element that does not have a Condition attribute
                    xmlNodeList = projectDoc.DocumentElement.SelectNodes("def:PropertyGroup", xmlns);
                    foreach (XmlNode propGroupXmlNode in xmlNodeList)
                    {
                        if (propGroupXmlNode.NodeType == XmlNodeType.Element)
                        {
                            XmlElement propGroupElement = (XmlElement)propGroupXmlNode;
                            if (!propGroupElement.HasAttribute("Condition"))
                            {
                                // Created in the MSBuild namespace so it serialises without an
                                // empty xmlns.
                                XmlElement targetFrameworkElement = projectDoc.CreateElement("", "TargetFrameworkVersion", VISUAL_STUDIO_PROJECT_NAMESPACE);
                                targetFrameworkElement.InnerText = "v4.5.2";
                                propGroupElement.AppendChild(targetFrameworkElement);
                                modified = true;
                                break; //added the element, stop searching
                            }
                        }
                    }
                }

                // A project that needed no change comes back as the same string, so writing it out
                // does not reformat the stored layout.
                if (modified)
                    newProjectXML = XmlSettingHelper.DocumentToString(projectDoc); // pretty print
                else
                    newProjectXML = projectXML;

            }
            catch (System.Xml.XmlException)
            {
                // not Xml, bail, we don't have to care what it would be
                newProjectXML = projectXML;
            }

            return newProjectXML;
        }

        /// <summary>
        /// Public entry that adds required references in place. VSA projects get the app
        /// configuration reference in their References list; MSBuild projects go through
        /// AddRequiredReferencesVBNet. Null or empty text is left alone, and non-XML text makes
        /// LoadXml throw out of this method.
        /// </summary>
        public static void AddRequiredReferences(ref string ProjectXML)
        {
            if (!string.IsNullOrEmpty(ProjectXML))
            {
                bool modified = false;
                XmlDocument projectDoc = new XmlDocument();
                projectDoc.LoadXml(ProjectXML);
                if (ProjectXML.Contains(m_sVSAProject))
                {
                    // The VSA format has no namespace, so plain paths match. A project without a
                    // References node is left unchanged.
                    XmlNode references = projectDoc.DocumentElement.SelectSingleNode("VisualBasic/Build/References");
                    if (references != null)
                    {
                        XmlNode paradigmPlusServerManager = references.SelectSingleNode("Reference[@AssemblyName=\"ParadigmPlusAppConfig\"]");
                        if (paradigmPlusServerManager == null)
                        {
                            XmlElement referencesElement = projectDoc.CreateElement("Reference");
                            referencesElement.SetAttribute("Name", "ParadigmPlusAppConfig");
                            referencesElement.SetAttribute("AssemblyName", "ParadigmPlusAppConfig");
                            references.AppendChild(referencesElement);
                            modified = true;
                        }
                    }
                }
                else
                {
                    modified = AddRequiredReferencesVBNet(projectDoc) ? true : modified;
                }

                // Written back with OuterXml, without the pretty printing that UpdateVBNetProject
                // applies.
                if (modified)
                    ProjectXML = projectDoc.OuterXml;
            }
        }

        /// <summary>
        /// Adds the app configuration and System.Core references, each with Private False, when no
        /// ItemGroup already has them, and returns whether anything was added.
        /// </summary>
        private static bool AddRequiredReferencesVBNet(XmlDocument projectDoc)
        {
            bool wasUpdated = false;
            XmlNamespaceManager xmlns = new XmlNamespaceManager(projectDoc.NameTable);
            xmlns.AddNamespace("def", VISUAL_STUDIO_PROJECT_NAMESPACE);

            // Find the item group that contains the references list
            XmlNode references = projectDoc.DocumentElement.SelectSingleNode("def:ItemGroup/def:Reference", xmlns);
            if (references != null) // items exist in the project
            {
                references = references.ParentNode;

                // Extended properties
                XmlNode paradigmPlusServerManager = projectDoc.DocumentElement.SelectSingleNode("def:ItemGroup/def:Reference[@Include=\"ParadigmPlusAppConfig\"]", xmlns);
                if (paradigmPlusServerManager == null)
                {
                    XmlElement paradigmPlusServerManagerElement = projectDoc.CreateElement(
                        "", "Reference", VISUAL_STUDIO_PROJECT_NAMESPACE);
                    paradigmPlusServerManagerElement.SetAttribute("Include", "ParadigmPlusAppConfig");

                    XmlElement paradigmPlusServerManagerPrivateElement = projectDoc.CreateElement(
                        "", "Private", VISUAL_STUDIO_PROJECT_NAMESPACE);
                    paradigmPlusServerManagerPrivateElement.InnerText = "False";

                    paradigmPlusServerManagerElement.AppendChild(paradigmPlusServerManagerPrivateElement);
                    references.AppendChild(paradigmPlusServerManagerElement);

                    wasUpdated = true;
                }

                // Both searches cover every ItemGroup, so a reference already present in another
                // group is not added again.
                XmlNode xmlSystemCore = projectDoc.DocumentElement.SelectSingleNode("def:ItemGroup/def:Reference[@Include=\"System.Core\"]", xmlns);
                if (xmlSystemCore == null)
                {
                    XmlElement xmlSystemCoreElement = projectDoc.CreateElement(
                        "", "Reference", VISUAL_STUDIO_PROJECT_NAMESPACE);
                    xmlSystemCoreElement.SetAttribute("Include", "System.Core");

                    XmlElement xmlSystemCorePrivateElement = projectDoc.CreateElement(
                        "", "Private", VISUAL_STUDIO_PROJECT_NAMESPACE);
                    xmlSystemCorePrivateElement.InnerText = "False";

                    xmlSystemCoreElement.AppendChild(xmlSystemCorePrivateElement);
                    references.AppendChild(xmlSystemCoreElement);

                    wasUpdated = true;
                }
            }

            return wasUpdated;
        }

        /// <summary>
        /// Streams the Script column to a temporary file in chunks, reads it back, then applies
        /// FixNewlines and AddRequiredImports. Returns empty for an unlisted type, a missing row, a
        /// NULL script or a cancelled read.
        /// </summary>
        private string GetSourceCode(SourceCodeInfo info, BackgroundWorker BackgroundThread, int? SourceRetrievalTimeoutSeconds)
        {
            string retVal = string.Empty;
            string tableName = string.Empty;
            string idColumn = string.Empty;
            switch (info.PKDLLType)
            {
                case PKDLLTypes.Common:
                    tableName = "Common";
                    idColumn = "id";
                    break;

                case PKDLLTypes.GrilleApp:
                    tableName = "GrilleApp";
                    idColumn = "GAI";
                    break;

                case PKDLLTypes.GrilleEngine:
                    tableName = "GrilleEngine";
                    idColumn = "ID";
                    break;

                case PKDLLTypes.GrillePattern:
                    tableName = "GrillePattern";
                    idColumn = "GPI";
                    break;

                case PKDLLTypes.Library:
                    tableName = "Library";
                    idColumn = "ID";
                    break;

                case PKDLLTypes.Parametric:
                    tableName = "Parametrics";
                    idColumn = "ID";
                    break;

                case PKDLLTypes.PKLibrary:
                    tableName = "PKLibrary";
                    idColumn = "ID";
                    break;

                case PKDLLTypes.Window:
                    tableName = "Windows";
                    idColumn = "windowID";
                    break;

                case PKDLLTypes.WindowGroup:
                    tableName = "WindowGroup";
                    idColumn = "ID";
                    break;

                case PKDLLTypes.Windowset:
                    tableName = "windowsets";
                    idColumn = "windowsetID";
                    break;

                case PKDLLTypes.Wrap:
                    tableName = "wrapping";
                    idColumn = "wrapID";
                    break;
            }

            if (!string.IsNullOrEmpty(tableName))
            {
                long bytesProcessed = 0;

                // GetTempFileName creates an empty file, which the writer then opens for
                // appending; the finally block deletes it whatever happens.
                string tempFilePath = System.IO.Path.GetTempFileName();
                try
                {
                    // Open a connection
                    using (SqlConnection connection = GetSqlConnection())
                    {
                        // Open a command
                        using (SqlCommand command = new SqlCommand(
                            "SELECT Script FROM " + tableName +
                                " WITH (NOLOCK) WHERE " + idColumn + " = @ID AND Script IS NOT NULL", connection))
                        {
                            System.Data.SqlClient.SqlParameter param = new System.Data.SqlClient.SqlParameter("@ID", SqlDbType.Int);
                            param.Value = info.ID.ToString();
                            command.Parameters.Add(param);

                            // Set the command behaviour to sequential, so we can do sequential read
                            command.CommandTimeout = SourceRetrievalTimeoutSeconds != null ? SourceRetrievalTimeoutSeconds.Value : m_iCommandTimeout;
                            // A timeout given by the caller replaces the default 240 seconds for
                            // this query only. SequentialAccess lets GetChars read the large
                            // Script value piece by piece instead of buffering the whole row.
                            using (SqlDataReader reader = command.ExecuteReader(System.Data.CommandBehavior.SequentialAccess))
                            {
                                // Read row
                                if (reader.Read())
                                {
                                    // Chunk size in characters; despite the variable names,
                                    // GetChars counts characters, not bytes.
                                    int bufferSize = 42000;
                                    // Size of the BLOB buffer.
                                    char[] outbyte = new char[bufferSize];
                                    // Reset the starting byte for the new BLOB.
                                    bytesProcessed = 0;
                                    int bytesRead = 0;

                                    // Copy data
                                    using (StreamWriter writer = new StreamWriter(tempFilePath, true, Encoding.Default))
                                    {
                                        // Read the bytes into outbyte[] and retain the number of bytes returned.
                                        do
                                        {
                                            // Cancellation is checked before each chunk. A break
                                            // leaves a partial temp file, which the check after
                                            // the loop then refuses to read.
                                            if (BackgroundThread != null && BackgroundThread.CancellationPending)
                                                break;

                                            // Example: a 100000-character script reads 42000,
                                            // 42000 and 16000, and the short last chunk ends the
                                            // loop. A script of exactly 84000 characters needs a
                                            // third call, which returns 0.
                                            bytesRead = (int)reader.GetChars(0, bytesProcessed, outbyte, 0, bufferSize);
                                            if (bytesRead > 0)
                                            {
                                                writer.Write(outbyte, 0, bytesRead);
                                            }
                                            bytesProcessed += bytesRead;
                                            // Continue while there are bytes beyond the size of the buffer.
                                        } while (bufferSize == bytesRead);
                                    } // using writer
                                } // if (reader.Read())
                            } // using reader
                        } // using command
                    } // using connection

                    if (bytesProcessed > 0)
                    {
                        // Rechecked here so that a cancelled download returns empty instead of a
                        // truncated script.
                        if (BackgroundThread == null || !BackgroundThread.CancellationPending)
                        {
                            using (StreamReader stream = new StreamReader(tempFilePath, System.Text.Encoding.Default))
                            {
                                retVal = stream.ReadToEnd();
                                retVal = FixNewlines(retVal);

                                retVal = AddRequiredImports(retVal);
                            } // using stream
                        }
                    }
                }
                finally
                {
                    if (System.IO.File.Exists(tempFilePath))
                        System.IO.File.Delete(tempFilePath);

                }
            }
            return retVal;
        }
        /// <summary>
        /// Refreshes the local folder of one object in a fixed order: source from the database,
        /// which can be cancelled, then the project, then user settings. A missing script or
        /// project is replaced by a generated default.
        /// </summary>
        private void WriteDLLScriptsAndProjects(SourceCodeInfo info, bool KeepUserSettings, BackgroundWorker BackgroundThread, int? SourceRetrievalTimeoutSeconds)
        {
            string SourceCode = GetSourceCode(info, BackgroundThread, SourceRetrievalTimeoutSeconds);

            // Returning here, before any file is touched, keeps a cancelled download from
            // overwriting local files.
            if ((BackgroundThread != null) && (BackgroundThread.CancellationPending))
                return;

            string Project = GetProject(info, true);

            if (SourceCode != null && SourceCode.Length > 0)
            {
                //Backup any current codes
                WriteFile(info.Path, info.SourceFileName, SourceCode, true);
            }
            else
            {
                // The grille pattern table must be loaded before defaults are generated, because
                // the grille pattern source and project defaults look up parents in it; it is
                // reloaded for each default created.
                GetGrilleParentIDs();
                CreateDefaultSourceFile(info);
            }

            if (Project != null && Project.Length > 0)
            {
                // The project is written without a backup, unlike the script.
                WriteFile(info.Path, info.ProjectFileName, Project);
            }
            else
            {
                GetGrilleParentIDs();
                CreateDefaultProjectFile(info);
            }

            // KeepUserSettings keeps an existing .user file; a missing one is always created.
            if (!KeepUserSettings || !info.UserSettingsExist()) // ignore current settings, refresh it
                WriteFile(info.Path, info.UserSettingsFileName, GetDefaultUserFile(info));
        }

        /// <summary>
        /// Rewrites a Windowset project for a copy: assembly WS plus NewID, documentation file WS
        /// plus NewID plus .xml, a new ProjectGuid, and the first Compile item of each ItemGroup
        /// pointing at NewID.vb. Example: NewID 42 gives WS42 and 42.vb; no brand prefix is added.
        /// </summary>
        public string UpdateProjectForCopy(string Project, string NewID)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(Project);

            // Find the PropertyGroup node it's a fair assumption
            // that only one PropertyGroup existis in a project
            foreach (XmlNode topNode in doc.DocumentElement.ChildNodes)
            {
                // Names are compared in lower case, and Name carries no prefix in a
                // default-namespace project, so PropertyGroup matches.
                if (topNode.Name.ToLower() == "propertygroup")
                {
                    foreach (XmlNode chileNode in topNode.ChildNodes)
                    {
                        if (chileNode.Name.ToLower() == "assemblyname")
                        {
                            chileNode.InnerText = "WS" + NewID;
                        }
                        else if (chileNode.Name.ToLower() == "documentationfile")
                        {
                            chileNode.InnerText = "WS" + NewID + ".xml";
                        }
                        else if (chileNode.Name.ToLower() == "projectguid")
                        {
                            chileNode.InnerText = Guid.NewGuid().ToString();
                        }
                    }
                }

                if (topNode.Name.ToLower() == "itemgroup")
                {
                    foreach (XmlNode child in topNode.ChildNodes)
                    {
                        if (child.Name.ToLower() == "compile")
                        {
                            child.Attributes["Include"].Value = NewID + ".vb";
                            break;
                        }
                    }
                }
            }

            // Returns only the root element's XML, without any XML declaration.
            return doc.DocumentElement.OuterXml;
        }

        /// <summary>
        /// Reads RootNamespace from the PropertyGroups. The break leaves only the inner loop, so
        /// when several groups set it the last one wins; empty is returned when none does.
        /// </summary>
        public string GetNameSpaceFromProject(string Project)
        {
            string strNameSpace = "";
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(Project);

            // Find the PropertyGroup node it's a fair assumption
            // that only one PropertyGroup existis in a project
            foreach (XmlNode topNode in doc.DocumentElement.ChildNodes)
            {
                if (topNode.Name == "PropertyGroup")
                {
                    foreach (XmlNode chileNode in topNode.ChildNodes)
                    {
                        if (chileNode.Name == "RootNamespace")
                        {
                            strNameSpace = chileNode.InnerText;
                            break;
                        }
                    }
                }
            }

            return strNameSpace;
        }
        /// <summary>
        /// Lists static references as file names, Include plus .dll, so System.Xml becomes
        /// System.Xml.dll. Parametric, MullWindowGroup and dynamic references are left out. Element
        /// names must match exactly, so unprefixed names are expected.
        /// </summary>
        public string[] GetReferencesFromProject(string Project)
        {
            List<string> strReferences = new List<string>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(Project);

            // Find the References element node it's a fair assumption
            // that only one elemnet exists
            foreach (XmlNode topNode in doc.DocumentElement.ChildNodes)
            {
                if (topNode.Name == "ItemGroup")
                {
                    foreach (XmlNode chileNode in topNode.ChildNodes)
                    {
                        if (chileNode.Name == "Reference")
                        {
                            string strDLLName = chileNode.Attributes["Include"].Value + ".dll";
                            bool referenceNeeded = false;
                            if (!strDLLName.Contains(@"Parametric")
                                && !strDLLName.Contains(@"MullWindowGroup.dll")
                                && !IsReferenceDynamic(chileNode))
                                referenceNeeded = true;

                            // Don't add dynamic references
                            if (referenceNeeded)
                                strReferences.Add(strDLLName);
                        }
                    }
                }
            }

            return strReferences.ToArray();
        }

        /// <summary>
        /// Counterpart that keeps only dynamic references and prefixes the given folder, so folder
        /// D and reference GP3 give D\GP3.dll.
        /// </summary>
        public string[] GetDynamicReferencesFromProject(string DynamicLocation, string Project)
        {
            List<string> strReferences = new List<string>();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(Project);

            // Find the References element node it's a fair assumption
            // that only one elemnet exists
            foreach (XmlNode topNode in doc.DocumentElement.ChildNodes)
            {
                if (topNode.Name == "ItemGroup")
                {
                    foreach (XmlNode chileNode in topNode.ChildNodes)
                    {
                        if (chileNode.Name == "Reference")
                        {
                            string strDLLName = chileNode.Attributes["Include"].Value + ".dll";
                            bool referenceNeeded = false;
                            if (!strDLLName.Contains(@"Parametric")
                                && !strDLLName.Contains(@"MullWindowGroup.dll")
                                && IsReferenceDynamic(chileNode))
                                referenceNeeded = true;

                            if (referenceNeeded)
                                strReferences.Add(DynamicLocation + "\\" + strDLLName);
                        }
                    }
                }
            }

            return strReferences.ToArray();
        }

        /// <summary>
        /// A reference is dynamic when it has a DynamicReference child whose text is exactly True,
        /// as InsertDynamicReferences writes it.
        /// </summary>
        private bool IsReferenceDynamic(XmlNode SourceNode)
        {
            bool retVal = false;
            if (SourceNode.Name == "Reference")
            {
                foreach (XmlNode child in SourceNode.ChildNodes)
                {
                    if (child.Name == "DynamicReference" && child.InnerText == "True")
                        retVal = true;
                }
            }

            return retVal;
        }

        /// <summary>
        /// Makes sure the local files exist, then opens the project. Missing files are downloaded
        /// and a missing user file is regenerated. If the source or project is still missing or
        /// empty, defaults are generated before the editor starts.
        /// </summary>
        public void RunScriptEditor(SourceCodeInfo ssi, Guid UserID, bool KeepUserSettings)
        {
            string SourceCode = null;
            string Project = null;

            if (!ssi.SourceCodeFileExists() || !ssi.ProjectFileExists())
            {
                // This download is skipped when the caller holds the lock and the source file
                // exists, so a missing project next to an existing source file is filled in by
                // CreateDefaultProjectAndScript below.
                GetSourceCode(ssi, UserID, KeepUserSettings);
            }
            else if (!ssi.UserSettingsExist())
            {
                WriteFile(ssi.Path, ssi.UserSettingsFileName, GetDefaultUserFile(ssi));
            }

            SourceCode = ssi.GetSourceFromFile();
            Project = ssi.GetProjectFromFile();
            if (Project != null && SourceCode != null && Project.Length > 0 && SourceCode.Length > 0)
            {
                RunSourceEditor(ssi);
            }
            else
            {
                CreateDefaultProjectAndScript(ssi, KeepUserSettings);
                RunSourceEditor(ssi);
            }
        }

        /// <summary>
        /// Creates only the pieces that are missing; existing source and project files are not
        /// overwritten here.
        /// </summary>
        private void CreateDefaultProjectAndScript(SourceCodeInfo ssi, bool KeepUserSettings)
        {
            if (!ssi.SourceCodeFileExists())
                CreateDefaultSourceFile(ssi);

            if (!ssi.ProjectFileExists())
                CreateDefaultProjectFile(ssi);

            if (!KeepUserSettings || !ssi.UserSettingsExist()) // ignore current settings, get new settings
                WriteFile(ssi.Path, ssi.UserSettingsFileName, GetDefaultUserFile(ssi));

        }

        /// <summary>
        /// Builds a starter VB file per type from the default Imports, a namespace and a class
        /// inheriting the type's base class, and writes it as Name.vb, backing up any earlier file.
        /// Example: Window 8 gives class WID8 inheriting Window in the LoadedWindows namespace.
        /// </summary>
        private void CreateDefaultSourceFile(SourceCodeInfo ssi)
        {
            StringBuilder sb = new StringBuilder();
            switch (ssi.PKDLLType)
            {
                // The PKLibrary skeleton has an empty namespace and no class.
                case PKDLLTypes.PKLibrary:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.PKLibrary" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append("End NameSpace" + Environment.NewLine);
                    break;
                case PKDLLTypes.GrilleEngine:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.GrilleEngine" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class VSAGrilleEngine" + Environment.NewLine + "inherits WeltaRia.clsGrilleEngine" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");
                    break;
                case PKDLLTypes.Common:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.Common" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class Common" + Environment.NewLine + "inherits WeltaRia.VSACommon" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");
                    break;
                case PKDLLTypes.GrilleApp:
                    sb.Append(GenerateDefaultGrilleAppCode(ssi.ID.ToString()));
                    break;
                case PKDLLTypes.GrillePattern:
                    // Needs m_dGrillePatternTable. A base pattern inherits clsGrillePattern; a
                    // pattern with a parent is declared MustInherit and inherits the parent's
                    // backend name. No namespace is emitted for grille patterns.
                    string strCurrentName = "clsGrillePattern";
                    bool bIsBaseGrillePattern = UpdateGrillePatternSourceCode(ssi, ref strCurrentName);
                    string strInherits = (bIsBaseGrillePattern ? string.Empty : "MustInherit ");
                    sb.Append(GetDefaultImports());
                    sb.Append(@"Public " + strInherits + @" Class GP" + ssi.ID.ToString() + Environment.NewLine + "inherits " + strCurrentName + Environment.NewLine + "End Class" + Environment.NewLine);
                    break;
                case PKDLLTypes.Library:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.Library" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class Library" + Environment.NewLine + "inherits WeltaRia.VSALibrary" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");
                    break;
                case PKDLLTypes.Parametric:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.Parametrics" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class PID" + ssi.ID.ToString() + Environment.NewLine + "inherits WeltaRia.Parametric" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");

                    break;
                case PKDLLTypes.Window:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.LoadedWindows" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class WID" + ssi.ID.ToString() + Environment.NewLine + "inherits WeltaRia.Window" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");
                    break;
                case PKDLLTypes.WindowGroup:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.VSAWindowGroup" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class WindowGroup" + Environment.NewLine + "inherits WeltaRia.WindowGroup" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");
                    break;
                case PKDLLTypes.Windowset:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.LoadedWindowSets" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class WSID" + ssi.ID.ToString() + Environment.NewLine + "inherits WeltaRia.Windowset" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");
                    break;
                case PKDLLTypes.Wrap:
                    sb.Append(GetDefaultImports());
                    sb.Append(@"NameSpace WeltaRia.Wrapping" + Environment.NewLine + Environment.NewLine + Environment.NewLine);
                    sb.Append(@"Public Class WRAP" + ssi.ID.ToString() + Environment.NewLine + "inherits WeltaRia.VSAWrapping" + Environment.NewLine + "End Class" + Environment.NewLine);
                    sb.Append("End NameSpace");
                    break;
                default:
                    // An unlisted type throws before any file is written.
                    throw new NotImplementedException(ssi.PKDLLType.ToString());
            }

            WriteFile(ssi.Path, ssi.Name + ".vb", sb.ToString(), true);
        }

        /// <summary>
        /// Returns project XML for a source and assembly name the caller supplies, without writing
        /// it. Unlike CreateDefaultProjectFile, it adds no grille pattern ancestor references.
        /// </summary>
        public string CreateProjectFile(PKDLLTypes PKDLLType, string SourceFileName, string AssemblyName)
        {
            string projectFile = "";
            switch (PKDLLType)
            {
                case PKDLLTypes.PKLibrary:
                    projectFile = CreateVBNETProject("WeltaRia.PKLibrary", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.GrilleEngine:
                    projectFile = CreateVBNETProject("WeltaRia.GrilleEngine", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.Common:
                    projectFile = CreateVBNETProject("WeltaRia.Common", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.GrilleApp:
                    projectFile = CreateVBNETProject("WeltaRia.GrilleApp", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.GrillePattern:
                    projectFile = CreateVBNETProject("WeltaRia.GrillePattern", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.Library:
                    projectFile = CreateVBNETProject("WeltaRia.Library", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.Parametric:
                    projectFile = CreateVBNETProject("WeltaRia.Parametrics", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.Window:
                    projectFile = CreateVBNETProject("WeltaRia.LoadedWindows", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.WindowGroup:
                    projectFile = CreateVBNETProject("WeltaRia.VSAWindowGroup", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.Windowset:
                    projectFile = CreateVBNETProject("WeltaRia.LoadedWindowSets", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                case PKDLLTypes.Wrap:
                    projectFile = CreateVBNETProject("WeltaRia.Wrapping", GetDefaultReferences(), SourceFileName, AssemblyName);
                    break;
                default:
                    throw new NotImplementedException(PKDLLType.ToString());
            }
            return projectFile;
        }

        /// <summary>
        /// Writes a fresh project to Name.vbproj without a backup. Grille patterns also get
        /// ancestor references through InsertDynamicReferences, which needs the grille pattern
        /// table loaded.
        /// </summary>
        private void CreateDefaultProjectFile(SourceCodeInfo ssi)
        {
            string projectFile = "";
            switch (ssi.PKDLLType)
            {
                case PKDLLTypes.PKLibrary:
                    projectFile = CreateVBNETProject("WeltaRia.PKLibrary", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.GrilleEngine:
                    projectFile = CreateVBNETProject("WeltaRia.GrilleEngine", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.Common:
                    projectFile = CreateVBNETProject("WeltaRia.Common", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.GrilleApp:
                    projectFile = CreateVBNETProject("WeltaRia.GrilleApp", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.GrillePattern:
                    projectFile = CreateVBNETProject("WeltaRia.GrillePattern", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    InsertDynamicReferences(ref projectFile, ssi);
                    break;
                case PKDLLTypes.Library:
                    projectFile = CreateVBNETProject("WeltaRia.Library", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.Parametric:
                    projectFile = CreateVBNETProject("WeltaRia.Parametrics", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.Window:
                    projectFile = CreateVBNETProject("WeltaRia.LoadedWindows", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.WindowGroup:
                    projectFile = CreateVBNETProject("WeltaRia.VSAWindowGroup", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.Windowset:
                    projectFile = CreateVBNETProject("WeltaRia.LoadedWindowSets", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                case PKDLLTypes.Wrap:
                    projectFile = CreateVBNETProject("WeltaRia.Wrapping", GetDefaultReferences(), ssi.Name, ssi.AssemblyName);
                    break;
                default:
                    throw new NotImplementedException(ssi.PKDLLType.ToString());
            }

            WriteFile(ssi.Path, ssi.Name + ".vbproj", projectFile);
        }

        /// <summary>
        /// Keeps only the root namespace and the filtered references from a VSA project; everything
        /// else, including the project GUID, comes from CreateVBNETProject.
        /// </summary>
        private string ConvertToVBNetProject(string VSAProject, string SourceFileName, string outPutPath, string AssemblyName)
        {
            VSAProjectInfo info = ParseVSAProject(VSAProject);
            return CreateVBNETProject(info.Namespace, info.References, SourceFileName, AssemblyName);
        }

        /// <summary>
        /// Strips per-user values from an MSBuild project: OutputPath, StartAction and StartProgram
        /// in every PropertyGroup, the same keys GetDefaultUserFile writes to the .user file, and
        /// the HintPath of each Reference.
        /// </summary>
        private string RemoveUserSettingsFromProject(string Project)
        {
            try
            {
                bool IsModified = false;
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(Project);

                // Find the PropertyGroup element and remove the UserSetting element
                foreach (XmlNode topNode in doc.DocumentElement.ChildNodes)
                {
                    if (topNode.Name == "PropertyGroup")
                    {
                        // Nodes are collected first and removed after the loop, so the ChildNodes
                        // list is not changed while it is being enumerated.
                        List<XmlNode> nodesToDelete = new List<XmlNode>(3);
                        foreach (XmlNode chileNode in topNode.ChildNodes)
                        {
                            if (chileNode.NodeType == XmlNodeType.Element)
                            {
                                switch (chileNode.Name)
                                {
                                    case "OutputPath":
                                    case "StartAction":
                                    case "StartProgram":
                                        nodesToDelete.Add(chileNode);
                                        IsModified = true;
                                        break;
                                }
                            }
                        }
                        foreach (XmlNode nodeToDelete in nodesToDelete)
                        {
                            topNode.RemoveChild(nodeToDelete);
                        }
                    }
                    else if (topNode.Name == "ItemGroup")
                    {
                        foreach (XmlNode chileNode in topNode.ChildNodes)
                        {
                            if (chileNode.Name == "Reference")
                            {
                                foreach (XmlNode reference in chileNode.ChildNodes)
                                {
                                    if (reference.Name == "HintPath")
                                    {
                                        // Only the first HintPath is removed, and the break right
                                        // after it stops enumerating the list that was just
                                        // changed.
                                        chileNode.RemoveChild(reference);
                                        IsModified = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                if (IsModified)
                {
                    Project = XmlSettingHelper.DocumentToString(doc);
                }
            }
            catch
            {
                // only thrown if project is not XML, don't care, we will not try anything it
            }
            return Project;
        }

        /// <summary>
        /// Forces an app into using the given assembly and the correct dynamic assembly references by brand name.  For the v5.0 release, all PP installations must
        /// be compatible with older DB versions where the brand wasn't required or recorded in the references and outputs, so it must be ascertainable by parsing.
        /// Another assumption that exists for the brand projects to work is that PP1the old PP1A project (BaseProject) will not change from
        /// having the name of the app (of the same name) and Reference.dll is the first thing in the references list.
        /// </summary>
        /// <param name="projectDoc">XML of a VS project or solution to change</param>
        /// <param name="assemblyName">Assembly name to be read from or written to</param>
        /// <returns>True if the xml was modified, false if it wasn't</returns>
        private bool SetBrandInformationForProject(XmlDocument projectDoc, string assemblyName)
        {
            bool modified = false;
            foreach (XmlNode topNode in projectDoc.DocumentElement.ChildNodes)
            {
                if (topNode.Name == "PropertyGroup")
                {
                    foreach (XmlNode childNode in topNode.ChildNodes)
                    {
                        if (childNode.NodeType == XmlNodeType.Element)
                        {
                            switch (childNode.Name)
                            {
                                case "AssemblyName":
                                    // changing this changes which Reference.dll the build uses for references and output directory
                                    // there are no other cases for which a DLL in the build output is different
                                    if (childNode.InnerText != assemblyName)
                                    {
                                        childNode.InnerText = assemblyName;
                                        modified = true;
                                    }
                                    break;
                                case "DocumentationFile":
                                    // this must correspond to the AssemblyName or building will cause a dialog with an error to pop up, example assemblyName Reference.xml
                                    if (childNode.InnerText != assemblyName + ".xml")
                                    {
                                        childNode.InnerText = assemblyName + ".xml";
                                        modified = true;
                                    }
                                    break;
                            }
                        }
                    }
                }
                else if (topNode.Name == "ItemGroup")
                {
                    foreach (XmlNode childNode in topNode.ChildNodes)
                    {
                        if (childNode.Name == "Reference" && IsReferenceDynamic(childNode))
                        {
                            string referenceAssemblyName = childNode.Attributes["Include"].Value;
                            // the dynamic references to brands are unaffected because of the way
                            // threaded dll building works in DataHelper.BuildDynamicLibraryMain
                            //
                            // 1. Because they are not in the build output directory, they are always
                            //    the same as what is in the database.
                            // 2. Because they are attached on an override basis, if all are not
                            //    present in the database for a solution, the values may never be
                            //    different than the first attached, which won't necessarily be
                            //    the same as what is in the database for that GP
                            //
                            // and this is a case where it is not easily determined what brand name should be in the project!
                            if (!referenceAssemblyName.Contains("Parametric") && !referenceAssemblyName.Contains("MullWindowGroup"))
                            {
                                // Example with no brand: B1.GP3 becomes GP3, and a name without a
                                // dot is left as it is.
                                if (string.IsNullOrEmpty(m_sBrandName))
                                {
                                    // if no brand name, just remove the offending part of the dynamic reference
                                    // this will still enable compilation, though it is not desirable to lose the Vendor designation
                                    if (referenceAssemblyName.Contains("."))
                                    {
                                        childNode.Attributes["Include"].Value = referenceAssemblyName.Remove(0, referenceAssemblyName.IndexOf(".") + 1);
                                        modified = true;
                                    }
                                }
                                else if (!referenceAssemblyName.StartsWith(m_sBrandDllPrefix))
                                {
                                    // strip brand is there a different one
                                    if (referenceAssemblyName.Contains("."))
                                        referenceAssemblyName = referenceAssemblyName.Remove(0, referenceAssemblyName.IndexOf(".") + 1);
                                    // add current brand dll prefix
                                    childNode.Attributes["Include"].Value = m_sBrandDllPrefix + referenceAssemblyName;
                                    // Example with prefix B2.: B1.GP3 and GP3 both become B2.GP3,
                                    // while B2.GP3 is skipped by the StartsWith test. Only the
                                    // text up to the first dot is treated as a brand.
                                    modified = true;
                                }
                            }
                        }
                    }
                }
            }
            return modified;
        }

        /// <summary>
        /// Four Imports lines, each ending in Environment.NewLine. They include the three that
        /// AddRequiredImports checks for, so generated files gain nothing on the next download.
        /// </summary>
        private string GetDefaultImports()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("Imports System" + Environment.NewLine);
            sb.Append("Imports ZALDETIA" + Environment.NewLine);
            sb.Append("Imports WeltaRia" + Environment.NewLine);
            sb.Append("Imports Microsoft.VisualBasic" + Environment.NewLine);
            return sb.ToString();
        }

        /// <summary>
        /// Emits two overrides whose bodies pack Me, and for question changes the changed and
        /// original questions, into an object array and pass it by function name to
        /// LibraryObject.RunFunction, so the named library function does the work.
        /// </summary>
        private string GetRequiredGrilleAppCode()
        {
            string strTab = "    ";
            StringBuilder sb = new StringBuilder();

            // Initialize function
            sb.Append(strTab + @"Public Overrides Sub Initialize()" + Environment.NewLine);
            sb.Append(strTab + strTab + @"Dim TempA(0) As Object" + Environment.NewLine);
            sb.Append(strTab + strTab + @"Dim oq As Question" + Environment.NewLine);
            sb.Append(strTab + strTab + @"Dim ReturnVal As Object" + Environment.NewLine);
            sb.Append(strTab + strTab + @"Dim Defaults() As Boolean" + Environment.NewLine);
            sb.Append(strTab + strTab + @"TempA(0) = Me" + Environment.NewLine);
            sb.Append(strTab + strTab + @"ReturnVal = Me.LibraryObject.RunFunction(""GrilleAppInitialize"", TempA)" + Environment.NewLine);
            sb.Append(strTab + @"End Sub" + Environment.NewLine);

            // Question Logic Function
            sb.Append(strTab + @"Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As WeltaRia.Question, ByVal origquestion As WeltaRia.Question)" + Environment.NewLine);
            sb.Append(strTab + strTab + @"Dim TempA(2) As Object" + Environment.NewLine);
            sb.Append(strTab + strTab + @"Dim ReturnVal As Object" + Environment.NewLine);
            sb.Append(strTab + strTab + @"Dim Defaults() As Boolean" + Environment.NewLine);
            sb.Append(strTab + strTab + @"TempA(0) = Me" + Environment.NewLine);
            sb.Append(strTab + strTab + @"TempA(1) = changedquestion" + Environment.NewLine);
            sb.Append(strTab + strTab + @"TempA(2) = origquestion" + Environment.NewLine);
            sb.Append(strTab + strTab + @"ReturnVal = Me.LibraryObject.RunFunction(""GrilleAppQuestionChangeLogic"", TempA)" + Environment.NewLine);
            sb.Append(strTab + @"End Sub" + Environment.NewLine);


            return sb.ToString();
        }

        /// <summary>
        /// Builds the default project for a grille app ID, with Compile item GAID.vb and an
        /// assembly name made of the brand prefix, P and the ID.
        /// </summary>
        public string GetDefaultGrilleAppVBNETProject(string GAID)
        {
            string AssemblyName = m_sBrandDllPrefix + "P" + GAID;
            return CreateVBNETProject("WeltaRia.GrilleApp", GetDefaultReferences(), GAID, AssemblyName);
        }

        /// <summary>
        /// Starter class GA plus the ID, inheriting clsGrilleApp with the required overrides;
        /// CreateDefaultSourceFile uses it for GrilleApp objects.
        /// </summary>
        public string GenerateDefaultGrilleAppCode(string GAID)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(GetDefaultImports());
            sb.Append(@"Public Class GA" + GAID + Environment.NewLine + "inherits clsGrilleApp" + Environment.NewLine);
            sb.Append(GetRequiredGrilleAppCode());
            sb.Append("End Class" + Environment.NewLine);

            return sb.ToString();
        }

        /// <summary>
        /// Builds the .user file that sits next to the project. ReferencePath lists the assembly
        /// folder and, when different, the install root, separated by a semicolon. The Debug and
        /// Release groups both send output to DLLPath and start the test harness in the install
        /// root.
        /// </summary>
        private string GetDefaultUserFile(SourceCodeInfo ssi)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            xw.WriteStartElement("Project", VISUAL_STUDIO_PROJECT_NAMESPACE);
            xw.WriteStartElement("PropertyGroup");
            xw.WriteStartElement("ReferencePath");

            string refpath = m_sReferencePath;
            // Example: C:\App\Configurators\PP\PP1\ gives C:\App\Configurators\PP\PP1\;C:\App.
            if (m_sReferencePath != m_sAppFolder)
                refpath = refpath + ";" + m_sAppFolder;
            xw.WriteString(refpath);

            xw.WriteEndElement();
            xw.WriteEndElement();

            xw.WriteStartElement("PropertyGroup");
            // This condition string matches the one CreateVBNETProject writes, so these settings
            // apply to the same configuration.
            xw.WriteAttributeString("Condition", " '$(Configuration)|$(Platform)' == 'Debug|AnyCPU' ");
            xw.WriteStartElement("OutputPath");
            xw.WriteString(ssi.DLLPath);
            xw.WriteEndElement();
            xw.WriteStartElement("StartAction");
            xw.WriteString("Program");
            xw.WriteEndElement();
            xw.WriteStartElement("StartProgram");
            xw.WriteString(m_sTestHarnessEXE);
            xw.WriteEndElement();
            xw.WriteStartElement("StartWorkingDirectory");
            xw.WriteString(m_sAppFolder);
            xw.WriteEndElement();
            xw.WriteEndElement();

            xw.WriteStartElement("PropertyGroup");
            xw.WriteAttributeString("Condition", " '$(Configuration)|$(Platform)' == 'Release|AnyCPU' ");
            xw.WriteStartElement("OutputPath");
            xw.WriteString(ssi.DLLPath);
            xw.WriteEndElement();
            xw.WriteStartElement("StartAction");
            xw.WriteString("Program");
            xw.WriteEndElement();
            xw.WriteStartElement("StartProgram");
            xw.WriteString(m_sTestHarnessEXE);
            xw.WriteEndElement();
            xw.WriteStartElement("StartWorkingDirectory");
            xw.WriteString(m_sAppFolder);
            xw.WriteEndElement();
            xw.WriteEndElement();

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Writes a complete VB library project: ToolsVersion 12.0, target framework v4.5.2, Debug
        /// and Release groups, the given references with Private False, project-level Imports, one
        /// Compile item and the VB targets import.
        /// </summary>
        private string CreateVBNETProject(string NameSpace, List<Reference> alReferences, string SourceFileName, string AssemblyName)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            xw.WriteStartElement("Project", VISUAL_STUDIO_PROJECT_NAMESPACE);
            xw.WriteAttributeString("DefaultTargets", "Build");
            xw.WriteAttributeString("ToolsVersion", "12.0");


            xw.WriteStartElement("PropertyGroup");

            xw.WriteStartElement("Configuration");
            xw.WriteAttributeString("Condition", " '$(Configuration)' == '' ");
            xw.WriteString("Debug");
            xw.WriteEndElement(); // Configuration

            xw.WriteStartElement("Platform");
            xw.WriteAttributeString("Condition", " '$(Platform)' == '' ");
            xw.WriteString("AnyCPU");
            xw.WriteEndElement(); // Platform

            xw.WriteStartElement("ProductVersion");
            xw.WriteString("8.0.50727");
            xw.WriteEndElement(); // ProductVersion

            xw.WriteStartElement("SchemaVersion");
            xw.WriteString("2.0");
            xw.WriteEndElement(); // SchemaVersion

            xw.WriteStartElement("ProjectGuid");
            // A new GUID on every call, so two projects generated for the same object differ in
            // this value.
            xw.WriteString(Guid.NewGuid().ToString());
            xw.WriteEndElement();  // ProjectGuid

            xw.WriteStartElement("OutputType");
            xw.WriteString("Library");
            xw.WriteEndElement(); // OutputType

            xw.WriteStartElement("RootNamespace");
            xw.WriteString(NameSpace);
            xw.WriteEndElement(); // RootNamespace

            xw.WriteStartElement("AssemblyName");
            xw.WriteString(AssemblyName);
            xw.WriteEndElement(); // AssemblyName

            xw.WriteStartElement("MyType");
            xw.WriteString("Windows");
            xw.WriteEndElement(); // MyType

            xw.WriteStartElement("TargetFrameworkVersion");
            xw.WriteString("v4.5.2");
            xw.WriteEndElement(); // TargetFrameworkVersion

            xw.WriteEndElement();  // EndProperyGroup

            // Debug Configs
            xw.WriteStartElement("PropertyGroup");
            xw.WriteAttributeString("Condition", " '$(Configuration)|$(Platform)' == 'Debug|AnyCPU' ");

            xw.WriteStartElement("DebugSymbols");
            xw.WriteString("true");
            xw.WriteEndElement(); // DebugSymbols

            xw.WriteStartElement("DebugType");
            xw.WriteString("full");
            xw.WriteEndElement(); // DebugType

            // Next three lines have zero impact, but could cause issues for someone
            // with earlier versions of VS.NET, so I'm throwing them in and hoping
            // For the best.
            xw.WriteStartElement("DefineDebug");
            xw.WriteString("true");
            xw.WriteEndElement(); // DefineDebug

            xw.WriteStartElement("DefineTrace");
            xw.WriteString("true");
            xw.WriteEndElement(); // DefineDebug

            // DocumentationFile follows the assembly name, the pairing that
            // SetBrandInformationForProject restores on upgrade.
            xw.WriteStartElement("DocumentationFile");
            xw.WriteString(AssemblyName + ".xml");
            xw.WriteEndElement(); // DocumentationFile

            xw.WriteStartElement("NoWarn");
            xw.WriteString("42016,41999,42017,42018,42019,42032,42036,42020,42021,42022");
            xw.WriteEndElement(); // NoWarn

            xw.WriteEndElement(); // EndDebugProperyGroup

            // Release Configuration
            xw.WriteStartElement("PropertyGroup");
            xw.WriteAttributeString("Condition", " '$(Configuration)|$(Platform)' == 'Release|AnyCPU' ");

            xw.WriteStartElement("DebugType");
            xw.WriteString("none");
            xw.WriteEndElement(); // DebugType

            xw.WriteStartElement("Optimize");
            xw.WriteString("true");
            xw.WriteEndElement(); // Optimize

            xw.WriteStartElement("DefineDebug");
            xw.WriteString("false");
            xw.WriteEndElement(); // DefineDebug

            xw.WriteStartElement("DefineTrace");
            xw.WriteString("true");
            xw.WriteEndElement(); // DefineDebug

            xw.WriteStartElement("DocumentationFile");
            xw.WriteString(AssemblyName + ".xml");
            xw.WriteEndElement(); // DocumentationFile

            xw.WriteStartElement("NoWarn");
            xw.WriteString("42016,41999,42017,42018,42019,42032,42036,42020,42021,42022");
            xw.WriteEndElement(); // NoWarn

            xw.WriteEndElement(); // EndReleaseProperyGroup

            // References

            xw.WriteStartElement("ItemGroup");
            foreach (Reference oReference in alReferences)
            {
                xw.WriteStartElement("Reference");
                // Only AssemblyName is written. Private False keeps MSBuild from copying the
                // referenced DLL into the output folder.
                xw.WriteAttributeString("Include", oReference.AssemblyName);
                xw.WriteStartElement("Private");
                xw.WriteString("False");
                xw.WriteEndElement();
                xw.WriteEndElement(); // Private
            }
            xw.WriteEndElement(); // EndReferences

            // Imports

            xw.WriteStartElement("ItemGroup");
            xw.WriteStartElement("Import");
            xw.WriteAttributeString("Include", "Microsoft.VisualBasic");
            xw.WriteEndElement(); // Import
            xw.WriteStartElement("Import");
            xw.WriteAttributeString("Include", "System");
            xw.WriteEndElement(); // Import
            xw.WriteStartElement("Import");
            xw.WriteAttributeString("Include", "System.Collections");
            xw.WriteEndElement(); // Import
            xw.WriteStartElement("Import");
            xw.WriteAttributeString("Include", "System.Collections.Generic");
            xw.WriteEndElement(); // Import
            xw.WriteStartElement("Import");
            xw.WriteAttributeString("Include", "System.Data");
            xw.WriteEndElement(); // Import
            xw.WriteStartElement("Import");
            xw.WriteAttributeString("Include", "System.Diagnostics");
            xw.WriteEndElement(); // Import
            xw.WriteEndElement(); // EndImports

            // Compile
            xw.WriteStartElement("ItemGroup");
            xw.WriteStartElement("Compile");
            // The source file is expected next to the project as SourceFileName plus .vb, for
            // example 12.vb for Name 12.
            xw.WriteAttributeString("Include", SourceFileName + ".vb");
            xw.WriteEndElement(); // Compile
            xw.WriteEndElement();

            // Targets
            xw.WriteStartElement("Import");
            // Pulls in the standard VB build targets from the MSBuild binary folder.
            xw.WriteAttributeString("Project", "$(MSBuildBinPath)\\Microsoft.VisualBasic.targets");
            xw.WriteEndElement();

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Holder for what ParseVSAProject reads from a VSA project; ConvertToVBNetProject uses its
        /// Namespace and References.
        /// </summary>
        private class VSAProjectInfo
        {
            string m_sNamespace;
            List<Reference> m_alReferences;
            string m_sReferencePath;

            public VSAProjectInfo()
            {
                m_alReferences = new List<Reference>();
            }

            public string Namespace
            {
                set
                {
                    m_sNamespace = value;
                }
                get
                {
                    return m_sNamespace;
                }
            }
            public string ReferencePath
            {
                set
                {
                    m_sReferencePath = value;
                }
                get
                {
                    return m_sReferencePath;
                }
            }

            public List<Reference> References
            {
                set
                {
                    m_alReferences = value;
                }
                get
                {
                    return m_alReferences;
                }
            }
        }

        /// <summary>
        /// Reads a VSA project: the namespace and reference path from the attributes of
        /// VisualBasic/Build/Settings, and one Reference for each child of Build/References. A
        /// missing node or attribute throws NullReferenceException.
        /// </summary>
        private VSAProjectInfo ParseVSAProject(string VSAProject)
        {
            VSAProjectInfo Info = new VSAProjectInfo();

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(VSAProject);

            XmlNode VisualBasic = doc.DocumentElement.SelectSingleNode("VisualBasic");
            XmlNode Build = VisualBasic.SelectSingleNode("Build");
            XmlNode Settings = Build.SelectSingleNode("Settings");

            Info.ReferencePath = Settings.Attributes["ReferencePath"].Value;
            Info.Namespace = Settings.Attributes["RootNamespace"].Value;

            XmlNode References = Build.SelectSingleNode("References");
            foreach (XmlNode Reference in References.ChildNodes)
            {
                Reference oReference = new Reference();
                oReference.Name = Reference.Attributes["Name"].Value;
                // References whose Name contains parametric, mullwindowgroup or testvsa, in any
                // case, are dropped from the list below.
                oReference.AssemblyName = Reference.Attributes["AssemblyName"].Value;
                //Add all references but 'Parametrics' and 'MullWindowGroup' to the list.
                if (!oReference.Name.ToLower().Contains("parametric") &&
                    !oReference.Name.ToLower().Contains("mullwindowgroup") &&
                    !oReference.Name.ToLower().Contains("testvsa"))
                    Info.References.Add(oReference);
            }
            return Info;
        }

        /// <summary>
        /// Name and assembly pair; CreateVBNETProject writes only AssemblyName.
        /// </summary>
        private class Reference
        {
            public Reference()
            {
            }
            string m_sName;
            string m_sAssemblyName;

            public string Name
            {
                set
                {
                    m_sName = value;
                }
                get
                {
                    return m_sName;
                }
            }
            public string AssemblyName
            {
                set
                {
                    m_sAssemblyName = value;
                }
                get
                {
                    return m_sAssemblyName;
                }
            }
        }

        /// <summary>
        /// A fresh list of the 14 references every generated project gets, each with Name equal to
        /// AssemblyName. It already includes the two that AddRequiredReferencesVBNet would add.
        /// </summary>
        private List<Reference> GetDefaultReferences()
        {
            List<Reference> alReferences = new List<Reference>();

            Reference oReference = new Reference();
            oReference.Name = "System";
            oReference.AssemblyName = "System";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "WindowClassLibrary";
            oReference.AssemblyName = "WindowClassLibrary";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "ClassLibrary";
            oReference.AssemblyName = "ClassLibrary";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "Interface";
            oReference.AssemblyName = "Interface";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "DataAccessInterface";
            oReference.AssemblyName = "DataAccessInterface";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "RenderControl";
            oReference.AssemblyName = "RenderControl";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "System.Drawing";
            oReference.AssemblyName = "System.Drawing";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "CommonLibrary";
            oReference.AssemblyName = "CommonLibrary";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "DataAccess";
            oReference.AssemblyName = "DataAccess";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "System.Xml";
            oReference.AssemblyName = "System.Xml";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "User";
            oReference.AssemblyName = "User";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "ParadigmPlusAppConfig";
            oReference.AssemblyName = "ParadigmPlusAppConfig";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "System.Data";
            oReference.AssemblyName = "System.Data";
            alReferences.Add(oReference);

            oReference = new Reference();
            oReference.Name = "System.Core";
            oReference.AssemblyName = "System.Core";
            alReferences.Add(oReference);

            return alReferences;
        }

        /// <summary>
        /// Compares local files with the database and saves what changed. The database script comes
        /// through GetSourceCode, with the same processing a download applies, so an untouched
        /// local copy compares equal. The project is read raw, so an upgrade done on download
        /// counts as a change.
        /// </summary>
        private bool CheckInCode(SourceCodeInfo info, Guid UserID, string comment)
        {
            string SQLCode = "";
            string NewCode = "";
            string SQLProject = "";
            string NewProject = "";
            SQLCode = GetSourceCode(info, null, null);
            SQLProject = GetProject(info, false);
            NewCode = info.GetSourceFromFile();
            NewProject = info.GetProjectFromFile();
            bool bScriptSaved = false;
            bool bProjectSaved = false;

            // The comparison ignores leading and trailing whitespace. An empty or missing stored
            // project is always replaced by the local one.
            if (SQLProject != null && SQLProject.Length > 0 && SQLProject.Trim() != NewProject.Trim())
            {
                SaveProject(info, NewProject);
                bProjectSaved = true;
            }
            else if (SQLProject == null || SQLProject.Length == 0)
            {
                // Something really wacky happened, but go ahead and save the project so we don't get into a mess later
                SaveProject(info, NewProject);
                bProjectSaved = true;
            }

            // An empty local source is never saved, so a blank file cannot wipe out the stored
            // script.
            if (NewCode != null && NewCode.Length > 0 && NewCode.Trim() != SQLCode.Trim())
            {
                SaveScript(info, NewCode);
                bScriptSaved = true;
            }
            // Called even when nothing changed, so the first check-in of an object still records a
            // baseline.
            SaveScriptBackup(info, UserID, SQLProject, NewProject, bProjectSaved, SQLCode, NewCode, bScriptSaved, comment);

            // Always true; failures come out as exceptions.
            return true;
        }

        /// <summary>
        /// Records check-in backups in the history database once the schema supports them; comments
        /// are cut to 100 characters.
        /// </summary>
        private void SaveScriptBackup(SourceCodeInfo info, Guid UserID, string sCurrentProject, string sNewProject, bool bProjectSaved, string sCurrentScript, string sNewScript, bool bScriptSaved, string comment)
        {
            // Make sure the comment is at most 100 characters
            comment = comment.Length < 100 ? comment : comment.Substring(0, 100);

            if (GetDBSchema() >= SCHEMA_VERSION_SCRIPTBACKUP)
            {
                SqlConnection oConnection = GetPKHistorySqlConnection();
                SqlCommand oCommand = new SqlCommand("SELECT COUNT(ID) FROM ScriptVersions WHERE PKDllType=@PKDLLTYPE AND ObjectID=@ObjectID", oConnection);
                oCommand.CommandTimeout = m_iCommandTimeout;
                oCommand.Parameters.AddWithValue("@PKDLLTYPE", (int)info.PKDLLType);
                oCommand.Parameters.AddWithValue("@OBJECTID", info.ID);
                int iBackupCount = (int)oCommand.ExecuteScalar();
                oConnection.Close();
                // When there are no earlier backups, the database versions from before this
                // check-in are stored first as a baseline. Example: a first check-in with a
                // changed script stores the old project, the old script, then the new script.
                if (iBackupCount == 0)
                {
                    // if the project and/or script doesn't have a backup for this object,
                    // back up the old one, as the values with the algorithm below will never have it backed up
                    if (!string.IsNullOrEmpty(sCurrentProject))
                        SaveScriptBackup(info, ScriptBackupTypes.ProjectFile, UserID, sCurrentProject, comment);
                    if (!string.IsNullOrEmpty(sCurrentScript))
                        SaveScriptBackup(info, ScriptBackupTypes.ScriptFile, UserID, sCurrentScript, comment);
                }

                // Backup the new script if it was saved
                if (bScriptSaved)
                    SaveScriptBackup(info, ScriptBackupTypes.ScriptFile, UserID, sNewScript, comment);

                // Backup the new project if it was saved
                if (bProjectSaved)
                    SaveScriptBackup(info, ScriptBackupTypes.ProjectFile, UserID, sNewProject, comment);
            }
        }

        /// <summary>
        /// Inserts one gzipped backup row stamped with local time. Both the check-in path and
        /// SaveNotes call it, which is why it repeats the schema check and the 100-character cut.
        /// </summary>
        private void SaveScriptBackup(SourceCodeInfo info, ScriptBackupTypes eScriptBackupType, Guid UserID, string sScript, string sComment)
        {
            if (GetDBSchema() >= SCHEMA_VERSION_SCRIPTBACKUP)
            {
                sComment = sComment.Length < 100 ? sComment : sComment.Substring(0, 100);
                SqlConnection oConnection = GetPKHistorySqlConnection();
                string sSQL = "INSERT INTO ScriptVersions(PKDllType, ObjectID, ScriptBackupType, ScriptBackupComp, LastScriptModified, CheckInUserID, Comments) VALUES(@PKDLLTYPE, @OBJECTID, @SCRIPTTYPE, @SCRIPT, @LASTSCRIPTMODIFIED, @CHECKINUSERID, @COMMENT)";
                SqlCommand oCommand = new SqlCommand(sSQL, oConnection);
                oCommand.CommandTimeout = m_iCommandTimeout;

                oCommand.Parameters.AddWithValue("@PKDLLTYPE", (int)info.PKDLLType);
                oCommand.Parameters.AddWithValue("@OBJECTID", info.ID);
                oCommand.Parameters.AddWithValue("@SCRIPTTYPE", eScriptBackupType);
                // Only the compressed column is filled; GetSourceCodeVersion falls back to it when
                // the text column is empty.
                oCommand.Parameters.AddWithValue("@SCRIPT", Zip.GZipData(sScript));
                oCommand.Parameters.AddWithValue("@LASTSCRIPTMODIFIED", DateTime.Now);
                oCommand.Parameters.AddWithValue("@CHECKINUSERID", UserID);
                oCommand.Parameters.AddWithValue("@COMMENT", sComment);

                oCommand.ExecuteNonQuery();
                oConnection.Close();
            }
        }

        /// <summary>
        /// Replaces the Project column of one row through a DataAdapter; a missing row leaves the
        /// database unchanged.
        /// </summary>
        private void SaveProject(SourceCodeInfo info, string Project)
        {
            string sql = "";
            // Each select puts the key column first, because SqlCommandBuilder needs a key column
            // in the select to build the UPDATE that Update runs.
            switch (info.PKDLLType)
            {
                case PKDLLTypes.Common:
                    sql = "select ID, Project from Common where id = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleApp:
                    sql = "select GAI, Project from GrilleApp where GAI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleEngine:
                    sql = "select ID, Project from GrilleEngine where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrillePattern:
                    sql = "select GPI, Project from GrillePattern where GPI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Library:
                    sql = "select ID, Project from Library where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Parametric:
                    sql = "select ID, Project from Parametrics where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.PKLibrary:
                    sql = "select ID, Project from PKLibrary where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Window:
                    sql = "select WindowID, Project from Windows where windowID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.WindowGroup:
                    sql = "select ID, Project from WindowGroup where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Windowset:
                    sql = "select WindowSetID, Project from windowsets where windowsetID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Wrap:
                    sql = "select WrapID, Project from wrapping where wrapID = " + info.ID.ToString();
                    break;
            }

            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            SqlDataAdapter da = new SqlDataAdapter(cmd);
            DataSet ds = new DataSet();
            new SqlCommandBuilder(da);
            if (da.UpdateCommand != null) da.UpdateCommand.CommandTimeout = m_iCommandTimeout;
            if (da.InsertCommand != null) da.InsertCommand.CommandTimeout = m_iCommandTimeout;
            if (da.DeleteCommand != null) da.DeleteCommand.CommandTimeout = m_iCommandTimeout;

            // AddWithKey loads key information into the filled table along with the data.
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            da.Fill(ds, "Updated");
            if (ds.Tables[0].Rows.Count > 0)
            {
                // Column 1 is Project; Update then writes back only this changed row.
                ds.Tables[0].Rows[0][1] = Project;
                da.Update(ds, "Updated");
            }

            dc.Close();
        }

        /// <summary>
        /// Same approach as SaveProject, for the Script column.
        /// </summary>
        private void SaveScript(SourceCodeInfo info, string Script)
        {
            string sql = "";
            switch (info.PKDLLType)
            {
                case PKDLLTypes.Common:
                    sql = "select ID, Script from Common where id = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleApp:
                    sql = "select GAI, Script from GrilleApp where GAI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrilleEngine:
                    sql = "select ID, Script from GrilleEngine where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.GrillePattern:
                    sql = "select GPI, Script from GrillePattern where GPI = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Library:
                    sql = "select ID, Script from Library where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Parametric:
                    sql = "select ID, Script from Parametrics where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.PKLibrary:
                    sql = "select ID, Script from PKLibrary where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Window:
                    sql = "select WindowID, Script from Windows where windowID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.WindowGroup:
                    sql = "select ID, Script from WindowGroup where ID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Windowset:
                    sql = "select WindowSetID, Script from windowsets where windowsetID = " + info.ID.ToString();
                    break;
                case PKDLLTypes.Wrap:
                    sql = "select WrapID, Script from wrapping where wrapID = " + info.ID.ToString();
                    break;
            }
            SqlConnection dc = GetSqlConnection();
            SqlCommand cmd = new SqlCommand(sql, dc);
            cmd.CommandTimeout = m_iCommandTimeout;
            SqlDataAdapter da = new SqlDataAdapter(cmd);
            if (da.UpdateCommand != null) da.UpdateCommand.CommandTimeout = m_iCommandTimeout;
            if (da.InsertCommand != null) da.InsertCommand.CommandTimeout = m_iCommandTimeout;
            if (da.DeleteCommand != null) da.DeleteCommand.CommandTimeout = m_iCommandTimeout;
            DataSet ds = new DataSet();
            new SqlCommandBuilder(da);
            da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            da.Fill(ds, "Updated");
            if (ds.Tables[0].Rows.Count > 0)
            {
                ds.Tables[0].Rows[0][1] = Script;
                da.Update(ds, "Updated");
            }
            dc.Close();
        }

        /// <summary>
        /// Returns an open connection that the caller must close.
        /// </summary>
        private SqlConnection GetSqlConnection()
        {
            SqlConnection dc = new SqlConnection();
            dc.ConnectionString = m_sSQLConnection;
            dc.Open();
            return dc;
        }

        /// <summary>
        /// Opens the history database when configured, and the main database otherwise, so
        /// ScriptVersions is read and written in the same place either way.
        /// </summary>
        private SqlConnection GetPKHistorySqlConnection()
        {
            SqlConnection dc = new SqlConnection();
            dc.ConnectionString = (m_bUsePKHistoryDB ? this.m_sHistorySqlConnection : m_sSQLConnection);
            dc.Open();
            return dc;
        }
    }
}
