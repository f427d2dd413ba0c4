/*
 * Builds a step-based custom process definition when the object is constructed and exposes it as
 * typed lists. The constructors resolve a folder, which is either the override path or the folder
 * of the assembly holding this class. Encryption.Decrypt is called on CustomProcess.config.enc in
 * that folder, and the returned text goes to LoadXML as XML. LoadXML fills only one of the two
 * step lists, chosen by the dynamic flag, then copies the inner text of the CustomUnits,
 * CustomQuestions/Common and CustomQuestions/Window children into ArrayLists. Steps and actions
 * are keyed by the hash code of their name or status, and users by the hash code of their
 * lowercased name. Waiting-status lookups walk those keys in ascending order and return the first
 * match or null.
 */
using System;
using System.Collections;
using System.Xml;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;

namespace ZALDETIA.ApplicationConfiguration.CustomProcess
{
	//-----------------------------------------------------------------------------
	// CustomProcessConfiguration
	//-----------------------------------------------------------------------------
	public class CustomProcessConfiguration
	{
		#region Variables
		/// <summary>
		/// Folder that holds the encrypted config file; null makes Initialize use the assembly's
		/// folder instead.
		/// </summary>
		private string					sOverRidePath;
		/// <summary>
		/// Filled by LoadXML only when the dynamic flag is false; otherwise it stays empty.
		/// </summary>
		private CustomProcessStepList			steps;
		/// <summary>
		/// Filled by LoadXML only when the dynamic flag is true; otherwise it stays empty.
		/// </summary>
		private CustomProcessStepListDynamic		m_oDynamicSteps;
		/// <summary>
		/// Each entry is the inner text string of one child of the CustomUnits element.
		/// </summary>
		private ArrayList				alCustomUnits;
		private ArrayList				alCommonQuestions;
		private ArrayList				alWindowQuestions;
		/// <summary>
		/// Set only in the constructor, before Initialize runs, so LoadXML always reads the
		/// caller's choice.
		/// </summary>
		private bool					m_bUseDynamicSpecialOrderStatus;
		#endregion

		#region Public Accessible Properties
		public CustomProcessStepList Steps
		{
			get
			{
				return steps;
			}
			set
			{
				steps = value;
			}
		}

		public CustomProcessStepListDynamic DynamicSteps
		{
			get
			{
				return m_oDynamicSteps;
			}
			set
			{
				m_oDynamicSteps = value;
			}
		}

		public ArrayList CustomUnits
		{
			get
			{
				return alCustomUnits;
			}
			set
			{
				alCustomUnits = value;
			}
		}

		public ArrayList CommonQuestions
		{
			get
			{
				return alCommonQuestions;
			}
			set
			{
				alCommonQuestions = value;
			}
		}

		public ArrayList WindowQuestions
		{
			get
			{
				return alWindowQuestions;
			}
			set
			{
				alWindowQuestions = value;
			}
		}
		#endregion

		#region Constructors
		/// <summary>
		/// The cast picks the string overload, so the config is loaded from the assembly folder.
		/// </summary>
		public CustomProcessConfiguration () : this((string)null) {}

		public CustomProcessConfiguration(string OverRidePath) : this(OverRidePath, false) {}

		/// <summary>
		/// All loading happens inside this constructor and there is no catch, so a decrypt or XML
		/// error surfaces as an exception from new. The lists must be created before Initialize
		/// because LoadXML adds into them.
		/// </summary>
		public CustomProcessConfiguration(string OverRidePath, bool UseDynamicSpecialOrderStatus)
		{
			sOverRidePath = OverRidePath;
			steps = new CustomProcessStepList();
			m_oDynamicSteps = new CustomProcessStepListDynamic();
			alCustomUnits = new ArrayList();
			alCommonQuestions = new ArrayList();
			alWindowQuestions = new ArrayList();
			m_bUseDynamicSpecialOrderStatus = UseDynamicSpecialOrderStatus;

			Initialize();
		}
		#endregion

