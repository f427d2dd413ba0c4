/*
 * Base grille-option implementation. It holds display settings, bar dimensions and offsets, and
 * the question list, plus references to data access, user and library objects. Question answers
 * are changed through the TrackQuestionChange overloads. Each one saves a clone of the question,
 * applies the new value and runs QuestionChangeLogic. While that runs, QuestionChange records any
 * further originals in a temporary list, which is reset afterwards. Clone asks the data access
 * layer for a fresh instance and copies the settings onto it. ValidateSecurity grants an action by
 * looking it up in the user security XML.
 */
using System;
using System.Collections;
using System.Xml;

using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.PKError;
using ZALDETIA.User;

namespace WeltaRia
{
	public class clsGrilleApp : AGrilleApp
	{
		private float fBarThickness;
		private String sDisplayName;
		private float fExteriorOffset, fInteriorOffset, fInternalOffset;
		private float fLightSpeedOffsetHead;  //470330
		private float fLightSpeedOffsetSide;  //470330
		private float fMinDistance;
		private String sMoniker;
		private int iGAI, iOrder;
		private bool bTDL;
		private QuestionList questions;
		private bool bVisible;
    /// <summary>
    /// Holds the initial visibility separately from bVisible, so the value set at construction or
    /// clone time survives later changes to Visible.
    /// </summary>
    private bool m_DefaultVisible;
    private ConfigNameValue vConfigNameValues;
		private clsUser oUser;
		private MIREVELLibrary libraryobject;
    private ClientInfo oClientInfo;
    private String m_sHelpImage, m_sHelpDescription;
    private System.Collections.Hashtable m_ahPropertyBag;
    private clsProductGroup m_oActiveProductGroup;
    /// <summary>
    /// Created lazily by a TrackQuestionChange call and set back to null when it finishes; it holds
    /// clones of questions as they were before the change.
    /// </summary>
    private ArrayList trackChangeOrigQuestions;
    /// <summary>
    /// True only while QuestionChangeLogic runs inside a TrackQuestionChange call; QuestionChange
    /// records changes only while it is set.
    /// </summary>
    private bool inTrackChangeQuestion;
    private LimitationList limitationerrors;
    private bool bDebugMode;
    private ParadigmPerformanceList ppl;

		private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;

		private bool bRemoteMode;

    private IDataAccess odataaccess;
    private Guid gID;

		private AWindow owindow;
    private EmailMessageList alEmailMessages;
    private FilteringTypes m_eFilterType;


    /// <summary>
    /// Starts empty, so ValidateSecurity returns false for every action until this is set.
    /// </summary>
    private String sUserSecurityXML = "";
    public clsGrilleApp()
		{
			fBarThickness = 0;
			sDisplayName = "";
			fExteriorOffset = fInteriorOffset = fInternalOffset = 0;
			fLightSpeedOffsetHead = fLightSpeedOffsetSide = 0;
			fMinDistance = 0;
			iGAI = 0;
			bTDL = false;
			bVisible = true;
			questions = new QuestionList();
      inTrackChangeQuestion = false;
      // Each new instance gets its own ID; Clone then overwrites the copy's ID with the source's,
      // so a clone shares its identity.
      gID = Guid.NewGuid();
      limitationerrors = new LimitationList();
      alEmailMessages = new EmailMessageList();
      m_eFilterType = FilteringTypes.NotFiltered;
      // Copies the initial true, so DefaultVisible starts as true.
      m_DefaultVisible = bVisible;
      m_sHelpDescription = "";
      m_sHelpImage = "";
      HoverText = string.Empty;
		}
		
		public override string ToString()
		{
			return DisplayName;
		}

    public sealed override object Clone()
    {
			// Uses this object's own DataAccess to create the copy.
			return Clone(this.DataAccess);
		}

