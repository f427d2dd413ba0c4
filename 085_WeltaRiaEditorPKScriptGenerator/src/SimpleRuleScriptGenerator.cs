/*
 * Generates Visual Basic script text for rule-driven question filtering, defaulting and transform
 * subroutines, using simple rules loaded from a SQL Server database. Each public Generate method
 * resets the shared state with Clear, loads its rule types and writes a subroutine header. Then,
 * for each run of consecutive rules with the same condition, it writes code that sets
 * tmpCondition, followed by an If block of actions. Condition generation marks variables as used
 * in the nested container classes. Only afterwards are the declarations and each container's
 * ToScript class emitted, so the order of calls matters.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using WeltaRia;
using WeltaRiaEditor;
using System.Drawing;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Every helper reads and writes these instance fields: indent, counter, containers and
    /// custom-function settings. Two Generate calls interleaved on one instance would therefore mix
    /// their variables and indentation. Each Generate method begins with Clear(suffix) and ends
    /// with Clear().
    /// </summary>
    internal class SimpleRuleScriptGenerator
    {

        /// <summary>
        /// Raised only through UpdateStatusMessage, which checks for subscribers first.
        /// </summary>
        public event StatusMessageHandler StatusMessage;

        /// <summary>
        /// Names of variables declared in the generated container classes. The WindowInfo and
        /// GrilleAppInfo constructors register variables under these names, and
        /// GenerateSingleCondition finds them with FindVariable, so both sides must use the same
        /// constant.
        /// </summary>
        protected const string VAR_PTYPE = "iPType";
        protected const string VAR_SHAPE = "iShape";
        protected const string VAR_BASEPTYPE = "iBasePType";
        protected const string VAR_SERIES = "iSeriesID";
        protected const string VAR_GAI = "iGAI";
        protected const string VAR_GPI = "iGPI";
        protected const string VAR_WINLOC = "iWinLoc";
        protected const string VAR_PCONF = "iPConf";
        /// <summary>
        /// The three shape-group names are also spelled literally in the assignments that
        /// WindowInfo.ToScript emits (bIsRadius, bIsPolygon, bIsNonRectPolygon). Renaming a
        /// constant here also requires changing those emitted lines.
        /// </summary>
        protected const string VAR_SHAPEGROUP_RADIUS = "bIsRadius";
        protected const string VAR_SHAPEGROUP_POLY = "bIsPolygon";
        protected const string VAR_SHAPEGROUP_NONRECT = "bIsNonRectPolygon";
        protected const string VAR_CSIZING = "iCustomSizing";
        protected const string VAR_SUTYPE = "iSUType";
        protected const string VAR_SUNAME = "sSUName";
        /// <summary>
        /// Local names of the window, wrapping and grille-app objects in the generated subroutine.
        /// The Set...From... helpers and SetupVariables write these names as literals, while
        /// GenerateDefaultActionForGrille builds its text from VAR_WINDOW.
        /// </summary>
        protected const string VAR_WINDOW = "window";
        protected const string VAR_WRAP = "wrap";
        protected const string VAR_GA = "ga";
        /// <summary>
        /// Parameter names of the generated overrides. The Generate method headers and the custom
        /// parameter expressions spell SourceWindow, SourceWrap and SourceGA literally.
        /// </summary>
        protected const string PARAM_WINDOW = "SourceWindow";
        protected const string PARAM_WRAP = "SourceWrap";
        protected const string PARAM_GA = "SourceGA";
        protected const string PARAM_COMMON = "SourceCommon";
        protected const string VAR_MULL = "mull";
        /// <summary>
        /// Names of the container instances in the generated subroutine. SetupVariables declares
        /// winProps, wrapProps and gaProps literally. The containers receive these names as their
        /// ObjectName, so variables point back at the same instances.
        /// </summary>
        protected const string VAR_PROPS_WIN = "winProps";
        protected const string VAR_PROPS_WRAP = "wrapProps";
        protected const string VAR_PROPS_GA = "gaProps";
        protected const string VAR_PROPS_SUBUNIT = "subunitProps";
        protected const string VAR_PROPS_MULL = "mullProps";
        /// <summary>
        /// The Boolean that every generated condition assigns and every rule block tests. "If
        /// tmpCondition Then", "If Not tmpCondition Then" and its Dim are emitted as literal text,
        /// so this value must stay tmpCondition.
        /// </summary>
        protected const string VAR_CONDITION = "tmpCondition";
        protected const string VAR_TMPSTR = "sTmp";


        /// <summary>
        /// Each condition term is appended with this prefix. GenerateSingleCondition then strips
        /// exactly AND_SCRIPT.Length characters from the front, so the first term loses its leading
        /// AndAlso and the remaining terms stay joined by it.
        /// </summary>
        protected const string AND_SCRIPT = " AndAlso ";
        /// <summary>
        /// One indent level of four spaces. IncreaseIndent and DecreaseIndent add and remove
        /// exactly this many characters, and each nested container class uses it for its own
        /// separate indentation.
        /// </summary>
        protected const string INDENT_ONCE = "    ";

        /// <summary>
        /// Connection string used for every rule load, for the custom-function check and for the
        /// version lookup. Each of those uses opens its own connection.
        /// </summary>
        protected string m_sPPlusConn;

        /// <summary>
        /// Filled by SetUpgraderInfo from the first UpgraderInfo row. Both stay null when there is
        /// no row or a column is DBNull; StandardPKVersion exposes the first of them.
        /// </summary>
        protected string m_sStdPKVersion;
        protected string m_sAppVersion;

        /// <summary>
        /// A counter that can be used to generate unique variable names
        /// </summary>
        protected int m_iCounter;

        /// <summary>
        /// Used to indent
        /// </summary>
        protected string m_sIndent;

        /// <summary>
        /// Zero means we haven't checked yet (so unknown). 
        /// 1 means yes. 
        /// 2 means no
        /// </summary>
        protected int m_iSupportsCustomFunctions;

        /// <summary>
        /// Visual Basic expressions passed as the second argument of the generated CustomCondition
        /// and CustomAction calls. Only the filter Generate methods set them, each building a
        /// parameter object from its subroutine's source argument.
        /// </summary>
        protected string m_sCustomConditionParams;
        protected string m_sCustomActionParams;

        /// <summary>
        /// Container that holds the cached result variable and not-set flag for each custom
        /// condition function. The filter Generate methods point it at the window container.
        /// </summary>
        protected VariableContainerClass m_CustomConditionContainer;

        /// <summary>
        /// Containers for the generated subroutine's variables. Clear replaces all of them, and
        /// condition and action generation add questions, dimensions and Used flags before their
        /// ToScript output is taken.
        /// </summary>
        protected WindowInfo m_WindowVariables;
        protected WrapInfo m_WrapVariables;
        protected GrilleAppInfo m_GAVariables;
        protected MullInfo m_MullVariables;

        /// <summary>
        /// Subunit containers. Clear creates each one with the object name VAR_PROPS_SUBUNIT and a
        /// class name built from the suffix.
        /// </summary>
        protected WindowInfo m_SlabVariables;
        protected WindowInfo m_GlassVariables;
        protected WindowInfo m_StileVariables;
        protected WindowInfo m_IntStileVariables;
        protected WindowInfo m_RailVariables;
        protected WindowInfo m_IntRailVariables;
        protected WindowInfo m_WoodPanelVariables;
        /// <summary>
        /// Clear points this at m_WindowVariables. Unit-level criteria, window questions and
        /// dimensions all resolve through it, so reassigning it redirects where those variables are
        /// created.
        /// </summary>
        protected WindowInfo m_UnitOrSubunitVariables; // this will get set when we are ready to go

        /// <summary>
        /// Standard library version read from UpgraderInfo during construction. It is null when the
        /// table has no row or the value is DBNull.
        /// </summary>
        public string StandardPKVersion
        {
            get
            {
                return m_sStdPKVersion;
            }
        }

        /// <summary>
        /// Construction queries UpgraderInfo straight away, so the connection string must reach a
        /// database that has that table, otherwise the query throws.
        /// </summary>
        public SimpleRuleScriptGenerator(string sPPlusConnection)
        {
            m_sPPlusConn = sPPlusConnection;
            SetUpgraderInfo();
        }

        /// <summary>
        /// Resets all per-script state with an empty suffix and the base indent. The Generate
        /// methods call this once their parts are built, leaving fresh empty containers behind.
        /// </summary>
        protected void Clear()
        {
            Clear("");
        }

        /// <summary>
        /// Resets state and the indent. It is virtual so a derived generator can reset state of its
        /// own.
        /// </summary>
        protected virtual void Clear(string Suffix)
        {
            Clear(Suffix, true);
        }

        /// <summary>
        /// The suffix keeps generated class names distinct per script: Clear("WNF") yields
        /// WindowInfo_WNF, WrapInfo_WNF, GrilleAppInfo_WNF and MullInfo_WNF. The counter restarts
        /// at 1, so variable numbers are unique only within one script.
        /// </summary>
        protected virtual void Clear(string Suffix, bool ResetIndentation)
        {
            m_iCounter = 1;
            if (ResetIndentation)
            {
                m_sIndent = INDENT_ONCE;//when there are more than one simple standard rule groups, the last indentation will be used if it's not reset.
            }

            // New containers discard the questions, dimensions and Used flags gathered for the
            // previous script.
            m_WindowVariables = new WindowInfo("WindowInfo_" + Suffix, VAR_PROPS_WIN);
            m_WrapVariables = new WrapInfo("WrapInfo_" + Suffix);
            m_GAVariables = new GrilleAppInfo("GrilleAppInfo_" + Suffix);
            m_MullVariables = new MullInfo("MullInfo_" + Suffix);

            m_SlabVariables = new WindowInfo("SlabInfo_" + Suffix, VAR_PROPS_SUBUNIT);
            m_GlassVariables = new WindowInfo("GlassInfo_" + Suffix, VAR_PROPS_SUBUNIT);
            m_StileVariables = new WindowInfo("StileInfo_" + Suffix, VAR_PROPS_SUBUNIT);
            m_IntStileVariables = new WindowInfo("IntStileInfo_" + Suffix, VAR_PROPS_SUBUNIT);
            m_RailVariables = new WindowInfo("RailInfo_" + Suffix, VAR_PROPS_SUBUNIT);
            m_IntRailVariables = new WindowInfo("IntRailInfo_" + Suffix, VAR_PROPS_SUBUNIT);
            m_WoodPanelVariables = new WindowInfo("WoodPanelInfo_" + Suffix, VAR_PROPS_SUBUNIT);
            // Unit-level criteria default to the window container. To target a subunit container,
            // m_UnitOrSubunitVariables must be reassigned after this call.
            m_UnitOrSubunitVariables = m_WindowVariables;
        }

        /// <summary>
        /// Returns four parts in order: the window, grille-app and wrapping container classes, then
        /// the WindowQuestionFiltering override. Example: rules A and B with the same condition,
        /// followed by C, produce one condition whose block holds A's and B's actions, then a
        /// second condition and block for C.
        /// </summary>
        public List<ScriptComponent> GenerateWindowFilterScript()
        {
            List<ScriptComponent> Parts = new List<ScriptComponent>(4);
            Clear("WNF");
            m_CustomConditionContainer = m_WindowVariables;
            // Custom condition and action calls in this script receive filter parameter objects
            // built from SourceWindow.
            m_sCustomConditionParams = "new CustomWindowQuestionFilterConditionParam(SourceWindow)";
            m_sCustomActionParams = "new CustomWindowQuestionFilterActionParam(SourceWindow)";

            SimpleRuleList rules = new SimpleRuleList();
            rules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.WindowQAFilter);
            

            StringBuilder sbTop = new StringBuilder();
            StringBuilder sbConditions = new StringBuilder();

            sbTop.AppendLine(m_sIndent + "Public Overrides Sub WindowQuestionFiltering(ByVal SourceWindow As WeltaRia.AWindow)");
            sbTop.AppendLine(m_sIndent + "    MyBase.WindowQuestionFiltering(SourceWindow)");
            // With no rules, the override only calls the base method. The three containers are
            // still emitted, with nothing in them marked used.
            if (rules.Count == 0)
            {
                sbTop.AppendLine(m_sIndent + "End Sub");
                Parts.Add(m_WindowVariables.ToScript());
                Parts.Add(m_GAVariables.ToScript());
                Parts.Add(m_WrapVariables.ToScript());
                Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, sbTop.ToString()));

                return Parts;
            }

            // Body lines sit one level deeper than the Sub line. The matching DecreaseIndent comes
            // just before End Sub.
            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "If SourceWindow Is Nothing Then Exit Sub");
            // Declares window, wrap and ga in the header and fills them from SourceWindow. The
            // container constructors emitted later by SetupVariables take these locals as
            // arguments.
            SetWrapGAppFromWindow(sbTop);

            SimpleRule previous = null;
            foreach (SimpleRule rule in rules)
            {
                // Grouping compares each rule only with the one before it. Rules with the same
                // condition share a block only when the loaded order puts them next to each other.
                if (!rule.SameCondition(previous))
                {
                    //end off previous rule if applicable
                    if (previous != null)
                    {
                        DecreaseIndent();
                        sbConditions.AppendLine(m_sIndent + "End If");
                    }

                    //begin next rule if applicable
                    sbConditions.Append(GenerateCondition(rule));
                    sbConditions.AppendLine(m_sIndent + "If tmpCondition Then");
                    IncreaseIndent();
                }

                //add action for this rule to current condition
                GenerateFilterAction(sbConditions, rule);
                previous = rule;
            }
            
            //end off ending rule
            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End If");


            // Runs after every condition and action is generated, because those steps set the Used
            // flags it reads. Its output still comes before the conditions, since sbTop is
            // concatenated first.
            SetupVariables(sbTop);

            // ToScript is taken only now, so each class contains just the variables that the
            // conditions and actions marked as used.
            Parts.Add(m_WindowVariables.ToScript());
            Parts.Add(m_GAVariables.ToScript());
            Parts.Add(m_WrapVariables.ToScript());

            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End Sub");
            // The returned parts are already built strings, so resetting the containers here
            // leaves them unchanged.
            Clear();

            // The header, declarations and container construction come first, then the rule
            // blocks.
            string script = sbTop.ToString() + sbConditions.ToString();
            Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, script));
            return Parts;
        }

        /// <summary>
        /// Builds one WindowQuestionDefaulting override from window question defaults, grille-app
        /// defaults and grille-pattern defaults, in that load order. Its actions come from
        /// GenerateDefaultAction, which assigns values instead of changing visibility.
        /// </summary>
        public List<ScriptComponent> GenerateWindowDefaultScript()
        {
            List<ScriptComponent> Parts = new List<ScriptComponent>(4);
            Clear("WND");

            SimpleRuleList rules = new SimpleRuleList();
            SimpleRuleList ulimited = new SimpleRuleList();

            // The scratch list is cleared before each reload, so only the newly loaded batch is
            // copied into rules.
            ulimited.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.WindowQADefault);
            foreach (SimpleRule rule in ulimited)
                rules.Add(rule);
            ulimited.Clear();

            ulimited.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.GrilleAppDefault);
            foreach (SimpleRule rule in ulimited)
                rules.Add(rule);
            ulimited.Clear();

            ulimited.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.GrillePatternDefault);
            foreach (SimpleRule rule in ulimited)
                rules.Add(rule);

            StringBuilder sbTop = new StringBuilder();
            StringBuilder sbConditions = new StringBuilder();

            sbTop.AppendLine(m_sIndent + "Public Overrides Sub WindowQuestionDefaulting(ByVal SourceWindow As WeltaRia.AWindow)");
            sbTop.AppendLine(m_sIndent + "    MyBase.WindowQuestionDefaulting(SourceWindow)");
            // An empty combined rule set still yields the three container classes and a Sub that
            // only calls MyBase.
            if (rules.Count == 0)
            {
                sbTop.AppendLine(m_sIndent + "End Sub");
                Parts.Add(m_WindowVariables.ToScript());
                Parts.Add(m_GAVariables.ToScript());
                Parts.Add(m_WrapVariables.ToScript());
                Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, sbTop.ToString()));

                return Parts;
            }

            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "If SourceWindow Is Nothing Then Exit Sub");
            SetWrapGAppFromWindow(sbTop);

            SimpleRule previous = null;
            foreach (SimpleRule rule in rules)
            {
                if (!rule.SameCondition(previous))
                {
                    //end off previous rule if applicable
                    if (previous != null)
                    {
                        DecreaseIndent();
                        sbConditions.AppendLine(m_sIndent + "End If");
                    }

                    //begin next rule if applicable
                    sbConditions.Append(GenerateCondition(rule));
                    sbConditions.AppendLine(m_sIndent + "If tmpCondition Then");
                    IncreaseIndent();
                }

                //add action for this rule to current condition
                GenerateDefaultAction(sbConditions, rule);
                previous = rule;
            }

            //end off ending rule
            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End If");

            SetupVariables(sbTop);

            Parts.Add(m_WindowVariables.ToScript());
            Parts.Add(m_GAVariables.ToScript());
            Parts.Add(m_WrapVariables.ToScript());

            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End Sub");
            Clear();

            string script = sbTop.ToString() + sbConditions.ToString();
            Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, script));
            return Parts;
        }

        /// <summary>
        /// Builds WrappingQuestionFiltering for a MIREVELWrapping source. The window comes from the
        /// wrapping's first window. When the wrapping has none, the window container's constructor
        /// exits early and its criteria keep their initial values.
        /// </summary>
        public List<ScriptComponent> GenerateWrappingFilterScript()
        {
            List<ScriptComponent> Parts = new List<ScriptComponent>(4);
            Clear("WRF");
            // Custom condition results are still cached on the window container, while the
            // parameter objects are built from SourceWrap.
            m_CustomConditionContainer = m_WindowVariables;
            m_sCustomConditionParams = "new CustomWrappingQuestionFilterConditionParam(SourceWrap)";
            m_sCustomActionParams = "new CustomWrappingQuestionFilterActionParam(SourceWrap)";

            SimpleRuleList rules = new SimpleRuleList();
            rules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.WrappingQAFilter);

            StringBuilder sbTop = new StringBuilder();
            StringBuilder sbConditions = new StringBuilder();

            sbTop.AppendLine(m_sIndent + "Public Overrides Sub WrappingQuestionFiltering(ByVal SourceWrap As WeltaRia.MIREVELWrapping)");
            sbTop.AppendLine(m_sIndent + "    MyBase.WrappingQuestionFiltering(SourceWrap)");
            if (rules.Count == 0)
            {
                sbTop.AppendLine(m_sIndent + "End Sub");
                Parts.Add(m_WindowVariables.ToScript());
                Parts.Add(m_GAVariables.ToScript());
                Parts.Add(m_WrapVariables.ToScript());
                Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, sbTop.ToString()));

                return Parts;
            }

            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "If SourceWrap Is Nothing Then Exit Sub");
            // Emits the wrap-first derivation: wrap comes from SourceWrap, window from
            // Windows.Item(0) when present, and ga from that window.
            SetWindowGAppFromWrap(sbTop);

            SimpleRule previous = null;
            foreach (SimpleRule rule in rules)
            {
                if (!rule.SameCondition(previous))
                {
                    //end off previous rule if applicable
                    if (previous != null)
                    {
                        DecreaseIndent();
                        sbConditions.AppendLine(m_sIndent + "End If");
                    }

                    //begin next rule if applicable
                    sbConditions.Append(GenerateCondition(rule));
                    sbConditions.AppendLine(m_sIndent + "If tmpCondition Then");
                    IncreaseIndent();
                }

                //add action for this rule to current condition
                GenerateFilterAction(sbConditions, rule);
                previous = rule;
            }

            //end off ending rule
            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End If");

            SetupVariables(sbTop);

            Parts.Add(m_WindowVariables.ToScript());
            Parts.Add(m_GAVariables.ToScript());
            Parts.Add(m_WrapVariables.ToScript());

            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End Sub");
            Clear();

            string script = sbTop.ToString() + sbConditions.ToString();
            Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, script));
            return Parts;
        }

        /// <summary>
        /// Builds GrilleAppQuestionFiltering for an AGrilleApp source. The window comes from
        /// SourceGA.window and the wrap from that window's parent wrapping; each stays Nothing when
        /// unavailable.
        /// </summary>
        public List<ScriptComponent> GenerateGrilleAppFilterScript()
        {
            List<ScriptComponent> Parts = new List<ScriptComponent>(4);
            Clear("GAF");
            m_CustomConditionContainer = m_WindowVariables;
            m_sCustomConditionParams = "new CustomGrilleAppQuestionFilterConditionParam(SourceGA)";
            m_sCustomActionParams = "new CustomGrilleAppQuestionFilterActionParam(SourceGA)";

            SimpleRuleList rules = new SimpleRuleList();
            rules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.GrilleAppQAFilter);

            StringBuilder sbTop = new StringBuilder();
            StringBuilder sbConditions = new StringBuilder();

            sbTop.AppendLine(m_sIndent + "Public Overrides Sub GrilleAppQuestionFiltering(ByVal SourceGA As WeltaRia.AGrilleApp)");
            sbTop.AppendLine(m_sIndent + "    MyBase.GrilleAppQuestionFiltering(SourceGA)");
            if (rules.Count == 0)
            {
                sbTop.AppendLine(m_sIndent + "End Sub");
                Parts.Add(m_WindowVariables.ToScript());
                Parts.Add(m_GAVariables.ToScript());
                Parts.Add(m_WrapVariables.ToScript());
                Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, sbTop.ToString()));

                return Parts;
            }

            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "If SourceGA Is Nothing Then Exit Sub");
            // Header locals are derived starting from the grille app, so window-level criteria
            // refer to the window that owns it.
            SetWindowWrapFromGApp(sbTop);

            SimpleRule previous = null;
            foreach (SimpleRule rule in rules)
            {
                if (!rule.SameCondition(previous))
                {
                    //end off previous rule if applicable
                    if (previous != null)
                    {
                        DecreaseIndent();
                        sbConditions.AppendLine(m_sIndent + "End If");
                    }

                    //begin next rule if applicable
                    sbConditions.Append(GenerateCondition(rule));
                    sbConditions.AppendLine(m_sIndent + "If tmpCondition Then");
                    IncreaseIndent();
                }

                //add action for this rule to current condition
                GenerateFilterAction(sbConditions, rule);
                previous = rule;
            }

            //end off ending rule
            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End If");

            SetupVariables(sbTop);

            Parts.Add(m_WindowVariables.ToScript());
            Parts.Add(m_GAVariables.ToScript());
            Parts.Add(m_WrapVariables.ToScript());

            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End Sub");
            Clear();

            string script = sbTop.ToString() + sbConditions.ToString();
            Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, script));
            return Parts;
        }

        /// <summary>
        /// Builds GrilleAppDefaulting from GrilleAppQADefault rules only, unlike the window
        /// defaulting method, which also loads grille-app and pattern defaults.
        /// </summary>
        public List<ScriptComponent> GenerateGrilleAppDefaultScript()
        {
            List<ScriptComponent> Parts = new List<ScriptComponent>(4);
            Clear("GAD");

            SimpleRuleList rules = new SimpleRuleList();
            rules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.GrilleAppQADefault);

            StringBuilder sbTop = new StringBuilder();
            StringBuilder sbConditions = new StringBuilder();

            sbTop.AppendLine(m_sIndent + "Public Overrides Sub GrilleAppDefaulting(ByVal SourceGA As WeltaRia.AGrilleApp)");
            sbTop.AppendLine(m_sIndent + "    MyBase.GrilleAppDefaulting(SourceGA)");
            if (rules.Count == 0)
            {
                sbTop.AppendLine(m_sIndent + "End Sub");
                Parts.Add(m_WindowVariables.ToScript());
                Parts.Add(m_GAVariables.ToScript());
                Parts.Add(m_WrapVariables.ToScript());
                Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, sbTop.ToString()));

                return Parts;
            }

            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "If SourceGA Is Nothing Then Exit Sub");
            SetWindowWrapFromGApp(sbTop);

            SimpleRule previous = null;
            foreach (SimpleRule rule in rules)
            {
                if (!rule.SameCondition(previous))
                {
                    //end off previous rule if applicable
                    if (previous != null)
                    {
                        DecreaseIndent();
                        sbConditions.AppendLine(m_sIndent + "End If");
                    }

                    //begin next rule if applicable
                    sbConditions.Append(GenerateCondition(rule));
                    sbConditions.AppendLine(m_sIndent + "If tmpCondition Then");
                    IncreaseIndent();
                }

                //add action for this rule to current condition
                GenerateDefaultAction(sbConditions, rule);
                previous = rule;
            }

            //end off ending rule
            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End If");

            SetupVariables(sbTop);

            Parts.Add(m_WindowVariables.ToScript());
            Parts.Add(m_GAVariables.ToScript());
            Parts.Add(m_WrapVariables.ToScript());

            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End Sub");
            Clear();

            string script = sbTop.ToString() + sbConditions.ToString();
            Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, script));
            return Parts;
        }

        /// <summary>
        /// Builds GrilleAppAndPatternFiltering for a window source. Filter targets of type
        /// GrilleApp or GrillePattern go to GenerateFilterActionForGrille, which writes against the
        /// window local declared here.
        /// </summary>
        public List<ScriptComponent> GenerateGrilleAppAndPatternFilteringScript()
        {
            List<ScriptComponent> Parts = new List<ScriptComponent>(4);
            Clear("GAPF");
            m_CustomConditionContainer = m_WindowVariables;
            m_sCustomConditionParams = "new CustomGrilleFilterConditionParam(SourceWindow)";
            m_sCustomActionParams = "new CustomGrilleFilterActionParam(SourceWindow)";

            SimpleRuleList rules = new SimpleRuleList();
            rules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.GrilleAppAndPatternFilter);

            StringBuilder sbTop = new StringBuilder();
            StringBuilder sbConditions = new StringBuilder();

            sbTop.AppendLine(m_sIndent + "Public Overrides Sub GrilleAppAndPatternFiltering(ByVal SourceWindow As WeltaRia.AWindow)");
            sbTop.AppendLine(m_sIndent + "    MyBase.GrilleAppAndPatternFiltering(SourceWindow)");
            if (rules.Count == 0)
            {
                sbTop.AppendLine(m_sIndent + "End Sub");
                Parts.Add(m_WindowVariables.ToScript());
                Parts.Add(m_GAVariables.ToScript());
                Parts.Add(m_WrapVariables.ToScript());
                Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, sbTop.ToString()));

                return Parts;
            }

            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "If SourceWindow Is Nothing Then Exit Sub");
            SetWrapGAppFromWindow(sbTop);

            SimpleRule previous = null;
            foreach (SimpleRule rule in rules)
            {
                if (!rule.SameCondition(previous))
                {
                    //end off previous rule if applicable
                    if (previous != null)
                    {
                        DecreaseIndent();
                        sbConditions.AppendLine(m_sIndent + "End If");
                    }

                    //begin next rule if applicable
                    sbConditions.Append(GenerateCondition(rule));
                    sbConditions.AppendLine(m_sIndent + "If tmpCondition Then");
                    IncreaseIndent();
                }

                //add action for this rule to current condition
                GenerateFilterAction(sbConditions, rule);
                previous = rule;
            }

            //end off ending rule
            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End If");

            SetupVariables(sbTop);

            Parts.Add(m_WindowVariables.ToScript());
            Parts.Add(m_GAVariables.ToScript());
            Parts.Add(m_WrapVariables.ToScript());

            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End Sub");
            Clear();

            string script = sbTop.ToString() + sbConditions.ToString();
            Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, script));
            return Parts;
        }

        /// <summary>
        /// Builds WindowTransformRules. Its actions assign ProductType and Shape on the window
        /// instead of filtering questions, and a blank line follows the last End If.
        /// </summary>
        public List<ScriptComponent> GenerateWindowTransformScript()
        {
            List<ScriptComponent> Parts = new List<ScriptComponent>(4);
            Clear("WNT");

            SimpleRuleList rules = new SimpleRuleList();
            rules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.WindowTransform);

            StringBuilder sbTop = new StringBuilder();
            StringBuilder sbConditions = new StringBuilder();

            sbTop.AppendLine(m_sIndent + "Public Overrides Sub WindowTransformRules(ByVal SourceWindow As WeltaRia.AWindow)");
            sbTop.AppendLine(m_sIndent + "    MyBase.WindowTransformRules(SourceWindow)");
            if (rules.Count == 0)
            {
                sbTop.AppendLine(m_sIndent + "End Sub");
                Parts.Add(m_WindowVariables.ToScript());
                Parts.Add(m_GAVariables.ToScript());
                Parts.Add(m_WrapVariables.ToScript());
                Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, sbTop.ToString()));

                return Parts;
            }   

            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "If SourceWindow Is Nothing Then Exit Sub");
            SetWrapGAppFromWindow(sbTop);

            SimpleRule previous = null;
            foreach (SimpleRule rule in rules)
            {
                if (!rule.SameCondition(previous))
                {
                    //end off previous rule if applicable
                    if (previous != null)
                    {
                        DecreaseIndent();
                        sbConditions.AppendLine(m_sIndent + "End If");
                    }

                    //begin next rule if applicable
                    sbConditions.Append(GenerateCondition(rule));
                    sbConditions.AppendLine(m_sIndent + "If tmpCondition Then");
                    IncreaseIndent();
                }

                //add action for this rule to current condition
                GenerateTransformAction(sbConditions, rule);
                previous = rule;
            }

            //end off ending rule
            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End If");
            sbConditions.AppendLine();

            SetupVariables(sbTop);

            Parts.Add(m_WindowVariables.ToScript());
            Parts.Add(m_GAVariables.ToScript());
            Parts.Add(m_WrapVariables.ToScript());

            DecreaseIndent();
            sbConditions.AppendLine(m_sIndent + "End Sub");
            Clear();

            string script = sbTop.ToString() + sbConditions.ToString();
            Parts.Add(new ScriptComponent(ScriptComponentTypes.Subroutine, script));
            return Parts;
        }

        /// <summary>
        /// Writes the description comment, then one assignment per target the rule sets. A nonzero
        /// TargetProductType becomes window.ProductType = ProductTypes.&lt;name&gt;, and a
        /// TargetShape other than NotSet becomes window.Shape = WindowTypes.&lt;name&gt;. A rule
        /// with neither target writes only the comment.
        /// </summary>
        private void GenerateTransformAction(StringBuilder sb, SimpleRule rule)
        {
            sb.AppendLine(GetDescriptionAsMultiLineCommment(rule));

            if (rule.TargetProductType != 0)
            {
                sb.AppendLine(m_sIndent + "window.ProductType = ProductTypes." + rule.TargetProductType.ToString());
            }

            if (rule.TargetShape != WindowTypes.NotSet)
            {
                sb.AppendLine(m_sIndent + "window.Shape = WindowTypes." + rule.TargetShape.ToString());
            }

        }

        /// <summary>
        /// Every emitted line is prefixed with m_sIndent, so IncreaseIndent and DecreaseIndent
        /// calls must pair up across all the helpers that share it.
        /// </summary>
        protected void IncreaseIndent()
        {
            m_sIndent += INDENT_ONCE;
        }

        /// <summary>
        /// Removes the last four characters. With fewer than four characters left, String.Remove
        /// throws ArgumentOutOfRangeException, and an unmatched call shifts every later line.
        /// </summary>
        protected void DecreaseIndent()
        {
            m_sIndent = m_sIndent.Remove(m_sIndent.Length - INDENT_ONCE.Length);
        }

        /// <summary>
        /// Turns a possibly multi-line description into consecutive VB comment lines at the current
        /// indent. CRLF and lone CR are first normalized to LF, so each break is replaced exactly
        /// once: "a\r\nb" becomes indent+"'a", a newline, then indent+"'b". A null description
        /// yields a bare apostrophe line.
        /// </summary>
        protected string GetDescriptionAsMultiLineCommment(SimpleRule rule)
        {
            if (rule.Description == null)
                return m_sIndent + "'";

            string sDesc = rule.Description;

            //normalize newline characters
            sDesc = sDesc.Replace("\r\n", "\n").Replace('\r', '\n');
            sDesc = sDesc.Replace("\n", Environment.NewLine + m_sIndent + "'");
            return m_sIndent + "'" + sDesc;
        }

        /// <summary>
        /// Collapses the description onto one comment line by dropping CR and turning LF into a
        /// space, so "a\r\nb" becomes "'a b". Null yields a bare apostrophe.
        /// </summary>
        protected string GetDescriptionAsSingleLineComment(SimpleRule rule)
        {
            if (rule.Description == null)
                return m_sIndent + "'";

            return m_sIndent + "'" + rule.Description.Replace("\r", "").Replace("\n", " ");
        }

        /// <summary>
        /// Queries the database at most once per instance and caches the answer in
        /// m_iSupportsCustomFunctions. The query looks for the PKLibrary row with id 10 whose
        /// script contains a "CustomCondition(ByVal" declaration: any returned value stores 1, none
        /// stores 2. It is virtual so a derived generator can answer differently.
        /// </summary>
        protected virtual bool SupportsCustomFunctions()
        {
            if (m_iSupportsCustomFunctions == 0)
            {
                SqlConnection conn = new SqlConnection(m_sPPlusConn);
                conn.Open();
                try
                {
                    SqlCommand cmd = new SqlCommand("select 1 from PKLibrary where id = 10 and script like '% CustomCondition(ByVal %'", conn);
                    object oResult = cmd.ExecuteScalar();
                    // ExecuteScalar returns null when no row matches; DBNull is treated the same
                    // way.
                    if (oResult == null || oResult == DBNull.Value)
                    {
                        m_iSupportsCustomFunctions = 2;
                    }
                    else
                    {
                        m_iSupportsCustomFunctions = 1;
                    }
                }
                finally
                {
                    conn.Close();
                }
            }

            return m_iSupportsCustomFunctions == 1;
        }

        /// <summary>
        /// Raises StatusMessage only when a handler is attached, so a null delegate is never
        /// invoked.
        /// </summary>
        protected virtual void UpdateStatusMessage(string sMsg)
        {
            if (StatusMessage != null)
            {
                StatusMessage(sMsg);
            }
        }

        /// <summary>
        /// Returns the variable for ruleQ's question in list, creating it on first use. A match
        /// needs both the same QuestionID and the same QuestionConditionType, so one question
        /// tested in two ways gets two variables. A null ruleQ, empty QuestionID or null list
        /// returns null, which GenerateFilterActionForQA treats as a group-level target.
        /// </summary>
        protected QuestionVariable FindOrCreateQuestion(SimpleRuleQuestion ruleQ, QuestionListVariable list)
        {
            if (ruleQ == null)
                return null;

            if (ruleQ.QuestionID == Guid.Empty || list == null)
            {
                return null;
            }

            QuestionVariable oVar = null;
            bool bFound = false;
            foreach (QuestionVariable qVar in list.Questions)
            {
                if (qVar.QuestionID == ruleQ.QuestionID && qVar.QuestionConditionType == ruleQ.QuestionConditionType)
                {
                    bFound = true;
                    oVar = qVar;
                    break;
                }
            }

            if (!bFound)
            {
                // m_iCounter++ gives a number not used by any other variable created since the
                // last Clear. The question and its value variable take the list's container name,
                // so both resolve inside the same generated class.
                oVar = new QuestionVariable(ruleQ.QuestionID, ruleQ.QuestionName, m_iCounter++, ruleQ.QuestionConditionType, list.GroupBackendName);
                oVar.ContainerName = list.ContainerName;
                oVar.ValueVariable.ContainerName = list.ContainerName;
                list.Questions.Add(oVar);
            }

            return oVar;
        }

        /// <summary>
        /// Maps ruleQ to a question-group variable in the container that matches its type. Window
        /// questions use m_UnitOrSubunitVariables and wrapping questions use m_WrapVariables, each
        /// matched by GroupID and created on first use. Grille-app questions always use the single
        /// list built by GrilleAppInfo's constructor. A null ruleQ, an empty GroupID or any other
        /// type returns null.
        /// </summary>
        protected QuestionListVariable FindOrCreateQuestionList(SimpleRuleQuestion ruleQ)
        {
            if (ruleQ == null)
                return null;

            QuestionListVariable oVar = null;
            bool bFound = false;
            switch (ruleQ.Type)
            {
                case SimpleRuleQuestionTypes.WindowQuestion:

                    if (ruleQ.GroupID != Guid.Empty)
                    {
                        foreach (QuestionListVariable qVar in m_UnitOrSubunitVariables.QuestionLists)
                        {
                            if (ruleQ.GroupID == qVar.GroupID)
                            {
                                oVar = qVar;
                                bFound = true;
                                break;
                            }
                        }

                        if (!bFound)
                        {
                            oVar = new QuestionListVariable(ruleQ.GroupID, ruleQ.GroupName, m_iCounter++);
                            oVar.ContainerName = m_UnitOrSubunitVariables.ObjectName;
                            m_UnitOrSubunitVariables.QuestionLists.Add(oVar);
                        }
                    }
                    break;

                case SimpleRuleQuestionTypes.WrappingQuestion:

                    if (ruleQ.GroupID != Guid.Empty)
                    {
                        foreach (QuestionListVariable qVar in m_WrapVariables.QuestionLists)
                        {
                            if (ruleQ.GroupID == qVar.GroupID)
                            {
                                oVar = qVar;
                                bFound = true;
                                break;
                            }
                        }

                        if (!bFound)
                        {
                            oVar = new QuestionListVariable(ruleQ.GroupID, ruleQ.GroupName, m_iCounter++);
                            oVar.ContainerName = m_WrapVariables.ObjectName;
                            m_WrapVariables.QuestionLists.Add(oVar);
                        }
                    }
                    break;

                case SimpleRuleQuestionTypes.GrilleAppQuestion:
                    // GrilleAppInfo's constructor adds exactly one list, so index 0 exists;
                    // marking it used is the only change made here.
                    oVar = m_GAVariables.QuestionLists[0];
                    oVar.Used = true;
                    break;

            }

            return oVar;
        }

        /// <summary>
        /// Only WindowDimension sources get a variable; every other type returns null, so
        /// GenerateSingleCondition can call this for every rule. Matching uses DimensionID plus
        /// QuestionConditionType, in the same way as FindOrCreateQuestion.
        /// </summary>
        protected DimensionVariable FindOrCreateDimension(SimpleRuleQuestion ruleQ)
        {
            if (ruleQ == null)
                return null;

            if (ruleQ.Type != SimpleRuleQuestionTypes.WindowDimension)
                return null;

            DimensionVariable oVar = null;
            bool bFound = false;

            foreach (DimensionVariable dVar in m_UnitOrSubunitVariables.Dimensions)
            {
                if (ruleQ.DimensionID == dVar.DimensionID && ruleQ.QuestionConditionType == dVar.QuestionConditionType)
                {
                    oVar = dVar;
                    bFound = true;
                    break;
                }
            }

            if (!bFound)
            {
                oVar = new DimensionVariable(ruleQ.DimensionID, ruleQ.DimensionName, m_iCounter++, ruleQ.QuestionConditionType);
                oVar.ContainerName = m_UnitOrSubunitVariables.ObjectName;
                oVar.ValueVariable.ContainerName = m_UnitOrSubunitVariables.ObjectName;
                m_UnitOrSubunitVariables.Dimensions.Add(oVar);
            }

            return oVar;
        }

        /// <summary>
        /// Emits the tmpCondition declaration and one constructed instance per used container, in
        /// this order: grille app, wrapping, window. Each constructor receives the ga, wrap or
        /// window local, so a Set...From... helper must already have written those Dims into sbTop.
        /// </summary>
        private void SetupVariables(StringBuilder sbTop)
        {
            sbTop.AppendLine();
            sbTop.AppendLine(m_sIndent + "Dim tmpCondition As Boolean");
            if (m_GAVariables.Used)
            {
                sbTop.Append(m_sIndent + "Dim gaProps As " + m_GAVariables.ClassName);
                sbTop.AppendLine(" = New " + m_GAVariables.ClassName + "(ga)");
            }

            if (m_WrapVariables.Used)
            {
                sbTop.Append(m_sIndent + "Dim wrapProps As " + m_WrapVariables.ClassName);
                sbTop.AppendLine(" = New " + m_WrapVariables.ClassName + "(wrap)");
            }

            // WindowInfo.Used also counts used dimensions, so a rule that tests only a dimension
            // still gets winProps.
            if (m_WindowVariables.Used)
            {
                sbTop.Append(m_sIndent + "Dim winProps As " + m_WindowVariables.ClassName);
                sbTop.AppendLine(" = New " + m_WindowVariables.ClassName + "(window)");
            }

            sbTop.AppendLine();
        }

        /// <summary>
        /// Condition without the CSRuleVariableValue override; every Generate method here uses this
        /// form.
        /// </summary>
        protected string GenerateCondition(SimpleRule rule)
        {
            return GenerateCondition(rule, false);
        }

        /// <summary>
        /// Emits script that leaves tmpCondition true when the rule matches. Or-rules are evaluated
        /// first, and each later part runs only while tmpCondition is still false. With or-rules A
        /// and B the output is: A's assignment; If Not tmpCondition Then B End If; If Not
        /// tmpCondition Then the rule's own terms End If. At most one If is open at a time, and the
        /// indent ends where it started.
        /// </summary>
        protected string GenerateCondition(SimpleRule rule, bool ApplyRuleVariableOverride)
        {
            StringBuilder sb = new StringBuilder();

            bool bFirstOr = true;
            if (rule.OrRules != null && rule.OrRules.Count > 0)
            {
                foreach (SimpleRule orRule in rule.OrRules)
                {
                    sb.Append(GenerateCondition(orRule, ApplyRuleVariableOverride));
                    if (bFirstOr)
                    {
                        bFirstOr = false;
                    }
                    else
                    {
                        //Ensure only one If block that is closed at the end.
                        DecreaseIndent();
                        sb.AppendLine(m_sIndent + "End If");
                    }
                    sb.AppendLine(m_sIndent + "If Not tmpCondition Then");
                    IncreaseIndent();
                }
            }

            int i;

            if (rule.AndedRules == null || rule.AndedRules.Count == 0)
            {
                //old rule with no and rules - simple case
                sb.Append(GenerateSingleCondition(rule, false, ApplyRuleVariableOverride));
            }
            else
            {
                // The first anded rule assigns tmpCondition (AndEqual false). Each later one, and
                // finally the rule itself, is ANDed onto it. Anded X and Y with rule R give:
                // tmpCondition = X, then tmpCondition = tmpCondition AndAlso Y, then tmpCondition
                // = tmpCondition AndAlso R.
                sb.Append(GenerateSingleCondition(rule.AndedRules[0], false, ApplyRuleVariableOverride));
                for (i = 1; i < rule.AndedRules.Count; i++)
                {
                    sb.Append(GenerateSingleCondition(rule.AndedRules[i], true, ApplyRuleVariableOverride));
                }

                //main condition done last because haven't been updating condition 
                //data 
                sb.Append(GenerateSingleCondition(rule, true, ApplyRuleVariableOverride));
            }
            //close If for "If Not tmpCondition Then..."
            if (rule.OrRules != null && rule.OrRules.Count > 0) 
            {
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End If");
            }

            return sb.ToString();
        }

        /// <summary>
        /// Overload without the rule-variable override.
        /// </summary>
        private string GenerateSingleCondition(SimpleRule rule, bool AndEqual)
        {
            return GenerateSingleCondition(rule, AndEqual, false);
        }

        /// <summary>
        /// Builds one statement assigning tmpCondition from the rule's criteria. Each criterion
        /// that is set appends AndAlso plus a comparison against a container variable and marks
        /// that variable used, so the container declares and loads it. After the leading AndAlso is
        /// stripped, a rule with a product type and a series yields tmpCondition, the operator, the
        /// product-type term, AndAlso, then the series term. With AndEqual the expression begins
        /// with tmpCondition AndAlso.
        /// </summary>
        private string GenerateSingleCondition(SimpleRule rule, bool AndEqual, bool ApplyRuleVariableOverride)
        {
            StringBuilder sbCondition = new StringBuilder();
            QuestionListVariable oGroupVar = null;
            QuestionVariable oQuestionVar = null;
            QuestionValueVariable oValueVar = null;
            string sQuestionOverrideText = string.Empty, sGroupOverrideText = string.Empty;

            // Looking up the group and question here creates them as a side effect, before the
            // source type is even examined.
            oGroupVar = FindOrCreateQuestionList(rule.Source);
            oQuestionVar = FindOrCreateQuestion(rule.Source, oGroupVar);

            if (oQuestionVar != null)
            {
                oValueVar = oQuestionVar.ValueVariable;
            }

            ScriptVariable oVar;

            DimensionVariable sourceDimension = FindOrCreateDimension(rule.Source);
            DimensionValueVariable sourceDValue = null;
            if (sourceDimension != null)
            {
                sourceDValue = sourceDimension.ValueVariable;
            }

            // Hook for derived generators. Anything it appends must start with AND_SCRIPT, because
            // the first AND_SCRIPT.Length characters are removed later.
            GenerateSingleExtraCondition(sbCondition, rule);

            // A zero product type adds no criterion. Otherwise the enum member name from ToString
            // follows "ProductTypes." in the emitted comparison.
            if (rule.ProductType != 0)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_PTYPE);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);
                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.ProductTypeCondition) + " ProductTypes." + rule.ProductType.ToString());
            }

            if (rule.BaseProductType != 0)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_BASEPTYPE);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);

                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.BaseProductTypeCondition) + " ProductTypes." + rule.BaseProductType.ToString());
            }

            if (rule.Shape != WindowTypes.NotSet)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_SHAPE);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);

                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.ShapeCondition) + " WindowTypes." + rule.Shape.ToString());
            }

            // SeriesID is written as a plain integer literal and compared with the window's
            // SeriesID, which WindowInfo loads.
            if (rule.SeriesID != 0)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_SERIES);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);
                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.SeriesCondition) + " " + rule.SeriesID);
            }

            if (rule.ProductConfiguration != ProductConfigurations.NotSpecified)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_PCONF);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);
                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.ProductConfigurationCondition) + " ProductConfigurations." + rule.ProductConfiguration.ToString());
            }

            if (rule.WindowLocation != StandardWindowLocations.NotSpecified)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_WINLOC);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);
                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.WindowLocationCondition) + " StandardWindowLocations." + rule.WindowLocation.ToString());
            }

            // NotSpecified means custom sizing is not a criterion. Otherwise the integer value of the
            // enum is compared, and WindowInfo.ToScript computes that same integer for the window.
            if ((int)rule.CustomSizing != (int)CustomSizings.NotSpecified)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_CSIZING);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);
                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.CustomSizingCondition) + " " + ((int)rule.CustomSizing).ToString());
            }

            // A SubUnitType whose integer value is -1 adds no criterion.
            if ((int)rule.SubUnitType != -1)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_SUTYPE);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);
                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.SubUnitTypeCondition) + " SubUnitTypes." + rule.SubUnitType.ToString());
            }

            // A null SubUnitName adds no criterion; any other value is compared as a quoted
            // literal.
            if (rule.SubUnitName != null)
            {
                oVar = m_UnitOrSubunitVariables.FindVariable(VAR_SUNAME);
                oVar.Used = true;
                sbCondition.Append(AND_SCRIPT);
                sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.SubUnitNameCondition) + " " + StringInQuotes(rule.SubUnitName));
            }

            // Shape groups test Boolean flags that WindowInfo.ToScript computes. NotEqual prefixes
            // Not, and any other condition type tests the flag as it is.
            switch (rule.ShapeGroup)
            {
                case ShapeGroups.Radius:
                    oVar = m_UnitOrSubunitVariables.FindVariable(VAR_SHAPEGROUP_RADIUS);
                    oVar.Used = true;
                    sbCondition.Append(AND_SCRIPT);
                    if (rule.ConditionTypes.ShapeGroupCondition == ConditionTypes.NotEqual)
                    {
                        sbCondition.Append("Not ");
                    }
                    sbCondition.Append(oVar.FullVariableName);
                    break;

                case ShapeGroups.Polygon:
                    oVar = m_UnitOrSubunitVariables.FindVariable(VAR_SHAPEGROUP_POLY);
                    oVar.Used = true;
                    sbCondition.Append(AND_SCRIPT);
                    if (rule.ConditionTypes.ShapeGroupCondition == ConditionTypes.NotEqual)
                    {
                        sbCondition.Append("Not ");
                    }
                    sbCondition.Append(oVar.FullVariableName);
                    break;

                case ShapeGroups.PolygonNotRectangle:
                    oVar = m_UnitOrSubunitVariables.FindVariable(VAR_SHAPEGROUP_NONRECT);
                    oVar.Used = true;
                    sbCondition.Append(AND_SCRIPT);
                    if (rule.ConditionTypes.ShapeGroupCondition == ConditionTypes.NotEqual)
                    {
                        sbCondition.Append("Not ");
                    }
                    sbCondition.Append(oVar.FullVariableName);
                    break;
            }

            // Grille-app and grille-pattern sources compare an integer id with AnswerValue
            // inserted verbatim. Question and dimension sources compare the loaded answer value.
            if (rule.Source != null)
            {
                sbCondition.Append(AND_SCRIPT);
                switch (rule.Source.Type)
                {
                    case SimpleRuleQuestionTypes.GrilleApp:
                        if (rule.Source.AnswerValue == null || rule.Source.AnswerValue.Length == 0)
                            throw new ApplicationException("The source answer is missing for a rule where the source question is the grille app. Rule ID = " + rule.ID);

                        // The grille-app id lives in the grille-app container, not the window
                        // container, so this marks m_GAVariables as used.
                        oVar = m_GAVariables.FindVariable(VAR_GAI);
                        oVar.Used = true;
                        sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.SourceQuestionCondition) + " " + rule.Source.AnswerValue);
                        break;
                    case SimpleRuleQuestionTypes.GrillePattern:
                        if (rule.Source.AnswerValue == null || rule.Source.AnswerValue.Length == 0)
                            throw new ApplicationException("The source answer is missing for a rule where the source question is the grille app. Rule ID = " + rule.ID);

                        // The grille-pattern id lives in the unit container; WindowInfo fills it
                        // from the topmost parent window's pattern.
                        oVar = m_UnitOrSubunitVariables.FindVariable(VAR_GPI);
                        oVar.Used = true;
                        sbCondition.Append(oVar.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.SourceQuestionCondition) + " " + rule.Source.AnswerValue);
                        break;
                    case SimpleRuleQuestionTypes.WindowQuestion:
                    case SimpleRuleQuestionTypes.WrappingQuestion:
                    case SimpleRuleQuestionTypes.GrilleAppQuestion:
                        // oValueVar holds the loaded answer. Marking it used makes the container
                        // declare it and load it in GetCurrentAnswers.
                        oValueVar.Used = true;
                        sQuestionOverrideText = oValueVar.FullVariableName;
                        // With the override, the value is passed through CSRuleVariableValue
                        // together with a new RuleVariable that carries its name, the condition
                        // section, the group backend name and the question backend name.
                        // Grille-app questions pass StringInQuotes(string.Empty) as the group.
                        if (ApplyRuleVariableOverride)
                        {
                            sGroupOverrideText = StringInQuotes(rule.Source.Type == SimpleRuleQuestionTypes.GrilleAppQuestion ? string.Empty : oGroupVar.GroupBackendName);
                            sQuestionOverrideText = "CSRuleVariableValue(oRule, new RuleVariable(\"" + oValueVar.VariableName + "\", RuleVariableTypes.Question, " + oValueVar.FullVariableName + ", RuleSections.Condition, " + sGroupOverrideText + ", " + StringInQuotes(oQuestionVar.QuestionBackendName) + "))";
                        }
                        sbCondition.Append(sQuestionOverrideText + " " + GetConditionTypeCharacter(rule.ConditionTypes.SourceQuestionCondition) + " ");
                        switch (rule.Source.QuestionConditionType)
                        {
                            case QuestionConditionTypes.FreeNumeric:
                                if (rule.Source.AnswerValue == null || rule.Source.AnswerValue.Length == 0)
                                    throw new ApplicationException("The source answer is missing for a rule where the source question is " +
                                        rule.Source.QuestionName + ". Rule ID = " + rule.ID);

                                // The answer is parsed with the current culture and re-emitted
                                // through FloatConstant, so "2.5" becomes 2.50000000F. An
                                // unparsable value is rethrown as ApplicationException naming the
                                // rule.
                                float fTmp = 0;
                                try
                                {
                                    fTmp = float.Parse(rule.Source.AnswerValue);

                                }
                                catch
                                {
                                    throw new ApplicationException("The source answer " + rule.Source.AnswerValue + " is not a valid answer for FreeNumeric question " +
                                        rule.Source.QuestionName + ". Rule ID = " + rule.ID);
                                }

                                sbCondition.Append(FloatConstant(fTmp));
                                break;

                            case QuestionConditionTypes.FreeText:
                                if (rule.Source.AnswerValue == null || rule.Source.AnswerValue.Length == 0)
                                    throw new ApplicationException("The source answer is missing for a rule where the source question is " +
                                        rule.Source.QuestionName + ". Rule ID = " + rule.ID);

                                // Free-text answers, like multi-choice answer names below, become
                                // quoted VB string literals with embedded quotes doubled.
                                sbCondition.Append(StringInQuotes(rule.Source.AnswerValue));
                                break;

                            case QuestionConditionTypes.MultiChoiceAnswer:
                                if (rule.Source.AnswerName == null || rule.Source.AnswerName.Length == 0)
                                    throw new ApplicationException("The source answer is missing or invalid for a rule where the source question is " +
                                        rule.Source.QuestionName + ". Rule ID = " + rule.ID);

                                sbCondition.Append(StringInQuotes(rule.Source.AnswerName));
                                break;

                            default:
                                throw new NotImplementedException("Script generation does not yet support question type " +
                                    rule.Source.QuestionType.ToString() + ". Rule ID = " + rule.ID);
                        }
                        // The visibility test is ANDed onto the same expression. The rule matches
                        // only when IsVisible is also true for the question variable.
                        if (rule.Source.CheckVisibility)
                        {
                            sbCondition.Append(GenerateSingleCondtionVisibilityCheck(oQuestionVar));
                        }
                        break;

                    // Dimension sources handle only FreeNumeric and MultiChoiceAnswer comparisons,
                    // in the same way as the question branch.
                    case SimpleRuleQuestionTypes.WindowDimension:
                        sourceDValue.Used = true;
                        sbCondition.Append(sourceDValue.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.SourceQuestionCondition) + " ");
                        switch (rule.Source.QuestionConditionType)
                        {
                            case QuestionConditionTypes.FreeNumeric:
                                if (rule.Source.AnswerValue == null || rule.Source.AnswerValue.Length == 0)
                                    throw new ApplicationException("The source answer is missing for a rule where the source dimension is " +
                                        rule.Source.DimensionName + ".  Rule ID = " + rule.ID);

                                float fTmp = 0;
                                try
                                {
                                    fTmp = float.Parse(rule.Source.AnswerValue);

                                }
                                catch
                                {
                                    throw new ApplicationException("The source answer " + rule.Source.AnswerValue + " is not a valid answer for FreeNumeric question " +
                                        rule.Source.QuestionName + ".  Rule ID = " + rule.ID);
                                }
                                sbCondition.Append(FloatConstant(fTmp));
                                break;

                            case QuestionConditionTypes.MultiChoiceAnswer:
                                if (rule.Source.AnswerName == null || rule.Source.AnswerName.Length == 0)
                                    throw new ApplicationException("The source answer is missing or invalid for a rule where the source dimensions is " +
                                        rule.Source.DimensionName + ".  Rule ID = " + rule.ID);

                                sbCondition.Append(StringInQuotes(rule.Source.AnswerName));
                                break;
                        }
                        if (rule.Source.CheckVisibility)
                        {
                            sbCondition.Append(GenerateSingleCondtionVisibilityCheck(sourceDimension));
                        }
                        break;

                    default:
                        throw new NotImplementedException("Script generation does not yet support simple rule question type " +
                            rule.Source.Type.ToString() + ". Rule ID = " + rule.ID);
                }
            }

            // Whether any ordinary term was produced decides how a custom condition combines.
            // After ordinary terms, or when chaining onto earlier results, the custom block must
            // run only while tmpCondition is already true.
            bool bAddedNormalCondition = (sbCondition.Length != 0);
            bool bCombiningCustomCondition = bAddedNormalCondition ? true : AndEqual;

            string sCustomCondition = GenerateSingleCustomCondition(rule, bCombiningCustomCondition);

            bool bAddedCustomCondition = (sCustomCondition != null);

            // Support is checked only when a custom condition is present, so rules without one
            // never query the database here.
            if (bAddedCustomCondition && !SupportsCustomFunctions())
            {
                throw new NotSupportedException("One or more of your rules uses a custom condition function. Custom functions are not supported by your version of the standard PK libraries. Contact FENMERO to get an updated version of the standard PK libraries. (rule ID " + rule.ID.ToString() + ")");
            }

            string sFullCondition = string.Empty;
            if (bAddedNormalCondition)
            {
                // Drops the AndAlso in front of the first term.
                sbCondition.Remove(0, AND_SCRIPT.Length);
                sbCondition.AppendLine();

                //just adding normal rule/condition
                sFullCondition += m_sIndent + VAR_CONDITION + " " + GetConditionTypeCharacter(ConditionTypes.Equal) + " ";
                if (AndEqual)
                {
                    //adding to other normal conditions/rules
                    sFullCondition += (VAR_CONDITION + AND_SCRIPT);
                }

                sFullCondition += sbCondition.ToString();

                if (bAddedCustomCondition)
                {
                    sFullCondition += sCustomCondition;
                }
            }
            else if (bAddedCustomCondition)
            {
                // With no ordinary terms, the custom block alone decides tmpCondition.
                sFullCondition = sCustomCondition;
            }
            else if (!AndEqual)
            {
                // With nothing to test and no chaining, the rule always matches. When chaining
                // with nothing to add, the empty result leaves tmpCondition unchanged.
                sFullCondition = m_sIndent + VAR_CONDITION + " " + GetConditionTypeCharacter(ConditionTypes.Equal) + " True" + Environment.NewLine;
            }

            return sFullCondition;
        }

        /// <summary>
        /// Empty extension point. Terms appended by a derived generator come before all the
        /// built-in ones.
        /// </summary>
        protected virtual void GenerateSingleExtraCondition(StringBuilder sb, SimpleRule rule)
        {
        }

        /// <summary>
        /// Emits a call to the named custom condition at most once per container load. A result
        /// variable and a not-set flag are created per function name on first use and shared by
        /// every rule that names that function. The generated code calls CustomCondition only while
        /// the flag is true, stores the result, clears the flag, then sets tmpCondition by
        /// comparing the result with True. Returns null when the rule has no custom condition.
        /// </summary>
        private string GenerateSingleCustomCondition(SimpleRule rule, bool CheckConditionVar)
        {
            if (rule.CustomConditionFunction != null)
            {
                CustomFunctionResultVariable resultVariable = m_CustomConditionContainer.FindCustomResultVariable(rule.CustomConditionFunction.Name);
                if (resultVariable == null)
                {
                    resultVariable = new CustomFunctionResultVariable(rule.CustomConditionFunction.Name, "Boolean", m_CustomConditionContainer.ObjectName);
                    m_CustomConditionContainer.CustomFunctionResults.Add(resultVariable);
                    resultVariable.Used = true;
                    resultVariable.NotSetVariable.Used = true;
                }

                StringBuilder sb = new StringBuilder();

                // When combining, the whole block is wrapped in If tmpCondition Then. The custom
                // function is then skipped once earlier terms have failed, and tmpCondition stays
                // False.
                if (CheckConditionVar)
                {
                    sb.AppendLine(m_sIndent + "If " + VAR_CONDITION + " Then");
                    IncreaseIndent();
                }

                sb.AppendLine(m_sIndent + "If " + resultVariable.NotSetVariable.FullVariableName + " Then");
                IncreaseIndent();

                //and then go call the type specific function
                sb.Append(m_sIndent + resultVariable.FullVariableName + " = CustomCondition(");
                sb.AppendLine(StringInQuotes(resultVariable.FunctionName) + ", " + m_sCustomConditionParams + ")");
                sb.AppendLine(m_sIndent + resultVariable.NotSetVariable.FullVariableName + " = False");
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End If");

                sb.AppendLine(m_sIndent + VAR_CONDITION + " = " +
                    resultVariable.FullVariableName + " " + GetConditionTypeCharacter(rule.ConditionTypes.CustomConditionCondition) + " True");

                if (CheckConditionVar)
                {
                    DecreaseIndent();
                    sb.AppendLine(m_sIndent + "End If");
                }

                return sb.ToString();
            }

            return null;
        }

        /// <summary>
        /// Produces a VB string literal by doubling embedded quotes: He said "hi" becomes "He said
        /// ""hi""". Replace is called on sValue, so it must not be null.
        /// </summary>
        internal static string StringInQuotes(string sValue)
        {
            return "\"" + sValue.Replace("\"", "\"\"") + "\"";
        }

        /// <summary>
        /// Fixed-point text with eight decimals and the EN culture's period separator, plus the F
        /// suffix for a Single literal: 1.5 becomes 1.50000000F.
        /// </summary>
        internal static string FloatConstant(float fValue)
        {
            return fValue.ToString("F08", System.Globalization.CultureInfo.CreateSpecificCulture("EN")) + "F";
        }

        /// <summary>
        /// Same format for a double; the F suffix still makes the emitted literal a Single.
        /// </summary>
        internal static string FloatConstant(double dValue)
        {
            return dValue.ToString("F08", System.Globalization.CultureInfo.CreateSpecificCulture("EN")) + "F";
        }

        /// <summary>
        /// Same eight-decimal fixed-point text without any type suffix: 0.25 becomes 0.25000000.
        /// </summary>
        internal static string DoubleConstant(float fValue)
        {
            return fValue.ToString("F08", System.Globalization.CultureInfo.CreateSpecificCulture("EN"));
        }

        internal static string DoubleConstant(double dValue)
        {
            return dValue.ToString("F08", System.Globalization.CultureInfo.CreateSpecificCulture("EN"));
        }

        protected void SetWrapGAppFromWindow(StringBuilder sbTop)
        {
            SetWrapGAppFromWindow(sbTop, false);
        }

        /// <summary>
        /// Declares window, wrap and ga as Nothing and fills them directly from SourceWindow. With
        /// ApplyToRule the three are also copied onto oRule, which the surrounding generated code
        /// must declare.
        /// </summary>
        protected void SetWrapGAppFromWindow(StringBuilder sbTop, bool ApplyToRule)
        {
            sbTop.AppendLine(m_sIndent + "Dim window as AWindow = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim wrap as MIREVELWrapping = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim ga as AGrilleApp = Nothing");
            sbTop.AppendLine(m_sIndent + "window = SourceWindow");
            sbTop.AppendLine(m_sIndent + "wrap = SourceWindow.ParentWrapping");
            sbTop.AppendLine(m_sIndent + "ga = SourceWindow.Grilleapp");
            if(ApplyToRule) 
                SetRuleProperties(sbTop);
        }

        protected void SetWindowGAppFromWrap(StringBuilder sbTop)
        {
            SetWindowGAppFromWrap(sbTop, false);
        }

        /// <summary>
        /// wrap comes from SourceWrap. window is the wrapping's first window when it has any, and
        /// ga is read only when a window was found, so both stay Nothing for an empty wrapping.
        /// </summary>
        protected void SetWindowGAppFromWrap(StringBuilder sbTop, bool ApplyToRule)
        {
            sbTop.AppendLine(m_sIndent + "Dim window as AWindow = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim wrap as MIREVELWrapping = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim ga as AGrilleApp = Nothing");

            sbTop.AppendLine(m_sIndent + "wrap = SourceWrap");
            sbTop.AppendLine(m_sIndent + "If wrap.Windows.Count > 0 Then");
            sbTop.AppendLine(m_sIndent + "    window = SourceWrap.Windows.Item(0)");
            sbTop.AppendLine(m_sIndent + "End If");

            sbTop.AppendLine(m_sIndent + "If Not window Is Nothing Then");
            sbTop.AppendLine(m_sIndent + "    ga = window.Grilleapp");
            sbTop.AppendLine(m_sIndent + "End If");
            if (ApplyToRule)
                SetRuleProperties(sbTop);
        }

        protected void SetWindowWrapFromGApp(StringBuilder sbTop)
        {
            SetWindowWrapFromGApp(sbTop, false);
        }

        /// <summary>
        /// Starts from SourceGA: window is read from its window property, and wrap is read only
        /// when that window is not Nothing.
        /// </summary>
        protected void SetWindowWrapFromGApp(StringBuilder sbTop, bool ApplyToRule)
        {
            sbTop.AppendLine(m_sIndent + "Dim window as AWindow = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim wrap as MIREVELWrapping = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim ga as AGrilleApp = Nothing");

            sbTop.AppendLine(m_sIndent + "ga = SourceGA");
            sbTop.AppendLine(m_sIndent + "window = SourceGA.window");
            sbTop.AppendLine(m_sIndent + "If Not window Is Nothing Then");
            sbTop.AppendLine(m_sIndent + "    wrap = window.ParentWrapping");
            sbTop.AppendLine(m_sIndent + "End If");
            if (ApplyToRule)
                SetRuleProperties(sbTop);
        }

        protected void SetWindowWrapGAppFromCommon(StringBuilder sbTop)
        {
            SetWindowWrapGAppFromCommon(sbTop, false);
        }

        /// <summary>
        /// Uses SourceCommon's first window. All three assignments and the optional oRule lines sit
        /// inside the If, so with no windows everything stays Nothing and oRule is not assigned.
        /// The indent is raised for that body and restored afterwards.
        /// </summary>
        protected void SetWindowWrapGAppFromCommon(StringBuilder sbTop, bool ApplyToRule)
        {
            sbTop.AppendLine(m_sIndent + "Dim window as AWindow = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim wrap as MIREVELWrapping = Nothing");
            sbTop.AppendLine(m_sIndent + "Dim ga as AGrilleApp = Nothing");

            sbTop.AppendLine(m_sIndent + "If SourceCommon.Windows.Count > 0 Then");
            IncreaseIndent();
            sbTop.AppendLine(m_sIndent + "window = SourceCommon.Windows.Item(0)");
            sbTop.AppendLine(m_sIndent + "wrap = window.ParentWrapping");
            sbTop.AppendLine(m_sIndent + "ga = window.Grilleapp");
            if (ApplyToRule)
                SetRuleProperties(sbTop);
            DecreaseIndent();
            sbTop.AppendLine(m_sIndent + "End If");
        }

        /// <summary>
        /// Copies the three locals onto oRule; the generated script must declare oRule before this
        /// text.
        /// </summary>
        protected void SetRuleProperties(StringBuilder sbTop)
        {
            sbTop.AppendLine(m_sIndent + "oRule.Window = window");
            sbTop.AppendLine(m_sIndent + "oRule.Wrapping = wrap");
            sbTop.AppendLine(m_sIndent + "oRule.GrilleApp = ga");
        }

        /// <summary>
        /// Reads the VB operator text from the enum member's ConditionTypeDescriptor attribute, and
        /// any exception during the lookup falls back to "=". GenerateSingleCondition also uses the
        /// Equal result as its assignment operator.
        /// </summary>
        protected string GetConditionTypeCharacter(ConditionTypes SourceType)
        {
            //if this exception occurs, then you need to put a "[ConditionType" custom attribute on the new item in the ConditionTypes enum.
            try
            {
                return ConditionTypeDescriptorAttribute.GetAttribute(SourceType).VBDescription;
            }
            catch { }

            return "=";
        }

        /// <summary>
        /// Reads only the first UpgraderInfo row. A missing row or a DBNull column leaves the
        /// version fields null. The finally block closes the connection even when the query fails,
        /// and each non-null value is cast straight to string.
        /// </summary>
        private void SetUpgraderInfo()
        {
            SqlConnection conn = new SqlConnection(m_sPPlusConn);
            try
            {
                conn.Open();
                SqlDataAdapter da = new SqlDataAdapter("SELECT TOP 1 * FROM UpgraderInfo", conn);
                DataSet results = new DataSet();
                da.Fill(results);
                if (results.Tables[0].Rows.Count != 0)
                {
                    DataRow drow = results.Tables[0].Rows[0];
                    object oVal = drow["ApplicationVersion"];
                    if (oVal != DBNull.Value)
                    {
                        m_sAppVersion = (string)oVal;
                    }
                    oVal = drow["StandardPKVersion"];
                    if (oVal != DBNull.Value)
                    {
                        m_sStdPKVersion = (string)oVal;
                    }
                }
            }
            finally
            {
                conn.Close();
            }
        }
        /// <summary>
        /// Generates single condition string for question visibility
        /// </summary>
        /// <param name="qv">QuestionVariable</param>
        /// <returns>String variable to generate single condition string</returns>
        public string GenerateSingleCondtionVisibilityCheck(QuestionVariable qv)
        {
            StringBuilder sbCondition = new StringBuilder();

            // Starts with AND_SCRIPT so the check is appended to an existing expression. It passes
            // the question variable itself, not its loaded value.
            sbCondition.Append(AND_SCRIPT);
            sbCondition.Append("IsVisible(" + qv.FullVariableName + ")");
            return sbCondition.ToString();
        }

        /// <summary>
        /// Generates single condition string for dimension visibility
        /// </summary>
        /// <param name="dv">DimensionVariable</param>
        /// <returns>String variable to generate single condition string</returns>
        public string GenerateSingleCondtionVisibilityCheck(DimensionVariable dv)
        {
            StringBuilder sbCondition = new StringBuilder();

            // Same pattern for a dimension: the dimension variable, not its value, goes to
            // IsVisible.
            sbCondition.Append(AND_SCRIPT);
            sbCondition.Append("IsVisible(" + dv.FullVariableName + ")");
            return sbCondition.ToString();
        }
        #region Filter Action Functions
        /// <summary>
        /// Generate script code to do all filter action
        /// </summary>
        /// <param name="sb">string builder source code string</param>
        /// <param name="rule"> rule</param>
        private void GenerateFilterAction(StringBuilder sb, SimpleRule rule)
        {
            sb.AppendLine(GetDescriptionAsMultiLineCommment(rule));

            // Pass emits only the description comment, so its block exists but changes nothing.
            if (rule.Action == SRActions.Pass)
            {
                return;
            }
            else if (rule.CustomActionFunction != null)
            {
                // A custom action replaces the built-in target handling. Support is verified
                // first, then CustomAction is called with the function name and this script's
                // action parameter expression.
                if (!this.SupportsCustomFunctions())
                {
                    throw new NotSupportedException("Custom action functions are not supported by your version of the standard PK libraries. Contact FENMERO for updated libraries. (rule ID " + rule.ID + ")");
                }
                sb.Append(m_sIndent + "CustomAction(" + StringInQuotes(rule.CustomActionFunction.Name));
                sb.AppendLine(", " + m_sCustomActionParams + ")");
                return;
            }
            else if (rule.Target == null)
            {
                throw new ApplicationException("One of the filter rules does not have a target question group, question, answer, grille app, or grille pattern. Rule ID = " + rule.ID);
            }

            // Question-like targets go to the question/group handler, and grille-app or pattern
            // targets to the grille handler. NotSet and unknown types throw with the rule ID.
            SimpleRuleQuestionTypes type = rule.Target.Type;
            switch (type)
            {
                case SimpleRuleQuestionTypes.WindowQuestion:
                case SimpleRuleQuestionTypes.WrappingQuestion:
                case SimpleRuleQuestionTypes.GrilleAppQuestion:
                    GenerateFilterActionForQA(sb, rule);
                    break;
                case SimpleRuleQuestionTypes.GrilleApp:
                case SimpleRuleQuestionTypes.GrillePattern:
                    GenerateFilterActionForGrille(sb, rule);
                    break;
                case SimpleRuleQuestionTypes.NotSet:
                    throw new ApplicationException("One of the filter rules does not have a target question group, question, answer, grille app, or grille pattern. Rule ID = " + rule.ID);
                default:
                    throw new NotImplementedException("Script generation does not handle filter actions for target type " +
                                rule.Target.Type.ToString() + ".  Rule ID = " + rule.ID);
            }
        }

        /// <summary>
        /// Generate script code to do grille filter action
        /// </summary>
        /// <param name="sb">string builder source code string</param>
        /// <param name="rule"> rule</param>
        private void GenerateFilterActionForGrille(StringBuilder sb,SimpleRule rule)
        {
            // Picks the window collection to change: AllGrilleApps or AllGrillePatterns.
            string mainFunctionKey;
            if (rule.Target.Type == SimpleRuleQuestionTypes.GrilleApp)
            {
                mainFunctionKey = ".AllGrilleApps";
            }
            else
            {
                mainFunctionKey = ".AllGrillePatterns";
            }

            bool bVisible;
            // Only Hide, Show and ShowAndEnable are accepted here; ShowAndEnable just shows, and
            // every other action throws. bVisible.ToString() yields True or False, which are valid
            // VB literals.
            switch (rule.Action)
            {
                case SRActions.Hide:
                    bVisible = false;
                    break;
                case SRActions.Show:
                case SRActions.ShowAndEnable:
                    bVisible = true;
                    break;
                default:
                    throw new NotImplementedException("Script generation does not handle action " +
                        rule.Action.ToString() + " for grille app or pattern filtering rules. Rule ID = " + rule.ID);
            }

            // The literal "-1" makes the generated code set Visible on every entry of the
            // collection. Any other AnswerValue is passed verbatim as the second argument of
            // SetVisible.
            if (rule.Target.AnswerValue == "-1")
            {
                sb.AppendLine(m_sIndent + "If Not window Is Nothing Then");
                sb.AppendLine(m_sIndent + "    Dim iCount As Integer");
                sb.AppendLine(m_sIndent + "    For iCount = 0 To window" + mainFunctionKey + ".Count - 1");
                sb.AppendLine(m_sIndent + "        window" + mainFunctionKey + "(iCount).Visible = " + bVisible.ToString());
                sb.AppendLine(m_sIndent + "    Next");
                sb.AppendLine(m_sIndent + "End If");
            }
            else
            {
                sb.AppendLine(m_sIndent + "If Not window Is Nothing Then");
                sb.Append(m_sIndent + "    window" + mainFunctionKey);
                sb.AppendLine(".SetVisible(" + bVisible.ToString() + ", "
                    + rule.Target.AnswerValue + ")");
                sb.AppendLine(m_sIndent + "End If");
            }
        }

        /// <summary>
        /// Generate script code to do question or quesiton group filter action
        /// </summary>
        /// <param name="sb">string builder source code string</param>
        /// <param name="rule"> rule</param>
        private void GenerateFilterActionForQA(StringBuilder sb,SimpleRule rule)
        {
            // A null question variable means the target names only a group, because
            // FindOrCreateQuestion returns null for an empty QuestionID. The action then applies
            // to every question in that group.
            QuestionListVariable oListVar = FindOrCreateQuestionList(rule.Target);
            QuestionVariable oQuestionVar = FindOrCreateQuestion(rule.Target, oListVar);

            //question group stuff
            if (oQuestionVar == null)
            {
                // The group must be marked used so the container declares and loads it.
                oListVar.Used = true;

                sb.AppendLine(m_sIndent + "If Not " + oListVar.FullVariableName + " Is Nothing Then");
                IncreaseIndent();
                switch (rule.Action)
                {
                    case SRActions.Disable:
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.LockAllQuestions(True)");
                        break;

                    case SRActions.Enable:
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.LockAllQuestions(False)");
                        break;

                    case SRActions.Hide:
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.HideAllQuestions()");
                        break;

                    case SRActions.Show:
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.ShowAllQuestions()");
                        break;

                    case SRActions.ShowAndDisable:
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.ShowAllQuestions()");
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.LockAllQuestions(True)");
                        break;

                    case SRActions.ShowAndEnable:
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.ShowAllQuestions()");
                        sb.AppendLine(m_sIndent + oListVar.FullVariableName + ".Questions.LockAllQuestions(False)");
                        break;

                    default:
                        throw new NotImplementedException("Script generation does not handle action " +
                                rule.Action.ToString() + " for question group filtering rules. Rule ID = " + rule.ID);
                }
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End If");

                return;
            }

            //question answer stuff
            if (rule.Target.AnswerName != null && rule.Target.AnswerName.Length != 0)
            {
                sb.AppendLine(m_sIndent + "If Not " + oQuestionVar.FullVariableName + " Is Nothing Then");
                IncreaseIndent();
                switch (rule.Action)
                {
                    case SRActions.Hide:
                        sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Answers.SetVisible(False, " +
                            StringInQuotes(rule.Target.AnswerName) + ")");
                        break;

                    case SRActions.Show:
                    case SRActions.ShowAndEnable:
                        sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Answers.SetVisible(True, " +
                            StringInQuotes(rule.Target.AnswerName) + ")");
                        break;

                    case SRActions.Disable:
                    case SRActions.ShowAndDisable:
                        throw new NotImplementedException("A rule is attempting to use action " +
                                rule.Action.ToString() + " on answer " + rule.Target.AnswerName +
                                ". You cannot disable answers, only change their visibility. Rule ID = " + rule.ID);

                    default:
                        throw new NotImplementedException("Script generation does not handle action " +
                                rule.Action.ToString() + " for answer filtering rules. Rule ID = " + rule.ID);
                }
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End If");

                return;
            }

            //question stuff
            sb.AppendLine(m_sIndent + "If Not " + oQuestionVar.FullVariableName + " Is Nothing Then");
            IncreaseIndent();
            switch (rule.Action)
            {
                case SRActions.Disable:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Locked = True");
                    break;

                case SRActions.Enable:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Locked = False");
                    break;

                case SRActions.Hide:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Visible = False");
                    break;

                case SRActions.Show:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Visible = True");
                    break;

                case SRActions.ShowAndDisable:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Visible = True");
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Locked = True");
                    break;

                case SRActions.ShowAndEnable:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Visible = True");
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName + ".Locked = False");
                    break;

                default:
                    throw new NotImplementedException("Script generation does not handle action " +
                            rule.Action.ToString() + " for question filtering rules. Rule ID = " + rule.ID);
            }
            DecreaseIndent();
            sb.AppendLine(m_sIndent + "End If");

        }
        #endregion

        #region Default Action Functions
        /// <summary>
        /// Generate script code to do all default action
        /// </summary>
        /// <param name="sb">string builder source code string</param>
        /// <param name="rule"> rule</param>
        private void GenerateDefaultAction(StringBuilder sb, SimpleRule rule)
        {
            // Dispatches on target type like the filter path, but with no Pass or custom-action
            // handling. rule.Target's Type is read directly, so the target must be present.
            sb.AppendLine(GetDescriptionAsMultiLineCommment(rule));

            switch (rule.Target.Type)
            {
                case SimpleRuleQuestionTypes.WindowQuestion:
                case SimpleRuleQuestionTypes.WrappingQuestion:
                case SimpleRuleQuestionTypes.GrilleAppQuestion:
                    GenerateDefaultActionForQA(sb, rule);
                    break;
                case SimpleRuleQuestionTypes.GrilleApp:
                case SimpleRuleQuestionTypes.GrillePattern:
                    GenerateDefaultActionForGrille(sb, rule);
                    break;
                default:
                    throw new NotImplementedException("Script generation does not handle defaulting for target type " +
                               rule.Target.Type.ToString() + ". Rule ID = " + rule.ID);

            }
        }

        /// <summary>
        /// Generate script code to do grille default action
        /// </summary>
        /// <param name="sb">string builder source code string</param>
        /// <param name="rule"> rule</param>
        private void GenerateDefaultActionForGrille(StringBuilder sb,SimpleRule rule)
        {
            // Emits window.Grilleapp = ... or window.Grillepattern = ... inside a Nothing check on
            // window.
            string forGrilleAppOrPattern;
            string grillePortion;

            if (rule.Target.Type == SimpleRuleQuestionTypes.GrilleApp)
            {
                forGrilleAppOrPattern = ".Grilleapp = ";
                grillePortion = ".GetGrilleApp(";
            }
            else
            {
                forGrilleAppOrPattern = ".Grillepattern = ";
                grillePortion = ".GetGrillePattern(";
            }
            sb.AppendLine(m_sIndent + "If Not window Is Nothing Then");
            sb.Append(m_sIndent + "    window");
            sb.Append(forGrilleAppOrPattern);

            // The literal "0" clears the grille with Nothing. Any other AnswerValue is inserted
            // verbatim as the argument to GetGrilleApp or GetGrillePattern.
            if (rule.Target.AnswerValue == "0")
            {
                sb.AppendLine("Nothing");
            }
            else
            {
                sb.AppendLine(VAR_WINDOW + grillePortion + rule.Target.AnswerValue + ")");
            }
            sb.AppendLine(m_sIndent + "End If");
        }

        /// <summary>
        /// Generate script code to do question default action
        /// </summary>
        /// <param name="sb">string builder source code string</param>
        /// <param name="rule"> rule</param>
        private void GenerateDefaultActionForQA(StringBuilder sb,SimpleRule rule)
        {
            // oQuestionVar.FullVariableName is read directly below, so a defaulting target is
            // expected to name a question, not only a group.
            QuestionListVariable oListVar = FindOrCreateQuestionList(rule.Target);
            QuestionVariable oQuestionVar = FindOrCreateQuestion(rule.Target, oListVar);

            sb.AppendLine(m_sIndent + "If Not " + oQuestionVar.FullVariableName + " Is Nothing Then");
            IncreaseIndent();
            // FreeNumeric answers are written unquoted exactly as stored, and text answers are
            // quoted. Other question types leave the If block empty.
            switch (rule.Target.QuestionType)
            {
                case QuestionTypes.FreeNumeric:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName +
                        ".CurrentFloatValue = " + rule.Target.AnswerValue);
                    break;

                case QuestionTypes.Text:
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName +
                        ".CurrentStringValue = " + StringInQuotes(rule.Target.AnswerValue));
                    break;

                case QuestionTypes.MultiChoiceText:

                    // MultiChoiceText defaults go through SetDefaultAndCurrentAnswer. The second
                    // argument is ApplyUnansweredInsteadOfDefaultAnswer from the library's app
                    // config when both objects exist, otherwise False.
                    sb.AppendLine(m_sIndent + "If Not Me.LibraryObject Is Nothing AndAlso Not Me.LibraryObject.ParadigmPlusAppConfig Is Nothing Then");
                    IncreaseIndent();
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName +
                        ".SetDefaultAndCurrentAnswer(" + StringInQuotes(rule.Target.AnswerName) + " , CType(Me.LibraryObject.ParadigmPlusAppConfig, WeltaRia.ParadigmPlusAppConfig).ApplyUnansweredInsteadOfDefaultAnswer)");
                    DecreaseIndent();
                    sb.AppendLine(m_sIndent + "Else");
                    IncreaseIndent();
                    sb.AppendLine(m_sIndent + oQuestionVar.FullVariableName +
                        ".SetDefaultAndCurrentAnswer(" + StringInQuotes(rule.Target.AnswerName) + " , False)");
                    DecreaseIndent();
                    sb.AppendLine(m_sIndent + "End If");
                    break;
            }
            DecreaseIndent();
            sb.AppendLine(m_sIndent + "End If");
        }
        #endregion

        #region Variable containers
        /// <summary>
        /// Generates a private VB class holding the wrapping, its used variables, custom-function
        /// caches, all its question groups and questions, and the value variables that are marked
        /// used. Its constructor looks up groups and questions by backend name, then calls
        /// GetCurrentAnswers. That method copies current values and resets the custom not-set
        /// flags.
        /// </summary>
        protected class WrapInfo : VariableContainerClass
        {
            /// <summary>
            /// Kept separate from the generator's indent. ToScript resets it to one level on each
            /// call, so repeated calls produce identical text.
            /// </summary>
            string m_sIndent = INDENT_ONCE;

            private void IncreaseIndent()
            {
                m_sIndent += INDENT_ONCE;
            }

            private void DecreaseIndent() {
                m_sIndent = m_sIndent.Remove(m_sIndent.Length - INDENT_ONCE.Length);
            }

            public WrapInfo(string ClassName) : base(ClassName, "wrapProps")
            {
                
            }

            public ScriptComponent ToScript()
            {
                StringBuilder sb = new StringBuilder();
                m_sIndent = INDENT_ONCE;
                sb.AppendLine(m_sIndent + "Private Class " + ClassName);

                IncreaseIndent();

                sb.AppendLine(m_sIndent + "Public wrap As MIREVELWrapping");
                // Only used scalar variables are declared. Lists and questions are declared
                // unconditionally; they exist in the container only because some rule referred to
                // them.
                foreach (ScriptVariable sv in Variables)
                {
                    if(sv.Used) {
                        sb.AppendLine(m_sIndent + sv.GetPropertyDeclaration());
                    }
                }
                
                foreach (CustomFunctionResultVariable sv in CustomFunctionResults)
                {
                    if (sv.Used)
                    {
                        sb.AppendLine(m_sIndent + sv.NotSetVariable.GetPropertyDeclaration());
                        sb.AppendLine(m_sIndent + sv.GetPropertyDeclaration());
                    }
                }

                foreach (QuestionListVariable ql in QuestionLists)
                {
                    sb.AppendLine(m_sIndent + ql.GetPropertyDeclaration());
                    foreach (QuestionVariable qv in ql.Questions)
                    {
                        sb.AppendLine(m_sIndent + qv.GetPropertyDeclaration());
                        if (qv.ValueVariable.Used)
                        {
                            sb.AppendLine(m_sIndent + qv.ValueVariable.GetPropertyDeclaration());
                        }
                    }
                }

                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub New(ByVal wrap as MIREVELWrapping)");
                IncreaseIndent();

                sb.AppendLine(m_sIndent + "Me.wrap = wrap");
                // Exiting early on Nothing leaves every field at its initial value, and
                // GetCurrentAnswers is not reached.
                sb.AppendLine(m_sIndent + "If wrap Is Nothing Then Exit Sub");

                if (QuestionLists.Count != 0)
                {
                    foreach (QuestionListVariable ql in QuestionLists)
                    {
                        // Each group is fetched by backend name, and its questions only when the
                        // group exists. A missing group or question leaves its field Nothing, and
                        // the generated actions and GetCurrentAnswers test for that before use.
                        sb.Append(m_sIndent + ql.VariableName + " = wrap");
                        sb.AppendLine(".QuestionGroups.Item(" + StringInQuotes(ql.GroupBackendName) + ")");
                        sb.AppendLine(m_sIndent + "If Not " + ql.VariableName + " Is Nothing Then");
                        IncreaseIndent();
                        foreach (QuestionVariable qv in ql.Questions)
                        {
                            //get a handle of each question of list, great!
                            sb.Append(m_sIndent + qv.VariableName + " = " + ql.VariableName);
                            sb.AppendLine(".Questions.Item(" + StringInQuotes(qv.QuestionBackendName) + ")");
                        }
                        DecreaseIndent();
                        sb.AppendLine(m_sIndent + "End If");
                    }
                }
                // Values are loaded during construction, so conditions emitted after
                // SetupVariables read current answers.
                sb.AppendLine(m_sIndent + "GetCurrentAnswers()");

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");

                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub GetCurrentAnswers()");

                IncreaseIndent();

                sb.AppendLine(m_sIndent + "If wrap Is Nothing Then Exit Sub");
                
                foreach (QuestionListVariable ql in QuestionLists)
                {
                    foreach (QuestionVariable qv in ql.Questions)
                    {
                        QuestionValueVariable qValV = qv.ValueVariable;
                        if (qValV.Used)
                        {
                            sb.AppendLine(m_sIndent + "If Not " + qv.VariableName + " Is Nothing Then");
                            sb.Append(m_sIndent + INDENT_ONCE + qValV.VariableName);
                            sb.AppendLine(" = " + qv.VariableName + qValV.ValueProperty);
                            sb.AppendLine(m_sIndent + "End If");       
                        }
                    }
                }
                // Setting each not-set flag to True makes the next custom condition evaluation
                // call the function again after answers are reloaded.
                foreach (CustomFunctionResultVariable cv in CustomFunctionResults)
                {
                    if (cv.Used)
                    {
                        sb.AppendLine(m_sIndent + cv.NotSetVariable.VariableName + " = True");
                    }
                }

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Class");
                ScriptComponent sc = new ScriptComponent(ScriptComponentTypes.Class, sb.ToString());
                return sc;
            }
        }

        /// <summary>
        /// Generates the grille-app container class. Unlike the other containers, it always holds
        /// exactly one question list, created in its constructor. It declares only that list's
        /// questions and fetches them from the list's variable instead of through question groups.
        /// </summary>
        protected class GrilleAppInfo : VariableContainerClass
        {
            string m_sIndent = INDENT_ONCE;

            private void IncreaseIndent()
            {
                m_sIndent += INDENT_ONCE;
            }

            private void DecreaseIndent()
            {
                m_sIndent = m_sIndent.Remove(m_sIndent.Length - INDENT_ONCE.Length);
            }

            public GrilleAppInfo(string ClassName) : base(ClassName, "gaProps")
            {
                // iGAI starts at 0 and is assigned from ga.GAI only if a condition marks it used.
                Variables.Add(new ScriptVariable(VAR_GAI, "Integer", 0.ToString(), VAR_PROPS_GA));

                QuestionListVariable qList = new QuestionListVariable(VAR_GA);
                qList.ContainerName = VAR_PROPS_GA;
                QuestionLists.Add(qList);
            }

            public ScriptComponent ToScript()
            {
                StringBuilder sb = new StringBuilder();
                m_sIndent = INDENT_ONCE;
                sb.AppendLine(m_sIndent + "Private Class " + ClassName);

                IncreaseIndent();
                sb.AppendLine(m_sIndent + "Public ga As AGrilleApp");
                foreach (ScriptVariable sv in Variables)
                {
                    if (sv.Used)
                    {
                        sb.AppendLine(m_sIndent + sv.GetPropertyDeclaration());
                    }
                }

                foreach (CustomFunctionResultVariable sv in CustomFunctionResults)
                {
                    if (sv.Used)
                    {
                        sb.AppendLine(m_sIndent + sv.NotSetVariable.GetPropertyDeclaration());
                        sb.AppendLine(m_sIndent + sv.GetPropertyDeclaration());
                    }
                }

                // Index 0 is the list the constructor added.
                QuestionListVariable qListV = QuestionLists[0];
                foreach (QuestionVariable qv in qListV.Questions)
                {
                    sb.AppendLine(m_sIndent + qv.GetPropertyDeclaration());
                    if (qv.ValueVariable.Used)
                    {
                        sb.AppendLine(m_sIndent + qv.ValueVariable.GetPropertyDeclaration());
                    }
                }

                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub New(ByVal ga as AGrilleApp)");
                IncreaseIndent();

                sb.AppendLine(m_sIndent + "Me.ga = ga");
                sb.AppendLine(m_sIndent + "If ga Is Nothing Then Exit Sub");

                ScriptVariable sTmpVar = FindVariable(VAR_GAI);
                if (sTmpVar.Used)
                {
                    //this probably was never used anyway, essentially it's the same as the
                    //top level variable
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = ga.GAI");  
                }


                foreach (QuestionVariable qv in qListV.Questions)
                {
                    //get a handle of each question of list, great!
                    sb.Append(m_sIndent + qv.VariableName + " = " + qListV.VariableName);
                    sb.AppendLine(".Questions.Item(" + StringInQuotes(qv.QuestionBackendName) + ")");
                }
                sb.AppendLine(m_sIndent + "GetCurrentAnswers()");

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");

                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub GetCurrentAnswers()");
                IncreaseIndent();

                sb.AppendLine(m_sIndent + "If ga Is Nothing Then Exit Sub");

                QuestionValueVariable qValV; 
                foreach (QuestionVariable qv in qListV.Questions)
                {
                    qValV = qv.ValueVariable;
                    if (qValV.Used)
                    {
                        sb.AppendLine(m_sIndent + "If Not " + qv.VariableName + " Is Nothing Then");
                        sb.Append(m_sIndent + INDENT_ONCE + qValV.VariableName);
                        sb.AppendLine(" = " + qv.VariableName + qValV.ValueProperty);
                        sb.AppendLine(m_sIndent + "End If");
                    }
                }

                foreach (CustomFunctionResultVariable cv in CustomFunctionResults)
                {
                    if (cv.Used)
                    {
                        sb.AppendLine(m_sIndent + cv.NotSetVariable.VariableName + " = True");
                    }
                }

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Class");
                ScriptComponent sc = new ScriptComponent(ScriptComponentTypes.Class, sb.ToString());
                return sc;
            }
        }

        /// <summary>
        /// Generates a container class for a Mull object that holds only custom-function result
        /// caches. It emits no scalar variables or questions, and its GetCurrentAnswers only resets
        /// not-set flags.
        /// </summary>
        protected class MullInfo : VariableContainerClass
        {
            string m_sIndent = INDENT_ONCE;

            private void IncreaseIndent()
            {
                m_sIndent += INDENT_ONCE;
            }

            private void DecreaseIndent()
            {
                m_sIndent = m_sIndent.Remove(m_sIndent.Length - INDENT_ONCE.Length);
            }

            public MullInfo(string ClassName) : base(ClassName, "mullProps")
            {
            }

            public ScriptComponent ToScript()
            {
                StringBuilder sb = new StringBuilder();
                m_sIndent = INDENT_ONCE;
                sb.AppendLine(m_sIndent + "Private Class " + ClassName);

                IncreaseIndent();

                sb.AppendLine(m_sIndent + "Public mull As Mull");

                foreach (CustomFunctionResultVariable sv in CustomFunctionResults)
                {
                    if (sv.Used)
                    {
                        sb.AppendLine(m_sIndent + sv.NotSetVariable.GetPropertyDeclaration());
                        sb.AppendLine(m_sIndent + sv.GetPropertyDeclaration());
                    }
                }

                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub New(ByVal mull as Mull)");
                IncreaseIndent();

                sb.AppendLine(m_sIndent + "Me.mull = mull");
                sb.AppendLine(m_sIndent + "If mull Is Nothing Then Exit Sub");

                sb.AppendLine(m_sIndent + "GetCurrentAnswers()");
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");
                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub GetCurrentAnswers()");
                IncreaseIndent();

                sb.AppendLine(m_sIndent + "If mull Is Nothing Then Exit Sub");

                foreach (CustomFunctionResultVariable cv in CustomFunctionResults)
                {
                    if (cv.Used)
                    {
                        sb.AppendLine(m_sIndent + cv.NotSetVariable.VariableName + " = True");
                    }
                }

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Class");
                ScriptComponent sc = new ScriptComponent(ScriptComponentTypes.Class, sb.ToString());
                return sc;
            }
        }

        /// <summary>
        /// Generates the window container class used for unit and subunit variables. The
        /// constructor registers fourteen scalar criteria with their initial values. ToScript emits
        /// loads only for the criteria marked used, then question lookups with a parent-window
        /// fallback, dimension lookups and GetCurrentAnswers.
        /// </summary>
        protected class WindowInfo : VariableContainerClass
        {
            string m_sIndent = INDENT_ONCE;

            /// <summary>
            /// Dimension variables are kept here rather than in the base container, so Used and
            /// ToScript handle them separately.
            /// </summary>
            List<DimensionVariable> oDimensions = new List<DimensionVariable>();
            

            private void IncreaseIndent()
            {
                m_sIndent += INDENT_ONCE;
            }

            private void DecreaseIndent()
            {
                m_sIndent = m_sIndent.Remove(m_sIndent.Length - INDENT_ONCE.Length);
            }

            public WindowInfo(string ClassName, string ObjectName) : base(ClassName, ObjectName)
            {
                //Variables all begin False, NotSet, NotSpecified, Standard or 0
                Variables.Add(new ScriptVariable(VAR_SERIES, "Integer", 0.ToString(), ObjectName));
                Variables.Add(new ScriptVariable(VAR_SHAPE, "WindowTypes", "WindowTypes.NotSet", ObjectName));
                Variables.Add(new ScriptVariable(VAR_PTYPE, "ProductTypes", "ProductTypes.NotSpecified", ObjectName));
                Variables.Add(new ScriptVariable(VAR_BASEPTYPE, "ProductTypes", "ProductTypes.NotSpecified", ObjectName));
                Variables.Add(new ScriptVariable(VAR_PCONF, "ProductConfigurations", "ProductConfigurations.Standard", ObjectName));
                Variables.Add(new ScriptVariable(VAR_GAI, "Integer", 0.ToString(), ObjectName));
                Variables.Add(new ScriptVariable(VAR_GPI, "Integer", 0.ToString(), ObjectName));
                Variables.Add(new ScriptVariable(VAR_WINLOC, "StandardWindowLocations", "StandardWindowLocations.NotSpecified", ObjectName));
                Variables.Add(new ScriptVariable(VAR_SHAPEGROUP_RADIUS, "Boolean", "False", ObjectName));
                Variables.Add(new ScriptVariable(VAR_SHAPEGROUP_POLY, "Boolean", "False", ObjectName));
                Variables.Add(new ScriptVariable(VAR_SHAPEGROUP_NONRECT, "Boolean", "False", ObjectName));
                Variables.Add(new ScriptVariable(VAR_CSIZING, "Integer", 0.ToString(), ObjectName));
                Variables.Add(new ScriptVariable(VAR_SUNAME, "String", "Nothing", ObjectName));
                Variables.Add(new ScriptVariable(VAR_SUTYPE, "SubUnitTypes", "SubUnitTypes.NotSpecified", ObjectName));
            }

            /// <summary>
            /// The container counts as used when the base says so or any dimension is used, so
            /// SetupVariables still constructs it for dimension-only rules. The setter only
            /// forwards to the base.
            /// </summary>
            public override bool Used
            {
                get
                {
                    if (base.Used)
                    {
                        return true;
                    }
                    foreach (DimensionVariable d in Dimensions)
                    {
                        if (d.Used)
                            return true;
                    }
                    return false;
                }
                set
                {
                    base.Used = value;
                }
            }

            

            public List<DimensionVariable> Dimensions
            {
                get
                {
                    return oDimensions;
                }
                set
                {
                    if (oDimensions != value)
                    {
                        oDimensions = value;
                    }
                }
            }

            /// <summary>
            /// Emits the class in a fixed order: declarations, then a constructor loading used
            /// criteria, shape-group flags, custom sizing, grille ids, and question and dimension
            /// lookups, then GetCurrentAnswers. The constructor exits right after storing window
            /// when window is Nothing.
            /// </summary>
            public ScriptComponent ToScript()
            {
                StringBuilder sb = new StringBuilder();
                m_sIndent = INDENT_ONCE;
                sb.AppendLine(m_sIndent + "Private Class " + ClassName);

                IncreaseIndent();

                //these variables are in the constructor
                sb.AppendLine(m_sIndent + "Public window As AWindow");
                foreach (ScriptVariable sv in Variables)
                {
                    if (sv.Used)
                    {
                        sb.AppendLine(m_sIndent + sv.GetPropertyDeclaration());
                    }
                }

                foreach (CustomFunctionResultVariable sv in CustomFunctionResults)
                {
                    if (sv.Used)
                    {
                        sb.AppendLine(m_sIndent + sv.NotSetVariable.GetPropertyDeclaration());
                        sb.AppendLine(m_sIndent + sv.GetPropertyDeclaration());
                    }
                }

                foreach (QuestionListVariable ql in QuestionLists)
                {
                    sb.AppendLine(m_sIndent + ql.GetPropertyDeclaration());
                    foreach (QuestionVariable qv in ql.Questions)
                    {
                        sb.AppendLine(m_sIndent + qv.GetPropertyDeclaration());
                        if (qv.ValueVariable.Used)
                        {
                            sb.AppendLine(m_sIndent + qv.ValueVariable.GetPropertyDeclaration());
                        }
                    }
                }

                foreach (DimensionVariable d in Dimensions)
                {
                    sb.AppendLine(m_sIndent + d.GetPropertyDeclaration());
                    if (d.ValueVariable.Used)
                    {
                        sb.AppendLine(m_sIndent + d.ValueVariable.GetPropertyDeclaration());
                    }
                }

                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub New(ByVal window as AWindow)");
                IncreaseIndent();

                //constructor

                sb.AppendLine(m_sIndent + "Me.window = window");
                sb.AppendLine(m_sIndent + "If window Is Nothing Then Exit Sub");

                //this stuff can be ignored if none of the things below are used
                ScriptVariable sTmpVar = FindVariable(VAR_SERIES);
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.SeriesID");
                }

                sTmpVar = FindVariable(VAR_SHAPE); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.Shape");
                }

                sTmpVar = FindVariable(VAR_PTYPE); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.ProductType");
                }

                sTmpVar = FindVariable(VAR_BASEPTYPE); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.BaseProductType");
                }

                sTmpVar = FindVariable(VAR_PCONF); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.ProductConfiguration");
                }

                sTmpVar = FindVariable(VAR_WINLOC); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.WindowLocation");
                }

                sTmpVar = FindVariable(VAR_SUTYPE); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.SubUnitType");
                }

                sTmpVar = FindVariable(VAR_SUNAME); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + sTmpVar.VariableName + " = window.SubUnitName");
                }

                //this if statement should be after all other settings with either an enum for screening shape group and other sutype sets
                ScriptVariable sTmpVar1 = FindVariable(VAR_SHAPEGROUP_NONRECT);
                // All three flags come from one GetGeneralShape call. bIsRadius is Radius only,
                // bIsPolygon accepts Polygon or Rectangle, and bIsNonRectPolygon accepts Polygon
                // only. A rectangle therefore sets bIsPolygon but not bIsNonRectPolygon.
                ScriptVariable sTmpVar2 = FindVariable(VAR_SHAPEGROUP_POLY);
                ScriptVariable sTmpVar3 = FindVariable(VAR_SHAPEGROUP_RADIUS);
                if (sTmpVar1.Used || sTmpVar2.Used || sTmpVar3.Used)
                {
                    sb.AppendLine(m_sIndent + "Dim iGenShape as GeneralShapeTypes");
                    sb.AppendLine(m_sIndent + "iGenShape = SharedLibrary.GetGeneralShape(window.Shape)");
                    if (sTmpVar3.Used)
                    {
                        sb.AppendLine(m_sIndent + "bIsRadius = (iGenShape = GeneralShapeTypes.Radius)");
                    }
                    if (sTmpVar2.Used)
                    {
                        sb.AppendLine(m_sIndent + "bIsPolygon = (iGenShape = GeneralShapeTypes.Polygon Or iGenShape = GeneralShapeTypes.Rectangle)");
                    }
                    if (sTmpVar1.Used)
                    {
                        sb.AppendLine(m_sIndent + "bIsNonRectPolygon = (iGenShape = GeneralShapeTypes.Polygon)");
                    }
                }

                // The generated loop climbs from window through ParentWindow until some window
                // yields a width dimension, and takes the height from that same window. A missing
                // dimension or a value of -99.0F counts as custom. Both custom gives CustomBoth,
                // width only gives CustomWidth, height only gives CustomHeight, neither gives
                // None; these integers are computed here from CustomSizings.
                sTmpVar = FindVariable(VAR_CSIZING);
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + "Dim DCallWidth As Dimension = Nothing");
                    sb.AppendLine(m_sIndent + "Dim DCallHeight As Dimension = Nothing");
                    sb.AppendLine(m_sIndent + "Dim CallSizeWindow As AWindow = window");
                    sb.AppendLine(m_sIndent + "While DCallWidth Is Nothing And Not CallSizeWindow Is Nothing");
                    sb.AppendLine(m_sIndent + "    DCallWidth = CallSizeWindow.Dimensions(CallWidthDimensionName)");
                    sb.AppendLine(m_sIndent + "    DCallHeight = CallSizeWindow.Dimensions(CallHeightDimensionName)");
                    sb.AppendLine(m_sIndent + "    CallSizeWindow = CallSizeWindow.ParentWindow");
                    sb.AppendLine(m_sIndent + "End While");

                    sb.AppendLine(m_sIndent + "Dim bCustomWidth As Boolean = DCallWidth Is Nothing OrElse DCallWidth.Value = -99.0F");
                    sb.AppendLine(m_sIndent + "Dim bCustomHeight As Boolean = DCallHeight Is Nothing OrElse DCallHeight.Value = -99.0F");
                    

                    sb.AppendLine(m_sIndent + "If bCustomWidth And bCustomHeight Then");
                    sb.AppendLine(m_sIndent + INDENT_ONCE + sTmpVar.VariableName + " = " +
                        ((int)CustomSizings.CustomBoth).ToString());
                    sb.AppendLine(m_sIndent + "ElseIf bCustomWidth Then");
                    sb.Append(m_sIndent + INDENT_ONCE + sTmpVar.VariableName + " = ");
                    sb.AppendLine(((int)CustomSizings.CustomWidth).ToString());

                    sb.AppendLine(m_sIndent + "ElseIf bCustomHeight Then");
                    sb.Append(m_sIndent + INDENT_ONCE + sTmpVar.VariableName + " = ");
                    sb.AppendLine(((int)CustomSizings.CustomHeight).ToString());

                    sb.AppendLine(m_sIndent + "Else");
                    sb.Append(m_sIndent + INDENT_ONCE + sTmpVar.VariableName + " = ");
                    sb.AppendLine(((int)CustomSizings.None).ToString());
                    sb.AppendLine(m_sIndent + "End If");
                }

                // iGAI reads this window's own grille app and stays 0 when it has none.
                sTmpVar = FindVariable(VAR_GAI); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + "If Not window.Grilleapp Is Nothing Then");
                    sb.AppendLine(m_sIndent + INDENT_ONCE + sTmpVar.VariableName + " = window.Grilleapp.GAI");
                    sb.AppendLine(m_sIndent + "End If");
                }

                // iGPI climbs to the topmost window and reads that window's grille pattern, so a
                // subunit reports the root window's pattern id.
                sTmpVar = FindVariable(VAR_GPI); 
                if (sTmpVar.Used)
                {
                    sb.AppendLine(m_sIndent + "Dim oParentWindow As AWindow = window");
                    sb.AppendLine(m_sIndent + "While Not oParentWindow.ParentWindow Is Nothing");
                    sb.AppendLine(m_sIndent + "    oParentWindow = oParentWindow.ParentWindow");
                    sb.AppendLine(m_sIndent + "End While");
                    sb.AppendLine(m_sIndent + "If Not oParentWindow.Grillepattern Is Nothing Then");
                    sb.AppendLine(m_sIndent + INDENT_ONCE + sTmpVar.VariableName + " = oParentWindow.Grillepattern.GPI");
                    sb.AppendLine(m_sIndent + "End If");
                }

                //write this stuff when question groups are being gotten
                if (QuestionLists.Count != 0)
                {
                    //start off the initial list get/set
                    foreach (QuestionListVariable ql in QuestionLists)
                    {
                        // Groups and questions are first looked up on this window by backend name.
                        sb.Append(m_sIndent + ql.VariableName + " = window");
                        sb.AppendLine(".QuestionGroups.Item(" + StringInQuotes(ql.GroupBackendName) + ")");
                        sb.AppendLine(m_sIndent + "If Not " + ql.VariableName + " Is Nothing Then");
                        IncreaseIndent();
                        foreach (QuestionVariable qv in ql.Questions)
                        {
                            //get a handle of each question of list, great!
                            sb.Append(m_sIndent + qv.VariableName + " = " + ql.VariableName);
                            sb.AppendLine(".Questions.Item(" + StringInQuotes(qv.QuestionBackendName) + ")");
                        }
                        DecreaseIndent();
                        sb.AppendLine(m_sIndent + "End If");
                    }

                    //now look in the parent windows for all questions that don't exist at this level.
                    sb.AppendLine(m_sIndent + "If window.ParentWindow IsNot Nothing Then");
                    IncreaseIndent();
                    sb.AppendLine(m_sIndent + "Dim QGTemp as QuestionGroup = Nothing");

                    foreach (QuestionListVariable ql in QuestionLists)
                    {
                        foreach (QuestionVariable qv in ql.Questions)
                        {

                            sb.AppendLine(m_sIndent + "If " + qv.VariableName + " Is Nothing Then");
                            sb.Append(m_sIndent + INDENT_ONCE + "window.ParentWindow.FindQuestion(" + StringInQuotes(ql.GroupBackendName));
                            sb.AppendLine(", " + StringInQuotes(qv.QuestionBackendName) + ", QGTemp, " + qv.VariableName +")");
                            sb.AppendLine(m_sIndent + "End If");
                        }
                    }
                    DecreaseIndent();
                    sb.AppendLine(m_sIndent + "End If");
                }

                if (Dimensions.Count != 0)
                {
                    foreach (DimensionVariable d in Dimensions)
                    {
                        // Each dimension is located with window.FindDimension by backend name,
                        // with its variable passed as the second argument.
                        sb.AppendLine(m_sIndent + @"window.FindDimension(" + StringInQuotes(d.DimensionBackendName) + @", " + d.VariableName + @")");
                    }
                }


                sb.AppendLine(m_sIndent + "GetCurrentAnswers()");

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");

                sb.AppendLine();

                sb.AppendLine(m_sIndent + "Public Sub GetCurrentAnswers()");

                IncreaseIndent();

                sb.AppendLine(m_sIndent + "If window Is Nothing Then Exit Sub");

                //write this stuff for all questions
                QuestionValueVariable qValV;
                foreach (QuestionListVariable ql in QuestionLists)
                {
                    foreach (QuestionVariable qv in ql.Questions)
                    {
                        qValV = qv.ValueVariable;
                        if (qValV.Used)
                        {
                            sb.AppendLine(m_sIndent + "If Not " + qv.VariableName + " Is Nothing Then");
                            sb.Append(m_sIndent + INDENT_ONCE + qValV.VariableName);
                            sb.AppendLine(" = " + qv.VariableName + qValV.ValueProperty);
                            sb.AppendLine(m_sIndent + "End If");
                        }
                    }
                }

                //and do dimensions too
                DimensionValueVariable dValV;
                foreach (DimensionVariable d in Dimensions)
                {
                    dValV = d.ValueVariable;
                    if (dValV.Used)
                    {
                        // String-typed dimension values get an extra check that CurrentAnswer is
                        // not Nothing before the value property is read.
                        if (dValV.VariableType == "String")
                        {
                            sb.AppendLine(m_sIndent + "If Not " + d.VariableName + " Is Nothing Then");
                            IncreaseIndent();
                            sb.AppendLine(m_sIndent + "If Not " + d.VariableName + ".CurrentAnswer Is Nothing Then");
                            sb.Append(m_sIndent + INDENT_ONCE + dValV.VariableName);
                            sb.AppendLine(" = " + d.VariableName + dValV.ValueProperty);
                            sb.AppendLine(m_sIndent + "End If");
                            DecreaseIndent();
                            sb.AppendLine(m_sIndent + "End If");
                        }
                        else
                        {
                            sb.AppendLine(m_sIndent + "If Not " + d.VariableName + " Is Nothing Then");
                            sb.Append(m_sIndent + INDENT_ONCE + dValV.VariableName);
                            sb.AppendLine(" = " + d.VariableName + dValV.ValueProperty);
                            sb.AppendLine(m_sIndent + "End If");
                        }
                    }
                }

                foreach (CustomFunctionResultVariable cv in CustomFunctionResults)
                {
                    if (cv.Used)
                    {
                        sb.AppendLine(m_sIndent + cv.NotSetVariable.VariableName + " = True");
                    }
                }

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Sub");

                DecreaseIndent();
                sb.AppendLine(m_sIndent + "End Class");
                ScriptComponent sc = new ScriptComponent(ScriptComponentTypes.Class, sb.ToString());
                return sc;
            }
        }
        #endregion

        /// <summary>
        /// Signature of StatusMessage handlers; they receive the text passed to
        /// UpdateStatusMessage.
        /// </summary>
        public delegate void StatusMessageHandler(string sMsg);
    }
}
