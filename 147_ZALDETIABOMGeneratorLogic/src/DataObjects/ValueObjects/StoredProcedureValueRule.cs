/*
 * Value rule that refers to an assigned StoredProcedure instead of holding a value. RuleType is
 * always StoredProcedure, which IValueRuleList uses to choose this class's copy constructor. The
 * default constructor sets ID and Name to empty strings and Standard to false. It leaves
 * AssignedStoredProcedure null until a caller assigns it.
 */
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Windows.Forms;
using ZALDETIA.BOMGenerator.Logic.DataObjects.StoredProcedureObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class StoredProcedureValueRule : IValueRule
    {


        #region Class Constructors
        public StoredProcedureValueRule()
        {
            ID = "";
            Name = "";
            Standard = false;
        }

        /// <summary>
        /// Copies ID, Name, Standard and AssignedStoredProcedure by plain assignment, without
        /// calling the default constructor. AssignmentLevel is not copied, so the new rule keeps
        /// that field's default.
        /// </summary>
        public StoredProcedureValueRule(StoredProcedureValueRule SourceStoredProcedureValueRule)
        {
            this.ID = SourceStoredProcedureValueRule.ID;
            this.Name = SourceStoredProcedureValueRule.Name;
            this.Standard = SourceStoredProcedureValueRule.Standard;
            this.AssignedStoredProcedure = SourceStoredProcedureValueRule.AssignedStoredProcedure;
        }

        #endregion
        #region Properties
        /// <summary>
        /// Stays null after the default constructor, so callers that read members of it must first
        /// check that it was assigned.
        /// </summary>
        public StoredProcedure AssignedStoredProcedure
        {
            get
            {
                return oAssignedStoredProcedure;
            }
            set
            {
                oAssignedStoredProcedure = value;
            }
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
        public ValueRuleTypes RuleType
        {
            get
            {
                return ValueRuleTypes.StoredProcedure;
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
        private bool bStandard;
        private AssignmentLevels oAssignmentLevel;
        private StoredProcedure oAssignedStoredProcedure;



        #endregion

    }
}
