using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Xml;

using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.User;

namespace WeltaRia
{
	/// <summary>
	/// "Summary of the VSAWrapping class.
	/// This class is derived from the Paradigm Plus abstract class MIREVELWrapping, that is
	/// expecting a few methods and properties mentioned in abstract class definition.  It also creates
	/// the prime container, the window lists and the e-mail message list for the wrapping DLL."
	/// </summary>
	public class VSAWrapping : MIREVELWrapping
	{
		#region " Members "
		private const string m_cTracePrefix = "Wrapping - ";
		private WindowList windows;
		private IDataAccess odataaccess;
		private QuestionGroupList questionGroups;
		private string sUserSecurityXML = "";
		private MIREVELLibrary libraryobject;
		private ConfigNameValue vConfigNameValues;
		private clsUser oUser;
		private bool bDebugMode;
		private Hashtable m_ahPropertyBag;
		private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
		private ParadigmPerformanceList ppl;
		private WindowSetList windowsets;
		private int m_iWrapID;

		// use inTrackChangeQuestion flag  to prevent recursive behavior of TrackChangeQuestion and its overloaded versions

		private bool inTrackChangeQuestion = false;

		// to support older version of RC5 families on PhantomNet
		private Controls.RenderControl.Primes.PrimeContainer opc;

		// to support multiple PC++ for each drawing section feature

		private Dictionary<Int32, Controls.RenderControl.Primes.PrimeContainer> m_lPCs = null;

		private ClientInfo oClientInfo;
		private EmailMessageList alEmailMessages;
		#endregion Members

		//************************************
		// Methods
		//************************************

		#region " Constructors "
		//************************************
		// Method        : Const_New
		//
		// Description   : Default constructor for VSAWrapping class.
		//************************************
		public VSAWrapping()
			: base()
		{
			//
			// Create PrimeContainer for the WrappingDLL
			//
			opc = new Controls.RenderControl.Primes.PrimeContainer();

			//
			// Create WindowList object for our DLL
			//
			// This may not be useful any more now that we have Windowsets public
			windows = new WindowList();
			windowsets = new WindowSetList();

			// Add the event handler

			windowsets.WindowSetAdded += new WindowSetList.OnWindowSetAddedHandler(OnWindowsetAdded);

			//
			// Create EmailMessageList object for our DLL
			//

			alEmailMessages = new EmailMessageList();
		}
		#endregion

		#region " Methods "
		//************************************
		// Method        : Clone
		//
		// Description   : Creates a copy of this wrapping through the data access layer
		//************************************
		public sealed override Object Clone()
		{
			return (Clone(DataAccess));
		}

		public sealed override MIREVELWrapping Clone(IDataAccess dataAccess)
		{
			// The copy comes from the data access layer by WrapID, so a wrapping with an unset
			// WrapID gets whatever that layer returns for that id; only the question groups are
			// copied over.
			MIREVELWrapping wrap = (MIREVELWrapping)dataAccess.GetMullWindowGroupClass(this.WrapID);

			// Question groups are cloned so that answering questions on the copy does not change
			// this wrapping's answers.
			wrap.QuestionGroups = (QuestionGroupList)(this.questionGroups.Clone());
			return wrap;
		}
		#endregion methods

		#region " Properties "
		public sealed override int WrapID
		{
			get { return m_iWrapID; }
			set { m_iWrapID = value; }
		}

		public override void Initialize()
		{ }

		public override StopTypeEnum GetStopType()
		{
			// Throws if QuestionGroups was never assigned, since the constructor does not create
			// it.
			return questionGroups.GetStopType();
		}

		public sealed override ParadigmPerformanceList paradigmPerformanceList
		{
			get
			{
				return ppl;
			}
			set
			{
				ppl = value;
			}
		}

		public sealed override Hashtable PropertyBag
		{
			get
			{
				return m_ahPropertyBag;
			}
			set
			{
				m_ahPropertyBag = value;
			}
		}