    public sealed override AGrilleApp Clone(IDataAccess dataAccess)
    { 
      // True only when this object's exact type is clsGrilleApp, not a subclass. The data access
      // layer uses it to decide which class to create.
      bool isGClass = this.GetType() == typeof(clsGrilleApp);
      AGrilleApp copyGrilleApp = (AGrilleApp)dataAccess.GetGrilleAppClass(GAI, Moniker, isGClass);

      copyGrilleApp.Order = this.Order;
      copyGrilleApp.BarThickness = this.BarThickness;
      copyGrilleApp.DisplayName = this.DisplayName;
      copyGrilleApp.ExteriorOffset = this.ExteriorOffset;
      copyGrilleApp.ID = this.ID;
      copyGrilleApp.InteriorOffset = this.InteriorOffset;
      copyGrilleApp.InternalOffset = this.InternalOffset;
      copyGrilleApp.LightSpeedOffsetHead = this.LightSpeedOffsetHead;
      copyGrilleApp.LightSpeedOffsetSide = this.LightSpeedOffsetSide;
      copyGrilleApp.MinDistance = this.MinDistance;
      // Only the question list is cloned. Email messages and the active product group are shared
      // by reference with the source. PropertyBag, UserObject, LibraryObject, ConfigNameValues and
      // the app config are not copied here.
      copyGrilleApp.Questions = (QuestionList)questions.Clone();
      copyGrilleApp.TDL = this.TDL;
      copyGrilleApp.Visible = this.bVisible;
      copyGrilleApp.EmailMessages = this.EmailMessages;
      copyGrilleApp.DefaultVisible = this.DefaultVisible;
      copyGrilleApp.ActiveProductGroup = this.ActiveProductGroup;
      copyGrilleApp.HelpDescription = this.HelpDescription;
      copyGrilleApp.HelpImage = this.HelpImage;
      copyGrilleApp.FilterType = this.FilterType;
      copyGrilleApp.HoverText= this.HoverText;

      return copyGrilleApp;
    }

    public sealed override clsProductGroup ActiveProductGroup
    {
      get { return m_oActiveProductGroup;}
      set { m_oActiveProductGroup = value;}
    }

    public override StopTypeEnum GetStopType()
    {
      return questions.GetStopType();
    }

    public sealed override ParadigmPerformanceList paradigmPerformanceList
    {
      get { return ppl; }
      set { ppl = value; }
    }

    public override string HoverText { get; set; }

    public override string HelpDescription
    {
      get { return m_sHelpDescription; }
      set { m_sHelpDescription = value; }
    }

    public sealed override string HelpImage
    {
      get { return m_sHelpImage; }
      set 
      { 
			m_sHelpImage = value; 
		}
    }
    public sealed override bool HasHelp
    {		
     // Depends only on the help image; a description with no image still gives false.
     get { return m_sHelpImage != null && m_sHelpImage.Length > 0; }
    }

    public sealed override System.Collections.Hashtable PropertyBag 
    {
      get { return m_ahPropertyBag; } 
      set { m_ahPropertyBag = value ; }
    }

    public sealed override object ParadigmPlusAppConfig
    { 
      get { return m_oParadigmPlusAppConfig ; } 
      set { 
				// A non-null value must be a ParadigmPlusAppConfig, or the cast throws
				// InvalidCastException.
				if(value != null) 
				{
					m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig )value ;
				} else
				{
					m_oParadigmPlusAppConfig = null;
				}
			}
    }

		// typed version
    public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
    { 
      get { return m_oParadigmPlusAppConfig ; } 
    }
    public sealed override int Order
		{
			get { return iOrder; }
			set { iOrder = value; }
		}
    public sealed override bool RemoteMode
		{
			set { bRemoteMode = value; }
      get { return bRemoteMode; }
    }
    public sealed override bool DebugMode
    {
      get { return bDebugMode; }
      set { bDebugMode = value; }
    }

    public override EmailMessageList EmailMessages 
    {
      get { return this.alEmailMessages; }
      set { this.alEmailMessages = value; }
    }

    public sealed override LimitationList LimitationErrors 
    {
      get { return this.limitationerrors; }
      set { this.limitationerrors = value; }
    }
    public sealed override string Moniker 
    {
      get { return sMoniker; }
      set { sMoniker = value; }
    }

    public sealed override Guid ID 
    {
      get { return gID; }
      set { gID = value; }
    }

		public override ClientInfo clientInfo
		{
			get {return oClientInfo; }
			set {oClientInfo = value; }
		}

    //This is a method created to track question changed
    public sealed override void QuestionChange(Question orig, Question newquestion)
    {
      // Outside a TrackQuestionChange call this does nothing.
      if (inTrackChangeQuestion)
      {
        if (this.trackChangeOrigQuestions == null)
        {
          this.trackChangeOrigQuestions = new System.Collections.ArrayList();
        }

        // Passes the original answer source on to the replacement question before the original is
        // recorded.
        newquestion.AnsweredBy = orig.AnsweredBy;
        trackChangeOrigQuestions.Add(orig);
      }
    }

