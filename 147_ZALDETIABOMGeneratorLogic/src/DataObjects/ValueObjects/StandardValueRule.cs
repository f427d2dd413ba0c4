/*
 * Value rule whose data is a stored string Value. RuleType always reports StandardRule, and ID,
 * Name, Standard, Value and AssignmentLevel are plain stored fields. The chained constructors
 * start from an empty ID and Name with Standard false, then overwrite whatever fields they
 * receive. The copy constructor duplicates ID, Name, Standard and Value.
 */
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class StandardValueRule : IValueRule
    {


        #region Class Constructors
        public StandardValueRule()
        {
            ID = "";
            Name = "";
            Standard = false;
        }

        /// <summary>
        /// Each overload calls the shorter one first. For example, ("7", "Width") ends with ID "7",
        /// Name "Width", Standard false and Value null.
        /// </summary>
        public StandardValueRule(string iNewID)
            : this()
        {
            this.ID = iNewID;
        }

        public StandardValueRule(string iNewID, string sNewName)
            : this(iNewID)
        {
            Name = sNewName;
        }

        public StandardValueRule(string iNewID, string sNewName, bool bNewStandard)
            : this(iNewID, sNewName)
        {
            Standard = bNewStandard;
        }

        /// <summary>
        /// Does not chain to the default constructor and does not copy AssignmentLevel, so the new
        /// rule holds the default value of that field's type.
        /// </summary>
        public StandardValueRule(StandardValueRule SourceStandardValueRule)
        {
            this.ID = SourceStandardValueRule.ID;
            this.Name = SourceStandardValueRule.Name;
            this.Standard = SourceStandardValueRule.Standard;
            this.Value = SourceStandardValueRule.Value;
        }
        #endregion
        //Declare properties
        #region Properties
        public string Value
        {
            get
            {
                return sValue;
            }
            set
            {
                sValue = value;
            }
        }
        /// <summary>
        /// Same effect as assigning the Value property.
        /// </summary>
        public void SetValue(string Value)
        {
            this.sValue = Value;
        }

        public string ID
        {
            get
            {
                return iID;
            }
            set
            {
                iID = value;
            }
        }

        public string Name
        {
            get
            {
                return sName;
            }
            set
            {
                sName = value;
            }
        }
        /// <summary>
        /// Fixed for this class. IValueRuleList's copy constructor reads it to choose
        /// StandardValueRule's copy constructor and cast.
        /// </summary>
        public ValueRuleTypes RuleType
        {
            get
            {
                return ValueRuleTypes.StandardRule;
            }
        }
        public bool Standard
        {
            get
            {
                return bStandard;
            }
            set
            {
                bStandard = value;
            }
        }

        public AssignmentLevels AssignmentLevel
        {
            get { return oAssignmentLevel; }
            set { oAssignmentLevel = value; }
        }
        #endregion

        //Delare Private members
        #region Private Variables

        private string iID;
        private string sName;
        private bool bStandard;		//Indicates whether or not this is a standard value rule.
        private string sValue;
        private AssignmentLevels oAssignmentLevel;

        #endregion

    }

}