		public sealed override object ParadigmPlusAppConfig
		{
			get { return m_oParadigmPlusAppConfig; }
			set
			{
				if (value != null)
					m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig)value;
				else
					m_oParadigmPlusAppConfig = null;
			}
		}

		public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
		{
			get { return m_oParadigmPlusAppConfig; }
		}

		public sealed override Boolean RemoteMode { get; set; }

		public sealed override Boolean DebugMode
		{
			get
			{
				return bDebugMode;
			}
			set
			{
				bDebugMode = value;
			}
		}

		/// <summary>
		/// Get/set the emailmessages
		/// </summary>
		public override EmailMessageList EmailMessages
		{
			get
			{
				return alEmailMessages;
			}
			set
			{
				alEmailMessages = value;
			}
		}

		public override MIREVELLibrary LibraryObject
		{
			get
			{
				return libraryobject;
			}
			set
			{
				libraryobject = value;
			}
		}

		public override void InitDatabaseObjects()
		{}

		// to support Older RC5 families on PhantomNet
		public override Controls.RenderControl.Primes.PrimeContainer oPC
		{
			get
			{
				return opc;
			}
			set
			{
				opc = value;
			}
		}

		public override Controls.RenderControl.Primes.PrimeContainer GetPC(DrawingSection ds)
		{
			// A null section, one drawing into the primary container, or section number 0 all
			// share the primary container opc.
			if (ds == null || ds.DrawsIntoPrimaryPC == true || ds.DrawMeNumber == 0)
			{
				return opc;
			}
			else
			{
				// Created on first use, so wrappings that never use extra drawing sections
				// allocate no dictionary.
				if (m_lPCs == null)
				{
					m_lPCs = new Dictionary<Int32, Controls.RenderControl.Primes.PrimeContainer>(4);
				}

				Controls.RenderControl.Primes.PrimeContainer pc = null;

				// One container per DrawMeNumber, created once and reused; two sections with the
				// same number draw into the same container.
				if (!m_lPCs.TryGetValue(ds.DrawMeNumber, out pc))
				{
					pc = new Controls.RenderControl.Primes.PrimeContainer();

					m_lPCs.Add(ds.DrawMeNumber, pc);
				}

				return pc;
			}
		}

		public override IDataAccess DataAccess
		{
			get
			{
				return odataaccess;
			}
			set
			{
				odataaccess = value;
			}
		}

		public override ClientInfo clientInfo
		{
			get
			{
				return oClientInfo;
			}
			set
			{
				oClientInfo = value;
			}
		}

		public override QuestionGroupList QuestionGroups
		{
			get
			{
				return questionGroups;
			}
			set
			{
				questionGroups = value;
			}
		}

		public override ConfigNameValue ConfigNameValues
		{
			get
			{
				return vConfigNameValues;
			}
			set
			{
				vConfigNameValues = value;
			}
		}

		public override clsUser UserObject
		{
			get
			{
				return oUser;
			}
			set
			{
				oUser = value;
			}
		}
		#endregion properties
		public override void DrawMe()
		{ }

		//
		// For Drawing Sections
		//
		// We currently take the number of the dlls drawing section as the "DrawSection" Paramenter.
		//
		public override void DrawMe(Int32 DrawSection)
		{ DrawMe(); }

		public override void DrawMe(DrawingSection ds)
		{
			// This case will occur in prerender where we don't care about drawing sections anyway so just
			// punt to the DrawMe() that does it for the whole DrawingSection.
			if (ds == null)
			{
				DrawMe();
			}
			else if (ds.DrawsIntoPrimaryPC)
			{
				DrawMe(ds.DrawMeNumber);
			}
		}

		#region " Validation, Question, and Window Methods "
		// For validating the screen.  This will check the required fields and any fields that are specified with 
		// validaiton criteria.
		public override void ValidateWrappingQuestions()
		{ }

