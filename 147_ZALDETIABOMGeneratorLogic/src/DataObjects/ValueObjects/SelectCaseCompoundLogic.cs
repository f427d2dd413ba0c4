using ZALDETIA.BOMGenerator.Logic.DataObjects.LogicObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class SelectCaseCompoundLogic : ICompoundValueRule
    {
        private string sID;
        private string sName;
        private bool bStandard;
        private AssignmentLevels oAssignmentLevel;
        private string sConjunctionLogic;
        private IValueRule oSelectValueRule;
        private CaseElementList oCaseElements;
        private IValueRule oFinalValueRule;

        public SelectCaseCompoundLogic()
            : base()
        {
            ID = "";
            Name = "";
            Standard = false;
            ConjunctionLogic = "";
            oCaseElements = new CaseElementList();
        }

        /// <summary>
        /// This copy shares the same rule objects and the same CaseElementList instance as the
        /// source. Adding a case to one list shows up in the other. AssignmentLevel is not copied
        /// and keeps its default.
        /// </summary>
        public SelectCaseCompoundLogic(SelectCaseCompoundLogic SourceSelectCaseCompoundLogic)
        {
            ID = SourceSelectCaseCompoundLogic.ID;
            Name = SourceSelectCaseCompoundLogic.Name;
            Standard = SourceSelectCaseCompoundLogic.Standard;
            ConjunctionLogic = SourceSelectCaseCompoundLogic.ConjunctionLogic;
            SelectValueRule = SourceSelectCaseCompoundLogic.SelectValueRule;
            CaseElements = SourceSelectCaseCompoundLogic.CaseElements;
            FinalValueRule = SourceSelectCaseCompoundLogic.FinalValueRule;
        }

        public IValueRule SelectValueRule
        {
            get { return oSelectValueRule; }
            set { oSelectValueRule = value; }
        }

        public IValueRule FinalValueRule
        {
            get { return oFinalValueRule; }
            set { oFinalValueRule = value; }
        }

        public CaseElementList CaseElements
        {
            get { return oCaseElements; }
            set { oCaseElements = value; }
        }

        /// <summary>
        /// Builds "CC|S:..|C:opt:val|...|F:..". For select ID "12", one case with non-standard
        /// value "A" and value rule ID "7", and final ID "9", the result is
        /// "CC|S:12|C:[STDVAL]A:7|F:9". With no select rule, no cases and final "9", it gives
        /// "CC||F:9".
        /// </summary>
        public string GenerateConjunctionString()
        {
            string sRetStr = "";

            // Add the prefix for the string
            sRetStr += "CC|";

            if (oSelectValueRule != null)
            {
                // Always start with "S:" to identify the 
                // following ValueRule as the Select rule.
                sRetStr += "S:";

                // A non-standard value rule has no shared ID to refer to, so its literal value is
                // written after [STDVAL]. The cast relies on RuleType StandardRule belonging to
                // StandardValueRule.
                if (!oSelectValueRule.Standard && oSelectValueRule.RuleType == ValueRuleTypes.StandardRule)
                {
                    sRetStr += "[STDVAL]" + ((StandardValueRule)oSelectValueRule).Value;
                }
                else
                {
                    sRetStr += oSelectValueRule.ID;
                }
            }

            foreach (CaseElement oCaseElement in oCaseElements)
            {
                // We need to add the pipe character again, this
                // time after we have added the name for the
                // first CaseElement ValueRule.
                sRetStr += "|";

                // Always start each CaseElement with "C:" to identify the 
                // following ValueRules as a CaseElement.
                sRetStr += "C:";

                // A null option rule still leaves "C::" so the option and value positions stay
                // fixed.
                if (oCaseElement.CaseOptionValueRule != null)
                {
                    if (!oCaseElement.CaseOptionValueRule.Standard && oCaseElement.CaseOptionValueRule.RuleType == ValueRuleTypes.StandardRule)
                    {
                        sRetStr += "[STDVAL]" + ((StandardValueRule)oCaseElement.CaseOptionValueRule).Value;
                    }
                    else
                    {
                        sRetStr += oCaseElement.CaseOptionValueRule.ID;
                    }
                }
                // We have to add the ":" characters to identify the
                // next ValueRule after it is declared as a CaseOptionValueRule.
                sRetStr += ":";

                if (oCaseElement.CaseValueValueRule != null)
                {
                    if (!oCaseElement.CaseValueValueRule.Standard && oCaseElement.CaseValueValueRule.RuleType == ValueRuleTypes.StandardRule)
                    {
                        sRetStr += "[STDVAL]" + ((StandardValueRule)oCaseElement.CaseValueValueRule).Value;
                    }
                    else
                    {
                        sRetStr += oCaseElement.CaseValueValueRule.ID;
                    }
                }
            }

            // We need to add the pipe character again, this
            // time after we have added the name for the
            // last CaseElement ValueRule.
            sRetStr += "|";

            if (oFinalValueRule != null)
            {
                // Always start with "F:" to identify the 
                // following ValueRule as the Final rule.
                sRetStr += "F:";

                if (!oFinalValueRule.Standard && oFinalValueRule.RuleType == ValueRuleTypes.StandardRule)
                {
                    sRetStr += "[STDVAL]" + ((StandardValueRule)oFinalValueRule).Value;
                }
                else
                {
                    sRetStr += oFinalValueRule.ID;
                }
            }

            // Return the resulting string.
            return sRetStr;
        }

        public string ConjunctionLogic
        {
            get { return sConjunctionLogic; }
            set { sConjunctionLogic = value; }
        }

        public CompoundValueRuleTypes CompoundValueRuleType
        {
            get { return CompoundValueRuleTypes.SelectCase; }
        }

        public string ID
        {
            get { return sID; }
            set { sID = value; }
        }

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public ValueRuleTypes RuleType
        {
            get { return ValueRuleTypes.Compound; }
        }

        public bool Standard
        {
            get { return bStandard; }
            set { bStandard = value; }
        }

        public AssignmentLevels AssignmentLevel
        {
            get { return oAssignmentLevel; }
            set { oAssignmentLevel = value; }
        }
    }
}
