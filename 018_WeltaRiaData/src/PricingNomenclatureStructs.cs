using System;
using System.Collections.Generic;
using System.Linq;
using WeltaRia.WebCommon;
using System.Data;

namespace WeltaRia.Data
{
    /// <summary>
    /// This is basically a DTO for our WindowSet pricing nomenclature data.
    /// </summary>
    public class NomenclatureVersion  //SVN - YES! COPY AND PASTE THIS - WE'RE DOING THIS THE RIGHT WAY THIS TIME!
    {
        #region properties

        public int NomenclatureID
        {
            get;
            set;
        }

        public int WindowSetID
        {
            get;
            set;
        }

        public string WindowSetDisplayName
        {
            get;
            set;
        }

        public string VersionBackendName
        {
            get;
            set;
        }

        public string VersionDisplayName
        {
            get;
            set;
        }

        public NomenclatureRoles Role
        {
            get;
            set;
        }

        public int RootNodeID
        {
            get;
            set;
        }

        public DateTime EffectiveFrom
        {
            get;
            set;
        }

        public string NomenclatureBackendName
        {
            get;
            set;
        }

        #endregion properties

        #region constructors
     
        public NomenclatureVersion()
        {
           
        }
        #endregion constructors

    }

    public class NomenclatureVersionList : List<NomenclatureVersion>
    {
        public NomenclatureVersionList()
            : base()
        {

        }

        public NomenclatureVersionList(int capacity)
            : base(capacity)
        {

        }

        public NomenclatureVersionList(IEnumerable<NomenclatureVersion> collection)
            : base(collection)
        {
        }
    }

    /// <summary>
    /// This is basically a DTO for our displaying of product search Nomenclature query results.
    /// </summary>
    public class NomenclatureSearchResult   //SVN - YES! COPY AND PASTE THIS - WE'RE DOING THIS THE RIGHT WAY THIS TIME!
    {
        #region properties

        public int WindowSetID
        {
            get;
            set;
        }

        public int BrandID
        {
            get;
            set;
        }

        public double Price
        {
            get;
            set;
        }

        public string WindowSetName
        {
            get;
            set;
        }

        public string Description
        {
            get;
            set;
        }

        #endregion properties

       

    }

    public class NomenclatureSearchResultList : List<NomenclatureSearchResult>
    {
        public NomenclatureSearchResultList()
            : base()
        {

        }

        public NomenclatureSearchResultList(int capacity)
            : base(capacity)
        {

        }

        public NomenclatureSearchResultList(IEnumerable<NomenclatureSearchResult> collection)
            : base(collection)
        {
        }
    }

    /// <summary>
    /// This is basically a DTO for our WindowSet pricing nomenclature data.
    /// </summary>
    public class NomenclatureMappingRule   //SVN - YES! COPY AND PASTE THIS - WE'RE DOING THIS THE RIGHT WAY THIS TIME!
    {
        #region properties

        public int ID { get; set; }
        public QAPair NomenclatureAnswer { get; set; }
        public List<int> WindowSetIDs { get; set; }
        public List<int> SeriesIDs { get; set; }
        public QAPairList WindowAnswers { get; set; }
        public QAPairList WrappingAnswers { get; set;}
        public QAPairList LayoutAnswers { get; set; }
        public int GrillePatternAnswer { get; set; }
        public int GrilleAppAnswer { get; set; }

        #endregion properties

        #region constructors

        /// <summary>
        /// -1 marks "no grille answer mapped", since the Has* checks test for values of 0 or more.
        /// </summary>
        public NomenclatureMappingRule()
        {
            GrillePatternAnswer = -1;
            GrilleAppAnswer = -1;
        }

        #endregion constructors

        #region methods

        /// <summary>
        /// Test whether the rule has any actual mapped answers.
        /// If not, it simply implies the top-level nomenclature answer.
        /// </summary>
        public bool HasAnyMappedAnswers()
        {
            // A rule with none of these set only implies its top-level nomenclature answer.
            if (WindowAnswers != null && WindowAnswers.Count > 0)
                return true;
            if (WrappingAnswers != null && WrappingAnswers.Count > 0)
                return true;
            if (LayoutAnswers != null && LayoutAnswers.Count > 0)
                return true;
            if (GrillePatternAnswer >= 0)
                return true;
            if (GrilleAppAnswer >= 0)
                return true;

            return false;
        }