    [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
    public sealed override void TrackQuestionChange(Question question, Answer answer)
    {
      // Treats the change as made by code.
      TrackQuestionChange(question, answer, AnsweredBy.Code);
    }
    
    public sealed override void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy)
    {
      // Creates the tracking list on first use. A nested call reuses the list that is already
      // there.
      if (this.trackChangeOrigQuestions == null)
      {
        this.trackChangeOrigQuestions = new System.Collections.ArrayList();
      }
      
      // Clones before changing, so origQuestion keeps the previous answer and answer source for
      // QuestionChangeLogic to compare.
      Question origQuestion = (Question)question.Clone();
      question.AnsweredBy = answeredBy;
      question.CurrentAnswer = answer;
      trackChangeOrigQuestions.Add(origQuestion);

      // Turned on only after the first change is recorded, so QuestionChange tracks only changes
      // made by the logic it triggers.
      inTrackChangeQuestion = true;
      try
      {
        QuestionChangeLogic(question, origQuestion);
      }
      catch (Exception oError)
      {
        // The error is swallowed when clsPKError.HandleError returns true, and rethrown otherwise.
        if (!clsPKError.HandleError(oError))
        {
          throw;
        }
      }
      // Drops the recorded originals and turns tracking off, so the next call starts with a fresh
      // list.
      trackChangeOrigQuestions.Clear();
      trackChangeOrigQuestions = null;
      inTrackChangeQuestion = false;
    }

    public override ConfigNameValue ConfigNameValues 
    {
      get { return vConfigNameValues; }
      set { vConfigNameValues = value; }
    }
   
    public override clsUser UserObject
    {
      get { return oUser; }
      set { oUser = value;}
    }

    public override MIREVELLibrary LibraryObject
    {
  	  get { return libraryobject;}
  	  set { libraryobject = value;}
    }

    public override void CalcLimitations()
    {}

    public override void InitDatabaseObjects(int WID)
    {}

    //0614-20070
    public sealed override IDataAccess DataAccess
    {
      get { return this.odataaccess; }
      set { this.odataaccess = value; }
    }

    /// <summary>
    /// Loads sUserSecurityXML and checks each child of the root whose name equals Action. Example:
    /// with &lt;r&gt;&lt;Save value="1"/&gt;&lt;/r&gt;, ValidateSecurity("Save") gives true and any
    /// other action gives false. The result is false whenever the XML is empty or null.
    /// </summary>
    public sealed override bool ValidateSecurity(string Action)
    {
      bool bAllowed = false;
      XmlDocument doc = new XmlDocument();
      if ((this.sUserSecurityXML != null) && this.sUserSecurityXML.Length > 0)
      {
        doc.LoadXml(this.sUserSecurityXML);
        XmlNode grilleAppSecuritynode = doc.DocumentElement;
        if ((grilleAppSecuritynode != null) && grilleAppSecuritynode.HasChildNodes)
        {
          grilleAppSecuritynode = grilleAppSecuritynode.FirstChild;
          while (grilleAppSecuritynode != null)
          {
            // Name matching is case-sensitive. Scanning goes on through later siblings, but once a
            // match has allowed the action, nothing sets it back to false.
            if (grilleAppSecuritynode.Name.Equals(Action))
            {
              IEnumerator enumerator = grilleAppSecuritynode.Attributes.GetEnumerator();
              enumerator.Reset();
              while (enumerator.MoveNext())
              {
                XmlAttribute xmlAttributte = (XmlAttribute)enumerator.Current;
                if (xmlAttributte.Name.Equals("value"))
                {
                  // Only the exact strings "true" or "1" grant the action; "True" or "yes" do not.
                  if (xmlAttributte.Value.Equals("true") || xmlAttributte.Value.Equals("1"))
                  {
                    bAllowed = true;
                    break;
                  }
                }
              }
            }

            grilleAppSecuritynode = grilleAppSecuritynode.NextSibling;
          }
        }
      }
      return bAllowed;
    }

    public sealed override string UserSecurityXML
    {
      get { return sUserSecurityXML; }
      set { this.sUserSecurityXML = value; }
    }

    [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
    public sealed override void TrackQuestionChange(Question question, float floatvalue)
    {
      TrackQuestionChange(question, floatvalue, AnsweredBy.Code);
    }
    
    /// <summary>
    /// Same flow as the Answer overload, except the new value is stored in CurrentFloatValue.
    /// </summary>
    public sealed override void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy)
    {
      if (this.trackChangeOrigQuestions == null)
      {
        this.trackChangeOrigQuestions = new System.Collections.ArrayList();
      }
      
      Question origQuestion = (Question)question.Clone();
      question.AnsweredBy = answeredBy;
      question.CurrentFloatValue = floatvalue;
      trackChangeOrigQuestions.Add(origQuestion);

      inTrackChangeQuestion = true;
      try
      {
        QuestionChangeLogic(question, origQuestion);
      }
      catch (Exception oError)
      {
        if (!clsPKError.HandleError(oError))
        {
          throw;
        }
      }
      trackChangeOrigQuestions.Clear();
      trackChangeOrigQuestions = null;
      inTrackChangeQuestion = false;
    }

