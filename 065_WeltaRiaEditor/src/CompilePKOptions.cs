/*
 * Holds one set of settings for compiling the PK: a version number, a source code location, a list
 * of source code info items and a group of on/off flags. Each property reads and writes its own
 * backing field directly, with no checks and no links between settings. Callers can therefore fill
 * in the options in any order, and the code that reads them gets back exactly what was set.
 * Nothing here enforces that any particular combination of options is chosen.
 */
namespace WeltaRiaEditor
{
    /// <summary>
    /// Options chosen for compiling the PK for a project.
    /// </summary>
    public class CompilePKOptions
    {
        /// <summary>
        /// Any int is stored as given, including zero or negative values, and it stays zero until a
        /// caller sets it.
        /// </summary>
        private int m_iPKVersion;
        private bool m_bInjectDBData;
        private bool m_bAddTraceStatements;
        private bool m_bUseFENMEROSchema;
        /// <summary>
        /// Each of the Compile flags from here down is independent of the others. All of them start
        /// false, so a freshly built object selects no part to compile until flags are set.
        /// </summary>
        private bool m_bCompileLibrary;
        private bool m_bCompilePKLibrary;
        private bool m_bCompileWindowGroup;
        private bool m_bCompileCommon;
        private bool m_bCompileParametric;
        private bool m_bCompileGrilleApps;
        private bool m_bCompileGrillePatterns;
        private bool m_bCompileGrilleEngine;
        private bool m_bCompileWorkStations;
        private bool m_bCompileWrapping;
        private bool m_bCompileWindows;
        private bool m_bCompileWindowSets;
        /// <summary>
        /// Starts at the enum's default, the member with underlying value zero, because the
        /// constructor assigns nothing.
        /// </summary>
        private WeltaRia.SourceCodeLocation m_eSourceCodeLocation;
        private bool m_bIncludeTranslations;
        private bool m_bNextAllClick;
        /// <summary>
        /// Holds only what a caller assigns through SourceCodeInfoItems; no list is created here.
        /// </summary>
        private WeltaRia.SourceCodeInfoList m_lSSIs;

        /// <summary>
        /// Leaves every field at its language default, so all configuration comes from the property
        /// setters afterwards.
        /// </summary>
        public CompilePKOptions()
        {
        }

        public int PKVersion
        {
            get { return m_iPKVersion; }
            set { m_iPKVersion = value; }
        }

        public bool InjectDBData
        {
            get { return m_bInjectDBData; }
            set { m_bInjectDBData = value; }
        }

        public bool AddTraceStatements
        {
            get { return m_bAddTraceStatements; }
            set { m_bAddTraceStatements = value; }
        }

        public bool UseFENMEROSchema
        {
            get { return m_bUseFENMEROSchema; }
            set { m_bUseFENMEROSchema = value; }
        }

        public WeltaRia.SourceCodeLocation SourceCodeLocation
        {
            get { return m_eSourceCodeLocation; }
            set { m_eSourceCodeLocation = value; }
        }

        public bool CompileLibrary
        {
            get { return m_bCompileLibrary; }
            set { m_bCompileLibrary = value; }
        }

        public bool CompilePKLibrary
        {
            get { return m_bCompilePKLibrary; }
            set { m_bCompilePKLibrary = value; }
        }

        public bool CompileWindowGroup
        {
            get { return m_bCompileWindowGroup; }
            set { m_bCompileWindowGroup = value; }
        }

        public bool CompileCommon
        {
            get { return m_bCompileCommon; }
            set { m_bCompileCommon = value; }
        }

        public bool CompileParametric
        {
            get { return m_bCompileParametric; }
            set { m_bCompileParametric = value; }
        }

        public bool CompileGrilleApps
        {
            get { return m_bCompileGrilleApps; }
            set { m_bCompileGrilleApps = value; }
        }

        public bool CompileGrillePatterns
        {
            get { return m_bCompileGrillePatterns; }
            set { m_bCompileGrillePatterns = value; }
        }

        public bool CompileGrilleEngine
        {
            get { return m_bCompileGrilleEngine; }
            set { m_bCompileGrilleEngine = value; }
        }

        public bool CompileWorkStations
        {
            get { return m_bCompileWorkStations; }
            set { m_bCompileWorkStations = value; }
        }

        public bool CompileWrapping
        {
            get { return m_bCompileWrapping; }
            set { m_bCompileWrapping = value; }
        }

        public bool CompileWindows
        {
            get { return m_bCompileWindows; }
            set { m_bCompileWindows = value; }
        }

        public bool CompileWindowSets
        {
            get { return m_bCompileWindowSets; }
            set { m_bCompileWindowSets = value; }
        }

        public bool IncludeTranslations
        {
            get { return m_bIncludeTranslations; }
            set { m_bIncludeTranslations = value; }
        }

        /// <summary>
        /// Stored like the other flags; setting it changes no other option.
        /// </summary>
        public bool NextAllClick
        {
            get { return m_bNextAllClick; }
            set { m_bNextAllClick = value; }
        }

        /// <summary>
        /// The getter returns whatever value was last assigned through the setter, unchanged.
        /// </summary>
        public WeltaRia.SourceCodeInfoList SourceCodeInfoItems
        {
            get { return m_lSSIs; }
            set { m_lSSIs = value; }
        }
    }
}
