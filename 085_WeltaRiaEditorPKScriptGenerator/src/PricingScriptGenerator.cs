/*
 * Builds the pricing part of a VB.NET script as text, from price books, price mods, pricing
 * variables, lookups and rules loaded through the connection string. GeneratePricingScript walks
 * every price book and, for each one, adds a ChoosePriceBook function, a SetupPriceRules sub that
 * fills the price-mod containers, and a GeneratePriceMods region. That region holds a main sub
 * that builds per-window property arrays and then calls numbered sub-functions holding the rule
 * bodies. Emission shares state with the base class: the m_sIndent level, which every
 * IncreaseIndent must balance, and the Used flags on variable containers. Those flags are set
 * while rule code is written and read afterwards to decide which declarations and variable classes
 * to emit, so Clear must run before each generated routine.
 */
using System;
using System.Collections.Generic;
using System.Text;


namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Pricing generator built on SimpleRuleScriptGenerator. It reuses the base's condition
    /// generation (GenerateCondition), indentation helpers, variable containers (m_WindowVariables,
    /// m_GAVariables and the rest) and connection string, and adds the price-book, price-mod and
    /// rule-action generation.
    /// </summary>
    internal class PricingScriptGenerator : SimpleRuleScriptGenerator
    {
        #region Variable Names

        #region Local Variables

        /// <summary>
        /// Name of the running value every generated pricing action computes into. Several emitted
        /// lines write "fVal" literally instead of using this constant, so renaming it here alone
        /// would leave generated code referring to two different names.
        /// </summary>
        private const string VAR_PRICEVAL = "fVal";
        /// <summary>
        /// Holds the odd-numbered lookup columns joined with "||" for attribute lookups.
        /// GeneratePricingActionLookupAttr writes "sAttr1" and "sAttr2" literally, so these
        /// constants must keep these exact values.
        /// </summary>
        private const string VAR_ATTR1 = "sAttr1";
        private const string VAR_ATTR2 = "sAttr2";
        /// <summary>
        /// Temporary dimension used when a call dimension or face dimension may be missing. The
        /// emitted code tests it for Nothing before reading .Value.
        /// </summary>
        private const string VAR_TMPDIM = "oTmpD";
        /// <summary>
        /// Loop variable for the current window's price-mod container. WriteStartLoop and several
        /// action generators write "winPMC", "subPMC" and "mullPMC" literally, so these three
        /// values are fixed by that emitted code.
        /// </summary>
        private const string VAR_PMC_WIN = "winPMC";
        private const string VAR_PMC_SUBUNIT = "subPMC";
        private const string VAR_PMC_MULL = "mullPMC";

        #endregion

        #region Class Level Variables

        /// <summary>
        /// Single wrapping-level container shared by the whole script, unlike the per-window and
        /// per-mull lists below.
        /// </summary>
        private const string VAR_PMC_WRAP = "m_CommonPriceMods";
        /// <summary>
        /// Generated lists indexed by iUnit and iMull respectively. Each element is one unit's or
        /// one mull's PriceModContainer.
        /// </summary>
        private const string VAR_PMCLIST_WIN = "m_lUnitPriceMods";
        private const string VAR_PMCLIST_MULL = "m_lMullPriceMods";

        /// <summary>
        /// Names of the arrays that the generated main sub builds once per window (or per mull) and
        /// passes to every sub-function. The subunit lists are jagged arrays indexed first by unit
        /// and then by subunit.
        /// </summary>
        private const string VAR_PROPSLIST_GA = "lGaInfos";
        private const string VAR_PROPSLIST_WIN = "lWinInfos";
        private const string VAR_PROPSLIST_MULL = "lMullInfos";
        private const string VAR_PROPSLIST_GLASS = "lGlassInfos";
        private const string VAR_PROPSLIST_SLAB = "lSlabInfos";
        private const string VAR_PROPSLIST_STILE = "lStileInfos";
        private const string VAR_PROPSLIST_INTSTILE = "lIntStileInfos";
        private const string VAR_PROPSLIST_RAIL = "lRailInfos";
        private const string VAR_PROPSLIST_INTRAIL = "lIntRailInfos";
        private const string VAR_PROPSLIST_WOODPANEL = "lWoodPanelInfos";

        /// <summary>
        /// Counts computed once in the generated main sub. They are always the first two arguments
        /// of every sub-function call.
        /// </summary>
        private const string VAR_COUNT_WIN = "iWindowCount";
        private const string VAR_COUNT_MULL = "iMullCount";

        #endregion

        #endregion

        #region Locally-Used Variables

        /// <summary>
        /// Tri-state caches for the library feature probes at the end of the class: 0 means not yet
        /// checked, 1 means supported and 2 means not supported. They are protected, so a subclass
        /// can preset them and skip the database query.
        /// </summary>
        protected int m_iSupportsWindowGroupDimensions = 0;
        protected int m_iSupportsSubUnitDimensions = 0;

        /// <summary>
        /// Scratch script variables, recreated by each Clear. Their Used flags decide whether
        /// SetupVariablesForPricing declares them in the sub-functions.
        /// </summary>
        private ScriptVariable m_TmpDim = null;
        private ScriptVariable m_Attr1 = null;
        private ScriptVariable m_Attr2 = null;
        private ScriptVariable m_TmpStr = null;
        
        /// <summary>
        /// When true, SetupVariablesForPricing declares every variable and every variable class is
        /// kept. With its value false, declarations and Delete flags follow the Used flags.
        /// </summary>
        private bool USE_ALL_VARIABLES_IN_GENERATEPRICEMODS = false;

        #endregion

        #region "Constructor"

        /// <summary>
        /// Largest number of rules written into one GeneratePriceModsSubFunctionN. A value of 0 or
        /// less makes every rule open a new sub-function, including the first one, which then
        /// leaves the first builder holding only a blank line.
        /// </summary>
        private int RulesPerGeneratePriceModsSubfunction { get; set; }

        /// <summary>
        /// Passes the connection string to the base class and copies only the sub-function size
        /// from the options.
        /// </summary>
        public PricingScriptGenerator(string sPPlusConnection,
            GenerateScriptOptions GenerateScriptOptions) :
            base(sPPlusConnection)
        {
            RulesPerGeneratePriceModsSubfunction =
                GenerateScriptOptions.RulesPerGeneratePriceModsSubFunction;
        }

        #endregion

        /// <summary>
        /// Resets base state for a new generated routine, then replaces the scratch variables with
        /// fresh ones. This clears their Used flags, so one price book's declarations do not carry
        /// into the next.
        /// </summary>
        protected override void Clear(string Suffix)
        {
            base.Clear(Suffix);
            m_TmpDim = new ScriptVariable(VAR_TMPDIM, "Dimension", "", "");
            m_Attr1 = new ScriptVariable(VAR_ATTR1, "String", "", "");
            m_Attr2 = new ScriptVariable(VAR_ATTR2, "String", "", "");
            m_TmpStr = new ScriptVariable(VAR_TMPSTR, "String", "", "");
        }

        /// <summary>
        /// Emits ChoosePriceBook_PB&lt;id&gt;, which returns the price book to use. For each switch
        /// rule in load order it evaluates that rule's condition against the first window and
        /// returns the rule's target id on the first true condition. Otherwise it returns this
        /// book's own id. The header and body are built in separate builders because
        /// GenerateCondition sets Used flags on the variable containers while the body is written,
        /// and the header declarations depend on those flags. The result is the function followed
        /// by the wrap, window and GA variable classes, each marked for deletion when unused.
        /// </summary>
        private List<ScriptComponent> GenerateChoosePricebookScript(PriceBook pbook)
        {
            // Capacity 4 matches the four components added below.
            List<ScriptComponent> lSC = new List<ScriptComponent>(4);

            // Resets shared state before any condition code is generated, so the Used flags read
            // later reflect only this function.
            Clear("ChoosePB" + pbook.sID);
            StringBuilder sbFunctionContents = new StringBuilder();
            StringBuilder sbFunctionHeader = new StringBuilder();

            sbFunctionHeader.AppendLine(m_sIndent + "Public Function " +
                "ChoosePriceBook_PB" + pbook.sID + "() As Integer");
            IncreaseIndent();

            PricingRuleList lRules = new PricingRuleList();
            lRules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.SwitchPriceBook,
                pbook.ID);
            // With no switch rules, the function is only a header and a "Return <own id>" line
            // with no declarations.
            if (lRules.Count != 0)
            {
                // Exits early on an empty window list because the declarations below read
                // m_Common.Windows(0).
                sbFunctionHeader.AppendLine(m_sIndent + "If m_Common.Windows.Count = 0 Then Return " +
                    pbook.sID);
                // Rule order matters: the generated code returns on the first condition that
                // holds, so a later matching rule is never reached.
                foreach (PricingRule rule in lRules)
                {
                    // GenerateCondition produces code that assigns tmpCondition. That variable is
                    // declared in the header written after this loop.
                    sbFunctionContents.Append(GenerateCondition((SimpleRule)rule));
                    sbFunctionContents.AppendLine(m_sIndent + "If tmpCondition Then");
                    sbFunctionContents.AppendLine(
                        m_sIndent + "    Return " + rule.TargetPriceBookID.ToString());
                    sbFunctionContents.AppendLine(m_sIndent + "End If");
                }
                // Declarations are written only now, after every condition has set its Used flags.
                // Only the property classes those conditions touched get a local variable.
                sbFunctionHeader.AppendLine();
                sbFunctionHeader.AppendLine(m_sIndent + "Dim tmpCondition As Boolean");
                sbFunctionHeader.AppendLine(m_sIndent + "Dim window as AWindow = m_Common.Windows(0)");

                if (m_GAVariables.Used)
                {
                    sbFunctionHeader.Append(m_sIndent + "Dim gaProps As " +
                        m_GAVariables.ClassName);
                    sbFunctionHeader.AppendLine(" = New " + m_GAVariables.ClassName +
                        "(window.Grilleapp)");
                }
                if (m_WrapVariables.Used)
                {
                    sbFunctionHeader.Append(m_sIndent + "Dim wrapProps As " +
                        m_WrapVariables.ClassName);
                    sbFunctionHeader.AppendLine(" = New " + m_WrapVariables.ClassName +
                        "(window.ParentWrapping)");
                }

                if (m_WindowVariables.Used)
                {
                    sbFunctionHeader.Append(m_sIndent + "Dim winProps As " +
                        m_WindowVariables.ClassName);
                    sbFunctionHeader.AppendLine(" = New " + m_WindowVariables.ClassName +
                        "(window)");
                }

                sbFunctionHeader.AppendLine();
            }
            // Fall-through result, reached when no rule matched or when there are no rules.
            sbFunctionContents.AppendLine(m_sIndent + "Return " + pbook.sID);
            
            // Balances the IncreaseIndent made after the function header, so End Function returns
            // to the outer level.
            DecreaseIndent();
            sbFunctionContents.AppendLine(m_sIndent + "End Function");

            // Header first, then body, forms one complete function text.
            ScriptComponent SC = new ScriptComponent(ScriptComponentTypes.Function,
                sbFunctionHeader.ToString() + sbFunctionContents.ToString());
            lSC.Add(SC);

            // Each variable class is still returned, but is flagged for deletion when nothing in
            // this function used it.
            SC = m_WrapVariables.ToScript();
            SC.Delete = !m_WrapVariables.Used;
            lSC.Add(SC);

            SC = m_WindowVariables.ToScript();
            SC.Delete = !m_WindowVariables.Used;
            lSC.Add(SC);

            SC = m_GAVariables.ToScript();
            SC.Delete = !m_GAVariables.Used;
            lSC.Add(SC);

            return lSC;
        }

        /// <summary>
        /// Emits SetupPriceRules_PB&lt;id&gt;, which gives each generated container its list of
        /// ScriptPriceMod objects: the wrapping container, each unit container together with its
        /// subunit containers, and each mull container. Every list is created with the exact count
        /// of mods it receives. The method also rejects price books that mix more than one kind of
        /// mull mod.
        /// </summary>
        private ScriptComponent GeneratePricingSetupScript(PriceBook pbook, PriceModList lAllMods)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(m_sIndent + "Public Sub SetupPriceRules_PB" + pbook.sID + "()");
            IncreaseIndent();
            //Wrapping Level Mods
            PriceModList lMods = lAllMods.GetByType(PriceModTypes.PerWrapping);
            // Wrapping-level setup is written only when this book has per-wrapping mods.
            if (lMods.Count != 0)
            {
                sb.AppendLine(m_sIndent + "m_CommonPriceMods.lPriceMods = new ScriptPriceModList(" +
                    lMods.Count + ")");
                foreach (PriceMod pmod in lMods)
                {
                    sb.AppendLine(m_sIndent + "m_CommonPriceMods.lPriceMods.Add(" +
                        GetNewScriptMod(pmod) + ")");
                }
            }

            //Unit Level Mods
            lMods = lAllMods.GetByType(PriceModTypes.PerUnit);
            PriceModList lGlassMods = lAllMods.GetByType(PriceModTypes.PerGlass);
            PriceModList lSlabMods = lAllMods.GetByType(PriceModTypes.PerSlab);
            PriceModList lStileMods = lAllMods.GetByType(PriceModTypes.PerStile);
            PriceModList lIntStileMods = lAllMods.GetByType(PriceModTypes.PerIntermediateStile);
            PriceModList lRailMods = lAllMods.GetByType(PriceModTypes.PerRail);
            PriceModList lIntRailMods = lAllMods.GetByType(PriceModTypes.PerIntermediateRail);
            PriceModList lWPMods = lAllMods.GetByType(PriceModTypes.PerWoodPanel);
            // True when any of the seven subunit kinds has mods. That decides whether the subunit
            // hierarchy is built at all.
            bool bSubunitMods = (lGlassMods.Count != 0 ||
                lSlabMods.Count != 0 ||
                lStileMods.Count != 0 ||
                lIntStileMods.Count != 0 ||
                lRailMods.Count != 0 ||
                lIntRailMods.Count != 0 ||
                lWPMods.Count != 0);
            // The unit loop is needed either to fill unit mods or to reach the subunits, which
            // live under each unit container.
            if (lMods.Count != 0 || bSubunitMods)
            {
                if (bSubunitMods)
                {
                    // Seven matches the number of subunit kinds tested below.
                    int iNumSubTypes = 7;
                    // lSubTypes is declared before the For Each, so the generated code builds it
                    // once and lists only the kinds that have mods, in a fixed order. For example,
                    // with glass and rail mods only, it holds Glass then Rail.
                    sb.AppendLine(m_sIndent + "Dim lSubTypes As List(Of SubUnitTypes) = " +
                        "New List(Of SubUnitTypes)(" + iNumSubTypes + ")");
                    if (lGlassMods.Count != 0)
                    {
                        sb.AppendLine(m_sIndent + "lSubTypes.Add(SubUnitTypes.Glass)");
                    }
                    if (lSlabMods.Count != 0)
                    {
                        sb.AppendLine(m_sIndent + "lSubTypes.Add(SubUnitTypes.Slab)");
                    }
                    if (lStileMods.Count != 0)
                    {
                        sb.AppendLine(m_sIndent + "lSubTypes.Add(SubUnitTypes.Stile)");
                    }
                    if (lIntStileMods.Count != 0)
                    {
                        sb.AppendLine(m_sIndent + "lSubTypes.Add(SubUnitTypes.IntermediateStile)");
                    }
                    if (lRailMods.Count != 0)
                    {
                        sb.AppendLine(m_sIndent + "lSubTypes.Add(SubUnitTypes.Rail)");
                    }
                    if (lIntRailMods.Count != 0)
                    {
                        sb.AppendLine(m_sIndent + "lSubTypes.Add(SubUnitTypes.IntermediateRail)");
                    }
                    if (lWPMods.Count != 0)
                    {
                        sb.AppendLine(m_sIndent + "lSubTypes.Add(SubUnitTypes.WoodPanel)");
                    }
                }
                // Opens the loop over every unit container. The matching DecreaseIndent and "Next
                // pmc" come after the subunit lists.
                sb.AppendLine(m_sIndent + "For Each pmc As PriceModContainer In m_lUnitPriceMods");
                IncreaseIndent();
                if (lMods.Count != 0)
                {
                    sb.AppendLine(m_sIndent + "pmc.lPriceMods = " +
                        "New ScriptPriceModList(" + lMods.Count + ")");
                    foreach (PriceMod pmod in lMods)
                    {
                        sb.AppendLine(m_sIndent + "pmc.lPriceMods.Add(" +
                            GetNewScriptMod(pmod) + ")");
                    }
                }

                //Create the subunits hierarchy
                if (bSubunitMods)
                {
                    // SetupSubunitHierarchy must come before the subunit loops, because those
                    // loops iterate pmc.lSubUnits for each kind.
                    sb.AppendLine(m_sIndent + "pmc.SetupSubunitHierarchy(lSubTypes)");
                    // Each call writes nothing for an empty list, so only kinds present in
                    // lSubTypes get a nested loop.
                    GenerateSubunitPriceModsList(sb, lGlassMods);
                    GenerateSubunitPriceModsList(sb, lSlabMods);
                    GenerateSubunitPriceModsList(sb, lStileMods);
                    GenerateSubunitPriceModsList(sb, lIntStileMods);
                    GenerateSubunitPriceModsList(sb, lRailMods);
                    GenerateSubunitPriceModsList(sb, lIntRailMods);
                    GenerateSubunitPriceModsList(sb, lWPMods);
                }
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "Next pmc");
            }

            //Mull Level Mods
            PriceModList lUnitToUnitMullMods = lAllMods.GetByType(PriceModTypes.PerUnitToUnitMull);
            PriceModList lContinuousMullMods = lAllMods.GetByType(PriceModTypes.PerContinuousMull);
            PriceModList lMullMods = lAllMods.GetByType(PriceModTypes.PerMull);

            // The three pairwise checks together allow at most one mull kind per price book. For
            // example, PerMull plus PerContinuousMull passes the first two checks and throws at
            // the third.
            if (lUnitToUnitMullMods.Count != 0 && lContinuousMullMods.Count != 0)
            {
                throw new System.NotSupportedException("Pricing rules do not " +
                    "support using both unit-to-unit and continuous mull type " +
                    "price mods within the same price book");
            }
            if (lUnitToUnitMullMods.Count != 0 && lMullMods.Count != 0)
            {
                throw new System.NotSupportedException("Pricing rules do not " +
                    "support using both unit-to-unit and standard mull type " +
                    "price mods within the same price book");
            }
            if (lMullMods.Count != 0 && lContinuousMullMods.Count != 0)
            {
                throw new System.NotSupportedException("Pricing rules do not " +
                    "support using both standard and continuous mull type " +
                    "price mods within the same price book");
            }

            // Standard per-mull mods are written into each mull container in the same way as the
            // unit containers.
            if (lMullMods.Count != 0)
            {
                sb.AppendLine(m_sIndent + "For Each pmc As PriceModContainer In m_lMullPriceMods");
                IncreaseIndent();
                sb.AppendLine(m_sIndent + "pmc.lPriceMods = " +
                "New ScriptPriceModList(" +
                lMullMods.Count + ")");
                foreach (PriceMod pmod in lMullMods)
                {
                    sb.AppendLine(m_sIndent + "pmc.lPriceMods.Add(" +
                        GetNewScriptMod(pmod) + ")");
                }
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "Next pmc");
            }

            // Closes the sub at the indent level it started at. Every IncreaseIndent above is
            // paired with a DecreaseIndent.
            DecreaseIndent();
            sb.AppendLine(m_sIndent + "End Sub");
            ScriptComponent SC = new ScriptComponent(ScriptComponentTypes.Subroutine,
                sb.ToString());
            return SC;
        }

        /// <summary>
        /// Writes a nested loop over one subunit kind inside the generated unit loop and fills each
        /// subunit container's list. The kind is taken from the first mod, which relies on every
        /// mod in the list sharing one type, as the GetByType results passed in do. An empty list
        /// writes nothing.
        /// </summary>
        private void GenerateSubunitPriceModsList(StringBuilder sb, PriceModList subunitMods)
        {
            if (subunitMods.Count != 0)
            {
                // Reading index 0 is reached only when the count check above passed.
                string strSubType = GetSubUnitTypeString(subunitMods[0].Type);
                sb.AppendLine(m_sIndent + "For Each subpmc As PriceModContainer In " +
                    "pmc.lSubUnits(" +
                    strSubType + ")");
                IncreaseIndent();
                sb.AppendLine(m_sIndent + "subpmc.lPriceMods = " +
                    "New ScriptPriceModList(" + subunitMods.Count + ")");
                foreach (PriceMod pmod in subunitMods)
                {
                    sb.AppendLine(m_sIndent + "subpmc.lPriceMods.Add(" +
                        GetNewScriptMod(pmod) + ")");
                }
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "Next subpmc");
            }
        }

        /// <summary>
        /// Main entry point. It loads every price book and returns the full list of script
        /// components: two imports, then for each book the chooser, the setup sub, the
        /// GeneratePriceMods region, and the variable classes with their Delete flags. Rule bodies
        /// are streamed into sub-function builders first. The main sub's declarations are written
        /// afterwards, because SetupVariablesForPricing reads the Used flags that rule generation
        /// sets.
        /// </summary>
        public List<ScriptComponent> GeneratePricingScript()
        {
            PriceBookList lPriceBooks = new PriceBookList();
            lPriceBooks.LoadFromDB(m_sPPlusConn);
            // This is only an initial capacity. The list grows as components are added.
            List<ScriptComponent> lSC = new List<ScriptComponent>(2 + lPriceBooks.Count * 14);
           
            // The imports come first, ahead of any book's components.
            ScriptComponent SC = new ScriptComponent(ScriptComponentTypes.Import,
                "Imports WeltaRia.PKLibrary.CommonConstants");
            lSC.Add(SC);
            SC = new ScriptComponent(ScriptComponentTypes.Import,
                "Imports System.Collections.Generic");
            lSC.Add(SC);

            PriceModList lMods;
            PricingVariableList lVars;
            SimpleRuleQuestionList lQuestions;
            PricingLookupList lLookUps;
            PricingRuleList lRules;
            StringBuilder sbFunction;
            List<StringBuilder> lsbSubFunctions;
            StringBuilder sbLoop;
            string sSubFunctionParameters;
            string sSubFunctionParameterDefinitions;
            string sSubFunctionVariableDefinitions;

            foreach (PriceBook pbook in lPriceBooks)
            {
                UpdateStatusMessage("Processing price book " +
                    pbook.sID + " - " +
                    pbook.Name);
                // The chooser is generated first. It calls Clear itself, so the Clear below resets
                // that state again before this book's pricing code.
                lSC.AddRange(GenerateChoosePricebookScript(pbook));

                // Must follow the chooser. Otherwise the chooser's Used flags and scratch
                // variables would affect which declarations this book's GeneratePriceMods gets.
                Clear("PB" + pbook.sID);
                lMods = new PriceModList();
                // Mods, variables, questions and lookups all load for this book's ID before they
                // are linked together below.
                lMods.LoadFromDB(m_sPPlusConn, pbook.ID);
                lVars = new PricingVariableList();
                lVars.LoadFromDB(m_sPPlusConn, pbook.ID);
                lQuestions = new SimpleRuleQuestionList();
                lQuestions.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.Pricing,
                    pbook.ID, true);
                lLookUps = new PricingLookupList();
                lLookUps.LoadFromDB(m_sPPlusConn, pbook.ID);
                // Lookups are linked before rules because the rules' AssociateRecords receives the
                // lookup list to link against.
                lLookUps.AssociateRecords(lVars, lQuestions, lMods);

                lRules = new PricingRuleList();
                lRules.LoadFromDB(m_sPPlusConn, SimpleRuleTypes.Pricing, pbook.ID);
                lRules.AssociateRecords(lMods, lVars, lLookUps);
                
                // The setup sub uses the same mod list, so the containers it fills hold exactly
                // the mods the rules target.
                lSC.Add(GeneratePricingSetupScript(pbook, lMods));

                sbFunction = new StringBuilder();
                // The region wraps both the main sub and all of its sub-functions, so they form
                // one component.
                sbFunction.AppendLine("#Region \"GeneratePriceMods_PB" + pbook.sID + "\"");
                //Generate the main GeneratePriceMods Method
                sbFunction.AppendLine(m_sIndent +
                    "<WeltaRia.JitInPKCachingAttribute()> _");
                sbFunction.AppendLine(m_sIndent +
                    "Public Sub GeneratePriceMods_PB" + pbook.sID + "()");
                // Reset for each book, so a book without rules writes neither sub-functions nor
                // call lines.
                lsbSubFunctions = null;
                sSubFunctionParameters = null;
                sSubFunctionParameterDefinitions = null;
                sSubFunctionVariableDefinitions = null;
                IncreaseIndent();
                if (lRules.Count != 0)
                {
                    // Counts the rules written into the current sub-function builder. Compared
                    // with RulesPerGeneratePriceModsSubfunction to split.
                    int iLiteRuleCounter = 0;

                    // The generated main sub exits on no windows, because later code reads
                    // m_Common.Windows(0).
                    sbFunction.AppendLine(m_sIndent + "If m_Common.Windows.Count = 0 Then Exit Sub");

                    // Each builder becomes the body of one GeneratePriceModsSubFunctionN. The
                    // first builder is added up front so rules have somewhere to go.
                    lsbSubFunctions = new List<StringBuilder>();
                    sbLoop = new StringBuilder();
                    lsbSubFunctions.Add(sbLoop);
                    // NotSet with a null previous rule means no loop or If is open.
                    // LoopDepth(NotSet) is 0, so nothing gets closed for it.
                    PriceModTypes prevLoopType = PriceModTypes.NotSet;
                    PricingRule prevRule = null;
                    foreach (PricingRule rule in lRules)
                    {
                        if (rule.TargetPriceMod == null)
                        {
                            throw new System.ApplicationException("One of the pricing rules is missing its target pricing modifier. Rule ID = " + rule.ID);
                        }
                        PriceModTypes thisLoopType = rule.TargetPriceMod.Type;
                        // Consecutive rules with the same target type share one loop, and those
                        // that also share a condition share one If block. For example, rules A
                        // (PerUnit, condition X), B (PerUnit, X) and C (PerGlass, X) give one unit
                        // loop with one If for A and B. C then closes that If, opens a glass loop
                        // inside the unit loop, and writes a new If.
                        bool bNewLoop = (thisLoopType != prevLoopType);
                        bool bNewCondition = (!rule.SameCondition(prevRule));
                        // Splitting is based only on the count. A group of same-condition rules
                        // can therefore be cut across two sub-functions, each with its own copy of
                        // the condition.
                        bool bStartNewSubFunction = (iLiteRuleCounter >=
                            RulesPerGeneratePriceModsSubfunction);

                        // Closes the open If whenever the loop, the condition or the sub-function
                        // changes. It is skipped for the first rule of a builder, since nothing is
                        // open yet.
                        if (prevRule != null)
                        {
                            if (bNewLoop || bNewCondition || bStartNewSubFunction)
                            {
                                DecreaseIndent();

                                sbLoop.AppendLine(m_sIndent + "End If");
                                // The blank line is added only when staying in the same loop,
                                // because SwitchLoops writes its own blank line.
                                if (!bNewLoop) sbLoop.AppendLine();
                            }
                        }
                        // Starting a sub-function closes every loop of the previous type. It then
                        // resets the tracking, so the next rule reopens its loops from scratch,
                        // since sub-functions share no open loops.
                        if (bStartNewSubFunction)
                        {
                            for (int i = 0; i < LoopDepth(prevLoopType); i++)
                            {
                                DecreaseIndent();
                                sbLoop.AppendLine(m_sIndent + "Next");
                            }
                            sbLoop.AppendLine();
                            sbLoop = new StringBuilder();
                            lsbSubFunctions.Add(sbLoop);
                            prevRule = null;
                            prevLoopType = PriceModTypes.NotSet;
                            iLiteRuleCounter = 0;

                            // Forces the new builder to open both a loop and an If for this rule.
                            bNewLoop = true;
                            bNewCondition = true;
                        }

                        if (bNewLoop)
                        {
                            // SwitchLoops must run before GenerateCondition. It sets
                            // m_UnitOrSubunitVariables and the custom condition parameters that
                            // condition generation reads.
                            SwitchLoops(prevLoopType, thisLoopType, sbLoop);
                        }
                        if (bNewCondition || bNewLoop)
                        {
                            // The IncreaseIndent after the If is balanced by the DecreaseIndent
                            // written when the next group starts or after the loop ends.
                            sbLoop.Append(GenerateCondition((SimpleRule)rule));
                            sbLoop.AppendLine(m_sIndent + "If tmpCondition Then");
                            IncreaseIndent();
                        }
                        GeneratePricingAction(sbLoop, rule);
                        prevRule = rule;
                        prevLoopType = thisLoopType;
                        // Counts the rule after emission, so the split check for the next rule
                        // sees how many this builder already holds.
                        iLiteRuleCounter++;
                    }

                    // Closes the last open If and the loops of the last rule's type in the current
                    // builder.
                    DecreaseIndent();
                    sbLoop.AppendLine(m_sIndent + "End If");
                    for (int i = 0; i < LoopDepth(prevLoopType); i++)
                    {
                        DecreaseIndent();
                        sbLoop.AppendLine(m_sIndent + "Next");
                    }
                    sbLoop.AppendLine();

                    // Runs only after all rules are written, because it declares only what their
                    // code marked as used. It appends the array setup to the main sub and returns
                    // the argument list, the parameter list and the local declarations shared by
                    // every sub-function.
                    SetupVariablesForPricing(sbFunction, lMods, out sSubFunctionParameters,
                        out sSubFunctionParameterDefinitions, out sSubFunctionVariableDefinitions);

                    // Sub-functions are called in the order they were filled, so rules still run
                    // in their loaded order across the split.
                    for (int i = 1; i <= lsbSubFunctions.Count; i++)
                    {
                        sbFunction.AppendLine(m_sIndent + "GeneratePriceModsSubFunction" + i +
                            "_PB" + pbook.sID + "(" + sSubFunctionParameters + ")");
                    }
                }

                DecreaseIndent();
                sbFunction.AppendLine(m_sIndent + "End Sub");
                
                // Sub-functions are written after the main sub's End Sub but inside the same
                // region.
                if (lsbSubFunctions != null)
                {
                    for (int i = 1; i <= lsbSubFunctions.Count; i++)
                    {
                        sbFunction.AppendLine(m_sIndent +
                            "<WeltaRia.JitInPKCachingAttribute()> _");
                        sbFunction.AppendLine(m_sIndent + "Private Sub GeneratePriceModsSubFunction" + i +
                            "_PB" + pbook.sID + "(" + sSubFunctionParameterDefinitions + ")");
                        // Every sub-function repeats the same local declarations (tmpCondition,
                        // fVal, the containers, the scratch variables). These are not passed as
                        // parameters.
                        sbFunction.AppendLine(sSubFunctionVariableDefinitions);
                        sbFunction.AppendLine(lsbSubFunctions[i - 1].ToString());
                        sbFunction.AppendLine(m_sIndent + "End Sub");
                    }
                }

                
                sbFunction.AppendLine("#End Region 'GeneratePriceMods_PB" + pbook.sID);

                SC = new ScriptComponent(ScriptComponentTypes.Region, sbFunction.ToString());
                lSC.Add(SC);

                SC = m_WrapVariables.ToScript();
                // Wrapping, mull and subunit classes are dropped when unused. The window and GA
                // classes are kept whenever the book has any rule, because the main sub always
                // builds lWinInfos and lGaInfos from them.
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && !m_WrapVariables.Used;
                lSC.Add(SC);
                SC = m_MullVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && !m_MullVariables.Used;
                lSC.Add(SC);
                SC = m_WindowVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    lRules.Count == 0;
                lSC.Add(SC);
                SC = m_GAVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    lRules.Count == 0;
                lSC.Add(SC);
                SC = m_SlabVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    !m_SlabVariables.Used;
                lSC.Add(SC);
                SC = m_GlassVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    !m_GlassVariables.Used;
                lSC.Add(SC);
                SC = m_StileVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    !m_StileVariables.Used;
                lSC.Add(SC);
                SC = m_IntStileVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    !m_IntStileVariables.Used;
                lSC.Add(SC);
                SC = m_RailVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    !m_RailVariables.Used;
                lSC.Add(SC);
                SC = m_IntRailVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    !m_IntRailVariables.Used;
                lSC.Add(SC);
                SC = m_WoodPanelVariables.ToScript();
                SC.Delete = !USE_ALL_VARIABLES_IN_GENERATEPRICEMODS && 
                    !m_WoodPanelVariables.Used;
                lSC.Add(SC);
            }

            return lSC;
        }
        
        /// <summary>
        /// Emits the code for one rule. First it writes the rule's description as a comment. Then
        /// it loads fVal from the first source that is set: another price mod, a pricing variable,
        /// a standard variable, a custom value function, a custom action, a lookup, or else 0. It
        /// then applies the multiplier and adder, combines the result with the target's current
        /// value or quantity according to the rule's Action, rounds it, and stores fVal into the
        /// target's item number, quantity or value.
        /// </summary>
        private void GeneratePricingAction(StringBuilder sb, PricingRule rule)
        {
            // Chooses the container variable visible in the loop that SwitchLoops opened for this
            // target type.
            string strPMVar = GetPriceModContainerName(rule.TargetPriceMod.Type);
            bool bPerformArithmetic = true;
            sb.AppendLine(GetDescriptionAsMultiLineCommment(rule));
            //Get the value
            if (rule.ValuePriceMod != null)
            {
                GeneratePricingActionPriceMod(sb, rule.ValuePriceMod,
                    rule.ValuePriceModProperty, rule.TargetPriceMod,
                    rule.TargetPriceModProperty);
            }
            else if (rule.ValuePricingVariable != null)
            {
                GeneratePricingActionCalculation(sb,
                    rule.ValuePricingVariable, rule.TargetPriceMod);
            }
            else if (rule.ValueStandardPricingVariable != PricingStandardVariables.NotSet)
            {
                GeneratePricingActionStandardValue(sb,
                    rule.ValueStandardPricingVariable, rule.TargetPriceMod);
            }
            else if (rule.CustomValueFunction != null)
            {
                // The library probe runs a database query only the first time. After that it
                // returns the cached answer.
                if (!SupportsCustomFunctions())
                {
                    throw new System.NotSupportedException("One or more of your rules uses a custom value function. Custom functions are not supported by your version of the standard PK libraries. Contact FENMERO to get an updated version of the standard PK libraries. (rule ID " + rule.ID.ToString() +
                        ")");
                }
                // The custom value receives the target's container and the current price book id.
                sb.Append(m_sIndent + "fVal = CustomValue(" +
                    StringInQuotes(rule.CustomValueFunction.Name));
                sb.AppendLine(", new CustomPricingValueParam(" +
                    GetPriceModContainerName(rule.TargetPriceMod.Type) + ", m_iPriceBookID))");
            }
            else if (rule.CustomActionFunction != null)
            {
                if (!SupportsCustomFunctions())
                {
                    throw new System.NotSupportedException("One or more of your rules uses a custom value function. Custom functions are not supported by your version of the standard PK libraries. Contact FENMERO to get an updated version of the standard PK libraries. (rule ID " + rule.ID.ToString() +
                        ")");
                }
                sb.Append(m_sIndent + "CustomAction(" +
                    StringInQuotes(rule.CustomActionFunction.Name));
                sb.AppendLine(", new CustomPricingActionParam(" +
                    StringInQuotes(rule.TargetPriceMod.Name) + ", " +
                    GetPriceModContainerName(rule.TargetPriceMod.Type) +
                    ", m_iPriceBookID))");
                // A custom action does its own work, so only the final Set call is suppressed. The
                // multiplier, action and rounding lines are still written.
                bPerformArithmetic = false;
            }
            else if (rule.ValuePricingLookup != null)
            {
                GeneratePricingActionLookup(sb, rule.ValuePricingLookup, rule.TargetPriceMod);
            }
            else
            {
                // No value source gives fVal 0, which the multiplier, adder and action below still
                // apply to.
                sb.AppendLine(m_sIndent + "fVal = 0.0F");
            }

            //Apply multipliers & adders
            if (rule.MultiplierExists || rule.Adder != 0)
            {
                sb.Append(m_sIndent + "fVal = fVal");
                if (rule.MultiplierExists)
                {
                    sb.Append(" * " + FloatConstant(rule.Multiplier));
                }
                if (rule.Adder != 0)
                {
                    sb.Append(" + " + FloatConstant(rule.Adder));
                }
                sb.AppendLine();
            }

            //Apply the action
            string strValueParams = strPMVar + ".{1}(" + 
                StringInQuotes(rule.TargetPriceMod.Name) + ")";
            string strAction = m_sIndent + "fVal {0} " + strValueParams;
            // Times and Plus use compound operators. Divide and Minus put the target's current
            // value first: fVal = target / fVal and fVal = target - fVal. So with target 100 and
            // fVal 4, DivideEquals yields 25 and MinusEquals yields 96. The Quantity cases read
            // the target's quantity instead. An action not listed here writes no line, and fVal
            // keeps its computed value.
            switch (rule.Action)
            {
                case SRActions.TimesEquals:
                    sb.AppendLine(string.Format(strAction, "*=",
                        "GetPriceModValue"));
                    break;
                case SRActions.DivideEquals:
                    sb.AppendLine(string.Format(strAction, "=",
                        "GetPriceModValue") + " / fVal");
                    break;
                case SRActions.PlusEquals:
                    sb.AppendLine(string.Format(strAction, "+=",
                        "GetPriceModValue"));
                    break;
                case SRActions.MinusEquals:
                    sb.AppendLine(string.Format(strAction, "=",
                        "GetPriceModValue") + " - fVal");
                    break;
                case SRActions.PlusQuantity:
                    sb.AppendLine(string.Format(strAction, "+=",
                        "GetPriceModQuantity"));
                    break;
                case SRActions.MinusQuantity:
                    sb.AppendLine(string.Format(strAction, "=",
                        "GetPriceModQuantity") + " - fVal");
                    break;
                case SRActions.TimesQuantity:
                    sb.AppendLine(string.Format(strAction, "*=",
                        "GetPriceModQuantity"));
                    break;
                case SRActions.DivideQuantity:
                    sb.AppendLine(string.Format(strAction, "=",
                        "GetPriceModQuantity") + " / fVal");
                    break;
            }
            // Rounding applies after the action and before the store, using the rule's precision
            // and the enum name of its direction.
            if (rule.RoundingDirection != RoundingDirections.None)
            {
                sb.Append(m_sIndent + "fVal = " +
                    "Round(fVal");
                sb.Append(", " + FloatConstant(rule.RoundingPrecision) +
                    ", RoundingDirections.");
                sb.AppendLine(rule.RoundingDirection.ToString() + ")");
            }
            // The store writes to the target's item number, quantity or, for any other property,
            // its value. For example: winPMC.SetPriceModValue("Grid", fVal).
            if (bPerformArithmetic)
            {
                string strActionParams = strPMVar + ".{0}(" +
                    StringInQuotes(rule.TargetPriceMod.Name) + 
                    ", {1})";
                switch (rule.TargetPriceModProperty)
                {
                    case PriceModProperties.ItemNumber:
                        strActionParams = string.Format(strActionParams, 
                            "SetPriceModItemNumber", VAR_PRICEVAL);
                        break;
                    case PriceModProperties.Quantity:
                        strActionParams = string.Format(strActionParams,
                            "SetPriceModQuantity", VAR_PRICEVAL);
                        break;
                    default:
                        strActionParams = string.Format(strActionParams,
                            "SetPriceModValue", VAR_PRICEVAL);
                        break;
                }
                sb.AppendLine(m_sIndent + strActionParams);
            }
        }

        /// <summary>
        /// Maps a price mod type to the container variable used in the generated loops: mull types
        /// to mullPMC, subunit types to subPMC, wrapping to m_CommonPriceMods and unit to winPMC.
        /// Any other type throws. These names must match the variables that WriteStartLoop assigns.
        /// </summary>
        private string GetPriceModContainerName(PriceModTypes PMType)
        {
            string strTmp = null;
            if (IsMullModType(PMType))
            {
                strTmp = VAR_PMC_MULL;
            }
            else if (IsSubUnitMod(PMType))
            {
                strTmp = VAR_PMC_SUBUNIT;
            }
            else
            {
                switch (PMType)
                {
                    case PriceModTypes.PerWrapping:
                        strTmp = VAR_PMC_WRAP;
                        break;
                    case PriceModTypes.PerUnit:
                        strTmp = VAR_PMC_WIN;
                        break;
                    default:
                        throw new NotImplementedException("Price mod type " +
                            GetPriceModTypeDisplayNameLowerCase(PMType) +
                            " has not been implemented");
                }
            }
            return strTmp;
        }

        /// <summary>
        /// Emits "fVal = ..." for a built-in measure. It checks that the measure makes sense for
        /// the target's type, and throws NotSupportedException or NotImplementedException for
        /// combinations that are not allowed or not written.
        /// </summary>
        private void GeneratePricingActionStandardValue(StringBuilder sb,
            PricingStandardVariables psv, PriceMod TargetPriceMod)
        {
            switch (psv)
            {
                case PricingStandardVariables.MullThickness:
                    if (!IsMullModType(TargetPriceMod.Type))
                    {
                        throw new System.NotSupportedException(
                            "Mull thickness is only available for rules that " +
                            "set a per mull price modifier");
                    }
                    // Mull thickness is read from mullProps, which is assigned only in the mull
                    // loop. That is why non-mull targets are rejected above.
                    sb.AppendLine(m_sIndent + "fVal = mullProps.mull.Value");
                    break;
                case PricingStandardVariables.CallWidth:
                case PricingStandardVariables.CallHeight:
                    if (IsMullModType(TargetPriceMod.Type))
                    {
                        throw new System.NotSupportedException(
                            "Call width and height cannot be used to set mull " +
                            "price mod " + TargetPriceMod.Name);
                    }
                    else if (TargetPriceMod.Type == PriceModTypes.PerWrapping)
                    {
                        throw new System.NotImplementedException(
                            "Call width and height have not been implemented " +
                            "for Per Wrapping price mods");
                    }
                    else if (TargetPriceMod.Type == PriceModTypes.PerUnit ||
                        IsSubUnitMod(TargetPriceMod.Type))
                    {
                        // fVal starts at 0 and changes only when the unit has the named call
                        // dimension. Subunit targets also read from winPMC because the unit loop
                        // encloses every subunit loop. Setting Used makes SetupVariablesForPricing
                        // declare the temporary.
                        sb.AppendLine(m_sIndent + "fVal = 0.0F");
                        sb.Append(m_sIndent + m_TmpDim.FullVariableName +
                            " = winPMC.ContainingUnit.Dimensions(");
                        m_TmpDim.Used = true;

                        if (psv == PricingStandardVariables.CallWidth)
                        {
                            sb.AppendLine("CallWidthDimensionName)");
                        }
                        else
                        {
                            sb.AppendLine("CallHeightDimensionName)");
                        }

                        sb.AppendLine(m_sIndent + "If Not " + m_TmpDim.FullVariableName +
                            " Is Nothing Then fVal = " +
                            m_TmpDim.FullVariableName + ".Value");
                    }
                    else
                    {
                        throw new System.NotImplementedException("Call width and height " +
                            "have not been implemented for price mod type " +
                            TargetPriceMod.Type.ToString());
                    }
                    break;
                case PricingStandardVariables.FrameWidth:
                case PricingStandardVariables.FrameHeight:
                    if (IsMullModType(TargetPriceMod.Type))
                    {
                        throw new System.NotSupportedException(
                            "Frame width and height cannot be used to set mull " +
                            "price mod " + TargetPriceMod.Name);
                    }
                    else if (TargetPriceMod.Type == PriceModTypes.PerWrapping)
                    {
                        throw new System.NotImplementedException(
                            "Frame width and height have not been implemented " +
                            "for Per Wrapping price mods");
                    }
                    else if (TargetPriceMod.Type == PriceModTypes.PerUnit ||
                        IsSubUnitMod(TargetPriceMod.Type))
                    {
                        // Frame size always comes from the enclosing window's unit, including for
                        // subunit targets.
                        sb.Append(m_sIndent + "fVal = winPMC.ContainingUnit");
                        if (psv == PricingStandardVariables.FrameWidth)
                        {
                            sb.AppendLine(".Width");
                        }
                        else
                        {
                            sb.AppendLine(".Height");
                        }
                    }
                    else
                    {
                        throw new System.NotImplementedException("Frame width and height " +
                            "have not been implemented for price mod type " +
                            TargetPriceMod.Type.ToString());
                    }
                    break;
                case PricingStandardVariables.GlassWidth:
                case PricingStandardVariables.GlassHeight:
                    if (IsMullModType(TargetPriceMod.Type))
                    {
                        throw new System.NotSupportedException(
                            "Glass width and height cannot be used to set mull " +
                            "price mod " + TargetPriceMod.Name);
                    }
                    else if (TargetPriceMod.Type == PriceModTypes.PerWrapping)
                    {
                        throw new System.NotImplementedException(
                            "Glass width and height have not been implemented " +
                            "for Per Wrapping price mods");
                    }
                    else if (TargetPriceMod.Type == PriceModTypes.PerGlass)
                    {
                        // A glass target reads its own glass.
                        sb.Append(m_sIndent + "fVal = subPMC.ContainingGlass");
                        if (psv == PricingStandardVariables.GlassWidth)
                        {
                            sb.AppendLine(".Width");
                        }
                        else
                        {
                            sb.AppendLine(".Height");
                        }
                    }
                    else if (TargetPriceMod.Type == PriceModTypes.PerUnit)
                    {
                        // A unit target sums the size over every glass in the unit. For example,
                        // two lites 20 and 22 wide give a glass width of 42.
                        sb.AppendLine(m_sIndent + "fVal = 0.0F");
                        sb.AppendLine(m_sIndent + "For Each tmpGlass As Glass " +
                            "In winPMC.ContainingUnit.glass");
                        sb.Append(m_sIndent + "    fVal += tmpGlass");
                        if (psv == PricingStandardVariables.GlassWidth)
                        {
                            sb.AppendLine(".Width");
                        }
                        else
                        {
                            sb.AppendLine(".Height");
                        }
                        sb.AppendLine(m_sIndent + "Next tmpGlass");
                    }
                    else if (IsSubUnitMod(TargetPriceMod.Type))
                    {
                        // Other subunit kinds sum the glass of the subunit's containing unit.
                        sb.AppendLine(m_sIndent + "fVal = 0.0F");
                        sb.AppendLine(m_sIndent + "For Each tmpGlass As Glass " +
                            "In subPMC.ContainingUnit.glass");
                        sb.Append(m_sIndent + "    fVal += tmpGlass");
                        if (psv == PricingStandardVariables.GlassWidth)
                        {
                            sb.AppendLine(".Width");
                        }
                        else
                        {
                            sb.AppendLine(".Height");
                        }
                        sb.AppendLine(m_sIndent + "Next tmpGlass");
                    }
                    else
                    {
                        throw new System.NotImplementedException("Glass width and height " +
                            "have not been implemented for price mod type " +
                            TargetPriceMod.Type.ToString());
                    }
                    break;
                case PricingStandardVariables.SubUnitWidth:
                    if (!IsSubUnitMod(TargetPriceMod.Type))
                    {
                        string strType = GetPriceModTypeDisplayNameLowerCase(TargetPriceMod.Type);
                        throw new System.NotSupportedException("Subunit width cannot be used to set a " +
                            strType + " price modifier " + TargetPriceMod.Name);
                    }
                    else
                    {
                        // Throws when the installed library's script lacks subunit dimension
                        // support. This is probed once per generator.
                        if (!SupportsSubUnitDimensions())
                        {
                            throw new System.NotSupportedException("Subunit dimensions are not supported " +
                                "by your version of the standard PK libraries. Contact FENMERO " +
                                "to get an updated version of the standard PK.");
                        }
                        sb.AppendLine(m_sIndent + "fVal = subPMC.ContainingUnit.Width");
                    }
                    break;
                case PricingStandardVariables.SubUnitHeight:
                    if (!IsSubUnitMod(TargetPriceMod.Type))
                    {
                        string strType = GetPriceModTypeDisplayNameLowerCase(TargetPriceMod.Type);
                        throw new System.NotSupportedException("Subunit height cannot be used to set a " +
                            strType + " price modifier " + TargetPriceMod.Name);
                    }
                    else
                    {
                        if (!SupportsSubUnitDimensions())
                        {
                            throw new System.NotSupportedException("Subunit dimensions are not supported " +
                                "by your version of the standard PK libraries. Contact FENMERO " +
                                "to get an updated version of the standard PK.");
                        }
                        sb.AppendLine(m_sIndent + "fVal = subPMC.ContainingUnit.Height");
                    }
                    break;
                case PricingStandardVariables.SubUnitFace:
                    if (!IsSubUnitMod(TargetPriceMod.Type))
                    {
                        string strType = GetPriceModTypeDisplayNameLowerCase(TargetPriceMod.Type);
                        throw new System.NotSupportedException("Subunit face dimension cannot be used to set a " +
                            strType + " price modifier " + TargetPriceMod.Name);
                    }
                    else
                    {
                        if (!SupportsSubUnitDimensions())
                        {
                            throw new System.NotSupportedException("Subunit dimensions are not supported " +
                                "by your version of the standard PK libraries. Contact FENMERO " +
                                "to get an updated version of the standard PK.");
                        }
                        // The face dimension defaults to 0 when the subunit has no Face
                        // measurement. Using the temporary marks it for declaration.
                        sb.AppendLine(m_sIndent + "fVal = 0.0F");
                        sb.AppendLine(m_sIndent + m_TmpDim.FullVariableName +
                            " = subPMC.ContainingUnit.Dimensions.FindByType(MeasurementTypes.Face)");
                        m_TmpDim.Used = true;
                        sb.AppendLine(m_sIndent + "If Not " + m_TmpDim.FullVariableName +
                            " Is Nothing Then fVal = " +
                            m_TmpDim.FullVariableName + ".Value");
                    }
                    break;
                case PricingStandardVariables.WindowGroupWidth:
                    if (!SupportsWindowGroupDimensions())
                    {
                        throw new System.NotSupportedException("Full wrapping / window group dimensions are " +
                            "not supported by your version of the standard PK libraries. Contact FENMERO " +
                            "to get an updated version of the standard PK.");
                    }
                    // Window group size comes from a helper in the generated script and works for
                    // any target type.
                    sb.AppendLine(m_sIndent + "fVal = GetWindowGroupWidth()");
                    break;
                case PricingStandardVariables.WindowGroupHeight:
                    if (!SupportsWindowGroupDimensions())
                    {
                        throw new System.NotSupportedException("Full wrapping / window group dimensions are " +
                            "not supported by your version of the standard PK libraries. Contact FENMERO " +
                            "to get an updated version of the standard PK.");
                    }
                    sb.AppendLine(m_sIndent + "fVal = GetWindowGroupHeight()");
                    break;
                case PricingStandardVariables.ROWidth:
                case PricingStandardVariables.ROHeight:
                    throw new NotImplementedException("Rough opening width and height have not been implemented.");
                // Every lite-count variant maps to one library function that takes a unit and a
                // glass. Only the way units and glass are iterated depends on the target type.
                case PricingStandardVariables.TotalLites:
                case PricingStandardVariables.RectangleLites:
                case PricingStandardVariables.RadiusLites:
                case PricingStandardVariables.SpokeLites:
                case PricingStandardVariables.GothicLites:
                case PricingStandardVariables.SpiderLites:
                    if (IsMullModType(TargetPriceMod.Type))
                    {
                        throw new System.NotSupportedException("Lite count pricing variables are not supported " +
                            "when setting a per mull price mod.");
                    }
                    else
                    {
                        string strCall = null;
                        switch (psv)
                        {
                            case PricingStandardVariables.TotalLites:
                                strCall = "GetNumberOfLites(";
                                break;
                            case PricingStandardVariables.RectangleLites:
                                strCall = "GetNumberOfLitesRectangle(";
                                break;
                            case PricingStandardVariables.RadiusLites:
                                strCall = "GetNumberOfLitesRadius(";
                                break;
                            case PricingStandardVariables.SpokeLites:
                                strCall = "GetNumberOfLitesSpoke(";
                                break;
                            case PricingStandardVariables.GothicLites:
                                strCall = "GetNumberOfLitesGothic(";
                                break;
                            case PricingStandardVariables.SpiderLites:
                                strCall = "GetNumberOfLitesSpider(";
                                break;
                        }
                        if (TargetPriceMod.Type == PriceModTypes.PerGlass)
                        {
                            // A glass target makes one call for its own unit and glass.
                            sb.Append(m_sIndent + "fVal = " + strCall + VAR_PMC_SUBUNIT);
                            sb.AppendLine(".ContainingUnit, subPMC.ContainingGlass)");
                        }
                        else if (TargetPriceMod.Type == PriceModTypes.PerWrapping)
                        {
                            // A wrapping target sums the count over every glass of every window.
                            // The inner loop gets an extra indent so its Next lines line up.
                            sb.AppendLine(m_sIndent + "fVal = 0.0F");
                            sb.AppendLine(m_sIndent + "For Each tmpWindow As AWindow In m_Common.Windows");
                            IncreaseIndent();
                            sb.AppendLine(m_sIndent + "For Each tmpGlass As Glass In tmpWindow.glass");
                            sb.Append(m_sIndent + "    fVal += " + strCall);
                            sb.AppendLine("tmpWindow, tmpGlass)");
                            sb.AppendLine(m_sIndent + "Next tmpGlass");
                            DecreaseIndent();
                            sb.AppendLine(m_sIndent + "Next tmpWindow");
                        }
                        else if (TargetPriceMod.Type == PriceModTypes.PerUnit)
                        {
                            // Unit and non-glass subunit targets sum the count over the unit's
                            // glass, passing the same unit on each call.
                            sb.AppendLine(m_sIndent + "fVal = 0.0F");
                            sb.AppendLine(m_sIndent + "For Each tmpGlass As Glass " +
                                "In winPMC.ContainingUnit.glass");
                            sb.Append(m_sIndent + "    fVal += " + strCall + VAR_PMC_WIN);
                            sb.AppendLine(".ContainingUnit, tmpGlass)");
                            sb.AppendLine(m_sIndent + "Next tmpGlass");
                        }
                        else if (IsSubUnitMod(TargetPriceMod.Type))
                        {
                            sb.AppendLine(m_sIndent + "fVal = 0.0F");
                            sb.AppendLine(m_sIndent + "For Each tmpGlass As Glass " +
                                "In subPMC.ContainingUnit.glass");
                            sb.Append(m_sIndent + "    fVal += " + strCall + VAR_PMC_SUBUNIT);
                            sb.AppendLine(".ContainingUnit, tmpGlass)");
                            sb.AppendLine(m_sIndent + "Next tmpGlass");
                        }
                        else
                        {
                            throw new System.NotImplementedException("Lite counts have not been implemented for " +
                                "price mod type " + TargetPriceMod.Type.ToString());
                        }
                    }
                    break;
                default:
                    throw new System.NotImplementedException("Pricing variable " +
                        psv.ToString() + " has not been implemented.");
            }
        }

        /// <summary>
        /// Emits code that sets fVal from a pricing table. Dimension tables call DimensionalLookup
        /// with the target's unit and glass. Range tables first compute a key into fVal and then
        /// look it up. Attribute tables go to GeneratePricingActionLookupAttr.
        /// </summary>
        private void GeneratePricingActionLookup(StringBuilder sb, PricingLookup pl,
            PriceMod TargetPriceMod)
        {
            switch (pl.LookupType)
            {
                case PricingLookupTypes.Dimension:
                    // The checks run in order. Any non-window-group table is rejected for mull
                    // targets first, then subunit tables for non-subunit targets, then
                    // window-group or subunit tables when the library lacks that support.
                    if (pl.Dimension != PricingVariableDimensions.WindowGroup &&
                        IsMullModType(TargetPriceMod.Type))
                    {
                        throw new System.NotSupportedException(pl.Name +
                            " cannot be used to set a per mull price modifier " +
                            TargetPriceMod.Name);
                    }
                    else if (pl.Dimension == PricingVariableDimensions.SubUnit && 
                        !IsSubUnitMod(TargetPriceMod.Type))
                    {
                        string strType = GetPriceModTypeDisplayNameLowerCase(TargetPriceMod.Type);
                        throw new System.NotSupportedException(pl.Name +
                            " cannot be used to set a " + strType +
                            " price modifier " + TargetPriceMod.Name);
                    }
                    else if (pl.Dimension == PricingVariableDimensions.WindowGroup &&
                        !SupportsWindowGroupDimensions())
                    {
                        throw new System.NotSupportedException("Full wrapping / window group dimensions are " +
                            "not supported by your version of the standard PK libraries. Contact FENMERO " +
                            "to get an updated version of the standard PK. (pricing lookup " + pl.Name + ")");
                    }
                    else if (pl.Dimension == PricingVariableDimensions.SubUnit &&
                        !SupportsSubUnitDimensions())
                    {
                        throw new System.NotSupportedException("Subunit dimensions are not supported " +
                            "by your version of the standard PK libraries. Contact FENMERO " +
                            "to get an updated version of the standard PK. (pricing lookup " + pl.Name + ")");
                    }
                    // Produces, for example for a unit target with a Frame table and WidthTotal:
                    // fVal = DimensionalLookup(winPMC.ContainingUnit, Nothing,
                    // DimensionSets.Frame, True, WeltaRia.Data.RoundFirst.Height, "name", 0).
                    sb.Append(m_sIndent + "fVal = DimensionalLookup(" +
                        GetUnitAndGlassParams(TargetPriceMod.Type));
                    sb.Append(", DimensionSets." + pl.Dimension.ToString() +
                        ", " + GetRoundFirstParams(pl.LookupMethod));
                    sb.AppendLine(", " + StringInQuotes(pl.Name) + ", 0)");
                    break;
                case PricingLookupTypes.Range:
                    // The key code writes fVal. The lookup line below then passes that fVal in and
                    // overwrites it with the table result.
                    if (pl.StandardPricingVariable != PricingStandardVariables.NotSet)
                    {
                        GeneratePricingActionStandardValue(sb, pl.StandardPricingVariable,
                            TargetPriceMod);
                    }
                    else if (pl.PricingVar != null)
                    {
                        GeneratePricingActionCalculation(sb, pl.PricingVar,
                            TargetPriceMod);
                    }
                    else if (pl.PriceMod != null)
                    {
                        // This overload reads and targets the Value property on both sides.
                        GeneratePricingActionPriceMod(sb, pl.PriceMod,
                            TargetPriceMod);
                    }
                    else
                    {
                        throw new System.NotImplementedException("The pricing variable used for range look up table " +
                            pl.Name + " is not recognized");
                    }

                    sb.Append(m_sIndent + "fVal = DataAccess" +
                        ".LookupPricingDim(" + StringInQuotes(pl.Name));
                    sb.Append(", " + StringInQuotes("0") + ", fVal");
                    sb.AppendLine(", 0.0F, WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)");
                    break;

                // Attribute tables need their own key building, handled by the method below.
                case PricingLookupTypes.Attribute:
                    GeneratePricingActionLookupAttr(sb, pl, TargetPriceMod);
                    break;
                case PricingLookupTypes.NotSet:
                    throw new System.ApplicationException("Lookup table " +
                        pl.Name + " does not have a lookup type");
                default:
                    throw new System.NotImplementedException(
                        "Unrecognized pricing table lookup type " + pl.LookupType);
            }
        }

        /// <summary>
        /// Builds two attribute keys from the table's columns and looks them up. Columns alternate:
        /// the 1st, 3rd, 5th and so on are joined with "||" into sAttr1, and the 2nd, 4th and so on
        /// into sAttr2. For example, three columns with values A, B and C give sAttr1 = A || C and
        /// sAttr2 = B. The inputs are validated first, so no code is written for a table that will
        /// throw.
        /// </summary>
        private void GeneratePricingActionLookupAttr(StringBuilder sb, PricingLookup pl,
            PriceMod TargetPriceMod)
        {
            // A mull value column can only be read inside a mull loop, so it is rejected for any
            // other target.
            if (!IsMullModType(TargetPriceMod.Type))
            {
                foreach (PricingLookupQuestion PLQ in pl.Questions)
                {
                    if (PLQ.QuestionType == PricingLookupQuestionTypes.MullValue)
                    {
                        throw new NotSupportedException("Pricing lookup " + pl.Name +
                            " uses the mull value, but is used to set a non-mull price " +
                            "modifier " + TargetPriceMod.Name +
                            ". This is not supported.");
                    }
                }
            }

            // Reports the first column whose question failed to load, numbered from 1.
            foreach (PricingLookupQuestion PLQ in pl.Questions)
            {
                if (PLQ.SRQ != null && PLQ.SRQ.ErrorOnLookup)
                {
                    throw new ApplicationException("Lookup table " + pl.Name +
                        " column " + (pl.Questions.IndexOf(PLQ)+1).ToString() +
                        " failed to load. " + PLQ.SRQ.LookupErrorMessage);
                }
            }


            bool bFirstAttribute = true;
            bool bFirstAttributeValue = true;
            bool bFirstAttribute2 = true;
            // Separator placed between values in the generated key expression.
            string strConcat = " & " + StringInQuotes("||") + " & ";
            foreach (PricingLookupQuestion PLQ in pl.Questions)
            {
                string strVarFullName = null;
                ScriptVariable var = null;
                switch (PLQ.QuestionType)
                {
                    // A mull with no current answer contributes an empty string rather than
                    // failing on Nothing.
                    case PricingLookupQuestionTypes.MullValue:
                        strVarFullName = m_TmpStr.FullVariableName;
                        sb.AppendLine(m_sIndent + "If mullProps.mull.CurrentAnswer Is Nothing Then");
                        sb.AppendLine(m_sIndent + INDENT_ONCE +
                            m_TmpStr.FullVariableName + " = string.Empty");
                        sb.AppendLine(m_sIndent + "Else");
                        sb.AppendLine(m_sIndent + INDENT_ONCE +
                            m_TmpStr.FullVariableName +
                            " = mullProps.mull.CurrentAnswer.BackendName");
                        sb.AppendLine(m_sIndent + "End If");
                        m_TmpStr.Used = true;
                        break;
                    case PricingLookupQuestionTypes.Template:
                        // Template columns read the matching property from the class that
                        // SwitchLoops selected for the current loop.
                        switch (PLQ.TemplateType)
                        {
                            case WeltaRia.TemplateTypes.BaseProductType:
                                strVarFullName = VAR_BASEPTYPE;
                                break;
                            case WeltaRia.TemplateTypes.ProductConfiguration:
                                strVarFullName = VAR_PCONF;
                                break;
                            case WeltaRia.TemplateTypes.ProductType:
                                strVarFullName = VAR_PTYPE;
                                break;
                            case WeltaRia.TemplateTypes.Series:
                                strVarFullName = VAR_SERIES;
                                break;
                            case WeltaRia.TemplateTypes.Shape:
                                strVarFullName = VAR_SHAPE;
                                break;
                            case WeltaRia.TemplateTypes.SubUnit:
                                strVarFullName = VAR_SUTYPE;
                                break;
                        }
                        var = m_UnitOrSubunitVariables.FindVariable(strVarFullName);
                        var.Used = true;
                        // CStr makes the value a string so it can be concatenated into the key.
                        strVarFullName = "CStr(" + var.FullVariableName + ")";
                        break;
                    case PricingLookupQuestionTypes.GrilleApp:
                        var = m_GAVariables.FindVariable(VAR_GAI);
                        var.Used = true;
                        strVarFullName = "CStr(" + var.FullVariableName + ")";
                        break;
                    case PricingLookupQuestionTypes.GrillePattern:
                        var = m_UnitOrSubunitVariables.FindVariable(VAR_GPI);
                        var.Used = true;
                        strVarFullName = "CStr(" + var.FullVariableName + ")";
                        break;
                    case PricingLookupQuestionTypes.SimpleRuleQuestion:
                        switch (PLQ.SRQ.Type)
                        {
                            case SimpleRuleQuestionTypes.GrilleApp:
                                var = m_GAVariables.FindVariable(VAR_GAI);
                                var.Used = true;
                                strVarFullName = "CStr(" + var.FullVariableName + ")";
                                break;
                            case SimpleRuleQuestionTypes.GrillePattern:
                                var = m_UnitOrSubunitVariables.FindVariable(VAR_GPI);
                                var.Used = true;
                                strVarFullName = "CStr(" + var.FullVariableName + ")";
                                break;
                            case SimpleRuleQuestionTypes.WindowQuestion:
                            case SimpleRuleQuestionTypes.WrappingQuestion:
                            case SimpleRuleQuestionTypes.GrilleAppQuestion:
                                // Question columns reuse or create a question-list variable and a
                                // question variable. A null result at either step means the lookup
                                // is missing its group or its question, and throws.
                                QuestionListVariable SRQL = FindOrCreateQuestionList(PLQ.SRQ);
                                if (SRQL == null)
                                {
                                    throw new System.ApplicationException("Pricing lookup " + pl.Name +
                                        " does not specify a question group");
                                }
                                QuestionVariable SRQFound = FindOrCreateQuestion(PLQ.SRQ, SRQL);
                                if (SRQFound == null)
                                {
                                    throw new System.ApplicationException("Pricing lookup " + pl.Name +
                                        " does not specify a question within question group " +
                                        SRQL.GroupBackendName);
                                }
                                QuestionValueVariable SRQVar = SRQFound.ValueVariable;
                                SRQVar.Used = true;
                                strVarFullName = SRQVar.FullVariableName;
                                break;
                            case SimpleRuleQuestionTypes.NotSet:
                                throw new System.ApplicationException("Pricing lookup " + pl.Name +
                                    " does not have a question");
                            default:
                                throw new System.NotImplementedException("Pricing lookup " + pl.Name +
                                    " has an unrecognized question type " +
                                    PLQ.SRQ.Type.ToString());
                        }
                        break;
                    case PricingLookupQuestionTypes.PricingLookup:
                        //Don't support a sub-table in a non-dimensional table
                        if (PLQ.SubLookup.LookupType == PricingLookupTypes.Attribute)
                        {
                            throw new System.NotSupportedException(
                                "Non-dimensional pricing lookup table " + pl.Name +
                                " may not use another non-dimensional pricing lookup table " +
                                PLQ.SubLookup.Name);
                        }
                        // The sub-table's code runs first and leaves its result in fVal, which
                        // then becomes this column's value.
                        GeneratePricingActionLookup(sb, PLQ.SubLookup, TargetPriceMod);
                        strVarFullName = VAR_PRICEVAL;
                        break;
                    default:
                        throw new System.NotImplementedException("Pricing lookup " + pl.Name +
                            " has an unrecognized question type " +
                            PLQ.QuestionType.ToString());
                }
                // bFirstAttribute says which key this column belongs to. bFirstAttributeValue and
                // bFirstAttribute2 say whether that key still needs its first assignment rather
                // than a concatenation.
                if (bFirstAttribute)
                {
                    if (bFirstAttributeValue)
                    {
                        sb.AppendLine(m_sIndent + "sAttr1 = " + strVarFullName);
                        bFirstAttributeValue = false;
                    }
                    else
                    {
                        sb.AppendLine(m_sIndent + "sAttr1 = sAttr1" + strConcat +
                            strVarFullName);
                    }
                }
                else
                {
                    if (bFirstAttribute2)
                    {
                        sb.AppendLine(m_sIndent + "sAttr2 = " + strVarFullName);
                        bFirstAttribute2 = false;
                    }
                    else
                    {
                        sb.AppendLine(m_sIndent + "sAttr2 = sAttr2" + strConcat +
                            strVarFullName);
                    }
                }
                // Toggling after each column produces the odd/even split between sAttr1 and
                // sAttr2.
                bFirstAttribute = !bFirstAttribute;
            }
            // A side with no columns still gets a defined empty key. For example, a one-column
            // table sets sAttr2 to empty.
            if (bFirstAttributeValue)
            {
                sb.AppendLine(m_sIndent + "sAttr1 = string.Empty");
            }
            if (bFirstAttribute2)
            {
                sb.AppendLine(m_sIndent + "sAttr2 = string.Empty");
            }

            sb.Append(m_sIndent + "fVal = DataAccess" +
                ".LookupPricingAttr(" + StringInQuotes(pl.Name));
            sb.Append(", " + StringInQuotes("0") + ", sAttr1, sAttr2");
            sb.AppendLine(", m_iPriceBookID)");

            // Marks both keys used so that every sub-function declares them.
            m_Attr1.Used = true;
            m_Attr2.Used = true;
        }

        /// <summary>
        /// True only for the three mull kinds: continuous, unit-to-unit and standard.
        /// </summary>
        private bool IsMullModType(PriceModTypes Type)
        {
            bool bFound = false;
            switch (Type)
            {
                case PriceModTypes.PerContinuousMull:
                case PriceModTypes.PerUnitToUnitMull:
                case PriceModTypes.PerMull:
                    bFound = true;
                    break;
            }
            return bFound;
        }

        /// <summary>
        /// Gives the lower-case label used in error messages. The simple names are lower-cased and
        /// split after the prefix, so PerGlass becomes "perglass" and then "per glass". Multi-word
        /// types use fixed text, and unknown types use their raw enum name.
        /// </summary>
        private string GetPriceModTypeDisplayNameLowerCase(PriceModTypes PMType)
        {
            string strPMType = "";
            switch (PMType)
            {
                case PriceModTypes.PerWrapping:
                case PriceModTypes.PerUnit:
                case PriceModTypes.PerGlass:
                case PriceModTypes.PerSlab:
                case PriceModTypes.PerMull:
                case PriceModTypes.PerStile:
                case PriceModTypes.PerRail:
                    strPMType = PMType.ToString().ToLower().Insert("Per".Length, " ");
                    break;
                case PriceModTypes.PerContinuousMull:
                    strPMType = "per continuous mull";
                    break;
                case PriceModTypes.PerUnitToUnitMull:
                    strPMType = "per unit-to-unit mull";
                    break;
                case PriceModTypes.PerIntermediateRail:
                    strPMType = "per intermediate rail";
                    break;
                case PriceModTypes.PerIntermediateStile:
                    strPMType = "per intermediate stile";
                    break;
                case PriceModTypes.PerWoodPanel:
                    strPMType = "per wood panel";
                    break;
                default:
                    strPMType = PMType.ToString();
                    break;
            }
            return strPMType;
        }

        /// <summary>
        /// Maps a rounding order to the two arguments passed to DimensionalLookup: a boolean and a
        /// RoundFirst member. Any order not listed gets the same pair as WidthTotal.
        /// </summary>
        private string GetRoundFirstParams(PricingDimLookupRoundingOrders LookupMethod)
        {
            string strRoundFirstParams = null;
            switch (LookupMethod)
            {
                case PricingDimLookupRoundingOrders.WidthTotal:
                    strRoundFirstParams = "True, WeltaRia.Data.RoundFirst.Height";
                    break;
                case PricingDimLookupRoundingOrders.HeightBoth:
                    strRoundFirstParams = "False, WeltaRia.Data.RoundFirst.WidthRoundAll";
                    break;
                case PricingDimLookupRoundingOrders.HeightWidthBoth:
                    strRoundFirstParams = "False, WeltaRia.Data.RoundFirst.Height";
                    break;
                case PricingDimLookupRoundingOrders.WidthBoth:
                    strRoundFirstParams = "False, WeltaRia.Data.RoundFirst.HeightRoundAll";
                    break;
                case PricingDimLookupRoundingOrders.WidthHeightBoth:
                    strRoundFirstParams = "False, WeltaRia.Data.RoundFirst.Width";
                    break;
                case PricingDimLookupRoundingOrders.InterpolateWidthAndHeight:
                    strRoundFirstParams = "False, WeltaRia.Data.RoundFirst.InterpolateAll";
                    break;
                default:
                    strRoundFirstParams = "True, WeltaRia.Data.RoundFirst.Height";
                    break;
            }
            return strRoundFirstParams;
        }
        
        /// <summary>
        /// Returns the unit and glass arguments for a target type. For example, PerUnit gives
        /// "winPMC.ContainingUnit, Nothing", a subunit type gives "subPMC.ContainingUnit,
        /// subPMC.ContainingGlass", and wrapping or mull types give "Nothing, Nothing".
        /// </summary>
        private string GetUnitAndGlassParams(PriceModTypes TargetModType)
        {
            string strUnitParams = "Nothing";
            string strGlassParams = "Nothing";
            if (TargetModType == PriceModTypes.PerUnit)
            {
                strUnitParams = VAR_PMC_WIN + ".ContainingUnit";
            }
            else if (IsSubUnitMod(TargetModType))
            {
                strUnitParams = VAR_PMC_SUBUNIT +
                    ".ContainingUnit";
                strGlassParams = VAR_PMC_SUBUNIT +
                    ".ContainingGlass";
            }

            return strUnitParams + ", " + strGlassParams;
        }

        /// <summary>
        /// Emits a call to a measure function (area, united inch or radius united inch) for a
        /// pricing variable. The call passes the target's unit and glass, the dimension set, and
        /// the variable's pre- and post-rounding directions and precisions. The dimension is
        /// checked against the target type and the library's support before anything is written.
        /// </summary>
        private void GeneratePricingActionCalculation(StringBuilder sb, PricingVariable pv,
            PriceMod TargetPriceMod)
        {
            //Make sure that we have a valid dimension choice
            if (pv.Dimension != PricingVariableDimensions.WindowGroup &&
                IsMullModType(TargetPriceMod.Type))
            {
                throw new System.NotSupportedException(pv.Name +
                    " cannot be used to set a per mull price modifier " +
                    TargetPriceMod.Name);
            }
            else if (pv.Dimension == PricingVariableDimensions.SubUnit && !IsSubUnitMod(TargetPriceMod.Type))
            {
                string strType = GetPriceModTypeDisplayNameLowerCase(TargetPriceMod.Type);
                throw new System.NotSupportedException(pv.Name +
                    " cannot be used to set a " + strType +
                    " price modifier " + TargetPriceMod.Name);
            }

            string strCalc = null;
            // Each variable kind allows only certain dimensions. Radius united inch accepts Frame
            // only, and the perimeter kinds always throw.
            switch (pv.Variable)
            {
                case PricingVariableVariables.Area:
                    switch (pv.Dimension)
                    {
                        case PricingVariableDimensions.Frame:
                        case PricingVariableDimensions.Glass:
                        case PricingVariableDimensions.WindowGroup:
                        case PricingVariableDimensions.SubUnit:
                            break;
                        default:
                            throw new NotImplementedException("Area calculations have not been " +
                                "implemented for the dimension type " + pv.Dimension.ToString());
                    }
                    strCalc = "CalculateArea";
                    break;
                case PricingVariableVariables.UnitedInch:
                    switch (pv.Dimension)
                    {
                        case PricingVariableDimensions.Frame:
                        case PricingVariableDimensions.Glass:
                        case PricingVariableDimensions.WindowGroup:
                        case PricingVariableDimensions.SubUnit:
                            break;
                        default:
                            throw new NotImplementedException("United inch calculations have not been " +
                                "implemented for the dimension type " + pv.Dimension.ToString());
                    }
                    strCalc = "CalculateUnitedInch";
                    break;
                case PricingVariableVariables.UnitedInchRadius:
                    switch (pv.Dimension)
                    {
                        case PricingVariableDimensions.Frame:
                            break;
                        default:
                            throw new NotImplementedException("Radius united inch calculations have not been " +
                                "implemented for the dimension type " + pv.Dimension.ToString());
                    }
                    strCalc = "CalculateRadiusUnitedInch";
                    break;
                case PricingVariableVariables.PerimeterLineal:
                    strCalc = "CalculatePerimeterLineal";
                    throw new NotImplementedException("Perimeter lineal calculations are not yet implemented.");
                case PricingVariableVariables.PerimeterRadius:
                    strCalc = "CalculatePerimeterRadius";
                    throw new NotImplementedException("Perimeter radius calculations are not yet implemented.");
                case PricingVariableVariables.NotSet:
                    throw new NotImplementedException(pv.Name +
                        " does not have its variable type set.");
                default:
                    throw new NotImplementedException("Unrecognized pricing variable type " +
                        pv.Variable.ToString());
            }

            // The library support checks run after the variable kind is known, so an unsupported
            // kind is reported before a missing library feature.
            if (pv.Dimension == PricingVariableDimensions.WindowGroup &&
                !SupportsWindowGroupDimensions())
            {
                throw new System.NotSupportedException("Full wrapping / window group dimensions are " +
                    "not supported by your version of the standard PK libraries. Contact FENMERO " +
                    "to get an updated version of the standard PK. (pricing variable " + pv.Name + ")");
            }
            else if (pv.Dimension == PricingVariableDimensions.SubUnit &&
                !SupportsSubUnitDimensions())
            {
                throw new System.NotSupportedException("Subunit dimensions are not supported " +
                    "by your version of the standard PK libraries. Contact FENMERO " +
                    "to get an updated version of the standard PK. (pricing variable " + pv.Name + ")");
            }

            // The arguments, in order, are the unit, the glass, DimensionSets.<dimension>, the
            // pre-rounding direction and precision, and the post-rounding direction and precision.
            sb.Append(m_sIndent + "fVal = " + strCalc + "(" +
                GetUnitAndGlassParams(TargetPriceMod.Type));
            sb.Append(", DimensionSets." + pv.Dimension.ToString() +
                ", RoundingDirections.");
            sb.Append(pv.PreRoundingDirection.ToString() + ", " +
                FloatConstant(pv.PreRoundingPrecision) + ", RoundingDirections.");
            sb.AppendLine(pv.PostRoundingDirection.ToString() + ", " +
                FloatConstant(pv.PostRoundingPrecision) + ")");
        }

        /// <summary>
        /// Convenience overload that copies and targets the Value property. Lookups use it to
        /// compute a range key.
        /// </summary>
        private void GeneratePricingActionPriceMod(StringBuilder sb,
            PriceMod ValuePriceMod, PriceMod TargetPriceMod)
        {
            GeneratePricingActionPriceMod(sb, ValuePriceMod, PriceModProperties.Value,
                TargetPriceMod, PriceModProperties.Value);
        }

        /// <summary>
        /// Emits code that reads another price mod into fVal, picking the container from which the
        /// value mod can be reached inside the target's loop. Wrapping mods come from the common
        /// container. Mull mods can feed only a same-type mull or a wrapping target. Unit and
        /// subunit mods cannot feed mulls. Same-type pairs read the current container. The
        /// remaining cross-level pairs pass a subunit type so the container can resolve the right
        /// child list.
        /// </summary>
        private void GeneratePricingActionPriceMod(StringBuilder sb,
            PriceMod ValuePriceMod, PriceModProperties ValuePriceModProperty, 
            PriceMod TargetPriceMod, PriceModProperties TargetPriceModProperty)
        {
            string strCall = string.Empty;
            // A wrapping source is read from the single common container for any target, and
            // always as its value.
            if (ValuePriceMod.Type == PriceModTypes.PerWrapping)
            {
                sb.AppendLine(m_sIndent + "fVal = m_CommonPriceMods" +
                    ".GetPriceModValue(" + StringInQuotes(ValuePriceMod.Name) + ")");

            }
            else if (IsMullModType(ValuePriceMod.Type))
            {
                //If we are setting a mull price mod, we can only accept 
                //the unit mull From the mull of the same type
                if (TargetPriceMod.Type == ValuePriceMod.Type)
                {
                    sb.AppendLine(m_sIndent + "fVal = mullPMC" +
                        ".GetPriceModValue(" + StringInQuotes(ValuePriceMod.Name) + ")");
                }
                else if (TargetPriceMod.Type == PriceModTypes.PerWrapping)
                {
                    // A wrapping target is not inside a mull loop, so it reads through the mull
                    // container list instead.
                    sb.AppendLine(m_sIndent + "fVal = m_lMullPriceMods" +
                        ".GetPriceModValue(" + StringInQuotes(ValuePriceMod.Name) + ")");
                }
                else
                {
                    throw new System.NotSupportedException("Mull price mod " +
                        ValuePriceMod.Name + " may not be used to set unit/subunit " +
                        "price mod " + TargetPriceMod.Name);
                }
            }
            else if (IsMullModType(TargetPriceMod.Type))
            {
                throw new System.NotSupportedException("Unit/subunit price mod " +
                    ValuePriceMod.Name + " may not be used to set mull " +
                    "price mod " + TargetPriceMod.Name);
            }
            else if (TargetPriceMod.Type == ValuePriceMod.Type)
            {
                //We have a unit or subunit and it is for the same unit type
                string strVar = IsSubUnitMod(ValuePriceMod.Type) ?
                    VAR_PMC_SUBUNIT : VAR_PMC_WIN;
                strCall = m_sIndent + "fVal = " + strVar + ".{0}(" + 
                    StringInQuotes(ValuePriceMod.Name) + ")";
                switch (ValuePriceModProperty)
                {
                    case PriceModProperties.ItemNumber:
                        strCall = string.Format(strCall, "GetPriceModItemNumber");
                        break;
                    case PriceModProperties.Quantity:
                        strCall = string.Format(strCall, "GetPriceModQuantity");
                        break;
                    case PriceModProperties.Value:
                        strCall = string.Format(strCall, "GetPriceModValue");
                        break;
                }
                sb.AppendLine(strCall);
            }
            else
            {
                //figure out which winPMC array to pull from
                string strVarToPull = null;
                string strTypeOfMod = null;
                // For example: a unit target with a glass source gives
                // winPMC.GetPriceModValue("X", SubUnitTypes.Glass). A glass target with a unit
                // source gives winPMC.GetPriceModValue("X"). A glass target with a rail source
                // gives subPMC.GetPriceModValue("X", SubUnitTypes.Rail). A wrapping target with a
                // unit source gives m_lUnitPriceMods.GetPriceModValue("X").
                switch (TargetPriceMod.Type)
                {
                    case PriceModTypes.PerWrapping:
                        if (IsSubUnitMod(ValuePriceMod.Type))
                        {
                            strVarToPull = VAR_PMCLIST_WIN;
                            strTypeOfMod = GetSubUnitTypeString(ValuePriceMod.Type);
                        }
                        else if (ValuePriceMod.Type == PriceModTypes.PerUnit)
                        {
                            strVarToPull = VAR_PMCLIST_WIN;
                        }
                        break;
                    case PriceModTypes.PerUnit:
                        if (IsSubUnitMod(ValuePriceMod.Type))
                        {
                            strVarToPull = VAR_PMC_WIN;
                            strTypeOfMod = GetSubUnitTypeString(ValuePriceMod.Type);
                        }
                        else
                        {
                            throw new System.NotImplementedException("Unrecognized price mod type for mod " +
                                ValuePriceMod.Name);
                        }
                        break;
                    default:
                        //Must be a subunit price mod
                        if (IsSubUnitMod(TargetPriceMod.Type))
                        {
                            if (ValuePriceMod.Type == PriceModTypes.PerUnit)
                            {
                                strVarToPull = VAR_PMC_WIN;
                            }
                            else
                            {
                                strVarToPull = VAR_PMC_SUBUNIT;
                                strTypeOfMod = GetSubUnitTypeString(ValuePriceMod.Type);
                            }
                        }
                        else
                        {
                            throw new System.NotImplementedException("Unrecognized price mod type for mod " +
                                TargetPriceMod.Name);
                        }
                        break;
                }

                strCall = m_sIndent + "fVal = " + strVarToPull + ".{0}(" +
                    StringInQuotes(ValuePriceMod.Name) + "{1})";
                string strExpectedTypeParam = strTypeOfMod != null ?
                    ", " + strTypeOfMod : string.Empty;
                // Item-number reads never pass the subunit type argument. Quantity and value reads
                // pass it when one was chosen.
                switch (ValuePriceModProperty)
                {
                    case PriceModProperties.ItemNumber:
                        strCall = string.Format(strCall, "GetPriceModItemNumber",
                            String.Empty);
                        break;
                    case PriceModProperties.Quantity:
                        strCall = string.Format(strCall, "GetPriceModQuantity",
                            strExpectedTypeParam);
                        break;
                    case PriceModProperties.Value:
                        strCall = string.Format(strCall, "GetPriceModValue",
                            strExpectedTypeParam);
                        break;
                }
                sb.AppendLine(strCall);
            }
        }

        /// <summary>
        /// Number of generated For loops that must be open for a target type: 0 for wrapping and
        /// NotSet, 2 for subunits (the unit loop plus the subunit loop), and 1 otherwise (unit or
        /// mull). The closing code writes one Next per level.
        /// </summary>
        private int LoopDepth(PriceModTypes Type)
        {
            int iLoops = 1;
            if (Type == PriceModTypes.PerWrapping || 
                Type == PriceModTypes.NotSet)
            {
                iLoops = 0;
            }
            else if (IsSubUnitMod(Type))
            {
                iLoops = 2;
            }
            return iLoops;
        }

        /// <summary>
        /// True only for the seven subunit kinds, the same seven that the setup sub and
        /// GetSubUnitTypeString handle.
        /// </summary>
        private bool IsSubUnitMod(PriceModTypes Type)
        {
            bool bFound = false;
            switch (Type)
            {
                case PriceModTypes.PerGlass:
                case PriceModTypes.PerSlab:
                case PriceModTypes.PerIntermediateStile:
                case PriceModTypes.PerIntermediateRail:
                case PriceModTypes.PerStile:
                case PriceModTypes.PerRail:
                case PriceModTypes.PerWoodPanel:
                    bFound = true;
                    break;
            }
            return bFound;
        }

        /// <summary>
        /// VB enum member naming the subunit kind in the generated code. Non-subunit types give
        /// null.
        /// </summary>
        private string GetSubUnitTypeString(PriceModTypes PMType)
        {
            string strSubUnitType = null;
            switch (PMType)
            {
                case PriceModTypes.PerGlass:
                    strSubUnitType = "SubUnitTypes.Glass";
                    break;
                case PriceModTypes.PerSlab:
                    strSubUnitType = "SubUnitTypes.Slab";
                    break;
                case PriceModTypes.PerStile:
                    strSubUnitType = "SubUnitTypes.Stile";
                    break;
                case PriceModTypes.PerIntermediateStile:
                    strSubUnitType = "SubUnitTypes.IntermediateStile";
                    break;
                case PriceModTypes.PerRail:
                    strSubUnitType = "SubUnitTypes.Rail";
                    break;
                case PriceModTypes.PerIntermediateRail:
                    strSubUnitType = "SubUnitTypes.IntermediateRail";
                    break;
                case PriceModTypes.PerWoodPanel:
                    strSubUnitType = "SubUnitTypes.WoodPanel";
                    break;
            }
            return strSubUnitType;
        }

        /// <summary>
        /// Name of the jagged props array for a subunit kind. Non-subunit types give null.
        /// </summary>
        private string GetSubUnitPropsList(PriceModTypes PMType)
        {
            string strSubUnitType = null;
            switch (PMType)
            {
                case PriceModTypes.PerGlass:
                    strSubUnitType = VAR_PROPSLIST_GLASS;
                    break;
                case PriceModTypes.PerSlab:
                    strSubUnitType = VAR_PROPSLIST_SLAB;
                    break;
                case PriceModTypes.PerStile:
                    strSubUnitType = VAR_PROPSLIST_STILE;
                    break;
                case PriceModTypes.PerIntermediateStile:
                    strSubUnitType = VAR_PROPSLIST_INTSTILE;
                    break;
                case PriceModTypes.PerRail:
                    strSubUnitType = VAR_PROPSLIST_RAIL;
                    break;
                case PriceModTypes.PerIntermediateRail:
                    strSubUnitType = VAR_PROPSLIST_INTRAIL;
                    break;
                case PriceModTypes.PerWoodPanel:
                    strSubUnitType = VAR_PROPSLIST_WOODPANEL;
                    break;
             }
            return strSubUnitType;
        }

        /// <summary>
        /// Moves the generated code from the loops of one type to those of the next. It closes and
        /// opens only what differs, then points the shared condition state at the new type.
        /// Examples: NotSet to PerGlass closes nothing and opens unit then glass loops. PerUnit to
        /// PerGlass closes nothing and opens only the glass loop. PerGlass to PerUnit closes one
        /// loop and opens none. PerGlass to PerRail closes one and opens the rail loop. PerGlass to
        /// PerMull closes two and opens the mull loop.
        /// </summary>
        private void SwitchLoops(PriceModTypes prevLoop, PriceModTypes thisLoop,
            StringBuilder sb)
        {
            //Close whatever loops need to be closed
            //We close the previous loop unless the previous loop is
            //a per unit loop and we are switching from stuff below
            //the unit level, or the new one is a per unit loop and we
            //look at any subunits, which means we need to close them all
            int iCloseLoops = LoopDepth(prevLoop);
            // bOpenPerUnitLoop controls whether the loop for thisLoop is opened. bOpenSubUnitLoop
            // adds an enclosing unit loop before it.
            bool bOpenPerUnitLoop = true;
            bool bOpenSubUnitLoop = false;

            bool bThisSubUnitBool = IsSubUnitMod(thisLoop);
            bool bPrevSubUnitBool = IsSubUnitMod(prevLoop);
            bool bThisIsPerUnitLoop = (thisLoop == PriceModTypes.PerUnit);
            bool bPrevIsPerUnitLoop = (prevLoop == PriceModTypes.PerUnit);
            
            if (bPrevIsPerUnitLoop && bThisSubUnitBool)
            {
                //If we are already at the Window level, no subunit
                //loop was opened. We only want one window loop
                iCloseLoops = 0;
            }
            else if (bPrevSubUnitBool && bThisIsPerUnitLoop)
            {
                //We only need to close the intermediate subunit loop
                //and don't need a new window loop
                iCloseLoops = 1;
                bOpenPerUnitLoop = false;
            }
            else if (bPrevSubUnitBool && bThisSubUnitBool)
            {
                //We are looping through two different subunit loops,
                //just need to close the inner loop, the subunit speicfic
                //condition will be met later in GenerateCondition
                iCloseLoops = 1;
            }
            else if (bThisSubUnitBool)
            {
                //We are going into a subunit loop and it will need a
                //window loop wrapping it
                bOpenSubUnitLoop = true;
            }

            for (int i = 0; i < iCloseLoops; i++)
            {
                DecreaseIndent();
                sb.AppendLine(m_sIndent + "Next");
            }
            // Blank line separating loop groups. This is why the rule loop adds one only when the
            // loop does not change.
            sb.AppendLine();
            if (bOpenSubUnitLoop)
            {
                // The unit loop must come first because the subunit loop indexes winPMC and iUnit
                // from it.
                WriteStartLoop(PriceModTypes.PerUnit, sb);
            }
            if (bOpenPerUnitLoop)
            {
                WriteStartLoop(thisLoop, sb);
            }
            // Conditions and attribute lookups after this point read from this class. Unit, mull
            // and wrapping types all map to the window variables.
            m_UnitOrSubunitVariables = GetWindowInfo(thisLoop);

            // Sets the argument text and variable container that custom conditions use for this
            // loop type. Subunit types use the class just chosen above.
            switch (thisLoop)
            {
                case PriceModTypes.PerWrapping:
                    m_sCustomConditionParams = "new CustomPricingConditionParam(" +
                        "m_CommonPriceMods, m_iPriceBookID)";
                    m_CustomConditionContainer = m_WrapVariables;
                    break;
                case PriceModTypes.PerUnit:
                    m_sCustomConditionParams = "new CustomPricingConditionParam(" +
                        "winPMC, m_iPriceBookID)";
                    m_CustomConditionContainer = m_WindowVariables;
                    break;
                case PriceModTypes.PerContinuousMull:
                case PriceModTypes.PerUnitToUnitMull:
                case PriceModTypes.PerMull:
                    m_sCustomConditionParams = "new CustomPricingConditionParam(" +
                        "mullPMC, m_iPriceBookID)";
                    m_CustomConditionContainer = m_MullVariables;
                    break;
                default:
                    if (IsSubUnitMod(thisLoop))
                    {
                        m_sCustomConditionParams = "new CustomPricingConditionParam(" +
                            "subPMC, m_iPriceBookID)";
                        m_CustomConditionContainer = m_UnitOrSubunitVariables;
                    }
                    else
                    {
                        throw new System.NotImplementedException("Price modifier type " + 
                            thisLoop + " is not supported by this version of the script generator.");
                    }
                    break;
            }
        }

        /// <summary>
        /// Subunit types get their own property class, and every other type falls back to the
        /// window class.
        /// </summary>
        private WindowInfo GetWindowInfo(PriceModTypes PMType)
        {
            WindowInfo window = null;
            switch (PMType)
            {
                case PriceModTypes.PerGlass:
                    window = m_GlassVariables;
                    break;
                case PriceModTypes.PerSlab:
                    window = m_SlabVariables;
                    break;
                case PriceModTypes.PerStile:
                    window = m_StileVariables;
                    break;
                case PriceModTypes.PerRail:
                    window = m_RailVariables;
                    break;
                case PriceModTypes.PerIntermediateStile:
                    window = m_IntStileVariables;
                    break;
                case PriceModTypes.PerIntermediateRail:
                    window = m_IntRailVariables;
                    break;
                case PriceModTypes.PerWoodPanel:
                    window = m_WoodPanelVariables;
                    break;
                default:
                    window = m_WindowVariables;
                    break;
            }
            return window;
        }

        /// <summary>
        /// Opens the generated loop for one type and raises the indent. The caller writes the
        /// matching Next through LoopDepth. A wrapping target opens no loop and only points the
        /// property variables at the first window, which matches its depth of 0. Mull loops also
        /// use the first window's properties.
        /// </summary>
        private void WriteStartLoop(PriceModTypes LoopType, StringBuilder sb)
        {
            switch (LoopType)
            {
                case PriceModTypes.PerUnit:
                    sb.AppendLine(m_sIndent + "For iUnit As Integer = 0 To iWindowCount - 1");
                    IncreaseIndent();
                    sb.AppendLine(m_sIndent + "winPMC = " + VAR_PMCLIST_WIN + "(iUnit)");
                    sb.AppendLine(m_sIndent + "winProps = " + VAR_PROPSLIST_WIN + "(iUnit)");
                    sb.AppendLine(m_sIndent + "gaProps = " + VAR_PROPSLIST_GA + "(iUnit)");
                    break;
                case PriceModTypes.PerContinuousMull:
                case PriceModTypes.PerUnitToUnitMull:
                    // Continuous and unit-to-unit mull loops are not written and throw here.
                    throw new NotImplementedException(LoopType + 
                        " type price mods are not yet supported");
                case PriceModTypes.PerMull:
                    sb.AppendLine(m_sIndent + "For iMull As Integer = 0 To iMullCount - 1");
                    IncreaseIndent();
                    sb.AppendLine(m_sIndent + "mullPMC = " + VAR_PMCLIST_MULL + "(iMull)");
                    sb.AppendLine(m_sIndent + "mullProps = " + VAR_PROPSLIST_MULL + "(iMull)");
                    sb.AppendLine(m_sIndent + "winProps = " + VAR_PROPSLIST_WIN + "(0)");
                    sb.AppendLine(m_sIndent + "gaProps = " + VAR_PROPSLIST_GA + "(0)");
                    m_MullVariables.Used = true;
                    break;
                case PriceModTypes.PerWrapping:
                    sb.AppendLine(m_sIndent + "winProps = " + VAR_PROPSLIST_WIN + "(0)");
                    sb.AppendLine(m_sIndent + "gaProps = " + VAR_PROPSLIST_GA + "(0)");
                    break;
                default:
                    if (IsSubUnitMod(LoopType))
                    {
                        string strSubUnit = GetSubUnitTypeString(LoopType);
                        WindowInfo winInfo = GetWindowInfo(LoopType);
                        string strSubPropsList = GetSubUnitPropsList(LoopType);
                        // Uses iUnit and winPMC from the enclosing unit loop, so it must be
                        // written inside one.
                        sb.AppendLine(m_sIndent + "For iSubUnit As Integer = 0 To winPMC" +
                            ".lSubUnits(" + strSubUnit + ").Count - 1");
                        IncreaseIndent();
                        sb.AppendLine(m_sIndent + "Dim subunitProps As " +
                            winInfo.ClassName);
                        sb.AppendLine(m_sIndent + "subPMC = winPMC.lSubUnits(" +
                            strSubUnit + ")(iSubUnit)");
                        sb.AppendLine(m_sIndent + "subunitProps = " +
                            strSubPropsList + "(iUnit)(iSubUnit)");
                        // Marking the class used makes SetupVariablesForPricing build its props
                        // array.
                        winInfo.Used = true;
                    }
                    else
                    {
                        throw new System.NotImplementedException("Price modifier type " +
                            LoopType + " is not supported by this version of the script generator.");
                    }
                    break;
            }
            sb.AppendLine();
        }

        /// <summary>
        /// Writes the main sub's declarations and the per-window setup loop, and returns three
        /// strings for the sub-functions: the call arguments, the matching parameter definitions,
        /// and the local declarations. The first two are built in step with each other and must
        /// stay in the same order. For example, with no wrapping, mull or subunit usage the
        /// arguments are iWindowCount,iMullCount,lWinInfos,lGaInfos.
        /// </summary>
        private void SetupVariablesForPricing(StringBuilder GeneratePriceModsMainFunctionSB, PriceModList lMods,
            out string SubFunctionParameters, out string SubFunctionParameterDefinitions, out string SubFunctionVariableDefinitions)
        {
            StringBuilder sbTmpParams = new StringBuilder();
            StringBuilder sbTmpParamDefinitions = new StringBuilder();
            StringBuilder sbVariableDefinitions = new StringBuilder();
            
            string strVarName, strVarDef;
            List<PriceModTypes> lPMTypes;
            // The variable list covers either every enum value or only the types this book's mods
            // use.
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS)
            {
                lPMTypes = new List<PriceModTypes>();
                foreach (PriceModTypes ptype in Enum.GetValues(typeof(PriceModTypes)))
                {
                    if (!lPMTypes.Contains(ptype))
                    {
                        lPMTypes.Add(ptype);
                    }
                }
            }
            else
            {
                lPMTypes = lMods.GetTypes();
            }

            // Only subunit types get jagged props arrays and subunit loops below.
            List<PriceModTypes> lSubUnitMods = new List<PriceModTypes>(lPMTypes.Count);
            bool bSubUnit = false;
            foreach (PriceModTypes ptype in lPMTypes)
            {
                if (IsSubUnitMod(ptype))
                {
                    bSubUnit = true;
                    lSubUnitMods.Add(ptype);
                }
            }
            
            GeneratePriceModsMainFunctionSB.AppendLine();
            // Locals repeated in every sub-function. The scratch variables are added only when the
            // rule code marked them used.
            sbVariableDefinitions.AppendLine(m_sIndent + "Dim tmpCondition As Boolean");
            sbVariableDefinitions.AppendLine(m_sIndent + "Dim fVal As Single");
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || m_TmpStr.Used)
            {
                sbVariableDefinitions.AppendLine(m_sIndent + m_TmpStr.GetDeclaration());
            }
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || m_TmpDim.Used)
            {
                sbVariableDefinitions.AppendLine(m_sIndent + m_TmpDim.GetDeclaration());
            }
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || m_Attr1.Used)
            {
                sbVariableDefinitions.AppendLine(m_sIndent + m_Attr1.GetDeclaration());
            }
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || m_Attr2.Used)
            {
                sbVariableDefinitions.AppendLine(m_sIndent + m_Attr2.GetDeclaration());
            }

            //set up the iWindowCount
            strVarName = VAR_COUNT_WIN;
            strVarDef = strVarName + " As Integer";
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim " + strVarDef +
                " = m_Common.Windows.Count");
            sbTmpParams.Append(strVarName);
            sbTmpParamDefinitions.Append(strVarDef);
            
            //set up the iMullCount
            strVarName = VAR_COUNT_MULL;
            strVarDef = strVarName + " As Integer";
            // The mull count is always declared and passed, even for books without mull rules.
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim " + strVarDef +
                " = " + VAR_PMCLIST_MULL + ".Count");
            sbTmpParams.Append("," + strVarName);
            sbTmpParamDefinitions.Append("," + strVarDef);
            
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim window As AWindow");

            // winPMC is local in both routines. The main sub needs it to reach subunits, and each
            // sub-function reassigns it in its loops.
            sbVariableDefinitions.AppendLine(m_sIndent + "Dim winPMC As PriceModContainer");
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent +
                "Dim winPMC As PriceModContainer");
            sbVariableDefinitions.AppendLine(m_sIndent +
                "Dim mullPMC As PriceModContainer");
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || bSubUnit)
            {
                sbVariableDefinitions.AppendLine(m_sIndent +
                    "Dim subPMC As PriceModContainer");
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent +
                    "Dim subPMC As PriceModContainer");
            }

            // The wrapping object and its properties are built from the first window's parent
            // wrapping and passed on.
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || m_WrapVariables.Used)
            {
                //set up wrapping class info
                strVarName = VAR_WRAP;
                strVarDef = strVarName + " As MIREVELWrapping";
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim " + strVarDef +
                    " = m_Common.Windows(0).ParentWrapping");
                sbTmpParams.Append("," + strVarName);
                sbTmpParamDefinitions.Append("," + strVarDef);

                strVarName = VAR_PROPS_WRAP;
                strVarDef = strVarName + " As " + m_WrapVariables.ClassName;
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim " + strVarDef +
                    " = New " + m_WrapVariables.ClassName + "(wrap)");
                sbTmpParams.Append("," + strVarName);
                sbTmpParamDefinitions.Append("," + strVarDef);
            }

            // Mull properties are built once per mull in the main sub and passed as an array, so
            // each sub-function only indexes them.
            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || m_MullVariables.Used)
            {
                sbVariableDefinitions.AppendLine(m_sIndent + "Dim mullProps As " + m_MullVariables.ClassName);
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim lMullInfos(iMullCount - 1)" +
                    " As " + m_MullVariables.ClassName);
                sbTmpParams.Append(",lMullInfos");
                sbTmpParamDefinitions.Append(",lMullInfos As " + m_MullVariables.ClassName + "()");
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "For iMull As Integer = 0" +
                    " To iMullCount - 1");
                IncreaseIndent();
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "lMullInfos(iMull)" +
                    " = New " + m_MullVariables.ClassName + "(" + VAR_PMCLIST_MULL +
                    "(iMull).ContainingMull)");
                DecreaseIndent();
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Next iMull");
            }

            // Window and GA property arrays are always built and passed. This matches their
            // variable classes being kept whenever the book has rules.
            sbVariableDefinitions.AppendLine(m_sIndent + "Dim winProps As " + m_WindowVariables.ClassName);
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim lWinInfos(iWindowCount - 1) As " +
                m_WindowVariables.ClassName);
            sbTmpParams.Append(",lWinInfos");
            sbTmpParamDefinitions.Append(",lWinInfos As " + m_WindowVariables.ClassName + "()");
            
            sbVariableDefinitions.AppendLine(m_sIndent + "Dim gaProps As " + m_GAVariables.ClassName);
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim lGaInfos(iWindowCount - 1) As " +
                m_GAVariables.ClassName);
            sbTmpParams.Append(",lGaInfos");
            sbTmpParamDefinitions.Append(",lGaInfos As " + m_GAVariables.ClassName + "()");

            // Each used subunit kind gets a jagged array parameter, indexed by unit and then by
            // subunit.
            foreach (PriceModTypes ptype in lSubUnitMods)
            {
                WindowInfo winInfo = GetWindowInfo(ptype);
                if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || winInfo.Used)
                {
                    string strSubPropsList = GetSubUnitPropsList(ptype);
                    GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim " +
                        strSubPropsList + "(iWindowCount - 1)()" + " As " + winInfo.ClassName);
                    sbTmpParams.Append("," + strSubPropsList);
                    sbTmpParamDefinitions.Append("," + strSubPropsList + " As " + winInfo.ClassName + "()()");
                }
            }

            // One pass over the windows fills every per-window array before any sub-function runs.
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "For iUnit As Integer = 0" +
                " To iWindowCount - 1");
            IncreaseIndent();

            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "window = m_Common.Windows(iUnit)");
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "lWinInfos(iUnit)" +
                " = New " + m_WindowVariables.ClassName + "(window)");
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "lGaInfos(iUnit)" +
                " = New " + m_GAVariables.ClassName + "(window.GrilleApp)");

            if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || bSubUnit)
            {
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "winPMC = " +
                    VAR_PMCLIST_WIN + "(iUnit)");
                // Each subunit kind resets iSubUnitCount, sizes that unit's inner array to the
                // count, and fills it from the matching child containers.
                GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Dim iSubUnitCount As Integer");
                foreach (PriceModTypes ptype in lSubUnitMods)
                {
                    WindowInfo winInfo = GetWindowInfo(ptype);
                    string strSubPropsList = GetSubUnitPropsList(ptype);
                    string strSubUnit = GetSubUnitTypeString(ptype);
                    GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent +
                        "iSubUnitCount = winPMC.lSubUnits(" + strSubUnit + ").Count");
                    if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || winInfo.Used)
                    {
                        GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent +
                            strSubPropsList + "(iUnit) = New " +
                            winInfo.ClassName + "(iSubUnitCount - 1) {}");
                    }
                    GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent +
                        "For iSubUnit As Integer = 0 To iSubUnitCount - 1");
                    GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent +
                        "    subPMC = winPMC.lSubUnits(" +
                        strSubUnit + ")(iSubUnit)");
                    if (USE_ALL_VARIABLES_IN_GENERATEPRICEMODS || winInfo.Used)
                    {
                        GeneratePriceModsMainFunctionSB.Append(m_sIndent +
                            INDENT_ONCE + strSubPropsList + "(iUnit)(iSubUnit) = New ");
                        GeneratePriceModsMainFunctionSB.AppendLine(winInfo.ClassName +
                            "(subPMC.ContainingUnit)");
                    }
                    GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent +
                        "Next iSubUnit");
                }
            }

            DecreaseIndent();
            GeneratePriceModsMainFunctionSB.AppendLine(m_sIndent + "Next iUnit");
            GeneratePriceModsMainFunctionSB.AppendLine();
            
            // The three outputs are complete only after this method returns. Their order matches
            // the lines appended to the main sub.
            SubFunctionParameters = sbTmpParams.ToString();
            SubFunctionParameterDefinitions = sbTmpParamDefinitions.ToString();
            SubFunctionVariableDefinitions = sbVariableDefinitions.ToString();
        }

        /// <summary>
        /// Builds the constructor text for one mod: name, temporary flag, id, minimum, maximum, and
        /// the default quantity only when it is above -1. The double extremes are written as the
        /// Single bounds, since the double values lie outside the Single range.
        /// </summary>
        public string GetNewScriptMod(PriceMod pm)
        {
            string strOut = "New ScriptPriceMod(" +
                StringInQuotes(pm.Name);
            strOut += ", " + pm.Temporary.ToString();
            strOut += ", " + pm.ID.ToString();
            if (pm.MinValue == double.MinValue)
            {
                strOut += ", Single.MinValue";
            }
            else
            {
                strOut += ", " + FloatConstant(pm.MinValue);
            }
            if (pm.MaxValue == double.MaxValue)
            {
                strOut += ", Single.MaxValue";
            }
            else
            {
                strOut += ", " + FloatConstant(pm.MaxValue);
            }
            if (pm.DefaultQuantity > -1)
            {
                strOut += ", " + FloatConstant(pm.DefaultQuantity);
            }
            return strOut + ")";
        }
        #region PK Version Checking

        /// <summary>
        /// Checks whether the stored library script has CustomCondition support and caches the
        /// answer in a tri-state field. The query runs only while the cache is 0. A returned row
        /// means supported (1), and no row means unsupported (2). If opening the connection throws,
        /// the cache stays 0 and the next call tries again.
        /// </summary>
        protected override bool SupportsCustomFunctions()
        {
            if (m_iSupportsCustomFunctions == 0)
            {
                System.Data.SqlClient.SqlConnection cn = new 
                    System.Data.SqlClient.SqlConnection(m_sPPlusConn);
                cn.Open();
                try
                {
                    System.Data.SqlClient.SqlCommand cmd = new 
                        System.Data.SqlClient.SqlCommand("select 1 " +
                        "from PKLibrary where id = 35 and script like " +
                        "'% CustomCondition(ByVal %'", cn);
                    // ExecuteScalar gives null when no row matches, so the library text lacks the
                    // pattern.
                    object oResult = cmd.ExecuteScalar();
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
                    cn.Close();
                }
            }
            return (m_iSupportsCustomFunctions == 1);
        }

        /// <summary>
        /// Same probe pattern as above, looking for the window group dimension set in the library
        /// script. It is virtual, so a subclass can answer without the database.
        /// </summary>
        protected virtual bool SupportsWindowGroupDimensions()
        {
            if (m_iSupportsWindowGroupDimensions == 0)
            {
                System.Data.SqlClient.SqlConnection cn = new
                    System.Data.SqlClient.SqlConnection(m_sPPlusConn);
                cn.Open();
                try
                {
                    System.Data.SqlClient.SqlCommand cmd = new
                        System.Data.SqlClient.SqlCommand("select 1 " +
                        "from PKLibrary where id = 35 and script like " +
                        "'%DimensionSets.WindowGroup%'", cn);
                    object oResult = cmd.ExecuteScalar();
                    if (oResult == null || oResult == DBNull.Value)
                    {
                        m_iSupportsWindowGroupDimensions = 2;
                    }
                    else
                    {
                        m_iSupportsWindowGroupDimensions = 1;
                    }
                }
                finally
                {
                    cn.Close();
                }
            }
            return (m_iSupportsWindowGroupDimensions == 1);
        }

        /// <summary>
        /// Same probe again for the subunit dimension set. The first call's result is reused by
        /// every later check in this generator.
        /// </summary>
        protected virtual bool SupportsSubUnitDimensions()
        {
            if (m_iSupportsSubUnitDimensions == 0)
            {
                System.Data.SqlClient.SqlConnection cn = new
                    System.Data.SqlClient.SqlConnection(m_sPPlusConn);
                cn.Open();
                try
                {
                    System.Data.SqlClient.SqlCommand cmd = new
                        System.Data.SqlClient.SqlCommand("select 1 " +
                        "from PKLibrary where id = 35 and script like " +
                        "'%DimensionSets.SubUnit%'", cn);
                    object oResult = cmd.ExecuteScalar();
                    if (oResult == null || oResult == DBNull.Value)
                    {
                        m_iSupportsSubUnitDimensions = 2;
                    }
                    else
                    {
                        m_iSupportsSubUnitDimensions = 1;
                    }
                }
                finally
                {
                    cn.Close();
                }
            }
            return (m_iSupportsSubUnitDimensions == 1);
        }

        #endregion
    }
}