    [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
    public sealed override void TrackQuestionChange(Question question, string stringvalue)
    {
      TrackQuestionChange(question, stringvalue, AnsweredBy.Code);
    }

    /// <summary>
    /// Same flow as the Answer overload, except the new value is stored in CurrentStringValue.
    /// </summary>
    public sealed override void TrackQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy)
    {
      if (this.trackChangeOrigQuestions == null)
      {
        this.trackChangeOrigQuestions = new System.Collections.ArrayList();
      }
      
      Question origQuestion = (Question)question.Clone();
      question.AnsweredBy = answeredBy;
      question.CurrentStringValue = stringvalue;
      trackChangeOrigQuestions.Add(origQuestion);

      inTrackChangeQuestion = true;
      try
      {
        QuestionChangeLogic(question, origQuestion);
      }
      catch (Exception oError)
      {
        if (!clsPKError.HandleError(oError))
        {
          throw;
        }
      }
      trackChangeOrigQuestions.Clear();
      trackChangeOrigQuestions = null;
      inTrackChangeQuestion = false;
    }

    /// <summary>
    /// Empty in this class. The TrackQuestionChange overloads call it with the changed question and
    /// its clone from before the change.
    /// </summary>
    public override void QuestionChangeLogic(Question changedquestion, Question origquestion)
    {
    }

    public override void Initialize()
    {}
    public override float BarThickness
    {
      get { return fBarThickness;}
      set { fBarThickness = value;}
    }
    public override string DisplayName
    {
      get { return sDisplayName;}
      set { sDisplayName = value;}
    }
    public override float ExteriorOffset
    {
      get { return fExteriorOffset;}
      set { fExteriorOffset = value;}
    }
    public override float InteriorOffset
    {
      get { return fInteriorOffset;}
      set { fInteriorOffset = value;}
    }
    public override float InternalOffset
    {
      get { return fInternalOffset;}
      set { fInternalOffset = value;}
    }
    //470330-20080116
    //LightSpeedOffsetHead
    public override float LightSpeedOffsetHead
    {
      get { return fLightSpeedOffsetHead;}
      set { fLightSpeedOffsetHead = value;}
    }
    //LightSpeedOffsetSide
    public override float LightSpeedOffsetSide
    {
      get { return fLightSpeedOffsetSide;}
      set { fLightSpeedOffsetSide = value;}
    }

    public override float MinDistance
    {
      get { return fMinDistance;}
      set { fMinDistance = value;}
    }

    public override int GAI
    {
      get { return iGAI;}
      set { iGAI = value;}
    }
    public override bool TDL
    {
      get { return bTDL;}
      set { bTDL = value;}
    }

    public override QuestionList Questions
    {
      get { return questions;}
      set { questions = value;}
    }
    public override bool Visible
    {
      get { 

				// if we are in dynamic filtering cross call we need to always return true
				// this way all window appearances and changes can be loaded into the custom web app
				if (m_eFilterType == FilteringTypes.Expression)
						return true;

        // With any filter other than NotFiltered or DynamicCross, the option is hidden whatever the
        // visible flag says.
        return bVisible && (m_eFilterType == FilteringTypes.NotFiltered); 
      }
      // Stores the raw flag; the getter can still report false depending on FilterType.
      set { bVisible = value;}
    }
    public override bool DefaultVisible
    {
      get { return m_DefaultVisible; }
      set { m_DefaultVisible = value; }
    }

    public override AWindow window
    {
      get { return owindow; }
      set { owindow = value; }
    }
    public override FilteringTypes FilterType
    {
      get { return m_eFilterType; }
      set { m_eFilterType = value; }
    }
    public override bool NeedsQuestionChangeLogicForQA { get; set; }


    //0614-20070 computer program access to database
    public sealed override float GetGlobalSystemSetting(string Name)
    {
      // Goes straight to the current DataAccess; this class keeps no cached settings.
      Data.IDataAccess IDA = this.DataAccess;
      return IDA.GetGlobalSystemSetting(Name);
    }

	}
}
