/*
 * Compiles VB.NET source, read from the database or from files, into DLL and PDB pairs for a fixed
 * set of categories: library, PK library, window group, common, parametrics, grille apps, grille
 * patterns, grille engine, wrapping, windows, windowsets and an explicit list of items. Initialize
 * holds the per-brand state: DLL name prefix, output and source folders, SQL connection, source
 * helper, RemoteDataAccess and translator. SetBrandInformation replaces that state, and Compile
 * then runs the enabled categories in order. Each item gets its source and project, may have a
 * generated InitDatabaseObjects method inserted, is compiled through VBCodeProvider into the temp
 * folder, read back and written to the output folder. Progress goes through the Message property
 * and the CompileMessage event.
 */
using Microsoft.VisualBasic;
using WeltaRia;
using WeltaRia.Data;
using System;
using System.Collections.Generic;
using System.CodeDom.Compiler;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using System.IO;

namespace WeltaRiaEditor
{
    /// <summary>
    /// One instance compiles for one brand at a time; switch brands with SetBrandInformation
    /// between Compile calls rather than during one, because every compile step reads the shared
    /// fields set by Initialize.
    /// </summary>
    public class CompileVBNETPK
    {
        private const int commandtimeout = 60;
        /// <summary>
        /// Connection string given to the constructor; Initialize uses it whenever no brand is
        /// passed.
        /// </summary>
        private string sParadigmPlusConnectionStringSQL;
        private string sConfiguratorPath;
        /// <summary>
        /// Output folder for the current brand, derived in Initialize as the root output path
        /// combined with the brand folder; each category appends its own subfolder to it.
        /// </summary>
        private string sOutPutPath;
        /// <summary>
        /// Root output folder before any brand folder is added; the OutputPath property reads and
        /// writes it.
        /// </summary>
        private string m_sRootOutputPath;
        private SqlConnection oSC;
        /// <summary>
        /// Root source folder before any brand folder is added; the SourceCodePath property reads
        /// and writes it.
        /// </summary>
        private string m_sNonBrandedSourceCodePath;
        /// <summary>
        /// Rebuilt on every Initialize; it supplies the questions, dimensions, settings, standards
        /// and windows that are turned into injected VB code.
        /// </summary>
        private RemoteDataAccess oRDA;
        /// <summary>
        /// Backing delegate for the CompileMessage event; ThrowMessageEvent invokes it.
        /// </summary>
        private EventHandler CompileMessageEvent;
        /// <summary>
        /// Last progress or error text; SetMessage sets it and event handlers read it through the
        /// Message property.
        /// </summary>
        private string sMessage;
        /// <summary>
        /// Current options; every compile step reads which categories to build, where the source
        /// lives, whether to inject data and which PK version to stamp on file names.
        /// </summary>
        private CompilePKOptions m_oOptions;
        /// <summary>
        /// Static, so the Message property of every instance locks on this one shared object.
        /// </summary>
        private static Object m_oLockObject = "Lock";

        /// <summary>
        /// Rebuilt in Initialize with the brand's connection string; it lists the items per
        /// category, loads source and project text, and reads references and the root namespace
        /// from a project.
        /// </summary>
        private SourceCodeHelper m_oSourceCodeHelper;

        /// <summary>
        /// The source code location, which can be brand specific
        /// </summary>
        private string m_sSourceCodePath;

        /// <summary>
        /// Created only when IncludeTranslations is on and passed to every GetVSAScript call;
        /// otherwise null.
        /// </summary>
        private Translator m_oTranslator;
        /// <summary>
        /// Prefix for every generated DLL name: the brand's backend name plus a dot, or empty for
        /// no brand or a hot-fix main database brand.
        /// </summary>
        private string m_sBrandDllPrefix;
        /// <summary>
        /// Subfolder used for both the output and source paths: the brand's backend name, or empty.
        /// </summary>
        private string m_sBrandFolder;

        /// <summary>
        /// Raised synchronously on the compiling thread each time SetMessage runs; handlers read
        /// the Message property to get the text.
        /// </summary>
        public event EventHandler CompileMessage 
        {
            // Custom accessors lock on the instance so that concurrent subscribe and unsubscribe
            // calls do not lose each other's changes to the delegate.
            add 
            {
                lock (this)
                {
                    this.CompileMessageEvent += value;
                }
            }
            remove 
            {
                lock (this)
                {
                    this.CompileMessageEvent -= value;
                }
            }
        }

        public string OutputPath
        {
            get
            {
                return m_sRootOutputPath;
            }
            // The new value is used only at the next Initialize, that is the next
            // SetBrandInformation call, because the brand output path is derived there.
            set
            {
                m_sRootOutputPath = value;
            }
        }

        public string SourceCodePath
        {
            get
            {
                return m_sNonBrandedSourceCodePath;
            }
            // Like OutputPath, this takes effect only at the next Initialize, where the brand
            // source path is recomputed from it.
            set
            {
                m_sNonBrandedSourceCodePath = value;
            }
        }

        #region Constructor