		#region Methods
		private void Initialize()
		{
			Encryption encr = new Encryption();

			string sFile;
			string encFile;

			// A null override path means the file is searched for next to the assembly.
			if (sOverRidePath == null)	//Try to find the config file in the service directory
			{
				string sAssemblyLoc = typeof(CustomProcessConfiguration).Assembly.Location;
				// Keeps the assembly's folder, for example C:\svc from C:\svc\App.dll.
				sAssemblyLoc = System.IO.Path.GetDirectoryName(sAssemblyLoc);

				// The file name is fixed and appended with a backslash separator.
				encFile = sAssemblyLoc + "\\CustomProcess.config.enc";
			}
			else
			{
				// The override must name a folder, because the same file name is appended to it.
				encFile = sOverRidePath + "\\CustomProcess.config.enc";
			}

			// Whatever Decrypt returns is treated as the complete XML text of the custom process
			// file.
			sFile = encr.Decrypt(encFile);

			LoadXML(sFile);
		}

		/// <summary>
		/// The XML is parsed twice, once inside the chosen step list's loader and once here for
		/// units and questions. The lists are appended to and never cleared.
		/// </summary>
		private void LoadXML(string sXML)
		{
			if (m_bUseDynamicSpecialOrderStatus)
				DynamicSteps.LoadSerialization(sXML);
			else
				steps.LoadSerialization(sXML);

			XmlDocument myDoc = new XmlDocument();
			myDoc.LoadXml(sXML);

			// With no CustomUnits element the unit list stays empty; otherwise every child node's
			// inner text is added as is, in document order.
			XmlNode unitsNode = myDoc.DocumentElement.SelectSingleNode("CustomUnits");
			if (unitsNode != null)
			{
				foreach (XmlNode unitNode in unitsNode.ChildNodes)
				{
					alCustomUnits.Add(unitNode.InnerText);
				}
			}

			// The same variable is reused for the CustomQuestions element. Common and Window are
			// looked up independently, so either one may be absent.
			unitsNode = myDoc.DocumentElement.SelectSingleNode("CustomQuestions");
			if (unitsNode != null)
			{
				XmlNode questNode = unitsNode.SelectSingleNode("Common");

				if (questNode != null)
				{
					foreach (XmlNode unitNode in questNode.ChildNodes)
					{
						alCommonQuestions.Add(unitNode.InnerText);
					}
				}

				questNode = unitsNode.SelectSingleNode("Window");

				if (questNode != null)
				{
					foreach (XmlNode unitNode in questNode.ChildNodes)
					{
						alWindowQuestions.Add(unitNode.InnerText);
					}
				}
			}
		}

		/// <summary>
		/// After a load with the dynamic flag set, this list is empty, so the result is null unless
		/// Steps was replaced.
		/// </summary>
		public CustomProcessStep GetStepForWaitingStatus(SpecialOrderStatus eCurrentStatus)
		{
			return Steps.GetStepForWaitingStatus(eCurrentStatus);
		}

		/// <summary>
		/// After a load without the dynamic flag, the dynamic list is empty, so the result is null
		/// unless DynamicSteps was replaced.
		/// </summary>
		public CustomProcessStepDynamic GetStepForWaitingStatusDynamic(int iCurrentStatus)
		{
			return DynamicSteps.GetStepForWaitingStatus(iCurrentStatus);
		}

		#endregion
	}
	//-----------------------------------------------------------------------------
	// CustomProcessStepList
	//-----------------------------------------------------------------------------
	public class CustomProcessStepList : SortedList
	{
		#region Override Indexer
		
		/// <summary>
		/// Gets or sets the value for the specified  integral index key.
		/// </summary>
		public new CustomProcessStep this[int indexin] 
		{
			get 
			{
				// Reads by position in key order rather than by key. Because the keys are name
				// hash codes, position 0 is the step with the smallest hash, not the first step in
				// the file.
				return (CustomProcessStep)this.GetByIndex(indexin); 
			}
			set 
			{
				base[indexin] = value; 
			}
		}

		/// <summary>
		/// Gets or sets the value for the specified string key.
		/// </summary>
		/// <param name="name"></param>
		/// <returns></returns>
		public CustomProcessStep this[string name]
		{
			get 
			{
				// The key is the name's hash code, matching LoadSerialization. An unknown name
				// gives null, because the non-generic SortedList returns null for a missing key,
				// and a null name throws.
				return (CustomProcessStep)(base[name.GetHashCode()]); 
			}
			set 
			{
				base[name.GetHashCode()] = value; 
			}
		}
		#endregion

