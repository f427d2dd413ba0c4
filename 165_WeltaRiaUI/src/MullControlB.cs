/*
 * Shows the properties of one or more selected mulls as editable questions in a single property
 * panel, and passes the user's edits to the business layer. Callers run Initialize first, then
 * hand mulls or mull IDs to a Display method, and all of these end in DisplayMullsPrivate.
 * DisplayMullsPrivate validates the mulls, rebuilds the panel's one category of questions and
 * records in UserHasChoices whether anything is editable. When the user changes a value, the
 * panel's change event is routed by question ID to a handler, which calls the business layer and
 * then OnPropertyChanged. OnPropertyChanged raises PropertyChanged and redisplays the mulls itself
 * if no subscriber did so.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using DorroTo.PropControl;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;
using WeltaRia.CommonQAManagement;

namespace WeltaRia.UI
{
	/// <summary>
	/// Wraps one PropControl. Every display goes through DisplayMullsPrivate, and m_lMulls holds
	/// the list currently shown, or null when the panel is hidden.
	/// </summary>
	public class MullControlB : UserControl
	{
		/// <summary>
		/// Raised by OnPropertyChanged after a mull has been changed. A subscriber may call a
		/// Display method from here, and then this control does not redisplay a second time.
		/// </summary>
		public delegate void OnPropertyChangeHandler();
		public event OnPropertyChangeHandler PropertyChanged;

		/// <summary>
		/// Lets the host decide what a Tab that leaves the panel does. The result of the subscriber
		/// is returned to the PropControl.
		/// </summary>
		public delegate bool ProcessPropControlTabHandler(bool Forward, bool HasNextControl);
		public event ProcessPropControlTabHandler ProcessPropControlTab;
		
      /// <summary>
      /// Built again on every non-empty display from the shown mulls, and passed to every
      /// business-layer call made by the display and the change handlers.
      /// </summary>
      private MullHelper[] m_oMullHelpers;
	  private ParadigmPlusAppConfig m_oAppConfig;
	  private AWindowGroup m_oWG;
	  /// <summary>
	  /// True while DisplayMullsPrivate rebuilds the panel. Change events raised by the panel
	  /// during that time are ignored.
	  /// </summary>
	  private bool m_bUpdating;
	  /// <summary>
	  /// Handshake with OnPropertyChanged: set false before PropertyChanged is raised and set true
	  /// by any display started from it, so a false value afterwards means nobody redisplayed.
	  /// </summary>
	  private bool m_bUpdateCalledByPropChange;
      /// <summary>
      /// Counts validation failures for the same set of mulls across nested displays. It is reset
      /// when the set changes or when a display finishes.
      /// </summary>
      private int m_iDisplayFailCount;

      /// <summary>
      /// Stored in the Tag of each extensible question's panel item, so that HandleQuestionChange
      /// can get the question back from the change event.
      /// </summary>
      private class ExtensibleMullQuestionTag
      {
         public ExtensibleMullQuestion oQ;
      }

      #region NEW PROPERTIES
         /// <summary>
         /// When set, auto-advance is enabled on the panel and this window set is passed to the
         /// business layer on type, option, value and mirror changes.
         /// </summary>
         public AWindowset NewlyStackedWS { get; set; }
         public bool IgnoreStackingLock { get; set; }
         /// <summary>
         /// Reset to false at the start of every display and set true by the type, option and value
         /// builders when an unlocked item offers a real choice. The mirror and extensible
         /// questions never set it.
         /// </summary>
         public bool UserHasChoices { get; private set; }
      #endregion
		
      private MullList m_lMulls;
	  private NumericDisplayParameters m_oNumericDisplayParameters;
	  private System.ComponentModel.IContainer components;
	  private PropControl propControl1;

		public MullControlB()
		{
			InitializeComponent();
		}
		
		/// <summary>
		/// Must run before any display or change handling, because those read the config, window
		/// group and display parameters without null checks.
		/// </summary>
		public void Initialize( AWindowGroup WG, NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig appConfig ) 
		{
			m_oAppConfig = appConfig;
			m_oWG = WG;
			m_oNumericDisplayParameters = NumericDisplayParameters;
			// The panel's help and auto-advance settings come from the app config. The designer
			// defaults are replaced here.
			propControl1.HelpDisabled = m_oAppConfig.UseGraphicDec;
			propControl1.AutoAdvanceToAnyProperty = m_oAppConfig.AutoAdvanceToAnyProperty;
			propControl1.ProcessTab += new PropControl.ProcessTabHandler( propControl1_ProcessTab );
		}

		
		/// <summary>
		/// With no subscriber to ProcessPropControlTab, it returns false to the panel.
		/// </summary>
		bool propControl1_ProcessTab( bool Forward, bool HasNextControl )
		{
			if( ProcessPropControlTab == null )
				return false;
			else
				return ProcessPropControlTab( Forward, HasNextControl );
		}

		public void SetupStyles(bool ShowCategories)
		{
			propControl1.SetupStyle( ShowCategories );
		}
		
		/// <summary>
		/// Returns the panel's hidden selected ID, which a caller can pass to SelectProperty after
		/// a redisplay to select the same question again.
		/// </summary>
		public Guid GetSelectedPropertyID()
		{
			return propControl1.HiddenSelectedID;
		}
		
		public void SelectProperty( Guid ID )
		{
			propControl1.SelectControl( ID, false );
		}

		public void ClearPropControlSelection()
		{
			propControl1.ClearSelections();
		}

		public void GotoFirstUnlockedControl() 
		{
			// Skipped while the control is being disposed, so a late call does not reach a panel
			// that is being torn down.
			if( !this.Disposing )
				propControl1.GotoFirstUnlockedControl();
		}

		public void SelectFirstAutoAdvanceControl(bool DoNotThrowEvent)
		{
			propControl1.SelectFirstAutoAdvanceControl(DoNotThrowEvent);
		}

		public void UserKey(Keys key, bool DoNotThrowEvent, bool DoNotLoopSearch)
		{
			// F6 moves to the previous control, F7 to the next, and F8 to the next auto-advance
			// control. Any other key is ignored.
			switch( key )
			{
				case Keys.F6:
					propControl1.GotoPrevControl();
					break;
				case Keys.F7:
					propControl1.GotoNextControl();
					break;
				case Keys.F8:
					propControl1.GotoNextAutoAdvanceControl(DoNotThrowEvent, DoNotLoopSearch);
					break;
			}
		}
		
        public bool TrySelectNextControl()
        {
            // Moves only when the panel reports a following control, so the caller can tell from
            // the result whether focus stayed put.
            if (propControl1.HasNextControl())
            {
                propControl1.GotoNextControl();
                return true;
            }
            return false;
        }

		public void GotoPrevControl()
		{
			propControl1.GotoPrevControl();
		}
		
		public void GotoNextControl()
		{
			propControl1.GotoNextControl();
		}

        public void RedisplayMulls()
        {
            // Shows the stored list again. If m_lMulls is null, DisplayMullsPrivate gets null and
            // the panel stays hidden.
            DisplayMullsPrivate(m_lMulls);
        }

        public void RedisplayMullOrReplacement()
        {
            // With nothing shown, this only makes sure the panel is hidden.
            if (m_lMulls == null)
            {
                DisplayMullsPrivate(null);
                return;
            }

            // Each stored mull is looked up again in the window group by ID, so a mull object
            // replaced there is shown in its place. A mull that is no longer found is dropped, and
            // if every mull is dropped the empty list hides the panel.
            MullList NewMulls = new MullList(m_lMulls.Count);
            foreach (Mull oMull in m_lMulls)
            {
                AWindowset oWS;
                Mull oM = m_oWG.FindMullByID(oMull.MullID, out oWS);

                if (oM != null)
                    NewMulls.Add(oM);
            }

            DisplayMullsPrivate(NewMulls);
        }

		public void DisplayMull( Mull Mull ) 
		{
			DisplayMullPrivate( Mull );
		}

		public void DisplayMulls(MullList Mulls) 
		{
			DisplayMullsPrivate( Mulls );
		}

		/// <summary>
		/// An ID that the window group cannot find gives null, which DisplayMullPrivate turns into
		/// an empty list, so the panel is hidden.
		/// </summary>
		public void DisplayMull(Guid MullID) 
		{
			AWindowset oWS;
			Mull oM = m_oWG.FindMullByID(MullID, out oWS);
			DisplayMullPrivate(oM);
		}

		public void DisplayMulls(List<Guid> MullIDs)
		{
			// IDs that are not found are skipped. For example, three IDs with one unknown show two
			// mulls.
			MullList oMulls = new MullList(MullIDs.Count);
			foreach (Guid ID in MullIDs)
			{
				AWindowset oWS;
				Mull oM = m_oWG.FindMullByID(ID, out oWS);
				if (oM != null)
					oMulls.Add(oM);
			}
			DisplayMullsPrivate(oMulls);
		}

		private void DisplayMullPrivate( Mull oM ) 
		{
			// Always passes a list, never null, so a missing mull goes through the empty-list path
			// in DisplayMullsPrivate.
			MullList oMulls = new MullList(1);
			
			if (oM != null)
				oMulls.Add(oM);
			DisplayMullsPrivate( oMulls );
		}

		private void DisplayMullsPrivate( MullList Mulls ) 
		{
			// Both flags are set before anything else. The first blocks panel change events during
			// the rebuild, and the second tells a pending OnPropertyChanged that a redisplay has
			// taken place.
			m_bUpdating = true;
            m_bUpdateCalledByPropChange = true;
            UserHasChoices = false;

            // enable autoadvance only if both newlystackedws is nonnull
            propControl1.EnableAutoAdvance = NewlyStackedWS != null;

            // For efficiency we need to ignore the validation loop that happens below the FIRST time this method 
            // is called after the mulls are chosen. 
            if ( m_lMulls != null && m_lMulls.Count > 0 && Mulls != null && m_lMulls.Count == Mulls.Count)
            {
                // We search here since the Mulls may be the same count, but not the same object - rare, but you never know.
                // also, on auto gen the mulls will be swapped out from under this class.
                // This method is called from the finish routine as well where we know a selected mull must be left, so we don't
                // need to worry about removed mulls.
                foreach ( Mull oM in m_lMulls )
                {
                    // The MullList indexer is looked up by ID, and null means the stored mull is
                    // not in the new list. Any such miss, a count change, or no stored list resets
                    // the failure count. Redisplaying the same set, as the nested calls from
                    // validation do, keeps the count.
                    if ( Mulls[oM.MullID] == null )
                    {
                        m_iDisplayFailCount = 0;
                        break;
                    }
                }
            }
            else
            {
                m_iDisplayFailCount = 0;
            }
			
            // if mulls came in as nothing, dont show any thing.
			if (Mulls == null || Mulls.Count == 0) 
			{
				// Clearing m_lMulls here also makes later panel change events return at once in
				// propControl1_PropertyChanged.
				m_lMulls = null;
				m_oMullHelpers = null;
                propControl1.Visible = false;
			    m_bUpdating = false;
				return;
			}

			m_lMulls = new MullList(Mulls); //so that the passed in mulls array isn't altered.

			// The orientation of the first mull alone chooses the value question names, even when
			// several mulls are shown.
			MullOrientations MullOrientation = Mulls[0].MullOrientation;

			m_oMullHelpers = BusinessLogicMulls.CreateMullHelpers( Mulls, this.NewlyStackedWS, m_oWG ); // Data access stuff.

            // The first argument is true while fewer than four failures have been counted for this
            // set (0 to 3) and false from the fifth try on. On a failure, OnPropertyChanged leads
            // to a nested display. That nested display clears m_bUpdating when it ends, so this
            // outer pass stops without building the panel again.
            if (!BusinessLogicMulls.ValidateMulls( m_iDisplayFailCount < 4, m_oWG, m_oMullHelpers, AnsweredBy.Code )) // throws away selected texture answers, replaces moot mulls.
            {
                m_iDisplayFailCount++;
                OnPropertyChanged();
                if (!m_bUpdating)
                    return; // we have caused a recursive call. Exit this one.
            }

            // The panel state is saved before the clear and restored after the new category is
            // added, with the previous selection picked again.
            propControl1.SaveState();
			propControl1.ClearMe();
			propControl1.SuspendLayout();

			// Every question built below goes into this one category.
			PropCategoryItem Cat = new PropCategoryItem(CommonData.MullFolderTitle); 

            // One lock value, computed for all the mulls together, is applied to the type, option
            // and value questions.
            bool LockMulls = BusinessLogicMulls.CalculateAllLock(Mulls, IgnoreStackingLock, m_oMullHelpers);
            
			// Passed to AddQuestion, which locks window-set-level extensible questions when this
			// is false.
			bool AllMullsInWindowsetSelected = BusinessLogicMulls.AllMullsInWindowsetSelected( m_lMulls, m_oWG );

			MullTypeList Types;
			MullTypes Type = BusinessLogicMulls.GetMullType( out Types, m_oMullHelpers );
			AddMullTypeQuestion( Cat, Types, LockMulls, Type );

			MullOption CommonOption;
			List<MullOption> AlternateOptions;
			// The option question is added only when the business layer reports that options apply
			// to the current type.
			if( BusinessLogicMulls.AddMullOptions( out CommonOption, out AlternateOptions, Type, m_oMullHelpers, m_oAppConfig ) )
				AddMullOptionQuestion( Cat, AlternateOptions, LockMulls, CommonOption );

			bool AllAllowCustom = m_lMulls.AllAllowCustomValue;
			// Passed to AddMullValueQuestions as its UseDropDown argument.
			bool AnyAllowStandard = m_lMulls.AnyAllowStandardValue;

			AnswerList Answers;
			bool Custom;
			MullAnswer CommonAnswer;
			float CommonFitting;

			// Custom reports whether the common answer is a custom value. In that case
			// CommonFitting holds that value, or the unknown-answer code that
			// AddMullValueQuestions checks for.
			Answers = BusinessLogicMulls.GetCommonMullAnswers( m_lMulls, out Custom, out CommonAnswer, out CommonFitting, m_oMullHelpers );
				
			AddMullValueQuestions( Cat, Answers, LockMulls, AllAllowCustom, AnyAllowStandard, Custom, CommonAnswer, CommonFitting, MullOrientation );
			
		    bool CanShowMirror = true;
			CommonMirrorAnswer CurrentAnswer = CommonMirrorAnswer.AnswerUnknown;
			if( BusinessLogicMulls.AddMirrorMullQuestion( out CurrentAnswer, out CanShowMirror, m_oMullHelpers ) )
				AddMirrorQuestion( Cat, CurrentAnswer, CanShowMirror || LockMulls);

			if (m_oAppConfig.UseExtendedMullDatabaseStructure)
			{
				// A single mull shows the visible questions of its selected option. Several mulls
				// show only their common questions, marked as common so that an unknown answer is
				// shown as differing.
				if (m_lMulls.Count == 1)
				{
					foreach (ExtensibleMullQuestion oQ in m_lMulls[0].QuestionsForSelectedOption.VisibleQuestions)
						AddQuestion(Cat, oQ, AllMullsInWindowsetSelected, false);
				}
				else
				{
                    var commonQs = BusinessLogicMulls.GetCommonQuestionsForExtensibleMulls(m_lMulls, false, null, m_oWG);
					foreach (ExtensibleMullQuestion oQ in commonQs)
						AddQuestion(Cat, oQ, AllMullsInWindowsetSelected, true);
				}
			}

			propControl1.AddCategory(Cat);
			propControl1.ResumeLayout();
			propControl1.UpdateMe();
			propControl1.RestoreState();
			propControl1.ReselectSelectedControl();
			propControl1.Visible = true;

            // A finished display resets the failure count, so the next failure starts again with
            // the count at zero.
            m_iDisplayFailCount = 0;
			m_bUpdating = false;

		}
		
		private void AddMullTypeQuestion( PropCategoryItem Cat, MullTypeList Types, bool LockMull, MullTypes CurrentAnswer )
		{
			// The question label comes from config. The current answer and each list entry use the
			// business layer's display name for the type.
			string QuestionName = m_oAppConfig.MullTypeQuestionName;
			string MullTypeDisplayName = BusinessLogicMulls.GetDisplayName( CurrentAnswer, m_oAppConfig );
			
			PropAttributeItem oPAI = new PropAttributeItem( QuestionName, MullTypeDisplayName );
			oPAI.ID = BusinessLogicMulls.MULLTYPE_QUESTION_ID;
			oPAI.Type = PropAttributeType.DropList;
			oPAI.Locked = LockMull;

			foreach( MullTypes Type in Types )
				oPAI.Values.Add( new PropListAnswer(  BusinessLogicMulls.GetDisplayName( Type, m_oAppConfig ), (int)Type ) );

			oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType( m_lMulls.MullTypeStopType, ( m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked ) );

            // This counts as a choice only when the item is unlocked and offers two or more types.
            if (oPAI.Values.Count > 1 && !oPAI.Locked)
                UserHasChoices = true;

			Cat.AttributePropItems.Add( oPAI );
		}
		
		private void AddMullOptionQuestion( PropCategoryItem Cat, List<MullOption> Options, bool LockMull, MullOption CurrentAnswer )
		{
			string QuestionName = m_oAppConfig.MullOptionQuestionName;
			string MullOptionName;

			// An unknown current option shows as blank for one mull and as the differ text for
			// several.
			if( CurrentAnswer == null )
                MullOptionName = m_lMulls.Count == 1 ? string.Empty : BusinessLogicMulls.ANSWERS_DIFFER;
			else
				MullOptionName = CurrentAnswer.DisplayName;
			
			PropAttributeItem oPAI = new PropAttributeItem( QuestionName, MullOptionName );
			oPAI.ID = BusinessLogicMulls.MULLOPTION_QUESTION_ID;
			oPAI.Type = PropAttributeType.DropList;
			oPAI.Locked = LockMull;
			
			foreach( MullOption oO in Options )
				oPAI.Values.Add( new PropListAnswer( oO.DisplayName, oO.MullID ) );
			
			oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType( m_lMulls.MullTypeStopType, ( m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked ) );

            if (oPAI.Values.Count > 1 && !oPAI.Locked)
                UserHasChoices = true;

			Cat.AttributePropItems.Add( oPAI );
		}

		private void AddMullValueQuestions( PropCategoryItem Cat, AnswerList Answers, bool LockMull, bool AllowCustom, bool UseDropDown, bool CurrentAnswerIsCustom, MullAnswer CurrentAnswer, float CurrentCustomAnswer, MullOrientations MullOrientation )
		{
			// Unit conversion for the standard answers follows the first mull only.
			bool ConvertUOM = m_lMulls[0].ConvertUOM;
			
			string CurrentAnswerDisplayName;
			string CurrentCustomAnswerDisplayName;

			if(CurrentAnswerIsCustom) 
			{
				CurrentAnswerDisplayName = BusinessLogicMulls.CUSTOMMULLVALUE_ANSWER_DISPNAME;
                if (CurrentCustomAnswer == -666.666F) // this is a code for not knowing the current answer, our deepest darkest secret.
				{
					CurrentCustomAnswerDisplayName = BusinessLogicMulls.ANSWERS_DIFFER;
				}
				else
				{
					// Custom values are always converted, with true passed where the standard
					// answers use ConvertUOM.
					CurrentCustomAnswerDisplayName = GeneralMath.DoFrontEndConversion( m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, true, m_oNumericDisplayParameters.FractionTolerance, CurrentCustomAnswer );
					// A custom value of exactly 0 that converts to an empty string is shown as
					// "0", so the field does not look unanswered.
					if( CurrentCustomAnswer == 0 && CurrentCustomAnswerDisplayName.Length == 0 )
						CurrentCustomAnswerDisplayName = "0";
				}
			} 
			else
			{
                // This might happen on auto gen. (temporarily), but will be corrected on the next automatic call to validate.
                if (CurrentAnswer == null)
                    CurrentAnswerDisplayName = BusinessLogicMulls.ANSWERS_DIFFER;
                else
					CurrentAnswerDisplayName = GeneralMath.DoFrontEndConversion( m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, CurrentAnswer.DisplayName );

				CurrentCustomAnswerDisplayName = null;
			}

			string NameQuestion;
			string NameCustom;
			BusinessLogicMulls.GetQuestionNames( MullOrientation, out NameQuestion, out NameCustom, m_oAppConfig );

			// The extended structure shows a droplist of standard answers, with a custom entry
			// added to it when custom values are allowed. A separate text field for the custom
			// value appears only when the current answer is already custom.
			if (m_oAppConfig.UseExtendedMullDatabaseStructure)
			{
				PropAttributeItem oPAI = new PropAttributeItem( NameQuestion, CurrentAnswerDisplayName );
				oPAI.ID = BusinessLogicMulls.MULLVALUE_QUESTION_ID;

				oPAI.Type = PropAttributeType.DropList;

			    oPAI.Locked = LockMull;
				// Null as the question makes the business layer work out alternate attributes for
				// these fixed mull value questions.
				AddAlternateAttributes(oPAI, null);

				foreach( MullAnswer oA in Answers )
				{
					string TmpAnswerDisplayName = GeneralMath.DoFrontEndConversion( m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oA.DisplayName );
					oPAI.Values.Add( new PropListAnswer( TmpAnswerDisplayName, oA.ID ) );
				}
				
				// Picking this entry is sent to HandleStandardValueChange with the custom answer's
				// ID, which the business layer then handles.
				if( AllowCustom ) 
					oPAI.Values.Add( new PropListAnswer( BusinessLogicMulls.CUSTOMMULLVALUE_ANSWER_DISPNAME, BusinessLogicMulls.CUSTOMMULLVALUE_ANSWER_ID ) );

				oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType( m_lMulls.MullTypeStopType, ( m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked ) );
				Cat.AttributePropItems.Add( oPAI );

				if(CurrentAnswerIsCustom)
				{
					oPAI = new PropAttributeItem( NameCustom, CurrentCustomAnswerDisplayName );
					oPAI.ID = BusinessLogicMulls.CUSTOMMULLVALUE_QUESTION_ID;
					oPAI.Type = PropAttributeType.EditText;
					oPAI.Locked = LockMull;
					AddAlternateAttributes(oPAI, null);
					oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType( m_lMulls.CustomMullValueStopType, ( m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked ) );
					Cat.AttributePropItems.Add( oPAI );
				}
			}
			else
			{
				// One field carries both the standard and the custom value. Its type is DropList when
				// no custom value is allowed, DropDown when custom and standard values are
				// both allowed, and EditText when only custom is allowed.
				string CurrentDisplayName = (CurrentAnswerIsCustom) ? CurrentCustomAnswerDisplayName : CurrentAnswerDisplayName;

				// When the current answer is custom, the field shows the converted custom value,
				// or the differ text for the unknown code, in place of a list name.
				PropAttributeItem oPAI = new PropAttributeItem( NameQuestion, CurrentDisplayName );
				oPAI.ID = BusinessLogicMulls.MULLVALUE_QUESTION_ID;

				if( !AllowCustom ) 
					oPAI.Type = PropAttributeType.DropList;
				else if( UseDropDown ) 
					oPAI.Type = PropAttributeType.DropDown;
				else
					oPAI.Type = PropAttributeType.EditText;

				oPAI.Locked = LockMull;
				AddAlternateAttributes(oPAI, null);

				foreach( MullAnswer oA in Answers )
				{
					string TmpAnswerDisplayName = GeneralMath.DoFrontEndConversion( m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, ConvertUOM, m_oNumericDisplayParameters.FractionTolerance, oA.DisplayName );
					oPAI.Values.Add( new PropListAnswer( TmpAnswerDisplayName, oA.ID ) );
				}

				// One field stands for both values, so its colour uses the stricter of the value
				// and custom stop types.
				oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType( CommonFunctions.GetStricterStopType( m_lMulls.MullValueStopType, m_lMulls.CustomMullValueStopType ), ( m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked ) );
				Cat.AttributePropItems.Add( oPAI );
			}

            // With custom values allowed, an unlocked field always counts as a choice. Otherwise
            // it counts only with the drop-down flag and more than one answer. For example, two
            // answers and no custom gives true, and one answer gives false.
            if (!LockMull && (AllowCustom || (UseDropDown && Answers.Count > 1)))
                UserHasChoices = true;
		}
		
		private void AddMirrorQuestion( PropCategoryItem Cat, CommonMirrorAnswer CurrentAnswer, bool LockMirror )
		{
			string QuestionName;
			string MirrorAnswer;

			// The business layer maps the current common answer to both the label and the shown
			// text, including the case where the mulls differ.
			BusinessLogicMulls.GetMirrorQuestionValues( CurrentAnswer, out QuestionName, out MirrorAnswer, m_oAppConfig );

			PropAttributeItem oPAI = new PropAttributeItem( QuestionName, MirrorAnswer );
			oPAI.ID = BusinessLogicMulls.MULLMIRROR_QUESTION_ID;
			oPAI.Type = PropAttributeType.DropList;
			oPAI.Locked = LockMirror;

			// The list values are the integer values of CommonMirrorAnswer. HandleMirrorChange receives
			// them back through IntID.
			oPAI.Values.Add( new PropListAnswer( BusinessLogicMulls.MIRROR_NO_DISPLAYNAME, (int)CommonMirrorAnswer.No ) );
            oPAI.Values.Add(new PropListAnswer(BusinessLogicMulls.MIRROR_YES_DISPLAYNAME, (int)CommonMirrorAnswer.Yes));
			
			Cat.AttributePropItems.Add( oPAI );
		}

		private void AddQuestion(PropCategoryItem Cat, ExtensibleMullQuestion oQ, bool AllMullsInWSSelected, bool IsCommonQuestion)
		{
			// A null question adds nothing. Question types other than the four handled below also
			// add nothing.
			if (oQ == null)
				return;

			PropAttributeItem oPAI;

			// Every item added here gets this tag, so HandleQuestionChange can cast the Tag of any
			// extensible question back to its question.
			ExtensibleMullQuestionTag oTag = new ExtensibleMullQuestionTag();

			string CurrentAnswerDisplayName;
			switch (oQ.QuestionType)
			{
				case QuestionTypes.AnswerList:
					if (oQ.CurrentAnswer == null)
					{
						if (IsCommonQuestion)
							CurrentAnswerDisplayName = BusinessLogicMulls.ANSWERS_DIFFER;
                        else
                            CurrentAnswerDisplayName = string.Empty;
                    }
					else
						CurrentAnswerDisplayName = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion, m_oNumericDisplayParameters.FractionTolerance, oQ.CurrentAnswer.DisplayName);
					
					oPAI = new PropAttributeItem(oQ.DisplayName, CurrentAnswerDisplayName);
					oPAI.Type = PropAttributeType.DropList;

				    oPAI.Locked = oQ.Locked;

				    // In mull extended we have to lock any extensible mull question that 
				    // RequiresAllUnitsInWindowSetSelected, if not all mulls in the selected window
				    // are selected, because that question represents a window set level option.
				    if (oQ.RequireAllUnitsInWindowSetSelected && !AllMullsInWSSelected)
				        oPAI.Locked = true;

					oPAI.ID = oQ.QuestionID;
					AddAlternateAttributes(oPAI, oQ);
				    
					oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, (m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked));

					if( oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined() )
					{
						oPAI.InfoLinkURL = oQ.InfoLinkURL;
						// The icon path joins the configured images folder and the question's icon
						// value with a backslash. It is set only when both the link and the icon
						// are defined.
						oPAI.InfoLinkIcon = m_oWG.DataAccess.ConfiguratorImagesPath + @"\" + oQ.InfoLinkIconURL;
					}

					foreach (ExtensibleMullAnswer oA in oQ.Answers.VisibleAnswers)
					{
						PropListAnswer oPLA = new PropListAnswer();
						oPLA.DisplayName = GeneralMath.DoFrontEndConversion(m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion, m_oNumericDisplayParameters.FractionTolerance, oA.DisplayName);
						// The answer's integer ID comes back as IntID in HandleQuestionChange.
						oPLA.IntID = oA.IntID;
						oPAI.Values.Add(oPLA);
					}

					oTag.oQ = oQ;
					oPAI.Tag = oTag;

					Cat.AttributePropItems.Add(oPAI);
					break;
				case QuestionTypes.Float:
					string CurrentFloatDisplayName;
					// The unknown-value code is shown as differing only for common questions. For
					// a single mull's question it is converted and shown as a number.
					if( IsCommonQuestion && (oQ.CurrentFloatValue == -666.666F))
						CurrentFloatDisplayName = BusinessLogicMulls.ANSWERS_DIFFER;
					else
						CurrentFloatDisplayName = GeneralMath.DoFrontEndConversion( m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, oQ.UOMConversion, m_oNumericDisplayParameters.FractionTolerance, oQ.CurrentFloatValue);

					oPAI = new PropAttributeItem(oQ.DisplayName, CurrentFloatDisplayName);
					oPAI.Type = PropAttributeType.EditText;

				    oPAI.Locked = oQ.Locked;

				    // In mull extended we have to lock any extensible mull question that 
				    // RequiresAllUnitsInWindowSetSelected, if not all mulls in the selected window
				    // are selected, because that question represents a window set level option.
				    if (oQ.RequireAllUnitsInWindowSetSelected && !AllMullsInWSSelected)
				        oPAI.Locked = true;

					oPAI.ID = oQ.QuestionID;
					AddAlternateAttributes(oPAI, oQ);
					oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, (m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked));

					if( oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined() )
					{
						oPAI.InfoLinkURL = oQ.InfoLinkURL;
						oPAI.InfoLinkIcon = m_oWG.DataAccess.ConfiguratorImagesPath + @"\" + oQ.InfoLinkIconURL;
					}

					oTag.oQ = oQ;
					oPAI.Tag = oTag;
					Cat.AttributePropItems.Add(oPAI);
					break;
				case QuestionTypes.ExtendedAnswerValue:
					if (oQ.CurrentAnswer == null)
					{
						if (IsCommonQuestion)
							CurrentAnswerDisplayName = BusinessLogicMulls.ANSWERS_DIFFER;
						else
							CurrentAnswerDisplayName = string.Empty;
					}
					else
						CurrentAnswerDisplayName = oQ.CurrentAnswer.DisplayName;
					
					oPAI = new PropAttributeItem(oQ.DisplayName, CurrentAnswerDisplayName);
					oPAI.Type = PropAttributeType.DropList;
					oPAI.ID = oQ.QuestionID;
					oPAI.Locked = oQ.Locked;

				    // In mull extended we have to lock any extensible mull question that 
				    // RequiresAllUnitsInWindowSetSelected, if not all mulls in the selected window
				    // are selected, because that question represents a window set level option.
				    if (oQ.RequireAllUnitsInWindowSetSelected && !AllMullsInWSSelected)
				        oPAI.Locked = true;

					AddAlternateAttributes(oPAI, oQ);

					oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, (m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked));

					if (oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined())
					{
						oPAI.InfoLinkURL = oQ.InfoLinkURL;
						oPAI.InfoLinkIcon = m_oWG.DataAccess.ConfiguratorImagesPath + @"\" + oQ.InfoLinkIconURL;
					}

					foreach (ExtensibleMullAnswer oA in oQ.Answers.VisibleAnswers)
					{
						PropListAnswer oPLA = new PropListAnswer();
						oPLA.DisplayName = oA.DisplayName;
						oPLA.IntID = oA.IntID;
						oPAI.Values.Add(oPLA);
					}

					oTag.oQ = oQ;
					oPAI.Tag = oTag;
					Cat.AttributePropItems.Add(oPAI);
					break;
				case QuestionTypes.String:
					// String questions show the stored text unchanged, with no differ text and no
					// conversion.
					oPAI = new PropAttributeItem(oQ.DisplayName, oQ.CurrentStringValue);
					oPAI.Type = PropAttributeType.EditText;
				    oPAI.Locked = oQ.Locked;
				    // In mull extended we have to lock any extensible mull question that 
				    // RequiresAllUnitsInWindowSetSelected, if not all mulls in the selected window
				    // are selected, because that question represents a window set level option.
				    if (oQ.RequireAllUnitsInWindowSetSelected && !AllMullsInWSSelected)
				        oPAI.Locked = true;
					oPAI.ID = oQ.QuestionID;
					AddAlternateAttributes(oPAI, oQ);
					oPAI.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, (m_oAppConfig != null && m_oAppConfig.UseGrayBackgroundForLockedFields && oPAI.Locked));

					if( oQ.InfoLinkDefined() && oQ.InfoLinkIconDefined() )
					{
						oPAI.InfoLinkURL = oQ.InfoLinkURL;
						oPAI.InfoLinkIcon = m_oWG.DataAccess.ConfiguratorImagesPath + @"\" + oQ.InfoLinkIconURL;
					}

					oTag.oQ = oQ;
					oPAI.Tag = oTag;
					Cat.AttributePropItems.Add(oPAI);
					break;
			}
		}

		private void AddAlternateAttributes(PropAttributeItem oPAI, ExtensibleMullQuestion Question)
		{
			AdditionalAttribute[] AlternateAttributes = null;

			// The returned alternate value is set even when no extra attributes come back. The
			// array of extra items is built only when the out array is non-null.
			oPAI.AlternateAttributeValue = BusinessLogicMulls.GetAlternateAttributes(Question, oPAI.Attribute, m_lMulls, out AlternateAttributes, m_oWG, m_oAppConfig);

			if (AlternateAttributes != null)
			{
				List<PropAttributeItem> oPAIs = new List<PropAttributeItem>();
				foreach (AdditionalAttribute oAA in AlternateAttributes)
				{
					// Each additional attribute becomes a plain name and value item, with no ID,
					// type or lock set.
					PropAttributeItem oNewPAI = new PropAttributeItem(oAA.Name, oAA.Value);
					oPAIs.Add(oNewPAI);
				}
				oPAI.AlternateAttributes = oPAIs.ToArray();
			}
		}

		private void propControl1_PropertyChanged( object o, PropChangeEventArgs EA)
		{
			//These are caused by tabbing and such. We don't want to deal with that.
			if( EA.Attribute == null)
				return;

			//these are something we can cause programmatically.
			//Attention required on PropertyChanged event for
			//these to get our event.
			if( m_lMulls == null)
				return;

			if( m_bUpdating == true ) 
				return;
			
			// With no newly stacked window set, the change is dropped if any shown mull is no
			// longer the same object the window group holds for its ID. This stops stale objects
			// from being written to.
			if( NewlyStackedWS == null)
			{
				foreach( Mull oM in m_lMulls) 
				{
					AWindowset oWs;
					if( oM != m_oWG.FindMullByID(oM.MullID, out oWs) )
					{
						return;
					}
				}
			}

			//We have to check the main property control below, as things like Help will come through.

			if( EA.Attribute.ID == BusinessLogicMulls.MULLTYPE_QUESTION_ID )
				HandleTypeChange( EA );
			else if( EA.Attribute.ID == BusinessLogicMulls.MULLOPTION_QUESTION_ID )
				HandleOptionChange( EA );
			else if( EA.Attribute.ID == BusinessLogicMulls.MULLVALUE_QUESTION_ID )
				HandleStandardValueChange( EA );
			else if( EA.Attribute.ID == BusinessLogicMulls.CUSTOMMULLVALUE_QUESTION_ID )
				HandleCustomValueChange( EA );
			else if( EA.Attribute.ID == BusinessLogicMulls.MULLMIRROR_QUESTION_ID )
				HandleMirrorChange( EA );
			else
				HandleQuestionChange(EA);
		}

		private void propControl1_PropInfoLinkClicked(string InfoLinkURL)
		{
			// The viewer's owner and icon come from ParentForm, so the control is expected to sit
			// on a form when a link is clicked.
			InfoLinkViewerForm.LaunchInfoLinkViewerForm(InfoLinkURL, m_oAppConfig, this.ParentForm, this.ParentForm.Icon, m_oWG.DataAccess.ConfiguratorImagesPath, null);
		}

		#region ExtendedQ's

		private void HandleQuestionChange(PropChangeEventArgs EA)
		{
			ExtensibleMullQuestionTag oTag = (ExtensibleMullQuestionTag)EA.Attribute.Tag;
			// Text-entry questions have no list answer, so 0 is passed as the answer ID along with
			// the typed string.
			int AnswerID = 0;
			if(EA.ListAnswer != null)
				AnswerID = EA.ListAnswer.IntID;

			// Results other than applied or rejected cause neither a change event nor a redisplay.
			switch( BusinessLogicMulls.HandleQuestionChange(oTag.oQ, EA.StringAnswer, AnswerID, IgnoreStackingLock, true, m_oMullHelpers, m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, AnsweredBy.User) )
			{
				case HandleQuestionChangeResult.AnswerApplied:
					OnPropertyChanged();
					break;
				// AnswerRejected means the business layer refused the value, so the panel is rebuilt to
				// show the stored value again.
				case HandleQuestionChangeResult.AnswerRejected:
					RedisplayMulls();
					break;
			}
		}
		#endregion
		
		private void HandleTypeChange(PropChangeEventArgs EA)
		{
			if(EA.ListAnswer != null)
			{
				// The list integer is the MullTypes value stored by AddMullTypeQuestion. A null
				// list answer changes nothing.
				BusinessLogicMulls.HandleTypeChange((MullTypes)EA.ListAnswer.IntID, this.NewlyStackedWS, IgnoreStackingLock, true, m_oMullHelpers, AnsweredBy.User);
				OnPropertyChanged();
			}
		}

		private void HandleOptionChange(PropChangeEventArgs EA)
		{
			if( EA.ListAnswer != null )
			{
				BusinessLogicMulls.HandleOptionChange(EA.ListAnswer.IntID, this.NewlyStackedWS, IgnoreStackingLock, true, m_oMullHelpers, AnsweredBy.User);
				OnPropertyChanged();
			}
		}

		private void HandleStandardValueChange( PropChangeEventArgs EA)
		{
			// When the event has only text, it is matched exactly against the shown list names.
			// For example, typed "12" matching the entry "12" becomes a standard answer, while
			// "12.5" with no matching entry is treated as a custom value below.
			if(EA.ListAnswer == null)
			{
				// The string is all we have here. Yikes.
				// This happens on autogen. Set the listanswer
				if(EA.StringAnswer != null)
				{
					foreach (PropListAnswer oLA in EA.Attribute.Values)
					{
						if (oLA.DisplayName == EA.StringAnswer)
						{
							EA.ListAnswer = oLA;
							break;
						}
					}
				}
			}

			if( EA.ListAnswer != null)
			{
				switch( BusinessLogicMulls.HandleStandardValueChange( EA.ListAnswer.ID, EA.StringAnswer, this.NewlyStackedWS, IgnoreStackingLock, m_lMulls, true, m_oMullHelpers, m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, AnsweredBy.User) )
				{
					case HandleQuestionChangeResult.AnswerApplied:
						OnPropertyChanged();
						break;
					case HandleQuestionChangeResult.AnswerRejected:
						RedisplayMulls();
						break;
				}
			}
			else
			{
				// Text that matched no list entry is sent on as a custom value. Null text ends up
				// doing nothing there.
				HandleCustomValueChange( EA);
			}
		}
		
		private void HandleCustomValueChange( PropChangeEventArgs EA)
		{
			// A null string ends the handling with no business call and no event.
			if( EA.StringAnswer != null)
			{
				switch( BusinessLogicMulls.HandleCustomValueChange( EA.StringAnswer, m_lMulls, this.NewlyStackedWS, IgnoreStackingLock, true, m_oMullHelpers, m_oNumericDisplayParameters.ConvertMeasurementValues, m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, AnsweredBy.User) )
				{
					case HandleQuestionChangeResult.AnswerApplied:
						OnPropertyChanged();
						break;
					case HandleQuestionChangeResult.AnswerRejected:
						RedisplayMulls();
						break;
				}
			}
		}

		private void HandleMirrorChange( PropChangeEventArgs EA)
		{
			if( EA.ListAnswer != null)
			{
				// The integer is the CommonMirrorAnswer value stored by AddMirrorQuestion.
				BusinessLogicMulls.HandleMirrorChange(EA.ListAnswer.IntID, this.NewlyStackedWS, IgnoreStackingLock, true, m_oMullHelpers, AnsweredBy.User);
				OnPropertyChanged();
			}
		}

		private void OnPropertyChanged() 
		{
			// Cleared before subscribers run. Any Display call they make sets the flag back to
			// true through DisplayMullsPrivate.
			m_bUpdateCalledByPropChange = false;
			//let the UI know that we have changed something on the server.
            if (PropertyChanged != null)
                PropertyChanged();
			// Still false means no subscriber redisplayed, so the panel is rebuilt here from
			// m_lMulls to show the changed values.
			if( m_bUpdateCalledByPropChange == false ) //we need to forcibly update since the event wasn't raised.
				RedisplayMulls();
		}

		#region Component Designer generated code
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the designer's components container is disposed here. The panel is a child
			// control and is disposed with the base UserControl.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( MullControlB ) );
			this.propControl1 = new PropControl();
			this.SuspendLayout();
			// 
			// propControl1
			// 
			this.propControl1.AutoAdvanceToAnyProperty = false;
			this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources( this.propControl1, "propControl1" );
			this.propControl1.EnableAutoAdvance = true;
			this.propControl1.GoToNextControlOnEnter = true;
			this.propControl1.HelpDisabled = false;
			this.propControl1.HideSelection = true;
			this.propControl1.Name = "propControl1";
			this.propControl1.SelectedID = new System.Guid( "00000000-0000-0000-0000-000000000000" );
			this.propControl1.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler( this.propControl1_PropertyChanged );
			this.propControl1.PropAttributeInfoLinkClicked += new DorroTo.PropControl.PropControl.OnPropControlClicked( this.propControl1_PropInfoLinkClicked );
			this.propControl1.PropCategoryInfoLinkClicked += new DorroTo.PropControl.PropControl.OnPropControlClicked( this.propControl1_PropInfoLinkClicked );
			// 
			// MullControlB
			// 
			resources.ApplyResources( this, "$this" );
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add( this.propControl1 );
			this.Name = "MullControlB";
			this.ResumeLayout( false );
		}
		#endregion
	}
}
