/*
 * Abstract root for one wrapping that owns the window sets, windows, question groups and data
 * access a derived class supplies, and declares drawing, cloning, validation and question-change
 * tracking for them. Derived classes implement every abstract member; this base adds only two
 * events, a delegate type, the QAHistoryLogs property and remoting lifetime handling. Because it
 * derives from MarshalByRefObject, callers in another application domain reach it through a proxy
 * rather than a copy.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using DorroTo.RenderControl.Primes;
using ZALDETIA.User;

namespace WeltaRia
{
	/// <summary>
	/// Instantiate 1 wrapping per file. Wrapping object allows a user to create casting images 
	/// for bases or sleeves. Is the root object for a parent-child relationship with WindowSets,
	/// Windows, and Renders.
	/// </summary>
    public abstract class MIREVELWrapping : MarshalByRefObject, ICloneable, ITrackQuestionChanges2
    {

        public abstract int WrapID { get; set; }
        public abstract StopTypeEnum GetStopType();
        #region constructors

		/// <summary>
		/// Clone with no dataAccess and properties copied
		/// </summary>
		/// <returns></returns>
		public abstract object Clone();

		/// <summary>
		/// Clone with no properties copied
		/// </summary>
		/// <param name="dataAccess"></param>
		/// <returns></returns>
		public abstract MIREVELWrapping Clone(IDataAccess dataAccess);
		#endregion

        public abstract void Initialize();
        public abstract void InitDatabaseObjects();
        public abstract ParadigmPerformanceList paradigmPerformanceList { get; set; }
        public abstract bool HasUnAnsweredQuestion();
        public abstract Hashtable PropertyBag { get; set; }
        public abstract object ParadigmPlusAppConfig { get; set; }
        public abstract ParadigmPlusAppConfig ParadigmPlusAppConfigTyped { get; }
        public abstract bool RemoteMode { get; set; }
        public abstract bool DebugMode { get; set; }
        public abstract EmailMessageList EmailMessages { get; set; }
        public abstract bool ValidateSecurity(string Action);
        public abstract string UserSecurityXML { get; set; }		
        #region ITrackQuestionChanges2 Members

        /// <summary>
        /// A field-like event can be invoked only inside the class that declares it, so derived
        /// classes cannot raise WindowQuestionChange or WrappingQuestionChange themselves.
        /// </summary>
        public event WindowQuestionChangeHandler WindowQuestionChange;

        public abstract void QuestionChange(Question orig, Question newquestion);
        #endregion
        public abstract void ValidateWrappingQuestions();
		#region WrappingQuestionChange
        public event QuestionChangeHandler WrappingQuestionChange;

        /// <summary>
        /// Handlers receive the window that changed and an ArrayList of the questions as they stood
        /// before the change.
        /// </summary>
        public delegate void QuestionChangeHandler(AWindow changedwindow, ArrayList orig_ques_b4_change);
		#endregion

		#region private fields
		#endregion
		#region public properties
		public abstract QuestionGroupList QuestionGroups{get;set;}
	
		public abstract IDataAccess DataAccess{get;set;}
		public abstract PrimeContainer oPC{get;set;}
		
		/// <summary>
		/// Unlike oPC, this returns a container for the given drawing section, and which one it
		/// returns is up to the derived class.
		/// </summary>
		public abstract PrimeContainer GetPC(DrawingSection ds);
        /// <summary>
        /// This is the only non-abstract property, an auto-property that stays null until assigned.
        /// </summary>
        public PkScriptHistoryList QAHistoryLogs { get; set; }


        public abstract MIREVELLibrary LibraryObject{get;set;}
        public abstract ClientInfo clientInfo { get; set; }
        public abstract ConfigNameValue ConfigNameValues{get;set;}
        public abstract clsUser UserObject{get;set;}

       
		#endregion

		#region public methods
		public abstract void DrawMe();
		public abstract void DrawMe(int DrawSection) ;
		public abstract void DrawMe(DrawingSection ds);

        public abstract void QuestionChangeLogic(Question changedquestion, Question origquestion);
		#endregion

        public abstract WindowList Windows { get; set; }

        public abstract WindowSetList WindowSets { get; set; }
        public abstract void TrackQuestionChange();
        /// <summary>
        /// Marked obsolete with error set to false, so calls still compile but produce a warning
        /// that points to the AnsweredBy overloads below.
        /// </summary>
        [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, Answer answer);
        [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, String stringvalue);
        [System.Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, float floatvalue);	
        public abstract float GetGlobalSystemSetting(string Name);
		#region ITrackGlobalChanges Members

		public abstract float GetWidth();
		public abstract float GetHeight();
        #region ITrackGlobalChanges2 Members

        /// <summary>
        /// These overloads record who answered along with the value, and the obsolete overloads
        /// above direct callers to them.
        /// </summary>
        public abstract void TrackQuestionChange(Question question, float floatValue, AnsweredBy answeredBy);
        public abstract void TrackQuestionChange(Question question, String stringValue, AnsweredBy answeredBy);
        public abstract void TrackQuestionChange(Question question, Answer answerValue, AnsweredBy answeredBy);
        #endregion
        #endregion

        /// <summary>
        /// Returning null gives the remoted object an infinite lease, so it is not disconnected
        /// when a default lease would expire while proxies still use it.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }
        public void Dispose()
        {

        }

	
}
}