        public bool HasMappedAnswers(QAPairQuestionLevel questionLevel)
        {
            switch (questionLevel)
            {
                case QAPairQuestionLevel.Window:
                    return WindowAnswers != null && WindowAnswers.Count > 0;
                case QAPairQuestionLevel.Wrapping:
                    return WrappingAnswers != null && WrappingAnswers.Count > 0;
                case QAPairQuestionLevel.Layout:
                    return LayoutAnswers != null && LayoutAnswers.Count > 0;
                case QAPairQuestionLevel.GrillePattern:
                    return GrillePatternAnswer >= 0;
                case QAPairQuestionLevel.GrilleApp:
                    return GrilleAppAnswer >= 0;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Test whether the rule maps to exactly one window-level question answer.
        /// </summary>
        public bool MapsToSingleWindowQuestionAnswer()
        {
            // True only when there is exactly one window answer and every other level is empty.
            if (WindowAnswers == null || WindowAnswers.Count != 1)
                return false;

            foreach (QAPairQuestionLevel level in Enum.GetValues(typeof(QAPairQuestionLevel)))
            {
                // None is skipped so that the default branch of HasMappedAnswers never decides the
                // result.
                if (level == QAPairQuestionLevel.None || level == QAPairQuestionLevel.Window)
                    continue;

                if (HasMappedAnswers(level))
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Another validation test to check whether the entire rule is accessible by the product.
        /// 
        /// We make the assumption that there will be NO XOR logic with regards to window-level questions.
        /// This way we don't have to split it up.
        /// 
        /// </summary>
        public bool ExistsOnUnit(AWindowset windowset, ref WindowList windowsAndSubunits)
        {
            // windowsAndSubunits is a little caching mechanism for multiple nomenclature rules,
            // where we can precache the Unit Windows/Subunits for later rules.

            if (HasMappedAnswers(QAPairQuestionLevel.Window))
            {
                // On first use this fills the caller's list with windows plus sub-units, reused by
                // later rules through ref. It is only filled when a rule has window answers.
                if (windowsAndSubunits == null)
                {
                    windowsAndSubunits = new WindowList(windowset.Windows);
                    // The loop reads Count afresh on each pass, so sub-units of appended sub-units
                    // are also walked, flattening the whole tree.
                    for (int i = 0; i < windowsAndSubunits.Count; i++)
                        windowsAndSubunits.AddRange(windowsAndSubunits[i].SubUnits);
                }

                // Each window answer only needs to be available on some window or sub-unit, not on
                // the same one.
                foreach (QAPair qaPair in WindowAnswers)
                {
                    bool hasMatch = false;

                    foreach (AWindow window in windowsAndSubunits)
                    {
                        if (qaPair.IsAvailableInList(window.QuestionGroups))
                        {
                            hasMatch = true;
                            break;
                        }
                    }

                    if (!hasMatch)
                        return false; // if no match for this specific answer - then this rule doesn't work - so exit here!
                }
            }

            if (HasMappedAnswers(QAPairQuestionLevel.Wrapping))
            {
                foreach (QAPair qaPair in WrappingAnswers)
                {
                    bool hasMatch = false;

                    foreach (MIREVELWrapping wrapping in windowset.ParentWrapping)
                    {
                        if (qaPair.IsAvailableInList(wrapping.QuestionGroups))
                        {
                            hasMatch = true;
                            break;
                        }
                    }

                    if (!hasMatch)
                        return false; // if no match for this specific answer - then this rule doesn't work - so exit here!
                }
            }

            if (HasMappedAnswers(QAPairQuestionLevel.GrillePattern))
            {
                bool foundGrillePattern = false;

                // Checks only top-level windows for availability, not sub-units.
                foreach (AWindow window in windowset.Windows)
                {
                    if (window.AllGrillePatterns.FindByGPI(this.GrillePatternAnswer) != null)
                    {
                        foundGrillePattern = true;
                    }
                }

                if (!foundGrillePattern)
                    return false;
            }

            if (HasMappedAnswers(QAPairQuestionLevel.GrilleApp))
            {
                bool foundGrilleApp = false;

                foreach (AWindow window in windowset.Windows)
                {
                    if (window.AllGrilleApps.FindByGAI(this.GrilleAppAnswer) != null)
                    {
                        foundGrilleApp = true;
                    }
                }

                if (!foundGrilleApp)
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Another validation test to check whether the windowset qualifies according to the layout questions
        /// </summary>
        public bool MatchesLayoutQuestions(AWindowset windowSet)
        {
            if (HasMappedAnswers(QAPairQuestionLevel.Layout))
            {
                foreach (QAPair qaPair in LayoutAnswers)
                {
                    // Layout answers must be selected, not just available, which is stricter than
                    // the window and wrapping checks.
                    if (!qaPair.IsSelectedInList(windowSet.LayoutQuestions))
                        return false;
                }
            }

            return true;
        }


        /// <summary>
        /// Another validation test to check whether the windowset qualifies according to the grille pattern
        /// </summary>
        public bool MatchesGrillePattern(AWindowset windowSet)
        {
            if (HasMappedAnswers(QAPairQuestionLevel.GrillePattern))
            {
                // One window with the pattern is enough for the set to match.
                foreach (AWindow window in windowSet.Windows)
                {
                    if (window.Grillepattern != null && window.Grillepattern.GPI == GrillePatternAnswer)
                        return true;
                }

                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Another validation test to check whether the windowset qualifies according to the grille app
        /// </summary>
        public bool MatchesGrilleApp(AWindowset windowSet)
        {
            if (HasMappedAnswers(QAPairQuestionLevel.GrilleApp))
            {
                foreach (AWindow window in windowSet.Windows)
                {
                    if (window.Grilleapp != null && window.Grilleapp.GAI == GrilleAppAnswer)
                        return true;
                }

                return false;
            }
            else
            {
                return true;
            }
        }

        #endregion methods
    }

    // Our nomenclature rules are organized in the db as a heirarchical tree with Answer-level nodes and Rule(Intersection)-level nodes.

    // For most of the data manipulation on our rules, it is much easier to work with a flattened data structure reflecting those groupings,
    // where each rule is individually contained.
    // We then call that the process of pulling apart the tree the "disambiguation" process.

    // For most processing and data alteration (particularly where it needs to interact with other modules, like QA pairs),
    // we must then put the data back in its proper form and have it "ambiguated" back into the tree.

    public class NomenclatureMappingRuleList : List<NomenclatureMappingRule>  //SVN - YES! COPY AND PASTE THIS - WE'RE DOING THIS THE RIGHT WAY THIS TIME!
    {
        #region constructors

        public NomenclatureMappingRuleList()
            : base()
        {

        }

        public NomenclatureMappingRuleList(int capacity)
            : base(capacity)
        {

        }

        public NomenclatureMappingRuleList(IEnumerable<NomenclatureMappingRule> collection)
            : base(collection)
        {
        }
        #endregion constructors

        #region methods

        public NomenclatureMappingRule FindByRuleID(int id)
        {
            foreach (NomenclatureMappingRule rule in this)
            {
                if (rule.ID == id)
                    return rule;
            }

            return null;
        }

        /// <summary>
        /// Isolate the list to the rules that are applicable for a given series and option set ID.
        /// </summary>
        public NomenclatureMappingRuleList GetRulesForWindowSet(int windowSetID, int seriesID)
        {
            NomenclatureMappingRuleList newList = new NomenclatureMappingRuleList();

            foreach (NomenclatureMappingRule rule in this)
            {
                // A null ID list means the rule applies to every window set or series; an empty
                // list matches none.
                if (rule.WindowSetIDs == null || rule.WindowSetIDs.Contains(windowSetID))
                {
                    if (rule.SeriesIDs == null || rule.SeriesIDs.Contains(seriesID))
                    {
                        newList.Add(rule);
                    }
                }
            }

            return newList;
        }

        /// <summary>
        /// Isolate the list to the rules that are applicable, but only account for at that have at least one mapped answer under
        /// the nomenclature answer, and return the remaining implied nomenclature answers.
        /// </summary>
        public NomenclatureMappingRuleList GetRulesForWSMinusImpliedMappings(int windowSetID, int seriesID, out QAPairList impliedMappings)
        {
            impliedMappings = new QAPairList();

            NomenclatureMappingRuleList newList = new NomenclatureMappingRuleList();

            foreach (NomenclatureMappingRule rule in this)
            {
                if (rule.WindowSetIDs == null || rule.WindowSetIDs.Contains(windowSetID))
                {
                    if (rule.SeriesIDs == null || rule.SeriesIDs.Contains(seriesID))
                    {
                        if (!rule.HasAnyMappedAnswers())
                        {
                            // Rules with no mapped answers become implied answers and are not kept
                            // as rules.
                            impliedMappings.Add(rule.NomenclatureAnswer);
                        }
                        else
                        {
                            newList.Add(rule);
                        }
                    }
                }
            }

            // Hack to remove any duplicate top-level nomenclature mappings -
            // It is possible that a nomenclature answer will have multiple mappings
            // (with one having no mapped answers).
            // This may be a data-error, but we still want to protect against it.
            foreach (QAPair answer in impliedMappings)
            {
                // Removing these answers also drops any mapped rules for the same nomenclature
                // answer, so an implied mapping takes precedence over a mapped one.
                newList.RemoveNomenclatureAnswer(answer);
            }

            return newList;
        }

        public void RemoveNomenclatureAnswer(QAPair nomenclatureAnswer)
        {
            // Iterates backward so that RemoveAt does not skip the next element.
            for (int i = this.Count - 1; i >= 0; i--)
            {
                if (this[i].NomenclatureAnswer.Equals(nomenclatureAnswer))
                    this.RemoveAt(i);
            }
        }

        public NomenclatureApplicationSettings BuildNomenclatureApplicationSettings(AWindowset windowSet)
        {
            NomenclatureApplicationSettings settings = new NomenclatureApplicationSettings(windowSet);

            settings.MappedAnswers = new QAPairList();
            settings.MappedQuestionIDs = new HashSet<Guid>();

            settings.MaxMappedGroupOrders = new Dictionary<QAPairQuestionLevel, int>(2);
            // int.MinValue seeds the running maximum so that any real order replaces it.
            settings.MaxMappedGroupOrders.Add(QAPairQuestionLevel.Window, int.MinValue);
            settings.MaxMappedGroupOrders.Add(QAPairQuestionLevel.Wrapping, int.MinValue);

            settings.MaxMappedQuestionOrders = new Dictionary<QAPairQuestionLevel, int>(2);
            settings.MaxMappedQuestionOrders.Add(QAPairQuestionLevel.Window, int.MinValue);
            settings.MaxMappedQuestionOrders.Add(QAPairQuestionLevel.Wrapping, int.MinValue);

            foreach (NomenclatureMappingRule rule in this)
            {
                if (rule.HasMappedAnswers(QAPairQuestionLevel.Window))
                {
                    // Window is only raised from None; it never downgrades a Wrapping level set by
                    // an earlier rule.
                    if (settings.MaxMappedQuestionLevel == QAPairQuestionLevel.None)
                        settings.MaxMappedQuestionLevel = QAPairQuestionLevel.Window;

                    settings.ProcessMappedAnswers(rule.WindowAnswers, QAPairQuestionLevel.Window);
                }

                if (rule.HasMappedAnswers(QAPairQuestionLevel.GrillePattern))
                {
                    settings.ProcessMappedGrillePattern(rule.GrillePatternAnswer);
                }

                if (rule.HasMappedAnswers(QAPairQuestionLevel.GrilleApp))
                {
                    settings.ProcessMappedGrilleApp(rule.GrilleAppAnswer);
                }

                if (rule.HasMappedAnswers(QAPairQuestionLevel.Wrapping))
                {
                    // Wrapping is set without condition, so it stays the highest level once any
                    // rule has wrapping answers.
                    settings.MaxMappedQuestionLevel = QAPairQuestionLevel.Wrapping;
                    settings.ProcessMappedAnswers(rule.WrappingAnswers, QAPairQuestionLevel.Wrapping);
                }
            }

            return settings;
        }
        #endregion methods

    }
}