		#region Serialization
		/// <summary>
		/// Loads the Steps from an XML String.
		/// </summary>
		/// <param name="sXML">XML String from the custom process file.</param>
		public void LoadSerialization(string sXML)
		{
			// The Steps element is required; without it the foreach dereferences null. Two steps
			// with equal names, or with names whose hashes collide, make Add throw
			// ArgumentException because SortedList rejects duplicate keys.
			XmlDocument myDoc = new XmlDocument();
			myDoc.LoadXml(sXML);

			XmlNode stepsNode = myDoc.DocumentElement.SelectSingleNode("Steps");
			foreach (XmlNode stepNode in stepsNode.ChildNodes)
			{
				CustomProcessStep otemp = new CustomProcessStep();
				otemp.LoadSerialization(stepNode);

				// Keying by Name.GetHashCode() lets the string indexer find a step by name.
				this.Add(otemp.Name.GetHashCode(), otemp);
			}
		}
		#endregion

		/// <summary>
		/// Gets the First step that matches the status that 
		/// Waiting for the current SpecialOrderStatus.
		/// </summary>
		/// <param name="eCurrentStatus">Current SpecialOrderStatus</param>
		/// <returns>CustomProcessStep that matches criteria, or null</returns>
		public CustomProcessStep GetStepForWaitingStatus(SpecialOrderStatus eCurrentStatus)
		{
			// Entries are visited in ascending hash-key order. So if steps A and B both wait on
			// the same status, the one whose name hash is lower is returned, regardless of file
			// order.
			CustomProcessStep oStepRet = null;

			foreach (DictionaryEntry oEntry in this)
			{
				CustomProcessStep oCurStep = (CustomProcessStep)oEntry.Value;
				if (oCurStep.WaitingStatus == eCurrentStatus)
				{
					oStepRet = oCurStep;
					break;
				}
			}

			return oStepRet;
		}
	}

	//-----------------------------------------------------------------------------
	// CustomProcessStep
	//-----------------------------------------------------------------------------
	public class CustomProcessStep
	{
		#region Variables
		private string			sName;
		private int				iEmailEvery;
		private CustomProcessActionList	cpl;
		private CustomProcessUserList	cpul;
		private string			sWaitingName;
		private SpecialOrderStatus	waitingstatus;
		private SpecialOrderStatus	targetstatus;
		private bool			bFinalStep;
		private bool			m_bEmailOriginalUser;
		private bool			m_bEmailOnlyTerritoryReviewers;
		private bool			m_bUseEngineerGroupForSecurity;
		#endregion
		#region Constructor
		/// <summary>
		/// These defaults apply only to steps built in code. The name stays null, so ToString falls
		/// back to the type name until a name is set.
		/// </summary>
		public CustomProcessStep()
		{
			iEmailEvery = 0;
			waitingstatus = default(SpecialOrderStatus);
			TargetStatus = default(SpecialOrderStatus);
			cpl = new CustomProcessActionList();
			cpul = new CustomProcessUserList();
			WaitingName = "";
			bFinalStep = false;

			// initialize bools to false
			m_bEmailOriginalUser = false;
			m_bEmailOnlyTerritoryReviewers = false;
			m_bUseEngineerGroupForSecurity = false;
		}
		#endregion

