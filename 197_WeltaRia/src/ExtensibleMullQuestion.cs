/*
 * Models one configurable product question: its type (free numeric, free text, multi-choice
 * numeric or text), its answer list, and its current answer state held as a string, a float and a
 * chosen answer object. ResetAnswer fills that state from the preferred answer first, then the
 * default answer, and otherwise clears it. The CurrentStringValue, CurrentFloatValue,
 * CurrentCustomReportValue and CurrentAnswer setters clone the question as a "before" snapshot
 * when QuestionChange has subscribers, then raise the event with that snapshot and the live
 * instance. Questions are written to and read from XML as child elements carrying a "Value"
 * attribute. Clone builds an independent copy with a fresh GUID and cloned answers.
 */
using ZALDETIA.CommonLibrary.ProductGroups;
using System;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	///  ********************************************************
	///		-22.3.1.1 Product Specification based Product Groups
	///  ********************************************************
	public class ExtensibleMullQuestion : ICloneable, ProductGroupInterface, IInfoLinkEntity
	{

		#region Constructors

		/// <summary>
		/// Delegates to the full constructor: the name "Unassigned", FreeText, visible, no redraw
		/// and no question-change logic.
		/// </summary>
		public ExtensibleMullQuestion()
			: this("Unassigned", QuestionTypes.FreeText, true, false, false)
		{
		}

		public ExtensibleMullQuestion(string displayname)
			: this(displayname, QuestionTypes.FreeText, true, false, false)
		{
		}

		public ExtensibleMullQuestion(string displayname, QuestionTypes questiontype)
			: this(displayname, questiontype, true, false, false)
		{
		}

		/// <summary>
		/// Sets every piece of state explicitly, and the float value starts at -1, which
		/// IsNotAnswered treats as unanswered for FreeNumeric. The string value is assigned null
		/// first and later "", so a new question ends with an empty string, not null. backendname
		/// has no value yet when m_sCommonDescriptor is copied from it, so the descriptor starts
		/// null until the BackendName setter runs.
		/// </summary>
		public ExtensibleMullQuestion(string displayname, QuestionTypes questiontype, bool bvisible, bool causesredraw, bool callquestionchangelogic)
		{
			answers = new ExtensibleMullAnswerList();
			visible = bvisible;
			m_DefaultVisible = visible;
			if (displayname == null)
			{
				displayName = "Unassigned";
			}
			else
			{
				displayName = displayname;
			}
			questionType = questiontype;
			answeredBy = ParadigmPlus.AnsweredBy.UnAnswered;
			causesRedraw = causesredraw;
			callQuestionChangeLogic = callquestionchangelogic;
			m_CurrentAnswer = null;
			m_sCurrentStringValue = null;
			m_sCurrentCustomReportValue = null;
			m_fCurrentFloatValue = -1;
			locked = false;
			layoutquestiontype = LayoutQuestionTypes.Other;
			commonlogicvalue = CommonLogicValues.Normal;
			commonLocked = CommonLock.CheckWindowQuestions;
			bShowInDEC = true;
			bDeleteGlass = false;
			bHasHelp = false;
			bSyncWhenStacking = true;
			bSyncOnSeriesChange = true;
			bExcludeFromHash = false;
			sDefaultAnswer = "";
			bSerialized = true;
			IncludeInAttributeDisplay = false;
			m_sPreferredAnswer = "";
			m_sPreferredAnswerValue = null;
			m_sCurrentStringValue = "";
			iQuestionOrder = 0;
			m_eStopType = StopTypeEnum.None;
			m_eUnansweredStopType = StopTypeEnum.None;
			m_eFilterType = FilteringTypes.NotFiltered;
			m_PreserveOnTransform = false;
			m_sCommonDescriptor = backendname;
			m_bRequireAllUnitsInWindowSetSelected = false;
			// Every new instance gets its own GUID; Clone relies on this too and then replaces it
			// with yet another new GUID.
			questionid = System.Guid.NewGuid();
			iMullOptionID = 0;
			m_bCheckConsistency = false;
			m_bInconCheckLocked = false;
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Written as the "mulloptionid" element only in standard serialization; stock-unit hashing
		/// leaves it out.
		/// </summary>
		public int MullOptionID
		{
			get
			{
				return iMullOptionID;
			}
			set
			{
				iMullOptionID = value;
			}
		}


		#endregion

		#region Public Methods

		/// <summary>
		/// Returns the backend name, so an instance whose backend name was never set prints as
		/// null.
		/// </summary>
		public override string ToString()
		{
			return backendname;
		}

		public bool IncludeInAttributeDisplay
		{
			get
			{
				return m_bIncludeInAttributeDisplay;
			}
			set
			{
				m_bIncludeInAttributeDisplay = value;
			}
		}

		public bool RequireAllUnitsInWindowSetSelected
		{
			get
			{
				return m_bRequireAllUnitsInWindowSetSelected;
			}
			set
			{
				m_bRequireAllUnitsInWindowSetSelected = value;
			}
		}


		public bool Serialized
		{
			get
			{
				return bSerialized;
			}
			set
			{
				bSerialized = value;
			}
		}

		/// <summary>
		/// Created lazily, so the getter never returns null, even after null has been assigned
		/// through the setter. Clone does not carry this list over, so a copy starts with a new
		/// empty one.
		/// </summary>
		public WindowAndStandardList IDs
		{
			get
			{
				if (alIDs == null)
				{
					alIDs = new WindowAndStandardList();
				}
				return alIDs;
			}
			set
			{
				alIDs = value;
			}
		}

		#region ProductGroupInterface Methods and Properties


		public clsProductGroup ActiveProductGroup
		{
			get
			{
				return m_oActiveProductGroup;
			}
			set
			{
				m_oActiveProductGroup = value;
			}
		}
		#endregion

		/// <summary>
		/// Same as TrySetDefaultAnswer, but the success flag is discarded.
		/// </summary>
		public void SetDefaultAnswer()
		{
			TrySetDefaultAnswer();
		}

		/// <summary>
		/// Returns false when DefaultAnswer is null or empty, or when nothing matches. It returns
		/// true once a match is applied, even if that value was already current; in that case
		/// AnsweredBy is left unchanged. For MultiChoiceNumeric a default of "2.50" first matches
		/// an answer whose FloatValue is within five decimals of 2.5. A non-numeric default such as
		/// "WIDE" skips that step and is then compared with each answer's BackendName. In each loop
		/// the first matching answer in list order wins.
		/// </summary>
		public bool TrySetDefaultAnswer()
		{
			float Item1;
			if (DefaultAnswer != null && DefaultAnswer.Length > 0)
			{
				switch (QuestionType)
				{
					case QuestionTypes.FreeNumeric:
						// This parse uses the invariant culture, as the MultiChoiceNumeric branch
						// does, so a default of "1.5" reads the same under any current culture.
						if (float.TryParse(DefaultAnswer, System.Globalization.NumberStyles.Float,
							System.Globalization.CultureInfo.InvariantCulture, out Item1))
						{
							SetCurrentFloatValueAndAnsweredBy(Item1, ParadigmPlus.AnsweredBy.Initialization);
							return true;
						}
						// An unparseable FreeNumeric default falls out of the switch and returns
						// false, leaving the current value untouched.
						break;
					case QuestionTypes.FreeText:
						SetCurrentStringValueAndAnsweredBy(DefaultAnswer, ParadigmPlus.AnsweredBy.Initialization);
						return true;
					case QuestionTypes.MultiChoiceNumeric:
						if (float.TryParse(DefaultAnswer, System.Globalization.NumberStyles.Float,
							System.Globalization.CultureInfo.InvariantCulture, out Item1))
						{
							foreach (ExtensibleMullAnswer oAnswer in Answers)
							{
								if (GeneralMath.EqualWithinFiveDecimals(oAnswer.FloatValue, Item1))
								{
									SetCurrentAnswerAndAnsweredBy(oAnswer, ParadigmPlus.AnsweredBy.Initialization);
									return true;
								}
							}
						}
						foreach (ExtensibleMullAnswer oAnswer in Answers)
						{
							if (oAnswer.BackendName == DefaultAnswer)
							{
								SetCurrentAnswerAndAnsweredBy(oAnswer, ParadigmPlus.AnsweredBy.Initialization);
								return true;
							}
						}
						break;
					// Text choices are matched on StringValue first, with BackendName as the
					// fallback.
					case QuestionTypes.MultiChoiceText:
						foreach (ExtensibleMullAnswer oAnswer in this.Answers)
						{
							if (oAnswer.StringValue == DefaultAnswer)
							{
								SetCurrentAnswerAndAnsweredBy(oAnswer, ParadigmPlus.AnsweredBy.Initialization);
								return true;
							}
						}
						foreach (ExtensibleMullAnswer oAnswer in Answers)
						{
							if (oAnswer.BackendName == DefaultAnswer)
							{
								SetCurrentAnswerAndAnsweredBy(oAnswer, ParadigmPlus.AnsweredBy.Initialization);
								return true;
							}
						}
						break;
				}
			}
			return false;
		}

		/// <summary>
		/// The order is preferences first, then the default answer, then clearing. A question with
		/// a preference never reaches its default.
		/// </summary>
		public void ResetAnswer()
		{
			if (!SetPreferredAnswer() && !TrySetDefaultAnswer())
			{
				ClearAnswer();
			}
		}

		/// <summary>
		/// Takes the "before" snapshot only when someone listens. It then resets the fields
		/// directly rather than through the property setters, so exactly one change event is
		/// raised. That event is raised even if the question was already blank.
		/// </summary>
		public void ClearAnswer()
		{
			ExtensibleMullQuestion orig = null;
			if (QuestionChange != null)
				orig = (ExtensibleMullQuestion)this.Clone();

			AnsweredBy = ParadigmPlus.AnsweredBy.UnAnswered;
			m_CurrentAnswer = null;
			m_fCurrentFloatValue = -1;
			m_sCurrentStringValue = null;
			m_sCurrentCustomReportValue = null;
			raiseChangeEvent(orig);
		}

		/// <summary>
		/// Based only on BackendName, so the backend name must be set, and two questions with the
		/// same backend name hash alike.
		/// </summary>
		public override int GetHashCode()
		{
			return BackendName.GetHashCode();
		}

		public bool SyncWhenStacking
		{
			get
			{
				return bSyncWhenStacking;
			}
			set
			{
				bSyncWhenStacking = value;
			}
		}

		public bool SyncOnSeriesChange
		{
			get
			{
				return bSyncOnSeriesChange;
			}
			set
			{
				bSyncOnSeriesChange = value;
			}
		}

		/// <summary>
		/// Copies this question's state onto each target and counts the copies. The return value is
		/// -1 if nothing was copied. Otherwise it adds one per target for the free types, and one
		/// per matching answer for multi-choice types. Example: three FreeText targets give 3,
		/// while two multi-choice targets where only one has an answer with the current answer's
		/// backend name give 1. A null list returns -1. The switch uses this question's type, not
		/// the target's.
		/// </summary>
		public int SyncQuestions(params ExtensibleMullQuestion[] questionlist)
		{
			int iType = -1;
			if (questionlist != null)
			{
				for (int iCurrQ = 0; iCurrQ < questionlist.Length; iCurrQ++)
				{
					// Copied through the target's property for every type, so the target raises
					// its own change event when the value differs.
					questionlist[iCurrQ].CurrentCustomReportValue = m_sCurrentCustomReportValue;
					switch (questionType)
					{
						case QuestionTypes.FreeNumeric:
							questionlist[iCurrQ].CurrentFloatValue = CurrentFloatValue;
							if (iType < 0)
							{
								iType = 1;
							}
							else
							{
								iType += 1;
							}
							break;
						case QuestionTypes.FreeText:
							questionlist[iCurrQ].CurrentStringValue = CurrentStringValue;
							if (iType < 0)
							{
								iType = 1;
							}
							else
							{
								iType += 1;
							}

							break;
						case QuestionTypes.MultiChoiceNumeric:
						case QuestionTypes.MultiChoiceText:
							// Matches on backend name because each target owns its own answer
							// objects. The match assigns the field directly, so the target raises
							// no event, and its float and string values are not refreshed from the
							// answer.
							foreach (ExtensibleMullAnswer oAnswer in questionlist[iCurrQ].Answers)
							{
								if (m_CurrentAnswer != null &&
									oAnswer.BackendName == m_CurrentAnswer.BackendName)
								{
									questionlist[iCurrQ].m_CurrentAnswer = oAnswer;
									if (iType < 0)
									{
										iType = 1;
									}
									else
									{
										iType += 1;
									}
								}
							}
							break;
					}
					// Copied to every target, even one where no answer matched.
					questionlist[iCurrQ].AnsweredBy = this.AnsweredBy;
				}
			}
			return iType;
		}

		/*	Method: ShowAllAnswers
			*	Description:	Makes all associated answers visible
			* 	Parameters:		<none>
			*/
		public void ShowAllAnswers()
		{
			// Answers can be set to null through its setter; this guard, like the one in
			// HideAllAnswers, tolerates that.
			if (answers != null)
			{
				answers.ShowAllAnswers();
			}
		}

		/*	Method: HideAllAnswers
		*	Description:	Makes all associated answers invisible
		* 	Parameters:		<none>
		*/
		public void HideAllAnswers()
		{
			if (answers != null)
			{
				answers.HideAllAnswers();
			}
		}

		/*	Method: VisibleAnswerCount
		 *	Description:	This method returns the number of visible
		 *					answers that are associated to the question
		 * 	Parameters:		<none>
		 */
		public int VisibleAnswerCount()
		{
			// Unlike ShowAllAnswers and HideAllAnswers, this has no null guard on the answer list.
			return answers.VisibleAnswerCount();
		}

		public ExtensibleMullAnswerList GetVisibleAnswers()
		{
			return answers.GetVisibleAnswers();
		}

		public bool ShowInDEC
		{
			get
			{
				return bShowInDEC;
			}
			set
			{
				bShowInDEC = value;
			}
		}

		#region Persistance related methods

		/*	Method: GetStandardSerialization
		 *	Description: Returns the XML string that represents the question for standard save
		 * 	Parameters:		<none>
		 */
		public void GetStandardSerialization(ref XmlWriter myXmlTextWriter)
		{
			// Uses default serialization parameters, which give the full standard form.
			GetStandardSerialization(myXmlTextWriter, new PKSerializationParams());
		}

		/// <summary>
		/// Writes one "question" element whose children each carry a "Value" attribute, except
		/// "questionid". For stock-unit hashing it keeps only the question IDs, string and float
		/// values and the current answer's IntID, dropping names, flags and order. A null writer
		/// writes nothing.
		/// </summary>
		public void GetStandardSerialization(XmlWriter myXmlTextWriter, PKSerializationParams serParams)
		{
			if (myXmlTextWriter == null)
				return;
			var standardSerialization = !serParams.ForStockUnitHashing;
			myXmlTextWriter.WriteStartElement("question", null);

			if (standardSerialization)
			{
				myXmlTextWriter.WriteStartElement("mulloptionid", null);
				myXmlTextWriter.WriteAttributeString("Value", iMullOptionID.ToString());
				myXmlTextWriter.WriteEndElement();
			}

			// GuidID is written before IntID because the loaders read these attributes by
			// position: index 0 as the GUID and index 1 as the integer ID. GuidID is omitted for
			// hash-code output since it differs per instance and per clone.
			myXmlTextWriter.WriteStartElement("questionid", null);
			if (standardSerialization && !serParams.ForHashCode)
				myXmlTextWriter.WriteAttributeString("GuidID", QuestionID.ToString());

			myXmlTextWriter.WriteAttributeString("IntID", IntQuestionID.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("currentstringvalue", null);
			myXmlTextWriter.WriteAttributeString("Value", CurrentStringValue);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("currentfloatvalue", null);
			// Float output goes through serParams.FloatToString; the loaders read it back with the
			// invariant culture.
			myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(CurrentFloatValue));
			myXmlTextWriter.WriteEndElement();

			if (standardSerialization)
			{
				myXmlTextWriter.WriteStartElement("visible", null);
				myXmlTextWriter.WriteAttributeString("Value", visible.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("displayname", null);
				myXmlTextWriter.WriteAttributeString("Value", displayName.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("backendname", null);
				myXmlTextWriter.WriteAttributeString("Value", backendname.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("questiontype", null);
				myXmlTextWriter.WriteAttributeString("Value", ((int)questionType).ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("convertuom", null);
				myXmlTextWriter.WriteAttributeString("Value", uomConversion.ToString());
				myXmlTextWriter.WriteEndElement();

				// Omitted while unanswered; on load a missing element leaves the existing
				// AnsweredBy as it is.
				if (answeredBy != ParadigmPlus.AnsweredBy.UnAnswered)
				{
					myXmlTextWriter.WriteStartElement("answeredby", null);
					myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)answeredBy));
					myXmlTextWriter.WriteEndElement();
				}

				myXmlTextWriter.WriteStartElement("causesredraw", null);
				myXmlTextWriter.WriteAttributeString("Value", causesRedraw.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("callquestionchangelogic", null);
				myXmlTextWriter.WriteAttributeString("Value", callQuestionChangeLogic.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("questionorder", null);
				myXmlTextWriter.WriteAttributeString("Value", QuestionOrder.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("includeinattributedisplay", null);
				myXmlTextWriter.WriteAttributeString("Value", IncludeInAttributeDisplay.ToString());
				myXmlTextWriter.WriteEndElement();


				myXmlTextWriter.WriteStartElement("CheckConsistency", null);
				myXmlTextWriter.WriteAttributeString("Value", CheckConsistency.ToString());
				myXmlTextWriter.WriteEndElement();


				myXmlTextWriter.WriteStartElement("InconsistencyCheckLocked", null);
				myXmlTextWriter.WriteAttributeString("Value", InconsistencyCheckLocked.ToString());
				myXmlTextWriter.WriteEndElement();

				// Written only when the tolerance differs exactly from the default. Of the two
				// loaders, only the one with a MissingAnswer parameter reads it back.
				if (CompareValueTolerance != COMPARE_VALUE_TOLERANCE_DEFAULT)
				{
					myXmlTextWriter.WriteStartElement("CompareValueTolerance", null);
					myXmlTextWriter.WriteAttributeString("Value", serParams.FloatToString(CompareValueTolerance));
					myXmlTextWriter.WriteEndElement();
				}
			}

			// The current answer is stored by IntID. The display and backend names are added only
			// in standard form, and the MissingAnswer loader uses the display name to report an ID
			// it cannot resolve.
			if (CurrentAnswer != null)
			{
				myXmlTextWriter.WriteStartElement("currentanswer", null);
				myXmlTextWriter.WriteAttributeString("Value", CurrentAnswer.IntID.ToString());
				myXmlTextWriter.WriteEndElement();

				if (standardSerialization)
				{
					myXmlTextWriter.WriteStartElement("currentanswername", null);
					myXmlTextWriter.WriteAttributeString("Value", CurrentAnswer.DisplayName);
					myXmlTextWriter.WriteEndElement();

					myXmlTextWriter.WriteStartElement("currentanswerbackendname", null);
					myXmlTextWriter.WriteAttributeString("Value", CurrentAnswer.BackendName);
					myXmlTextWriter.WriteEndElement();
				}
			}

			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Reads an attribute by position, not by name, so the loaders depend on the attribute
		/// order the writer produces.
		/// </summary>
		private string GetAttrValue(XmlNode node, int Count)
		{
			return node.Attributes.Item(Count).Value;
		}

		/*	Method: LoadStandardSerialization
			 *	Description: Loads a question from Standard XML
			 * 	Parameters:		QuestionNode - The XML node defining the question
			 */
		public void LoadStandardSerialization(XmlNode QuestionNode)
		{
			XmlNode subnode;

			subnode = QuestionNode.SelectSingleNode("questionid");
			if (subnode != null)
			{
				QuestionID = new Guid(GetAttrValue(subnode, 0));
				IntQuestionID = Convert.ToInt32(GetAttrValue(subnode, 1));
			}


			subnode = QuestionNode.SelectSingleNode("mulloptionid");
			if (subnode != null)
			{
				iMullOptionID = Convert.ToInt32(GetAttrValue(subnode, 0));
			}

			subnode = QuestionNode.SelectSingleNode("currentstringvalue");
			if (subnode != null)
				CurrentStringValue = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("currentfloatvalue");
			// Parsed with the invariant culture, so "1.5" loads the same whatever the machine's
			// culture.
			if (subnode != null)
				CurrentFloatValue = Convert.ToSingle(GetAttrValue(subnode, 0), System.Globalization.CultureInfo.InvariantCulture);

			subnode = QuestionNode.SelectSingleNode("visible");
			if (subnode != null)
				visible = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("displayname");
			if (subnode != null)
				displayName = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("backendname");
			if (subnode != null)
				backendname = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("questiontype");
			// The question type is stored as its integer enum value and cast back without a range
			// check.
			if (subnode != null)
				this.questionType = (QuestionTypes)Convert.ToInt32(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("convertuom");
			if (subnode != null)
				this.uomConversion = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("answeredby");
			if (subnode != null)
				this.answeredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("causesredraw");
			if (subnode != null)
				this.causesRedraw = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("callquestionchangelogic");
			if (subnode != null)
				this.callQuestionChangeLogic = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("questionorder");
			if (subnode != null)
				QuestionOrder = Convert.ToInt32(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("includeinattributedisplay");
			if (subnode != null)
				IncludeInAttributeDisplay = bool.Parse(GetAttrValue(subnode, 0));


			subnode = QuestionNode.SelectSingleNode("CheckConsistency");
			if (subnode != null)
				CheckConsistency = bool.Parse(GetAttrValue(subnode, 0));


			subnode = QuestionNode.SelectSingleNode("InconsistencyCheckLocked");
			if (subnode != null)
				InconsistencyCheckLocked = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("currentanswer");
			if (subnode != null)
			{
				// The current answer is assigned through the field: no event is raised, and the
				// loaded string and float values are kept rather than refreshed from the answer.
				// An ID with no match leaves the previous current answer in place.
				int iAnswerID = (Convert.ToInt32(GetAttrValue(subnode, 0)));
				foreach (ExtensibleMullAnswer oAnswer in this.answers)
				{
					if (oAnswer.IntID == iAnswerID)
					{
						this.m_CurrentAnswer = oAnswer;
						break;
					}
				}
			}
		}

		/// <summary>
		/// Same loading steps as the overload above. It also reads CompareValueTolerance and the
		/// info-link elements, and it reports an unresolved current answer through MissingAnswer.
		/// The writer in this class does not emit the info-link elements.
		/// </summary>
		public void LoadStandardSerialization(XmlNode QuestionNode, ref string MissingAnswer)
		{
			XmlNode subnode;
			// Cleared first, so callers see "" whenever the current answer resolved or was absent.
			MissingAnswer = "";

			subnode = QuestionNode.SelectSingleNode("questionid");
			if (subnode != null)
			{
				QuestionID = new Guid(GetAttrValue(subnode, 0));
				IntQuestionID = Convert.ToInt32(GetAttrValue(subnode, 1));
			}


			subnode = QuestionNode.SelectSingleNode("mulloptionid");
			if (subnode != null)
			{
				iMullOptionID = Convert.ToInt32(GetAttrValue(subnode, 0));
			}

			subnode = QuestionNode.SelectSingleNode("currentstringvalue");
			if (subnode != null)
				CurrentStringValue = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("currentfloatvalue");
			if (subnode != null)
				CurrentFloatValue = Convert.ToSingle(GetAttrValue(subnode, 0), System.Globalization.CultureInfo.InvariantCulture);

			subnode = QuestionNode.SelectSingleNode("visible");
			if (subnode != null)
				visible = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("displayname");
			if (subnode != null)
				displayName = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("backendname");
			if (subnode != null)
				backendname = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("questiontype");
			if (subnode != null)
				this.questionType = (QuestionTypes)Convert.ToInt32(GetAttrValue(subnode, 0));


			subnode = QuestionNode.SelectSingleNode("convertuom");
			if (subnode != null)
				this.uomConversion = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("answeredby");
			if (subnode != null)
				this.answeredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("causesredraw");
			if (subnode != null)
				this.causesRedraw = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("callquestionchangelogic");
			if (subnode != null)
				this.callQuestionChangeLogic = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("questionorder");
			if (subnode != null)
				QuestionOrder = Convert.ToInt32(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("includeinattributedisplay");
			if (subnode != null)
				IncludeInAttributeDisplay = bool.Parse(GetAttrValue(subnode, 0));


			subnode = QuestionNode.SelectSingleNode("CheckConsistency");
			if (subnode != null)
				CheckConsistency = bool.Parse(GetAttrValue(subnode, 0));


			subnode = QuestionNode.SelectSingleNode("InconsistencyCheckLocked");
			if (subnode != null)
				InconsistencyCheckLocked = bool.Parse(GetAttrValue(subnode, 0));

			subnode = QuestionNode.SelectSingleNode("CompareValueTolerance");
			if (subnode != null)
				CompareValueTolerance = Convert.ToSingle(GetAttrValue(subnode, 0), System.Globalization.CultureInfo.InvariantCulture);

			subnode = QuestionNode.SelectSingleNode("currentanswer");
			if (subnode != null)
			{
				int iAnswerID = (Convert.ToInt32(GetAttrValue(subnode, 0)));
				var foundInAnswerList = false;
				foreach (ExtensibleMullAnswer oAnswer in this.answers)
				{
					if (oAnswer.IntID == iAnswerID)
					{
						foundInAnswerList = true;
						this.m_CurrentAnswer = oAnswer;
						break;
					}
				}
				if (!foundInAnswerList)
				{
					// The name comes from "currentanswername", which the writer emits only in
					// standard form.
					var nodeName = QuestionNode.SelectSingleNode("currentanswername");
					MissingAnswer = GetAttrValue(nodeName, 0);
				}
			}

			subnode = QuestionNode.SelectSingleNode("InfoLinkURL");
			if (subnode != null)
				InfoLinkURL = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("InfoLinkIconURL");
			if (subnode != null)
				InfoLinkIconURL = GetAttrValue(subnode, 0);

			subnode = QuestionNode.SelectSingleNode("InfoLinkToolTipMessage");
			// The old tooltip element now fills MarketingText.
			if (subnode != null)
				MarketingText = GetAttrValue(subnode, 0);
		}
		#endregion

		/*	Method: Clone
			 *	Description: Provides an Independent and deep copy of the question
			 * 	Parameters:
			*/
		public Object Clone()
		{
			// The constructor reapplies display name, type, visibility and flags; the remaining
			// state is copied field by field afterwards. QuestionChange subscribers are not
			// carried over, so the copy raises no events to the original's listeners. The change
			// snapshots depend on this. LeadTime and the IDs list are not copied.
			ExtensibleMullQuestion copy = new ExtensibleMullQuestion(displayName, questionType, visible, causesRedraw, callQuestionChangeLogic);
			copy.uomConversion = uomConversion;
			copy.locked = locked;
			// The copy's DefaultVisible is set from the original's default, while the constructor
			// already set its current visibility from the raw flag, so both differ where the
			// original's do.
			copy.DefaultVisible = m_DefaultVisible;
			if (CurrentStringValue != null)
			{
				copy.m_sCurrentStringValue = m_sCurrentStringValue;
			}
			if (CurrentCustomReportValue != null)
			{
				copy.m_sCurrentCustomReportValue = m_sCurrentCustomReportValue;
			}
			copy.m_fCurrentFloatValue = m_fCurrentFloatValue;
			copy.GroupID = GroupID;
			copy.answeredBy = answeredBy;
			copy.layoutquestiontype = layoutquestiontype;
			if (backendname != null)
			{
				copy.backendname = backendname;
			}
			// The raw field is copied, not the getter's result, so the filter override is not
			// fixed into the copy.
			copy.CommonLogicValue = commonlogicvalue;
			// A fresh GUID gives the copy its own identity, while IntQuestionID is shared with the
			// original.
			copy.questionid = System.Guid.NewGuid();
			copy.qid = qid;
			copy.iMullOptionID = iMullOptionID;
			copy.CommonLocked = commonLocked;
			copy.ShowInDEC = ShowInDEC;
			copy.DeletesGlass = DeletesGlass;
			copy.HasHelp = HasHelp;
			copy.SyncWhenStacking = bSyncWhenStacking;
			copy.DefinesStandard = bDefinesStandard;
			copy.SyncOnSeriesChange = bSyncOnSeriesChange;
			copy.QuestionOrder = iQuestionOrder;
			copy.ExcludeFromHash = bExcludeFromHash;
			copy.RequireAllUnitsInWindowSetSelected = RequireAllUnitsInWindowSetSelected;

			copy.FilterType = FilterType;
			copy.StopType = m_eStopType;
			copy.UnansweredStopType = m_eUnansweredStopType;
			copy.IncludeInAttributeDisplay = m_bIncludeInAttributeDisplay;
			copy.PreserveOnTransform = m_PreserveOnTransform;
			copy.ActiveProductGroup = ActiveProductGroup;
			copy.m_sCommonDescriptor = m_sCommonDescriptor;
			copy.CheckConsistency = CheckConsistency;
			copy.InconsistencyCheckLocked = InconsistencyCheckLocked;
			copy.CompareValueTolerance = CompareValueTolerance;

			if (sDefaultAnswer != null)
			{
				copy.DefaultAnswer = sDefaultAnswer;
			}
			// Answers are cloned one by one, so changing the copy's answers does not touch the
			// original's list.
			foreach (ExtensibleMullAnswer oAnswer in answers)
			{
				copy.answers.Add(((ExtensibleMullAnswer)oAnswer.Clone()));
			}
			// The copy's current answer is the cloned answer with the same IntID. The loop does
			// not break, so with duplicate IDs the last one wins. If no clone matches, the copy
			// has no current answer.
			if (m_CurrentAnswer != null)
			{
				foreach (ExtensibleMullAnswer oAnswer in copy.Answers)
				{
					if (oAnswer.IntID == m_CurrentAnswer.IntID)
					{
						copy.m_CurrentAnswer = oAnswer;
					}
				}
			}

			copy.InfoLinkURL = this.InfoLinkURL;
			copy.InfoLinkIconURL = this.InfoLinkIconURL;
			copy.MarketingText = this.MarketingText;
			copy.AllowDrawingPreview = this.AllowDrawingPreview;
			return copy;
		}


		public bool PreserveOnTransform
		{
			get
			{
				return m_PreserveOnTransform;
			}
			set
			{
				m_PreserveOnTransform = value;
			}
		}


		public bool IsMultiChoice()
		{
			return this.questionType == QuestionTypes.MultiChoiceNumeric ||
				   this.questionType == QuestionTypes.MultiChoiceText;
		}

		public bool IsNotAnswered()
		{
			return IsNotAnswered(false);
		}
		/// <summary>
		/// A hidden question counts as answered unless SkipVisibilityCheck is true. For
		/// FreeNumeric, a stored value of exactly -1 reads as unanswered. For FreeText, " " counts
		/// as unanswered. For multi-choice, a missing answer or a blank answer does. Any other type
		/// returns false.
		/// </summary>
		public bool IsNotAnswered(bool SkipVisibilityCheck)
		{
			bool bNotAnswered = false;

			if (SkipVisibilityCheck || this.Visible)
			{
				switch (this.QuestionType)
				{
					case QuestionTypes.FreeNumeric:
						if (this.CurrentFloatValue == -1)
						{
							bNotAnswered = true;
						}
						break;
					case QuestionTypes.FreeText:
						if (string.IsNullOrWhiteSpace(this.CurrentStringValue))
						{
							bNotAnswered = true;
						}
						break;
					case QuestionTypes.MultiChoiceNumeric:
						if (CurrentAnswer == null || this.CurrentAnswer.IsBlankAnswer())
						{
							bNotAnswered = true;
						}
						break;
					case QuestionTypes.MultiChoiceText:
						if (CurrentAnswer == null || this.CurrentAnswer.IsBlankAnswer())
						{
							bNotAnswered = true;
						}
						break;
				}
			}
			return bNotAnswered;
		}

		/// <summary>
		/// An answer that is null or hidden is invalid.
		/// </summary>
		public bool IsAssignedAnswerValid()
		{
			var valid = true;

			if (CurrentAnswer == null)
			{
				valid = false;
			}
			else
			{
				if (!CurrentAnswer.Visible)
				{
					valid = false;
				}
			}
			return valid;
		}

	   /// <summary>
	   /// Only multi-choice questions are checked. If the current answer is null or hidden, the
	   /// first visible answer in list order takes its place and is marked as Initialization. The
	   /// method returns false only when no answer is visible, and then the current answer is left
	   /// alone. Free types always return true.
	   /// </summary>
	   public bool ValidateCurrentAnswer()
		{
			switch (QuestionType)
			{
				case QuestionTypes.MultiChoiceNumeric:
				case QuestionTypes.MultiChoiceText:
					if (!IsAssignedAnswerValid())
					{
						foreach (ExtensibleMullAnswer oAnswer in Answers)
						{
							if (oAnswer.Visible)
							{
								this.CurrentAnswer = oAnswer;
								AnsweredBy = ParadigmPlus.AnsweredBy.Initialization;
								return true;
							}
						}
						return false;
					}
					break;
			}
			return true;
		}

		/// <summary>
		/// Returns false when the list's indexer finds nothing or the answer is already current.
		/// Only a real change updates AnsweredBy.
		/// </summary>
		public bool SetCurrentAnswerAndAnsweredBy(string sourceAnswerName, AnsweredBy answeredBy)
		{
			ExtensibleMullAnswer answer;
			answer = Answers[sourceAnswerName];
			if (answer != null && answer != CurrentAnswer)
			{
				this.CurrentAnswer = answer;
				this.AnsweredBy = answeredBy;
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Unlike the overload above, this never touches AnsweredBy and returns true even when the
		/// answer was already current.
		/// </summary>
		public bool SetCurrentAnswer(String SourceAnswerName)
		{
			ExtensibleMullAnswer oMullAns = Answers[SourceAnswerName];
			if (oMullAns != null)
			{
				CurrentAnswer = oMullAns;
				return true;
			}
			return false;
		}


		public Guid GroupID
		{
			get
			{
				return gGroupID;
			}
			set
			{
				gGroupID = value;
			}
		}
		public string DefaultAnswer
		{
			get
			{
				return sDefaultAnswer;
			}
			set
			{
				sDefaultAnswer = value;
			}
		}


		public bool ExcludeFromHash
		{
			get
			{
				return bExcludeFromHash;
			}
			set
			{
				bExcludeFromHash = value;
			}
		}

		public string PreferredAnswer
		{
			get
			{
				return m_sPreferredAnswer;
			}
			set
			{
				m_sPreferredAnswer = value;
			}
		}

		public string PreferredAnswerValue
		{
			get
			{
				return m_sPreferredAnswerValue;
			}
			set
			{
				m_sPreferredAnswerValue = value;
			}
		}

		/// <summary>
		/// AnsweredBy is set to Preferences through the field before the value is applied. The
		/// value itself goes through the properties, so a change event can fire.
		/// </summary>
		public bool SetPreferredAnswer()
		{
			ExtensibleMullAnswer PrefAnswer;
			string PrefStringValue;
			float PrefFloatValue;
			bool bResult = GetPreferredAnswer(out PrefAnswer, out PrefStringValue, out PrefFloatValue);
			if (bResult)
			{
				answeredBy = ParadigmPlus.AnsweredBy.Preferences;

				switch (questionType)
				{
					case QuestionTypes.FreeNumeric:
						CurrentFloatValue = PrefFloatValue;
						break;
					case QuestionTypes.FreeText:
						CurrentStringValue = PrefStringValue;
						break;
					case QuestionTypes.MultiChoiceNumeric:
					case QuestionTypes.MultiChoiceText:
						CurrentAnswer = PrefAnswer;
						break;
				}
			}
			return bResult;
		}

		/// <summary>
		/// Uses two inputs: PreferredAnswer, matched as a display text, and PreferredAnswerValue.
		/// It returns false at once when both are null or empty. Numeric parsing uses float.Parse
		/// with the current culture, trying the value first and then the answer text; a null or
		/// unparseable input is caught and the next option tried. FreeText always succeeds with
		/// PreferredAnswer, even if only PreferredAnswerValue was set.
		/// </summary>
		public bool GetPreferredAnswer(out ExtensibleMullAnswer PrefAnswer, out string PrefStringValue, out float PrefFloatValue)
		{
			bool bResult = false;
			PrefAnswer = null;
			PrefStringValue = null;
			PrefFloatValue = -1;
			if ((m_sPreferredAnswerValue == null || m_sPreferredAnswerValue.Length == 0) &&
				(m_sPreferredAnswer == null || m_sPreferredAnswer.Length == 0))
			{
				return false;
			}
			switch (questionType)
			{
				case QuestionTypes.FreeNumeric:
					try
					{
						PrefFloatValue = float.Parse(m_sPreferredAnswerValue);
						bResult = true;
					}
					catch
					{
						try
						{
							PrefFloatValue = float.Parse(m_sPreferredAnswer);
							bResult = true;
						}
						catch
						{
						}
					}
					break;
				case QuestionTypes.FreeText:
					PrefStringValue = m_sPreferredAnswer;
					bResult = true;
					break;
				// For each answer in turn, an exact float match is tried first, then a trimmed,
				// upper-cased DisplayName compared against either input. Example: preferred value
				// "36" picks the answer with FloatValue 36, and a preference of " wide " picks
				// DisplayName "Wide".
				case QuestionTypes.MultiChoiceNumeric:
					string UpAnswerDisplayValue = string.Empty;
					if (m_sPreferredAnswer != null)
					{
						UpAnswerDisplayValue = m_sPreferredAnswer.Trim().ToUpper();
					}
					string UpAnswerBackendValue = string.Empty;
					if (m_sPreferredAnswerValue != null)
					{
						UpAnswerBackendValue = m_sPreferredAnswerValue.Trim().ToUpper();
					}
					float FloatValue = 0;
					bool floatValueOK = false;
					try
					{
						FloatValue = float.Parse(m_sPreferredAnswerValue);
						floatValueOK = true;
					}
					catch
					{
						try
						{
							FloatValue = float.Parse(m_sPreferredAnswer);
							floatValueOK = true;
						}
						catch
						{ }
					}
					foreach (ExtensibleMullAnswer testAnswer in Answers)
					{
						if (floatValueOK)
						{
							// This is exact equality, unlike the five-decimal tolerance used by
							// TrySetDefaultAnswer.
							if (testAnswer.FloatValue == FloatValue)
							{
								PrefAnswer = testAnswer;
								bResult = true;
								break;
							}
						}
						string DisplayValue = testAnswer.DisplayName.Trim().ToUpper();
						if (DisplayValue == UpAnswerDisplayValue || DisplayValue == UpAnswerBackendValue)
						{
							PrefAnswer = testAnswer;
							bResult = true;
							break;
						}
					}
					break;
				// Text choices are matched only by display name, using the same trimmed,
				// upper-cased comparison.
				case QuestionTypes.MultiChoiceText:
					string UpAnswerDisplayValue1 = string.Empty;
					if (m_sPreferredAnswer != null)
					{
						UpAnswerDisplayValue1 = m_sPreferredAnswer.Trim().ToUpper();
					}
					string UpAnswerBackendValue1 = string.Empty;
					if (m_sPreferredAnswerValue != null)
					{
						UpAnswerBackendValue1 = m_sPreferredAnswerValue.Trim().ToUpper();
					}
					foreach (ExtensibleMullAnswer testAnswer in Answers)
					{
						string DisplayValue = testAnswer.DisplayName.Trim().ToUpper();
						if (DisplayValue == UpAnswerDisplayValue1 || DisplayValue == UpAnswerBackendValue1)
						{
							PrefAnswer = testAnswer;
							bResult = true;
							break;
						}
					}
					break;
			}
			return bResult;
		}

		public int QuestionOrder
		{
			get
			{
				return iQuestionOrder;
			}
			set
			{
				iQuestionOrder = value;
			}
		}


		public bool Locked
		{
			get
			{
				return locked;
			}
			set
			{
				locked = value;
			}
		}

		public bool HasHelp
		{
			get
			{
				return bHasHelp;
			}
			set
			{
				bHasHelp = value;
			}
		}

		/// <summary>
		/// Any filter type other than NotFiltered or CategoryGroup forces NeverDisplay, whatever value is
		/// stored.
		/// </summary>
		public CommonLogicValues CommonLogicValue
		{
			get
			{
				CommonLogicValues lRetVal = commonlogicvalue;
				if (m_eFilterType != FilteringTypes.NotFiltered
					&& m_eFilterType != FilteringTypes.CategoryGroup
				   )
				{
					lRetVal = CommonLogicValues.NeverDisplay;
				}
				return lRetVal;
			}
			// Stores the raw value; the filter override applies only when reading.
			set
			{
				commonlogicvalue = value;
			}
		}

		public bool DefinesStandard
		{
			get
			{
				return this.bDefinesStandard;
			}
			set
			{
				bDefinesStandard = value;
			}
		}
		public CommonLock CommonLocked
		{
			get
			{
				return commonLocked;
			}
			set
			{
				commonLocked = value;
			}
		}

		/// <summary>
		/// Sets the value of <see cref="CurrentStringValue"/> and sets
		/// <see cref="AnsweredBy"/> if value has been changed.
		/// </summary>
		/// <param name="value"></param>
		/// <param name="answeredBy"></param>
		public void SetCurrentStringValueAndAnsweredBy(string value, AnsweredBy answeredBy)
		{
			// Leaving AnsweredBy alone when the value is equal keeps its earlier source when the
			// same value is applied again.
			if (this.CurrentStringValue != value)
			{
				this.CurrentStringValue = value;
				this.AnsweredBy = answeredBy;
			}
		}

		public string CurrentStringValue
		{
			get
			{
				return m_sCurrentStringValue;
			}
			// Nothing happens when the value is unchanged. Otherwise the snapshot is taken before
			// the assignment, so listeners receive the old state and the new state.
			set
			{
				if (m_sCurrentStringValue != value)
				{
					ExtensibleMullQuestion orig = null;
					if (QuestionChange != null)
						orig = (ExtensibleMullQuestion)this.Clone();

					m_sCurrentStringValue = value;
					raiseChangeEvent(orig);
				}
			}
		}

		// The currentanswer represents the backend name
		// of the current answer
		public string CurrentAnswerBackendName
		{
			// Null when no answer is chosen.
			get
			{
				if (m_CurrentAnswer == null)
				{
					return null;
				}
				else
				{
					return m_CurrentAnswer.BackendName;
				}
			}
		}

		public string CurrentCustomReportValue
		{
			get
			{
				return m_sCurrentCustomReportValue;
			}
			set
			{
				// Follows the same pattern as the string setter: no event when equal, snapshot
				// before the change.
				if (m_sCurrentCustomReportValue != value)
				{
					ExtensibleMullQuestion orig = null;
					if (QuestionChange != null)
						orig = (ExtensibleMullQuestion)this.Clone();

					m_sCurrentCustomReportValue = value;
					raiseChangeEvent(orig);
				}
			}
		}

		/// <summary>
		/// Sets the value of <see cref="CurrentFloatValue"/> and sets
		/// <see cref="AnsweredBy"/> if value has been changed.
		/// </summary>
		/// <param name="answer"></param>
		/// <param name="answeredBy"></param>
		public void SetCurrentFloatValueAndAnsweredBy(float answer, AnsweredBy answeredBy)
		{
			// Exact float comparison, so 2.5 replaced by 2.5 leaves AnsweredBy unchanged.
			if (this.CurrentFloatValue != answer)
			{
				this.CurrentFloatValue = answer;
				this.AnsweredBy = answeredBy;
			}
		}

		public float CurrentFloatValue
		{
			get
			{
				return m_fCurrentFloatValue;
			}
			set
			{
				// Exact comparison, so only a real change makes a snapshot and raises the event.
				if (m_fCurrentFloatValue != value)
				{
					ExtensibleMullQuestion orig = null;
					if (QuestionChange != null)
						orig = (ExtensibleMullQuestion)this.Clone();

					m_fCurrentFloatValue = value;
					raiseChangeEvent(orig);
				}
			}
		}

		/// <summary>
		/// Sets the value of <see cref="CurrentAnswer"/> and sets
		/// <see cref="AnsweredBy"/> if value has been changed.
		/// </summary>
		/// <param name="answer"></param>
		/// <param name="answeredBy"></param>
		public void SetCurrentAnswerAndAnsweredBy(ExtensibleMullAnswer answer, AnsweredBy answeredBy)
		{
			if (this.CurrentAnswer != answer)
			{
				this.CurrentAnswer = answer;
				this.AnsweredBy = answeredBy;
			}
		}

		public ExtensibleMullAnswer CurrentAnswer
		{
			get
			{
				return m_CurrentAnswer;
			}

			// Assigning null drops only the reference: no event is raised and the string, float
			// and report values remain, unlike ClearAnswer. A non-null answer also copies its
			// custom report value, plus its FloatValue for MultiChoiceNumeric or its StringValue
			// for MultiChoiceText. Example: an answer with FloatValue 2.5 makes CurrentFloatValue
			// 2.5. These are field writes, so a single event is raised.
			set
			{
				if (m_CurrentAnswer != value)
				{
					if (value == null)
					{
						m_CurrentAnswer = value;
					}
					else
					{
						ExtensibleMullQuestion orig = null;
						if (QuestionChange != null)
							orig = (ExtensibleMullQuestion)this.Clone();

						m_CurrentAnswer = value;
						if (m_CurrentAnswer != null)
						{
							this.m_sCurrentCustomReportValue = m_CurrentAnswer.CustomReportValue;
							switch (QuestionType)
							{
								case QuestionTypes.MultiChoiceNumeric:
									this.m_fCurrentFloatValue = m_CurrentAnswer.FloatValue;
									break;
								case QuestionTypes.MultiChoiceText:
									this.m_sCurrentStringValue = m_CurrentAnswer.StringValue;
									break;
							}
						}
						raiseChangeEvent(orig);
					}
				}
			}
		}
		public string BackendName
		{
			get
			{
				return backendname;
			}
			// Setting the backend name also overwrites CommonDescriptor. To give the descriptor a
			// different value, set it after the backend name.
			set
			{
				backendname = value;
				m_sCommonDescriptor = value;
			}
		}

		public LayoutQuestionTypes LayoutQuestionType
		{
			get
			{
				return layoutquestiontype;
			}
			set
			{
				layoutquestiontype = value;
			}
		}

		public Guid QuestionID
		{
			get
			{
				return questionid;
			}
			set
			{
				questionid = value;
			}
		}

		public int IntQuestionID
		{
			get
			{
				return qid;
			}
			set
			{
				qid = value;
			}
		}

		public int LeadTime
		{
			get
			{
				return leadtime;
			}
			set
			{
				leadtime = value;
			}
		}

		public bool Visible
		{
			// A CategoryGroup filter makes the question visible whatever its flag. Any other
			// filter except NotFiltered hides it. Example: visible=true with FilterType
			// CategoryGroup gives true, and with any other filtered type gives false.
			get
			{
				if (m_eFilterType == FilteringTypes.CategoryGroup)
				{
					return true;
				}
				else
				{
					return this.visible &&
						   (m_eFilterType == FilteringTypes.NotFiltered);
				}
			}
			set
			{
				// Stores the raw flag, which the filter can override when reading.
				this.visible = value;
			}
		}

		public bool DefaultVisible
		{
			get
			{
				return m_DefaultVisible;
			}
			set
			{
				m_DefaultVisible = value;
			}
		}


		public ExtensibleMullAnswerList Answers
		{
			get
			{
				return answers;
			}
			// May be set to null; VisibleAnswerCount, GetVisibleAnswers and the loaders do not
			// guard against that.
			set
			{
				answers = value;
			}
		}

		public string DisplayName
		{
			get
			{
				return displayName;
			}
			set
			{
				displayName = value;
			}
		}

		public QuestionTypes QuestionType
		{
			get
			{
				return questionType;
			}
			set
			{
				questionType = value;
			}

		}

		public bool UOMConversion
		{
			get
			{
				return uomConversion;
			}

			set
			{
				uomConversion = value;
			}
		}

		public AnsweredBy AnsweredBy
		{
			get
			{
				return answeredBy;
			}
			// A plain assignment; it raises no change event.
			set
			{
				answeredBy = value;
			}
		}

		public bool CausesRedraw
		{
			get
			{
				return causesRedraw;
			}
			set
			{
				causesRedraw = value;
			}
		}

		public bool CallQuestionChangeLogic
		{
			get
			{
				return callQuestionChangeLogic;
			}
			set
			{
				callQuestionChangeLogic = value;
			}
		}

		public bool DeletesGlass
		{
			get
			{
				return bDeleteGlass;
			}
			set
			{
				bDeleteGlass = value;
			}
		}

		public StopTypeEnum StopType
		{
			get
			{
				return m_eStopType;
			}
			set
			{
				m_eStopType = value;
			}
		}

		public StopTypeEnum UnansweredStopType
		{
			get
			{
				return m_eUnansweredStopType;
			}
			set
			{
				m_eUnansweredStopType = value;
			}
		}

		#endregion 
		#region Private members

		// Fields
		bool visible;
		/// <summary>
		/// The visibility given at construction, kept apart from the live flag.
		/// </summary>
		bool m_DefaultVisible;
		string displayName;
		int iMullOptionID;
		QuestionTypes questionType;
		WindowAndStandardList alIDs = null;
		bool uomConversion;
		bool causesRedraw;
		bool callQuestionChangeLogic;


		ExtensibleMullAnswerList answers;

		string m_sCurrentStringValue;
		string m_sCurrentCustomReportValue;
		/// <summary>
		/// -1 marks "no numeric answer" for FreeNumeric questions.
		/// </summary>
		float m_fCurrentFloatValue;
		/// <summary>
		/// Expected to be one of the objects in answers; SyncQuestions and Clone resolve it by
		/// backend name or IntID for that reason.
		/// </summary>
		ExtensibleMullAnswer m_CurrentAnswer;
		bool locked;
		/// <summary>
		/// questionid is unique per instance and per clone, while qid is the integer ID shared with
		/// clones and written as IntID.
		/// </summary>
		Guid questionid;
		int qid;
		int leadtime;
		LayoutQuestionTypes layoutquestiontype;
		string backendname;
		CommonLogicValues commonlogicvalue;
		bool bDeleteGlass = false;
		bool bHasHelp = false;
		bool bSyncOnSeriesChange = true;
		string sDefaultAnswer = "";
		bool bSerialized = true;
		bool m_bRequireAllUnitsInWindowSetSelected = false;
		bool m_bIncludeInAttributeDisplay = false;
		bool bDefinesStandard = false;
		CommonLock commonLocked = CommonLock.CheckWindowQuestions;
		bool bShowInDEC = true;
		int iQuestionOrder = 0;
		bool bSyncWhenStacking = true;
		Guid gGroupID;
		bool bExcludeFromHash = false;
		StopTypeEnum m_eStopType = StopTypeEnum.None;
		StopTypeEnum m_eUnansweredStopType = StopTypeEnum.None;
		FilteringTypes m_eFilterType = FilteringTypes.NotFiltered;
		bool m_PreserveOnTransform = false;
		AnsweredBy answeredBy;

		private clsProductGroup m_oActiveProductGroup = null;

		/// <summary>
		/// The first argument is a clone taken before the change, and the second is the live,
		/// already-changed question. The snapshot is made only while subscribers exist, so a raised
		/// event never carries a null original.
		/// </summary>
		public delegate void QuestionChangedHandler(ExtensibleMullQuestion originalquestion,
												 ExtensibleMullQuestion changedquestion);

		public event QuestionChangedHandler QuestionChange;

		/// <summary>
		/// Called after the field has been updated; if nobody listens, nothing is raised.
		/// </summary>
		private void raiseChangeEvent(ExtensibleMullQuestion orig)
		{
			if (QuestionChange != null)
				QuestionChange(orig, this);
		}

		/// <summary>
		/// Inputs to GetPreferredAnswer; when both are null or empty, no preference applies.
		/// </summary>
		string m_sPreferredAnswer = "";
		string m_sPreferredAnswerValue = null;
		#endregion

		// mp-8976. This is a space for each product class to store info which will help with various spec to SU matching use cases
		// Eg: Ply spec to SU matching (The funky case could be for example glass where we may want the layout question to match the SU
		// but the not the glass question)
		string m_sCommonDescriptor;

		public string CommonDescriptor
		{
			get
			{
				return m_sCommonDescriptor;
			}

			set
			{
				m_sCommonDescriptor = value;
			}
		}


		/// <summary>
		/// Affects the Visible and CommonLogicValue getters, not the stored values behind them.
		/// </summary>
		public FilteringTypes FilterType
		{
			get
			{
				return m_eFilterType;
			}
			set
			{
				m_eFilterType = value;
			}
		}


		bool m_bCheckConsistency;
		public bool CheckConsistency
		{
			get
			{
				return m_bCheckConsistency;
			}
			set
			{
				m_bCheckConsistency = value;
			}
		}

		bool m_bInconCheckLocked;
		public bool InconsistencyCheckLocked
		{
			get
			{
				return m_bInconCheckLocked;
			}
			set
			{
				m_bInconCheckLocked = value;
			}
		}

		// The tolerance used when comparing FloatValues for attribute and dependency expression checking.
		float m_fCompareValueTolerance = COMPARE_VALUE_TOLERANCE_DEFAULT;
		/// <summary>
		/// Compared exactly against the default during serialization, so any other value, however
		/// close, is written out.
		/// </summary>
		public float CompareValueTolerance
		{
			get
			{
				return m_fCompareValueTolerance;
			}
			set
			{
				if (m_fCompareValueTolerance != value)
				{
					m_fCompareValueTolerance = value;
				}
			}
		}

		public const float COMPARE_VALUE_TOLERANCE_DEFAULT = 0.0001f;

		#region IInfoLinkEntity Members
		public string InfoLinkURL { get; set; }
		public string InfoLinkIconURL { get; set; }

		/// <summary>
		/// An alias kept for the interface; it reads and writes MarketingText.
		/// </summary>
		[Obsolete("Question info link tooltip now serves as question marketing text.")]
		public string InfoLinkToolTipMessage
		{
			get
			{
				return MarketingText;
			}
			set
			{
				MarketingText = value;
			}
		}

		public bool AllowDrawingPreview { get; set; }

		/// <summary>
		/// True only for a non-null, non-empty URL.
		/// </summary>
		public bool InfoLinkDefined()
		{
			return !string.IsNullOrEmpty(InfoLinkURL);
		}

		public bool InfoLinkIconDefined()
		{
			return !string.IsNullOrEmpty(InfoLinkIconURL);
		}

		[Obsolete("Question info link tooltip now serves as question marketing text.")]
		public bool InfoLinkToolTipMessageDefined()
		{
			// Always false, whatever MarketingText holds.
			return false;
		}
		#endregion

		#region IInfoLinkEntity Members

		/// <summary>
		/// Filled from the "InfoLinkToolTipMessage" element on load and copied by Clone.
		/// </summary>
		public string MarketingText { get; set; }

		#endregion
	}
}