		//
		// This function is called after someone does a TrackQuestionChange().  TrackQuestionChange() will
		// do all of the administrative stuff that needs to happen when you change a question.  This function 
		// will handle all of the business logic that needs to happen after a question is changed.  
		//
		public override void QuestionChangeLogic(Question changedquestion, Question origquestion)
		{ }


		public override WindowList Windows
		{
			get { return windows; }
			set { windows = value; }
		}

		public override WindowSetList WindowSets
		{
			get { return windowsets; }
			set { windowsets = value; }
		}

		public override Boolean HasUnAnsweredQuestion()
		{
			Boolean hasUnansweredQuestion = false;

			// Stops at the first group with an unanswered question; an empty group list yields
			// false.
			foreach (QuestionGroup qg in questionGroups)
			{
				hasUnansweredQuestion = qg.HasUnAnsweredQuestion();

				if (hasUnansweredQuestion)
				{
					break;
				}
			}

			return hasUnansweredQuestion;
		}


		public sealed override Boolean ValidateSecurity(String Action)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "ValidateSecurity");
                        
			Boolean blnFoundAction = false;
		
			XmlDocument sc = new XmlDocument();
			// With no security XML every action is denied.
			if (sUserSecurityXML != null && sUserSecurityXML.Length > 0)
			{
				sc.LoadXml(sUserSecurityXML);

				XmlNode rootNode = sc.DocumentElement;
				if (rootNode != null && rootNode.HasChildNodes)
				{
					// Only direct children of the root are checked; the element name must equal
					// Action exactly, case included.
					rootNode = rootNode.FirstChild;
					while (rootNode != null)
					{
						if (rootNode.Name.Equals(Action))
						{
							System.Collections.IEnumerator en = rootNode.Attributes.GetEnumerator();
							en.Reset();
							while (en.MoveNext())
							{
								XmlAttribute xa = (XmlAttribute)en.Current;
								if (xa.Name.Equals("value"))
								{
									// Only the literal values "true" or "1" grant the action;
									// "True", "yes" or any other value deny it.
									if (xa.Value.Equals("true") || xa.Value.Equals("1"))
									{
										blnFoundAction = true;
										break;
									}
								}
							}
						}
						rootNode = rootNode.NextSibling;
					}
				}
			}

			InterfaceTraceHelper.EndDebugTrace(this);

			return blnFoundAction;
		}

		public sealed override String UserSecurityXML
		{
			get { return sUserSecurityXML; }
			set { sUserSecurityXML = value; }
		}
		#endregion

		#region " UQL methods "
		//
		// This is the function that you will call when a question gets changed through user input to 
		// handle generic change logic, recorded history, and call the wrapping DLL to do business logic.
		//
		public override void QuestionChange(Question orig, Question newquestion)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "QuestionChange");

			// The flag is set only while a TrackQuestionChange overload runs, so answers changed
			// from inside QuestionChangeLogic are marked as given by the user.
			if (inTrackChangeQuestion)
			{
				newquestion.AnsweredBy = AnsweredBy.User;
			}

			InterfaceTraceHelper.EndDebugTrace(this);
		}

		/// <summary>
		/// This function should be override by the child class
		/// </summary>
		public override void TrackQuestionChange()
		{
			// guard if there are no questions, bail
			if (questionGroups.Count <= 0 || questionGroups[0].Questions.Count <= 0)
			{
				return;
			}
			
			// Set the user choices accordingly
			Question q = questionGroups[0].Questions[0];

			switch (q.QuestionType)
			{
				case QuestionTypes.FreeNumeric:
					{
						TrackQuestionChange(q, q.CurrentFloatValue, q.AnsweredBy);
					}
					break;

				case QuestionTypes.FreeText:
					{
						TrackQuestionChange(q, q.CurrentStringValue, q.AnsweredBy);					
					}
					break;

				case QuestionTypes.MultiChoiceNumeric:
				case QuestionTypes.MultiChoiceText:
					{						
						// See if you can use the current answer
						if (q.CurrentAnswer != null)
						{
							TrackQuestionChange(q, q.CurrentAnswer, q.AnsweredBy);
						}
						// See if there is an answer that we can use
						else if (q.Answers.Count > 0)
						{
							TrackQuestionChange(q, q.Answers[0], q.AnsweredBy);
						}
					}
					break;
			}
		}

		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question, Answer answerValue)
		{
			TrackQuestionChange(question, answerValue, AnsweredBy.User);
		}
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question, float floatValue)
		{
			TrackQuestionChange(question, floatValue, AnsweredBy.User);
		}
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question, string stringValue)
		{
			TrackQuestionChange(question, stringValue, AnsweredBy.User);
		}
		public override void TrackQuestionChange(Question question, Answer answerValue, AnsweredBy answeredBy)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "TrackQuestionChange");
			//
			// Start tracking our performance
			//
			ParadigmPerformance pc = null;
			if (ppl != null)
			{
				pc = ppl.AddCounter("Wrapping Question Change", "Wrapping Question Change");
				pc.Start();
			}
            //
            // Clone our existing question for the history
            //
            Question oldquestion = (Question)question.Clone();
            
			//
			// Actually make the change
			//
			question.AnsweredBy = answeredBy;
			question.CurrentAnswer = answerValue;

			//
			// Do book keeping for changed question
			//
			inTrackChangeQuestion = true;

			try
			{
				//
				// Call our general function to do any business logic due to the change
				//
				this.QuestionChangeLogic(question, oldquestion);
			}
			catch (Exception PakEx)
			{
				// Errors that HandleError reports as handled are swallowed and the change stands;
				// unhandled ones are rethrown, which leaves inTrackChangeQuestion set and the
				// performance counter running.
				if (!ZALDETIA.PKError.clsPKError.HandleError(PakEx))
				{
					throw;
				}
			}

			inTrackChangeQuestion = false;

			if (pc != null) { pc.Stop(); }

			InterfaceTraceHelper.EndDebugTrace(this);
		}

		//
		// Make a string change to a question and track the changes in the history.
		//
		public override void TrackQuestionChange(Question question, String stringvalue, AnsweredBy answeredBy)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "TrackQuestionChange");
			//
			// Start tracking our performance
			//
			ParadigmPerformance pc = null;
			if (ppl != null)
			{
				pc = ppl.AddCounter("Wrapping Question Change", "Wrapping Question Change");
				pc.Start();
			}

			//
			// Clone our existing question for the history
			//
			Question oldquestion = (Question)question.Clone();

			//
			// Actually make the change
			//
			question.AnsweredBy = answeredBy;
			question.CurrentStringValue = stringvalue;

			//
			// Do book keeping for changed question
			//
			inTrackChangeQuestion = true;

			//
			// Call our general function to do any business logic due to the change
			//
			this.QuestionChangeLogic(question, oldquestion);


			inTrackChangeQuestion = false;

			if (pc != null) { pc.Stop(); }

			InterfaceTraceHelper.EndDebugTrace(this);
		}

		public override void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy)
		{
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "TrackQuestionChange");
			//
			// Start tracking our performance
			//
			ParadigmPerformance pc = null;
			if (ppl != null)
			{
				pc = ppl.AddCounter("Wrapping Question Change", "Wrapping Question Change");
				pc.Start();
			}

			//
			// Clone our existing question for the history
			//
			Question oldquestion = (Question)question.Clone();

			//
			// Actually make the change
			//
			question.AnsweredBy = answeredBy;
			question.CurrentFloatValue = floatvalue;

			//
			// Do book keeping for changed question
			//
			inTrackChangeQuestion = true;

			//
			// Call our general function to do any business logic due to the change
			//
			this.QuestionChangeLogic(question, oldquestion);


			inTrackChangeQuestion = false;

			if (pc != null) { pc.Stop(); }

			InterfaceTraceHelper.EndDebugTrace(this);
		}

		public sealed override float GetGlobalSystemSetting(String Name)
		{
			return odataaccess.GetGlobalSystemSetting(Name);
		}
		#endregion

		// This is called whenever a new windowset is added to our windowset collection so we can call set our
		// parentwrapping property. The whole point of this parent and grandparent storage is so that we can 
		// treat each WALL as a discrete object with its own measurements.
		private void OnWindowsetAdded(AWindowset w)
		{
			((IList)w.ParentWrapping).Add(this);
		}

		public override float GetWidth()
		{
			float returnval = 0f;

			// The range starts at 0, so the width always includes the origin: windows from 10 to
			// 50 give 50, not 40, while a window from -20 to 30 gives 50.
			float minX = 0f;
			float maxX = 0f;

			AMullWindowGroup tmldmwg = null;

			// The mull window group is found through the first window's parents; with no windows
			// or a broken parent chain the width is 0.
			if ((((IList)this.Windows).Count > 0) && (null != this.Windows[0].ParentWindowset) &&
				 (null != this.Windows[0].ParentWindowset.ParentWindowGroup) &&
				 (null != this.Windows[0].ParentWindowset.ParentWindowGroup.mullWindowGroups))
			{
				foreach (AMullWindowGroup mwg in ((IList)this.Windows[0].ParentWindowset.ParentWindowGroup.mullWindowGroups))
				{
					if (mwg.WrappingDLL == this)
					{
						tmldmwg = mwg;
						break;
					}
				}
			}

			if (tmldmwg == null)
			{
				return 0f;
			}

			foreach (AWindow w in ((IList)tmldmwg.Windows))
			{
				if (w.StartX < minX)
				{
					minX = w.StartX;
				}

				float maxTestX = w.StartX + w.Width;

				if (maxTestX > maxX)
				{
					maxX = maxTestX;
				}
			}

			// Mulls widen the extent the same way as windows, so a mull sticking out past the
			// windows counts.
			foreach (Mull m in ((IList)tmldmwg.Mulls))
			{
				if (m.StartX < minX)
				{
					minX = m.StartX;
				}

				float maxTestX = m.StartX + m.Width;

				if (maxTestX > maxX)
				{
					maxX = maxTestX;
				}
			}

			returnval = maxX - minX;

			return returnval;
		}

		public override float GetHeight()
		{
			float returnval = 0f;

			// Like GetWidth, the range starts at 0: items spanning 10 to 40 give a height of 40.
			float minY = 0f;
			float maxY = 0f;

			AMullWindowGroup tmldmwg = null;

			if ((((IList)this.Windows).Count > 0) && (null != this.Windows[0].ParentWindowset) &&
				 (null != this.Windows[0].ParentWindowset.ParentWindowGroup) &&
				 (null != this.Windows[0].ParentWindowset.ParentWindowGroup.mullWindowGroups))
			{
				foreach (AMullWindowGroup mwg in ((IList)this.Windows[0].ParentWindowset.ParentWindowGroup.mullWindowGroups))
				{
					if (mwg.WrappingDLL == this)
					{
						tmldmwg = mwg;
						break;
					}
				}
			}

			if (tmldmwg == null)
			{
				return 0f;
			}

			foreach (AWindow w in ((IList)tmldmwg.Windows))
			{
				if (w.StartY < minY)
				{
					minY = w.StartY;
				}

				float maxTestY = w.StartY + w.Height;

				if (maxTestY > maxY)
				{
					maxY = maxTestY;
				}
			}

			foreach (Mull m in ((IList)tmldmwg.Mulls))
			{
				if (m.StartY < minY)
				{
					minY = m.StartY;
				}

				float maxTestY = m.StartY + m.Height;

				if (maxTestY > maxY)
				{
					maxY = maxTestY;
				}
			}

			returnval = maxY - minY;

			return returnval;

		}

	}
}
