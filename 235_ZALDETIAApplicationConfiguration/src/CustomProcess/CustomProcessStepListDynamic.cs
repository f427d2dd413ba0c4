/*
 * Integer-status counterpart of the custom process step model: the XML shape is the same, but
 * statuses stay plain ints and are not cast to SpecialOrderStatus. CustomProcessConfiguration
 * fills CustomProcessStepListDynamic from the whole XML string when its dynamic flag is set. Each
 * Steps child becomes a CustomProcessStepDynamic keyed by its name's hash code. A step reads its
 * attributes, then reads its Actions into a plain list of CustomProcessActionDynamic and its Users
 * into the shared CustomProcessUserList. GetStepForWaitingStatus walks the sorted keys and returns
 * the first step whose waiting status equals the given number.
 */
using System.Collections;
using System.Collections.Generic;
using System.Xml;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationConfiguration.CustomProcess
{
    //-----------------------------------------------------------------------------
    // CustomProcessStepListDynamic
    //-----------------------------------------------------------------------------

    public class CustomProcessStepListDynamic : SortedList<int, CustomProcessStepDynamic>
    {
        #region Override Indexer

        /// <summary>
        /// Gets or sets the value for the specified string key.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public CustomProcessStepDynamic this[string name]
        {
            get
            {
                // The argument is an int, so this calls the generic SortedList's int-key indexer
                // and does not recurse. An unknown name throws KeyNotFoundException rather than
                // returning null.
                return this[name.GetHashCode()];
            }
            set
            {
                // Adds a new entry or replaces the one under the same name hash.
                this[name.GetHashCode()] = value;
            }
        }

        #endregion Override Indexer

        #region Serialization

        /// <summary>
        /// Loads the Steps from an XML String.
        /// </summary>
        /// <param name="sXML">XML String from the custom process file.</param>
        public void LoadSerialization(string sXML)
        {
            // The Steps element is required, or the foreach dereferences null.
            XmlDocument myDoc = new XmlDocument();
            myDoc.LoadXml(sXML);

            XmlNode stepsNode = myDoc.DocumentElement.SelectSingleNode("Steps");
            foreach (XmlNode stepNode in stepsNode.ChildNodes)
            {
                CustomProcessStepDynamic otemp = new CustomProcessStepDynamic();
                otemp.LoadSerialization(stepNode);

                // A repeated name, or a hash collision between two names, throws
                // ArgumentException, since SortedList<TKey,TValue>.Add rejects duplicate keys.
                Add(otemp.Name.GetHashCode(), otemp);
            }
        }
        #endregion Serialization

        /// <summary>
        /// Gets the First step that matches the status that
        /// Waiting for the current SpecialOrderStatus.
        /// </summary>
        /// <param name="iCurrentStatus">Current SpecialOrderStatus</param>
        /// <returns>CustomProcessStep that matches criteria, or null</returns>
        public CustomProcessStepDynamic GetStepForWaitingStatus(int iCurrentStatus)
        {
            // Visits steps in ascending name-hash order, not file order, and stops at the first
            // match; with no match it returns null.
            CustomProcessStepDynamic stepRet = null;

            foreach (KeyValuePair<int, CustomProcessStepDynamic> oCurStep in this)
            {
                if (oCurStep.Value.WaitingStatus == iCurrentStatus)
                {
                    stepRet = oCurStep.Value;
                    break;
                }
            }

            return stepRet;
        }
    }

    //-----------------------------------------------------------------------------
    // CustomProcessStepDynamic
    //-----------------------------------------------------------------------------
    public class CustomProcessStepDynamic
    {
        #region Variables

        private string m_sName;
        private string m_sWaitingName;
        private int m_iEmailEvery;
        /// <summary>
        /// Raw integer status compared in GetStepForWaitingStatus; it has no enum behind it.
        /// </summary>
        private int m_iWaitingStatus;
        private int m_iTargetStatus;
        private bool m_bFinalStep;
        private CustomProcessActionListDynamic m_oCustomActionList;
        /// <summary>
        /// The same user list type as the non-dynamic step, so user lookup is case-insensitive here
        /// as well.
        /// </summary>
        private CustomProcessUserList m_oCustomUserList;
        private bool m_bEmailOriginalUser;
        private bool m_bEmailOnlyTerritoryReviewers;
        private bool m_bUseEngineerGroupForSecurity;

        #endregion Variables

        #region Constructor

        /// <summary>
        /// The name starts as an empty string, so ToString on a step that was never loaded returns
        /// "".
        /// </summary>
        public CustomProcessStepDynamic()
        {
            m_sName = "";
            m_sWaitingName = "";
            m_iEmailEvery = 0;
            m_bFinalStep = false;
            m_iWaitingStatus = 0;
            m_iTargetStatus = 0;
            m_oCustomActionList = new CustomProcessActionListDynamic();
            m_oCustomUserList = new CustomProcessUserList();
            m_bEmailOriginalUser = false;
            m_bEmailOnlyTerritoryReviewers = false;
            m_bUseEngineerGroupForSecurity = false;
        }

        #endregion Constructor

        #region Properties

        public bool EmailOriginalUser
        {
            get
            {
                return m_bEmailOriginalUser;
            }
            set
            {
                m_bEmailOriginalUser = value;
            }
        }

        public bool EmailOnlyTerritoryReviewers
        {
            get
            {
                return m_bEmailOnlyTerritoryReviewers;
            }
            set
            {
                m_bEmailOnlyTerritoryReviewers = value;
            }
        }

        public bool UseEngineerGroupForSecurity
        {
            get
            {
                return m_bUseEngineerGroupForSecurity;
            }
            set
            {
                m_bUseEngineerGroupForSecurity = value;
            }
        }

        public string Name
        {
            get
            {
                return m_sName;
            }
            set
            {
                m_sName = value;
            }
        }

        public string WaitingName
        {
            get
            {
                return m_sWaitingName;
            }
            set
            {
                m_sWaitingName = value;
            }
        }

        public int EmailEvery
        {
            get
            {
                return m_iEmailEvery;
            }
            set
            {
                m_iEmailEvery = value;
            }
        }

        /// <summary>
        /// This is the SpecialOrderStatus to check if the step is waiting for.
        /// ( The current state of the quote )
        /// </summary>
        public int WaitingStatus
        {
            get
            {
                return m_iWaitingStatus;
            }
            set
            {
                m_iWaitingStatus = value;
            }
        }

        /// <summary>
        /// Once the ActionStep is completed, the SpecialOrder Status is changed
        /// to this value.
        /// </summary>
        public int TargetStatus
        {
            get
            {
                return m_iTargetStatus;
            }
            set
            {
                m_iTargetStatus = value;
            }
        }

        public bool FinalStep
        {
            get
            {
                return m_bFinalStep;
            }
            set
            {
                m_bFinalStep = value;
            }
        }

        /// <summary>
        /// All the Actions that can be performed while this step is Active
        /// </summary>
        public CustomProcessActionListDynamic Actions
        {
            get
            {
                return m_oCustomActionList;
            }
            set
            {
                m_oCustomActionList = value;
            }
        }

        /// <summary>
        /// All users that can be performed while this step is Active
        /// </summary>
        public CustomProcessUserList Users
        {
            get
            {
                return m_oCustomUserList;
            }
            set
            {
                m_oCustomUserList = value;
            }
        }

        #endregion Properties

        #region Serialization

        /// <summary>
        /// Name, EmailEvery, WaitingStatus, TargetStatus, WaitingName and FinalStep are required; a
        /// missing attribute throws NullReferenceException and a non-numeric or non-boolean value
        /// throws FormatException.
        /// </summary>
        public void LoadSerialization(XmlNode stepNode)
        {
            Name = stepNode.Attributes["Name"].Value;
            EmailEvery = int.Parse(stepNode.Attributes["EmailEvery"].Value);
            // Any integer is accepted, since nothing limits the status to a defined set.
            WaitingStatus = int.Parse(stepNode.Attributes["WaitingStatus"].Value);
            TargetStatus = int.Parse(stepNode.Attributes["TargetStatus"].Value);
            WaitingName = stepNode.Attributes["WaitingName"].Value;
            FinalStep = bool.Parse(stepNode.Attributes["FinalStep"].Value);

            // Shared by the three optional flags. An absent or unparseable attribute leaves its
            // flag false.
            bool outBool;

            // EmailOriginalUser is optional
            if (stepNode.Attributes["EmailOriginalUser"] != null && bool.TryParse(stepNode.Attributes["EmailOriginalUser"].Value, out outBool))
                EmailOriginalUser = outBool;

            // EmailOnlyTerritoryReviewers is optional
            if (stepNode.Attributes["EmailOnlyTerritoryReviewers"] != null && bool.TryParse(stepNode.Attributes["EmailOnlyTerritoryReviewers"].Value, out outBool))
                EmailOnlyTerritoryReviewers = outBool;

            // UseEngineerGroupForSecurity is optional
            if (stepNode.Attributes["UseEngineerGroupForSecurity"] != null && bool.TryParse(stepNode.Attributes["UseEngineerGroupForSecurity"].Value, out outBool))
                UseEngineerGroupForSecurity = outBool;

            // Actions may be missing, but Users must exist, because the user loader does not check
            // for null.
            Actions.LoadSerialization(stepNode.SelectSingleNode("Actions"));
            Users.LoadSerialization(stepNode.SelectSingleNode("Users"));
        }

        #endregion Serialization

        /// <summary>
        /// Returns the name unchanged, which may be empty.
        /// </summary>
        public override string ToString()
        {
            return m_sName;
        }
    }

    //-----------------------------------------------------------------------------
    // CustomProcessActionListDynamic
    //-----------------------------------------------------------------------------
    public class CustomProcessActionListDynamic : List<CustomProcessActionDynamic>
    {
        #region Override Indexer

        /// <summary>
        /// Gets or sets the value for the specified  integral index key.
        /// </summary>
        public new CustomProcessActionDynamic this[int index]
        {
            get
            {
                // Forwards to List<T>, so an index outside 0 to Count-1 throws
                // ArgumentOutOfRangeException.
                return base[index];
            }
            set
            {
                base[index] = value;
            }
        }

        #endregion Override Indexer

        #region Serialization

        /// <summary>
        /// Unlike the sorted action list, this keeps file order and allows the same action twice. A
        /// null Actions element leaves the list empty.
        /// </summary>
        public void LoadSerialization(XmlNode actionsNode)
        {
            if (actionsNode != null && actionsNode.ChildNodes != null)
            {
                foreach (XmlNode actionNode in actionsNode.ChildNodes)
                {
                    CustomProcessActionDynamic action = new CustomProcessActionDynamic();
                    // Non-numeric inner text throws FormatException and stops loading the rest of
                    // the step.
                    action.Action = int.Parse(actionNode.InnerText);

                    Add(action);
                }
            }
        }

        #endregion Serialization
    }

    //-----------------------------------------------------------------------------
    // CustomProcessActionDynamic
    //-----------------------------------------------------------------------------
    public class CustomProcessActionDynamic
    {
        #region Variables

        private int m_iAction;

        #endregion Variables

        #region Properties

        public int Action
        {
            get { return m_iAction; }
            set { m_iAction = value; }
        }

        #endregion Properties
    }
}