		#region Override
		/// <summary>
		/// Returns the step name when it is non-empty; otherwise it returns object.ToString(),
		/// which is the full type name.
		/// </summary>
		public override string ToString()
		{
			if (sName != null && sName.Length > 0)
				return sName;
			return base.ToString ();
		}
		#endregion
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
				return sName;
			}
			set
			{
				sName = value;
			}
		}

		public string WaitingName
		{
			get
			{
				return sWaitingName;
			}
			set
			{
				sWaitingName = value;
			}
		}

		public int EmailEvery
		{
			get
			{
				return iEmailEvery;
			}
			set
			{
				iEmailEvery = value;
			}
		}

		/// <summary>
		/// This is the SpecialOrderStatus to check if the step is waiting for.
		/// ( The current state of the quote ) 
		/// </summary>
		public SpecialOrderStatus WaitingStatus
		{
			get
			{
				return waitingstatus;
			}
			set
			{
				waitingstatus = value;
			}
		}

		/// <summary>
		/// Once the ActionStep is completed, the SpecialOrder Status is changed 
		/// to this value.
		/// </summary>
		public SpecialOrderStatus TargetStatus
		{
			get
			{
				return targetstatus;
			}
			set
			{
				targetstatus = value;
			}
		}

		public bool FinalStep
		{
			get
			{
				return bFinalStep;
			}
			set
			{
				bFinalStep = value;
			}
		}

		/// <summary>
		/// All the Actions that can be performed while this step is Active
		/// </summary>
		public CustomProcessActionList Actions
		{
			get
			{
				return cpl;
			}
			set
			{
				cpl = value;
			}
		}

		/// <summary>
		/// All users that can be performed while this step is Active
		/// </summary>
		public CustomProcessUserList Users
		{
			get
			{
				return cpul;
			}
			set
			{
				cpul = value;
			}
		}
		#endregion
		#region Serialization
		/// <summary>
		/// Name, EmailEvery, WaitingStatus, TargetStatus, WaitingName and FinalStep are required: a
		/// missing attribute throws NullReferenceException and a malformed value throws
		/// FormatException.
		/// </summary>
		public void LoadSerialization(XmlNode stepNode)
		{
			Name				= stepNode.Attributes["Name"].Value;
			EmailEvery			= int.Parse(stepNode.Attributes["EmailEvery"].Value);
			// The integer is cast without a range check, so WaitingStatus="3" becomes
			// (SpecialOrderStatus)3 even if no member has that value.
			waitingstatus			= (SpecialOrderStatus)int.Parse(stepNode.Attributes["WaitingStatus"].Value);
			targetstatus			= (SpecialOrderStatus)int.Parse(stepNode.Attributes["TargetStatus"].Value);
			WaitingName			= stepNode.Attributes["WaitingName"].Value;
			FinalStep			= bool.Parse(stepNode.Attributes["FinalStep"].Value);

			// Shared by the three optional flags. An attribute that is absent or not parseable
			// leaves its flag at the constructor's false.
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

			// An absent Actions element is tolerated by the action list, but the Users element is
			// required because the user loader iterates without a null check. A second call on the
			// same step adds into the existing lists and throws on repeated keys.
			Actions.LoadSerialization  (stepNode.SelectSingleNode("Actions"));
			Users.LoadSerialization    (stepNode.SelectSingleNode("Users"));
		}
		#endregion
	}

	//-----------------------------------------------------------------------------
	// CustomProcessActionList
	//-----------------------------------------------------------------------------
	public class CustomProcessActionList : SortedList
	{
		#region Override Indexer
		
		/// <summary>
		/// Gets or sets the value for the specified  integral index key.
		/// </summary>
		public new CustomProcessAction this[int indexin] 
		{
			get 
			{
				// Reads by position in ascending key order rather than by key.
				return (CustomProcessAction)this.GetByIndex(indexin); 
			}
			set 
			{
				base[indexin] = value; 
			}
		}

		/// <summary>
		/// Gets or sets the value for the specified action key.
		/// </summary>
		/// <param name="action"></param>
		/// <returns></returns>
		public CustomProcessAction this[SpecialOrderStatus action]
		{
			get 
			{
				// Looks an action up by the hash code of its status, the same key
				// LoadSerialization uses. A missing status gives null.
				return (CustomProcessAction)(base[action.GetHashCode()]); 
			}
			set 
			{
				base[action.GetHashCode()] = value; 
			}
		}
		#endregion

		#region Serialization
		/// <summary>
		/// A null Actions element leaves the list empty. Each child's inner text must be an
		/// integer, or FormatException is thrown. The same status listed twice throws
		/// ArgumentException on Add.
		/// </summary>
		public void LoadSerialization(XmlNode actionsNode)
		{
			if (actionsNode != null && actionsNode.ChildNodes != null)
			{
				foreach (XmlNode actionNode in actionsNode.ChildNodes)
				{
					CustomProcessAction otemp = new CustomProcessAction();
					otemp.MyAction = (SpecialOrderStatus) int.Parse(actionNode.InnerText);

					// Keyed by the status hash so the status indexer can find the action.
					this.Add(otemp.MyAction.GetHashCode(), otemp );
				}

			}
		}
		#endregion
	}

	//-----------------------------------------------------------------------------
	// CustomProcessAction
	//-----------------------------------------------------------------------------
	public class CustomProcessAction
	{
		#region Variables
		private SpecialOrderStatus action;
		#endregion

		#region Properties
		public SpecialOrderStatus MyAction
		{
			get {return action;}
			set {action = value;}
		}
		#endregion

		#region Serialization
		public void LoadSerialization(XmlNode actionNode)
		{
			// Parses the node's inner text as an integer and casts it to the status with no range
			// check.
			MyAction = (SpecialOrderStatus)int.Parse(actionNode.InnerText);
		}
		#endregion
	}

	//-----------------------------------------------------------------------------
	// CustomProcessUserList
	//-----------------------------------------------------------------------------
	public class CustomProcessUserList : SortedList
	{
		#region Overrides

		/// <summary>
		/// Gets or sets the value for the specified  integral index key.
		/// </summary>
		public new CustomProcessUser this[int indexin] 
		{
			get 
			{
				return (CustomProcessUser)this.GetByIndex(indexin); 
			}
			set 
			{
				base[indexin] = value; 
			}
		}

		/// <summary>
		/// Gets or sets the value for the specified string key.
		/// </summary>
		/// <param name="name"></param>
		/// <returns></returns>
		public CustomProcessUser this[string name]
		{
			get 
			{
				// The name is lowercased before hashing, the same way LoadSerialization builds the
				// keys, so "Bob" and "bob" reach the same entry. ToLower uses the current culture.
				return (CustomProcessUser)(base[name.ToLower().GetHashCode()]); 
			}
			set 
			{
				base[name.ToLower().GetHashCode()] = value; 
			}
		}
		#endregion

		/// <summary>
		/// Gets the number of users that receive e-mail.
		/// </summary>
		public int EmailCount
		{
			// Walks every entry on each call and counts users whose Email is true; an empty list
			// gives 0.
			get
			{
				int ret = 0;

				foreach (DictionaryEntry de in this)
				{
					if (((CustomProcessUser)de.Value).Email == true)
						ret ++;
				}

				return ret;
			}
		}

		#region Serialization
		/// <summary>
		/// usersNode must not be null. Name and Email are required, and ReadOnly is optional and
		/// defaults to false but must parse as a bool when present. Because of the lowercase key,
		/// two users differing only in case throw ArgumentException on Add.
		/// </summary>
		public void LoadSerialization(XmlNode usersNode)
		{
			foreach (XmlNode childNode in usersNode.ChildNodes)
			{
				CustomProcessUser otemp = new CustomProcessUser();
				otemp.UserName		= childNode.Attributes["Name"].Value;
				otemp.Email		= bool.Parse(childNode.Attributes["Email"].Value);
				XmlAttribute oAT	= childNode.Attributes["ReadOnly"];
				if (oAT != null)
					otemp.ReadOnlyView	= bool.Parse(childNode.Attributes["ReadOnly"].Value);

				// UserName keeps its original case; only the key is lowercased.
				this.Add(otemp.UserName.ToLower().GetHashCode(), otemp);
			}
		}
		#endregion
	}

	//-----------------------------------------------------------------------------
	// CustomProcessUser
	//-----------------------------------------------------------------------------
	public class CustomProcessUser
	{
		#region Variables
		private string			sUserName;
		private bool			bEmail;
		private bool			m_ReadOnlyView;
		#endregion

		#region Properties
		public string UserName
		{
			get {return sUserName;}
			set {sUserName = value;}
		}
		
		public bool Email
		{
			get {return bEmail;}
			set {bEmail = value;}
		}

		public bool ReadOnlyView
		{
			get {return m_ReadOnlyView;}
			set {m_ReadOnlyView = value;}
		}
		#endregion

		#region Serialization
		/// <summary>
		/// Unlike the list loader, this stores the name already lowercased and requires the
		/// ReadOnly attribute, throwing when it is missing.
		/// </summary>
		public void LoadSerialization(XmlNode userNode)
		{
			UserName	= userNode.Attributes["Name"].Value.ToLower();
			Email		= bool.Parse(userNode.Attributes["Email"].Value);
			ReadOnlyView = bool.Parse(userNode.Attributes["ReadOnly"].Value);
		}
		#endregion
	}
}