        /// <summary>
        /// OutPutPath fills both the root and the current output path; Initialize then recomputes
        /// the current one with an empty brand folder, which leaves it equal to the root.
        /// </summary>
        public CompileVBNETPK(string ParadigmPlusConnectionStringSQL, string ConfiguratorPath, string OutPutPath, CompilePKOptions options, string SourceCodePath)
        {
            sParadigmPlusConnectionStringSQL = ParadigmPlusConnectionStringSQL;
            sConfiguratorPath = ConfiguratorPath;
            sOutPutPath = OutPutPath;
            m_sRootOutputPath = OutPutPath;
            m_oOptions = options;
            m_sBrandDllPrefix = string.Empty;
            m_sBrandFolder = string.Empty;
            m_sNonBrandedSourceCodePath = SourceCodePath;
            
            // Sets up the non-branded state at once, so constructing the object already opens a
            // SQL connection with ParadigmPlusConnectionStringSQL and fails if that database
            // cannot be reached.
            Initialize(null);
        }
        
        /// <summary>
        /// Rebuilds all brand-dependent state; passing null restores the non-branded setup.
        /// Example: a non-hot-fix brand with backend name X gives prefix "X.", folder "X", output
        /// root\X and DLL names such as X.GP12.
        /// </summary>
        private void Initialize(Brand oBrandToCompile)
        {
            // Reset first so a previous brand's prefix and folder do not carry over when the new
            // brand is null or a hot-fix main database.
            m_sBrandDllPrefix = string.Empty;
            m_sBrandFolder = string.Empty;

            string sSqlConnectionString = sParadigmPlusConnectionStringSQL;
            int NewPKVersion = -1;

            if (oBrandToCompile != null)
            {
                // A hot-fix main database brand keeps the empty prefix and folder, so its DLLs use
                // the plain names and root folders, but its own connection string and PK version
                // still apply.
                if (!oBrandToCompile.IsHotFixMainDB)
                {
                    m_sBrandDllPrefix = oBrandToCompile.BackendName + ".";
                    m_sBrandFolder = oBrandToCompile.BackendName;
                }
                sSqlConnectionString = oBrandToCompile.SqlConnectionString;
                // A brand PK version of 0 becomes -1; any other value is negated, so 7 becomes -7.
                // With no brand the value stays -1.
                NewPKVersion = oBrandToCompile.PKVersion.Equals(0) ? -1 :-oBrandToCompile.PKVersion;
            }
            
            // Path.Combine returns the root unchanged when the brand folder is empty, so
            // non-branded output goes straight into the root folder.
            sOutPutPath = System.IO.Path.Combine(m_sRootOutputPath, m_sBrandFolder);

            // Closes the previous brand's connection before the field is replaced, so switching
            // brands does not leave it open.
            if (oSC != null && oSC.State == ConnectionState.Open) oSC.Close();
            oSC = new SqlConnection(sSqlConnectionString);
            oSC.Open();

            // to get sourcecode from DB
            m_oSourceCodeHelper = new SourceCodeHelper(sSqlConnectionString, oBrandToCompile);

            // Brand-specific source folder, built the same way as the output folder; the
            // SourceCodeHelper lookups receive it.
            m_sSourceCodePath = System.IO.Path.Combine(m_sNonBrandedSourceCodePath, m_sBrandFolder);

            // The previous brand's RemoteDataAccess is disposed before a new one is bound to the
            // new connection string.
            if (oRDA != null) oRDA.Dispose();
            oRDA = new RemoteDataAccess();
            // Passes the brand connection string, the PKLibrary data method, the version computed
            // above and the UseFENMEROSchema option from the current options. The remaining
            // arguments are null, false, zero, DateTime.MinValue or Imperial.
            oRDA.Initialize(sSqlConnectionString, null, null, null, null, null, null, null, null, false, false, null, null, PKDataMethods.PKLibrary, null, NewPKVersion, null, DateTime.MinValue, DateTime.MinValue, m_oOptions.UseFENMEROSchema, false, DateTime.MinValue, false, null, null, 0, ManufacturerMeasurementTypes.Imperial, ManufacturerMeasurementTypes.Imperial, string.Empty, null, null, null, null, null);
            // Set after Initialize has finished, on every rebuild.
            oRDA.NoPkDLLs = true;

            // The translator is only created when translations are on. A translator from a
            // previous brand is disposed and cleared when the new options turn translations off.
            if (m_oOptions.IncludeTranslations)
                m_oTranslator = new Translator(sSqlConnectionString, true);
            else if (m_oTranslator != null)
            {
                m_oTranslator.Dispose();
                m_oTranslator = null;
            }
        }

        #endregion

        #region Message Member

        /// <summary>
        /// The lock keeps reads and writes of the text whole when the compile runs on another
        /// thread than the reader.
        /// </summary>
        public string Message
        {
            get
            {
                lock (m_oLockObject)
                {
                    return this.sMessage;
                }
            }
            set
            {
                lock (m_oLockObject)
                {
                    this.sMessage = value;
                }            
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// This method only changes properties necessary to change connectionstring
        /// </summary>
        /// <param name="oBrandToCompile">Brand information</param>
        public void SetBrandInformation(Brand oBrandToCompile, CompilePKOptions oBrandOptions)
        {
            // The options must be replaced before Initialize, which reads UseFENMEROSchema and
            // IncludeTranslations from m_oOptions.
            m_oOptions = oBrandOptions;
            // Reopens the connection and rebuilds the source helper, RemoteDataAccess and
            // translator against the brand's database, and recomputes both folders.
            Initialize(oBrandToCompile);
        }

        /// <summary>
        /// Returns true when every enabled step finished, false when any step threw. The first
        /// exception stops all remaining steps and its text becomes the last message.
        /// </summary>
        public bool Compile()
        {
            bool success = true;

            SetMessage("Starting Compile...");

            // The process-wide current directory is saved here and changed to the configurator
            // folder. Because the catch does not rethrow, the restore after it runs on both
            // success and failure.
            string path = System.IO.Directory.GetCurrentDirectory();
            System.IO.Directory.SetCurrentDirectory(sConfiguratorPath);

            try
            {
                // Steps run in this fixed order: library, PK library, window group, common,
                // parametrics, grille apps, grille patterns, grille engine, wrapping, windows,
                // windowsets, then the explicit item list.
                if (m_oOptions.CompileLibrary)
                {
                    CompileLibrary();
                }
                if (m_oOptions.CompilePKLibrary)
                {
                    CompilePKLibrary();
                }
                if (m_oOptions.CompileWindowGroup)
                {
                    CompileWindowGroup();
                }
                if (m_oOptions.CompileCommon)
                {
                    CompileCommon();
                }
                if (m_oOptions.CompileParametric)
                {
                    CompileParametrics();
                }
                if (m_oOptions.CompileGrilleApps)
                {
                    CompileGrilleApps();
                }
                if (m_oOptions.CompileGrillePatterns)
                {
                    CompileGrillePatterns();
                }
                if (m_oOptions.CompileGrilleEngine)
                {
                    CompileGrilleEngine();
                }
                if (m_oOptions.CompileWrapping)
                {
                    CompileWrapping();
                }
                if (m_oOptions.CompileWindows)
                {
                    CompileWindows();
                }

                if (m_oOptions.CompileWindowSets)
                {
                    CompileWindowsets();
                }
                // The explicit item list runs in addition to the category flags, and only when it
                // holds at least one entry.
                if (m_oOptions.SourceCodeInfoItems != null && m_oOptions.SourceCodeInfoItems.Count > 0)
                {
                    CompileIndividualSSIs();
                }

                // An empty message acts as a blank separator line for listeners before the final
                // status.
                SetMessage("");
                SetMessage("Compile Finished");
            }
            catch (Exception e)
            {
                // For a compile failure this text is the list of compiler errors built in
                // CompileVBNETCode.
                SetMessage(e.Message);
                success = false;
            }

            System.IO.Directory.SetCurrentDirectory(path);

            return success;
        }

        #region Disposal

        /// <summary>
        /// Releases the SQL connection and the translator. Call it after the last Compile; the
        /// translator field is cleared so a second call skips it.
        /// </summary>
        public void Dispose()
        {
            if (oSC != null) oSC.Dispose();
            if (m_oTranslator != null)
            {
                m_oTranslator.Dispose();
                m_oTranslator = null;
            }
        }
        #endregion

        /// <summary>
        /// Writes the DLL and PDB bytes as name.dll and name.pdb, or name.N.dll and name.N.pdb when
        /// PKVersion N is above 0. Example: PKVersion 3, path out\gp and name GP12 give
        /// out\gp\GP12.3.dll. It returns true on every path that does not throw.
        /// </summary>
        private bool SaveCompiledScript(Byte[] code, Byte[] debuginfo, string path, string filename)
        {
            // Creates the category subfolder on first use, so a fresh output root needs no prior
            // setup.
            if (!System.IO.Directory.Exists(path))
            {
                System.IO.Directory.CreateDirectory(path);
            }

            System.IO.FileStream FS;
            string dllpath;
            string debugpath;
            // CompileVBNETCode adds the version suffix to the temp file name on its own, so both
            // places must follow the same PKVersion rule to keep names in step.
            if (m_oOptions.PKVersion > 0)
            {
                dllpath = path + @"\" + filename + "." + m_oOptions.PKVersion + ".dll";
                debugpath = path + @"\" + filename + "." + m_oOptions.PKVersion + ".pdb";
            }
            else
            {
                dllpath = path + @"\" + filename + ".dll";
                debugpath = path + @"\" + filename + ".pdb";
            }

            // dll
            FS = new System.IO.FileStream(dllpath, System.IO.FileMode.Create);

            for (int x = 0; x < code.GetLength(0); x++)
            {
                FS.WriteByte(code[x]);
            }
            FS.Close();

            // pdb
            FS = new System.IO.FileStream(debugpath, System.IO.FileMode.Create);

            for (int x = 0; x < debuginfo.GetLength(0); x++)
            {
                FS.WriteByte(debuginfo[x]);
            }
            FS.Close();

            return true;
        }
        
        /// <summary>
        /// Builds one GP-prefixed DLL per grille pattern found for the brand source folder, saved
        /// under the gp subfolder. It is the model for the other per-item loops in this class.
        /// </summary>
        private void CompileGrillePatterns()
        {
            // These buffers are reused across items; each successful compile overwrites them, and
            // a failed compile throws before they are read.
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting GrillePatterns...");
            SourceCodeInfoList oInfoList = m_oSourceCodeHelper.GetGrillePatternsSourceCodeInfo(m_sSourceCodePath);
            foreach (SourceCodeInfo oInfo in oInfoList)
            {
                string sSourceCode;
                string sProject;

                // Database source is used as stored. File source first gets the required
                // references added to the project and the required imports added to the code.
                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                // Items with null or empty source or project are skipped without a message.
                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    // Generated override that takes a WID parameter, unlike the window, windowset,
                    // wrapping and window group versions, which take no parameter.
                    string sMethodStart = "Public Overrides Sub InitDatabaseObjects(WID as Integer)" + Environment.NewLine;
                    string sMethodEnd = "End Sub" + Environment.NewLine;

                    SetMessage("Compiling GrillePattern " + oInfo.ID + "...");

                    // Restarts at 0 for each item and is passed by ref, so every GetVSAScript call
                    // within the item continues the same numbering.
                    int iTranslationSeed = 0;
                    if (m_oOptions.InjectDBData)
                    {
                        var iClassStartIndex = SourceCodeHelper.IndexOfInsideFirstClass(sSourceCode);
                        // Injection happens only for a positive index; a result of 0 or below
                        // leaves the source unchanged and it is compiled without the generated
                        // method.
                        if (iClassStartIndex > 0)
                        {

                            QuestionList oQuestions = oRDA.GetGrillePatternQuestions(oInfo.ID, -1, -1);
                            oRDA.GetGrillePatternToQuestionEntry(oInfo.ID, oQuestions);
                            // Turns the pattern's questions and their question entries into VB
                            // statements that fill me.Questions, using the two translation tables
                            // when a translator is present.
                            string vScript = oQuestions.GetVSAScript("GrillePatternQuestions", "me.Questions", true, ref iTranslationSeed, m_oTranslator, TranslationTables.GrillePatternQuestionLists, TranslationTables.WindowQuestionGroupChoicezList);
                            string vBlock = sMethodStart + vScript + sMethodEnd;

                            // The generated method is inserted inside the first class, so it
                            // becomes a member of that class.
                            sSourceCode = sSourceCode.Insert(iClassStartIndex, vBlock);
                        }
                    }

                    // A compile error throws out of this loop, so later patterns are not built and
                    // Compile reports the failure.
                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "GP" + oInfo.ID);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, sOutPutPath + @"\gp", m_sBrandDllPrefix + "GP" + oInfo.ID);
                    }
                }
            } 
        }

        /// <summary>
        /// Same flow as grille patterns, but for grille apps: GA-prefixed DLLs under the ga
        /// subfolder, with grille app questions injected.
        /// </summary>
        private void CompileGrilleApps()
        {   
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting GrilleApps...");
            SourceCodeInfoList oInfoList = m_oSourceCodeHelper.GetGrilleAppsSourceCodeInfo(m_sSourceCodePath);
            foreach (SourceCodeInfo oInfo in oInfoList)
            {
                string sSourceCode;
                string sProject;

                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    string sMethodStart = "Public Overrides Sub InitDatabaseObjects(WID as Integer)" + Environment.NewLine;
                    string sMethodEnd = "End Sub" + Environment.NewLine;
               
                    SetMessage("Compiling GrilleApp " + oInfo.ID + "...");

                    int iTranslationSeed = 0;

                    if (m_oOptions.InjectDBData)
                    {
                        var iClassStartIndex = SourceCodeHelper.IndexOfInsideFirstClass(sSourceCode);
                        if (iClassStartIndex > 0)
                        {
                            QuestionList oQuestions = oRDA.GetGrilleAppQuestions(oInfo.ID, -1, -1);
                            oRDA.GetGrilleAppToQuestionEntry(oInfo.ID, oQuestions);
                            string vScript = oQuestions.GetVSAScript("GrilleAppQuestions", "me.Questions", true, ref iTranslationSeed, m_oTranslator, TranslationTables.GrilleAppQuestionLists, TranslationTables.GrilleAppQuestionChoicezList);
                            string vBlock = sMethodStart + vScript + sMethodEnd;               

                            sSourceCode = sSourceCode.Insert(iClassStartIndex, vBlock);
                        }
                    }

                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "GA" + oInfo.ID);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, sOutPutPath + @"\ga", m_sBrandDllPrefix + "GA" + oInfo.ID);
                    }
                }
            }
        }

        /// <summary>
        /// Parametrics are compiled as they are, with no injected method; DLLs are named P plus the
        /// ID and saved under the p subfolder.
        /// </summary>
        private void CompileParametrics()
        {   
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting Parametrics...");
            SourceCodeInfoList oInfoList = m_oSourceCodeHelper.GetParametricSourceCodeInfo(m_sSourceCodePath);
            foreach (SourceCodeInfo oInfo in oInfoList)
            {
                string sSourceCode;
                string sProject;

                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    SetMessage("Compiling Parametric " + oInfo.ID + "...");

                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "P" + oInfo.ID);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, sOutPutPath + @"\p", m_sBrandDllPrefix + "P" + oInfo.ID);
                    }
               }
            }
        }

        /// <summary>
        /// Windowset DLLs are named WS plus the ID and saved under ws; the injected method carries
        /// up to four blocks of generated code.
        /// </summary>
        private void CompileWindowsets()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting Windowsets...");
            SourceCodeInfoList oInfoList = m_oSourceCodeHelper.GetWindowsetsSourceCodeInfo(m_sSourceCodePath);
            foreach (SourceCodeInfo oInfo in oInfoList)
            {
                string sSourceCode;
                string sProject;

                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    SetMessage("Compiling Windowset " + oInfo.ID + "...");

                    string sMethodStart = "Public Overrides Sub InitDatabaseObjects()" + Environment.NewLine;
                    string sMethodEnd = "End Sub" + Environment.NewLine;

                    int iTranslationSeed = 0;

                    if (m_oOptions.InjectDBData)
                    {
                        var iClassStartIndex = SourceCodeHelper.IndexOfInsideFirstClass(sSourceCode);
                        if (iClassStartIndex > 0)
                        {
                            // Questions
                            QuestionList oQuestions = oRDA.GetWindowSetLayoutQuestions(oInfo.ID);
                            // Questions go first; dimensions, system settings and standards are
                            // each appended after a newline in that order.
                            string vScript = oQuestions.GetVSAScript("Windowsetquestion", "me.LayoutQuestions", true, ref iTranslationSeed, m_oTranslator, TranslationTables.LayoutQuestionValuesList, TranslationTables.WindowSetAppliedToList);

                            // Dimensions
                            DimensionList oDims = oRDA.GetWindowSetDimensions(oInfo.ID);
                            // The same translation seed runs on from the questions block, so
                            // numbering continues across all four blocks of one windowset.
                            vScript += Environment.NewLine + oDims.GetVSAScript("me", "me.Dimensions", true, ref iTranslationSeed, m_oTranslator, TranslationTables.MemberGroups, TranslationTables.WindowSetDimensionNames);

                            // System Settings
                            SystemSettingList oSettings = oRDA.GetWindowSetSystemSettings(oInfo.ID);
                            // Settings and standards are optional; a null list leaves its block
                            // out while the other blocks are still injected.
                            if (oSettings != null)
                            {
                                vScript += Environment.NewLine + oSettings.GetVSAScript("me", "me.SystemSettings", true, ref iTranslationSeed, m_oTranslator);
                            }

                            // Standards
                            StandardList Stdz = (StandardList)oRDA.GetAllWindowSetStandards(oInfo.ID, null);
                            if (Stdz != null)
                            {
                                vScript += Environment.NewLine + Stdz.GetVSAScript("me", "me.Standards", true, ref iTranslationSeed, m_oTranslator); 
                            }

                            string vBlock = sMethodStart + vScript + sMethodEnd;

                            sSourceCode = sSourceCode.Insert(iClassStartIndex, vBlock);
                        }
                    }

                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "WS" + oInfo.ID);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, sOutPutPath + @"\ws", m_sBrandDllPrefix + "WS" + oInfo.ID);
                    }
                }
            }
        }

        /// <summary>
        /// Window DLLs are named W plus the ID and saved under w; the injected method comes from
        /// the window object itself.
        /// </summary>
        private void CompileWindows()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting Windows...");
            SourceCodeInfoList oInfoList = m_oSourceCodeHelper.GetWindowsSourceCodeInfo(m_sSourceCodePath);
            foreach (SourceCodeInfo oInfo in oInfoList)
            {
                string sSourceCode;
                string sProject;

                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    string sMethodStart = "Public Overrides Sub InitDatabaseObjects()" + Environment.NewLine;
                    string sMethodEnd = "End Sub" + Environment.NewLine;

                    SetMessage("Compiling Window " + oInfo.ID + "...");

                    int iTranslationSeed = 0;

                    if (m_oOptions.InjectDBData)
                    {
                        var iClassStartIndex = SourceCodeHelper.IndexOfInsideFirstClass(sSourceCode);
                        if (iClassStartIndex > 0)
                        {
                            // The window object produces its own whole script, so there are no
                            // table arguments here, unlike the list-based calls elsewhere.
                            AWindow oWin = (AWindow)oRDA.GetWindow(oInfo.ID);
                            string vScript = oWin.GetVSAScript(ref iTranslationSeed, m_oTranslator);
                            string vBlock = sMethodStart + vScript + sMethodEnd;
                            sSourceCode = sSourceCode.Insert(iClassStartIndex, vBlock);   
                        }
                    }

                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "W" + oInfo.ID);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, sOutPutPath + @"\w", m_sBrandDllPrefix + "W" + oInfo.ID);
                    }
                }
            }
        }

        /// <summary>
        /// Wrapping DLLs are named WRAP plus the ID and saved under wrap; their question groups are
        /// injected into me.QuestionGroups.
        /// </summary>
        private void CompileWrapping()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting Wrapping...");
            SourceCodeInfoList oInfoList = m_oSourceCodeHelper.GetWrappingSourceCodeInfo(m_sSourceCodePath);
            foreach (SourceCodeInfo oInfo in oInfoList)
            {
                string sSourceCode;
                string sProject;

                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    string sMethodStart = "Public Overrides Sub InitDatabaseObjects()" + Environment.NewLine;
                    string sMethodEnd = "End Sub" + Environment.NewLine;

                    SetMessage("Compiling Wrapping " + oInfo.ID + "...");

                    int iTranslationSeed = 0;

                    if (m_oOptions.InjectDBData)
                    {
                        var iClassStartIndex = SourceCodeHelper.IndexOfInsideFirstClass(sSourceCode);
                        if (iClassStartIndex > 0)
                        {
                            QuestionGroupList oGroups = oRDA.GetWrappingQuestions(oInfo.ID, -1);
                            string vScript = oGroups.GetVSAScript("WindowQuestionGroup", "me.QuestionGroups", true, ref iTranslationSeed, m_oTranslator, TranslationTables.WindowQuestionList, TranslationTables.WindowQuestionGroupVisibleList, TranslationTables.QuestionGroupChoicezList);
                            string vBlock = sMethodStart + vScript + sMethodEnd;

                            sSourceCode = sSourceCode.Insert(iClassStartIndex, vBlock);
                        }
                    }

                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "WRAP" + oInfo.ID);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, sOutPutPath + @"\wrap", m_sBrandDllPrefix + "WRAP" + oInfo.ID);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the single grille engine DLL under GE, with no injected data; the one source info
        /// is used directly, with no loop.
        /// </summary>
        private void CompileGrilleEngine()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting Grille Engine...");
            SourceCodeInfo Info = m_oSourceCodeHelper.GetGrilleEngineSourceCodeInfo(m_sSourceCodePath);

            string sSourceCode;
            string sProject;

            if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
            {
                sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(Info);
                sProject = m_oSourceCodeHelper.GetProjectFromDB(Info);
            }
            else
            {
                sSourceCode = Info.GetSourceFromFile();
                sProject = Info.GetProjectFromFile();

                SourceCodeHelper.AddRequiredReferences(ref sProject);
                sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
            }

            if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
            {
                SetMessage("Compiling Grille Engine...");

                Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "GrilleEngine");
                if (Ret == true)
                {
                    SaveCompiledScript(Code, Debug, sOutPutPath + @"\GE", m_sBrandDllPrefix + "GrilleEngine");
                }
            }
        }

        /// <summary>
        /// Each PK library item becomes PK plus the ID in the library subfolder, the same folder
        /// the single Library DLL uses, so the two sets sit side by side.
        /// </summary>
        private void CompilePKLibrary()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting PK Library...");

            SourceCodeInfoList oInfoList = m_oSourceCodeHelper.GetPKLibrarySourceCodeInfo(m_sSourceCodePath);
            foreach (SourceCodeInfo oInfo in oInfoList)
            {
                string sSourceCode;
                string sProject;

                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    SetMessage("Compiling PK Library " + oInfo.ID);

                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "PK" + oInfo.ID);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, sOutPutPath + @"\library", m_sBrandDllPrefix + "PK" + oInfo.ID);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the single Library DLL under the library subfolder, with no injected data.
        /// </summary>
        private void CompileLibrary()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting Library...");
            SourceCodeInfo oInfo = m_oSourceCodeHelper.GetLibrarySourceCodeInfo(m_sSourceCodePath);

            string sSourceCode;
            string sProject;

            if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
            {
                sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
            }
            else
            {
                sSourceCode = oInfo.GetSourceFromFile();
                sProject = oInfo.GetProjectFromFile();

                SourceCodeHelper.AddRequiredReferences(ref sProject);
                sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
            }

            if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
            {
                SetMessage("Compiling Library...");

                Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "Library");
                if (Ret == true)
                {
                    SaveCompiledScript(Code, Debug, sOutPutPath + @"\library", m_sBrandDllPrefix + "Library");
                }
            }
        }

        /// <summary>
        /// Builds the single WindowGroup DLL under windowgroup; when data injection succeeds, the
        /// window group dimensions fill me.Dimensions.
        /// </summary>
        private void CompileWindowGroup()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting WindowGroup...");
            SourceCodeInfo oInfo = m_oSourceCodeHelper.GetWindowGroupSourceCodeInfo(m_sSourceCodePath);

            string sSourceCode;
            string sProject;

            if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
            {
                sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
            }
            else
            {
                sSourceCode = oInfo.GetSourceFromFile();
                sProject = oInfo.GetProjectFromFile();

                SourceCodeHelper.AddRequiredReferences(ref sProject);
                sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
            }

            if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
            {
                SetMessage("Compiling WindowGroup...");

                int iTranslationSeed = 0;

                string sMethodStart = "Public Overrides Sub InitDatabaseObjects()" + Environment.NewLine;
                string sMethodEnd = "End Sub" + Environment.NewLine;

                if (m_oOptions.InjectDBData)
                {
                    var iClassStartIndex = SourceCodeHelper.IndexOfInsideFirstClass(sSourceCode);
                    if (iClassStartIndex > 0)
                    {

                        // Dimensions
                        DimensionList oDims = oRDA.GetWindowGroupDimensions(oInfo.ID);
                        string vScript = oDims.GetVSAScript("WGDimension", "me.Dimensions", true, ref iTranslationSeed, m_oTranslator, TranslationTables.WindowGroupDimensionNames, TranslationTables.WindowGroupDimensionQuestions);
                        string vBlock = sMethodStart + vScript + sMethodEnd;
                        sSourceCode = sSourceCode.Insert(iClassStartIndex, vBlock);

                        // Prints the full source after injection to the console output.
                        System.Console.WriteLine(sSourceCode);
                    }
                }

                Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "WindowGroup");
                if (Ret == true)
                {
                    SaveCompiledScript(Code, Debug, sOutPutPath + @"\windowgroup", m_sBrandDllPrefix + "WindowGroup");
                }
            }
        }

        /// <summary>
        /// Builds the single Common DLL under the common subfolder, with no injected data.
        /// </summary>
        private void CompileCommon()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            SetMessage("Getting Common...");
            SourceCodeInfo oInfo = m_oSourceCodeHelper.GetCommonSourceCodeInfo(m_sSourceCodePath);

            string sSourceCode;
            string sProject;

            if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
            {
                sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
            }
            else
            {
                sSourceCode = oInfo.GetSourceFromFile();
                sProject = oInfo.GetProjectFromFile();

                SourceCodeHelper.AddRequiredReferences(ref sProject);
                sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
            }

            if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
            {
                SetMessage("Compiling Common...");

                Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, m_sBrandDllPrefix + "Common");
                if (Ret == true)
                {
                    SaveCompiledScript(Code, Debug, sOutPutPath + @"\common", m_sBrandDllPrefix + "Common");
                }
            }
        }

        /// <summary>
        /// Compiles the items listed in the options instead of ones found by the helper. The
        /// assembly name and folder come from each item, so the brand prefix and brand output
        /// folder are not applied here.
        /// </summary>
        private void CompileIndividualSSIs()
        {
            Byte[] Code = null;
            Byte[] Debug = null;
            bool Ret = false;

            foreach (SourceCodeInfo oInfo in m_oOptions.SourceCodeInfoItems)
            {
                string sSourceCode;
                string sProject;

                if (m_oOptions.SourceCodeLocation == SourceCodeLocation.Database)
                {
                    sSourceCode = m_oSourceCodeHelper.GetSourceCodeFromDB(oInfo);
                    sProject = m_oSourceCodeHelper.GetProjectFromDB(oInfo);
                }
                else
                {
                    sSourceCode = oInfo.GetSourceFromFile();
                    sProject = oInfo.GetProjectFromFile();

                    SourceCodeHelper.AddRequiredReferences(ref sProject);
                    sSourceCode = SourceCodeHelper.AddRequiredImports(sSourceCode);
                }

                if (sSourceCode != null && sSourceCode.Length > 0 && sProject != null && sProject.Length > 0)
                {
                    // The progress text names the item's PK DLL type and ID, since these items can
                    // come from any category.
                    SetMessage("Compiling " + oInfo.PKDLLType + " " + oInfo.ID);

                    // this logic is specific for ssi assembly naming
                    Ret = CompileVBNETCode(sSourceCode, sProject, ref Code, ref Debug, oInfo.AssemblyName);
                    if (Ret == true)
                    {
                        SaveCompiledScript(Code, Debug, oInfo.DLLPath, oInfo.AssemblyName);

                        SetMessage("");
                        SetMessage("Created file " + oInfo.DLLPath + @"\" + oInfo.AssemblyName + ".dll");
                    }

                }
            }
        }

        /// <summary>
        /// Raises the event with empty args; the text travels only through the Message property.
        /// </summary>
        private void ThrowMessageEvent()
        {
            System.EventArgs m_oEventArgs = new System.EventArgs();
            if (CompileMessageEvent != null)
            {
                CompileMessageEvent(this, m_oEventArgs);
            }
        }

        /// <summary>
        /// Storing before raising means handlers reading Message see the new text.
        /// </summary>
        private void SetMessage(string smessage)
        {
            Message = smessage;
            ThrowMessageEvent();
        }

        #region Compiling

        /// <summary>
        /// Compiles one VB source into a DLL with debug information and returns the bytes through
        /// Code and Debug. Example: DLLName X.GP12 with PKVersion 3 becomes X.GP12.3; the source
        /// goes to temp\X.GP12.3.vb and the output is read back from temp\X.GP12.3 with .dll and
        /// .pdb added. It throws with the error list on any compiler error.
        /// </summary>
        private Boolean CompileVBNETCode(string sCode, string sProject, ref Byte[] Code, ref Byte[] Debug, string DLLName)
        {
            // add version number onto dll if required
            if (m_oOptions.PKVersion > 0) DLLName += "." + m_oOptions.PKVersion.ToString();

            // GetTempPath ends with a separator, so plain concatenation yields a path directly
            // inside the temp folder.
            string TemporaryDirectory = System.IO.Path.GetTempPath() + DLLName;

            // Directory.Delete without the recursive flag removes only an empty directory; one
            // that holds files makes it throw, and Compile then reports that as a failure.
            if (System.IO.Directory.Exists(TemporaryDirectory)) System.IO.Directory.Delete(TemporaryDirectory);

            CompilerParameters parameters = new CompilerParameters();
            parameters.GenerateInMemory = false;
            parameters.GenerateExecutable = false;
            parameters.IncludeDebugInformation = true;

            // references
            parameters.ReferencedAssemblies.AddRange(m_oSourceCodeHelper.GetReferencesFromProject(sProject));
            // Dynamic references are resolved against the temp folder and may be renamed below,
            // while the static ones above are added as the project lists them.
            var sDynamicReferences = m_oSourceCodeHelper.GetDynamicReferencesFromProject(System.IO.Path.GetTempPath(), sProject);

            // if PKVersion is greater than 0, then part of the code and list 
            // of reference must be dynamically updated
            if (m_oOptions.PKVersion > 0)
            {
                string sVersionNum = m_oOptions.PKVersion.ToString();
                const string sDLLExt = ".dll";
                for (int i = 0; i < sDynamicReferences.Length; i++)
                {
                    string sAssemblyReference = sDynamicReferences[i];
                    // Only the last ".dll" is replaced, case-insensitively: Foo.DLL with version 4
                    // becomes Foo.4.dll, and an entry without ".dll" is left unchanged.
                    int iIndex = sAssemblyReference.LastIndexOf(sDLLExt, StringComparison.OrdinalIgnoreCase);
                    if (iIndex >= 0)
                    {
                        sDynamicReferences[i] = sAssemblyReference.Substring(0, iIndex) + "." + 
                            sVersionNum + sDLLExt;
                    }
                }
            }

            parameters.ReferencedAssemblies.AddRange(sDynamicReferences);
            
            // The compiler writes to this path, and the bytes are read back from it with the
            // extensions added.
            parameters.OutputAssembly = TemporaryDirectory;

            // warnings
            parameters.WarningLevel = 0;
            parameters.TreatWarningsAsErrors = false;

            // the reason we need the rootnamespace is because using string.replace
            // to add the namespace throws off the logic that determines which line
            // of the source code error came from
            parameters.CompilerOptions = "/rootnamespace:" + m_oSourceCodeHelper.GetNameSpaceFromProject(sProject);

            //compile
            var provider = new Microsoft.VisualBasic.VBCodeProvider();
            CompilerResults results;
            results = provider.CompileAssemblyFromFile(parameters, 
                CreateSourceFile(sCode, DLLName, ".vb"));

            if (results.Errors.Count == 0)
            {
                Code = ReadFromFileSystem(TemporaryDirectory, ".dll");
                Debug = ReadFromFileSystem(TemporaryDirectory, ".pdb");
            }
            else
            {
                string errors = "";
                foreach (CompilerError errObj in results.Errors)
                {
                    if (errObj.IsWarning == false)
                    {
                        errors = errors + string.Format("Line {0}, Col {1}: Error {2} - {3}", 
                            errObj.Line, errObj.Column, errObj.ErrorNumber, 
                            errObj.ErrorText) + Environment.NewLine;
                    }
                }
                // Compile catches this and shows the joined text as the message, so it is what the
                // user sees.
                throw new Exception(errors);
            }
            return true;
        }

        /// <summary>
        /// Writes the code to the temp folder as DLLName plus the given extension, replacing any
        /// earlier file of that name. It returns the full path handed to the compiler.
        /// </summary>
        private string CreateSourceFile(string Code, string DLLName, string DLLExt)
        {
            string SourcePath = System.IO.Path.GetTempPath() + DLLName + DLLExt;

            if (System.IO.File.Exists(SourcePath)) System.IO.File.Delete(SourcePath);

            System.IO.StreamWriter sw = new System.IO.StreamWriter(SourcePath);
            sw.Write(Code);
            sw.Close();

            return SourcePath;
        }

        /// <summary>
        /// Wraps the code in a Namespace block unless that exact namespace line plus newline
        /// already appears. The line goes before the first "Public Class" and End NameSpace is
        /// appended. Without a "Public Class" the index is -1 and Insert throws.
        /// </summary>
        private string AddNameSpace(string Code, string NameSpace)
        {
            string AlteredCode = Code;

            if (!AlteredCode.Contains("Namespace " + NameSpace + Environment.NewLine))
            {
                int CodeIndex = Code.IndexOf("Public Class");
                AlteredCode = AlteredCode.Insert(CodeIndex, "Namespace " + NameSpace + Environment.NewLine);

                AlteredCode += Environment.NewLine + "End NameSpace" + Environment.NewLine;
            }

            return AlteredCode;
        }

        /// <summary>
        /// Reads FileName plus Ext into a buffer sized to the file length. Convert.ToInt32 throws
        /// for a file longer than int.MaxValue bytes, and a missing file makes the FileStream
        /// constructor throw.
        /// </summary>
        private Byte[] ReadFromFileSystem(string FileName, string Ext)
        {
            Byte[] Buffer = null;

            System.IO.FileStream FileStream = new System.IO.FileStream(FileName + Ext, System.IO.FileMode.Open);
            System.IO.BinaryReader BinaryReader = new System.IO.BinaryReader(FileStream);
            Buffer = new Byte[FileStream.Length];
            BinaryReader.Read(Buffer, 0, Convert.ToInt32(FileStream.Length));
            BinaryReader.Close();
            FileStream.Close();

            return Buffer;
        }
        #endregion 

        #endregion
    }
}
