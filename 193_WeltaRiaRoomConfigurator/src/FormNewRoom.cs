using System;
using System.ComponentModel;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using DorroTo.PropControl;


namespace WeltaRia.RoomConfigurator
{
	public class FormNewRoom : System.Windows.Forms.Form
	{
		private ARoom m_oRoom;		
		private WeltaRia.BusinessLogic.NumericDisplayParameters m_oNumericDisplayParameters;
		
		public FormNewRoom(ARoom oRoom, WeltaRia.BusinessLogic.NumericDisplayParameters NumericDisplayParameters, System.Drawing.Icon appIcon)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();	
			
			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_bNoUINeeded = true;

			
			m_oRoom = oRoom;
			m_oNumericDisplayParameters = NumericDisplayParameters;

			if (appIcon != null)
			{		
				Icon = appIcon;		
			}

			propControl1.PropertyChanged += new PropControl.OnPropertyChangeHandler(OnPropChanged);
			this.Shown += new System.EventHandler(FormNewRoom_Shown);

			UpdateQuestions();
		}

		//catch the Shown event that is fired off when the dialog is
		//displayed for the first time
		private void FormNewRoom_Shown(object sender, System.EventArgs e)
		{
			// Focus is moved on Shown, not in the constructor, because the controls must already
			// be displayed before focus can go to them.
			propControl1.GotoFirstUnlockedControl();
		}

		private struct CustomQuestionTag
		{
			public Question oQ;

			public CustomQuestionTag(Question q)
			{
				this.oQ = q;
			}
		}
						
		private System.Windows.Forms.Panel pnlPropControl;
		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
		private System.Windows.Forms.HelpProvider hpHelpProvider;

		//Help File stuff
		private const string HELP_FILE_NAME = "CenterPoint.chm";		
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		private DorroTo.PropControl.PropControl propControl1;
		
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		public bool NoUINeeded
		{
			get { return m_bNoUINeeded; }

		}
		bool m_bNoUINeeded;
		

		//This makes our questions visible to the user
		private void UpdateQuestions()
		{
			// Save off the space
			this.propControl1.SaveState();
		
			//give the dialog all questions and it sets their answers
			this.propControl1.ClearMe();
			this.propControl1.SuspendLayout();
			PropCategoryItem oPCI;

			oPCI = new PropCategoryItem("Room Questions");
			this.propControl1.AddCategory(oPCI);

			foreach (Question oQ in m_oRoom.RoomQuestions)
			{
				//because we are using our forms as data entry forms we want to stick each quesation 
				//on its own sheet of paper, the propCategoryItem is like a piece of paper 
				//the attributes added into that category will be shown on that paper

				if (oQ.Visible)
				{
					AddQuestion(oQ, oPCI);
					// Cleared only when a visible question exists. A caller can read NoUINeeded
					// after construction to skip showing a dialog with nothing to answer.
					m_bNoUINeeded = false;
				}
			}
		
			//give the propControl new data and then tell it to update
			this.propControl1.ResumeLayout();
			this.propControl1.UpdateMe();
			// Restore Space
			this.propControl1.RestoreState();
		}

		private void AddQuestion(Question oQ, PropCategoryItem oPCI)
		{			
			string sDisplayValue = "";
			PropAttributeType qType = PropAttributeType.EditText;
			ArrayList oValues = new ArrayList();
			

			//depending on oQ's type we'll set some string or array values		
			switch(oQ.QuestionType)
			{
				case QuestionTypes.FloatValue:	//Numeric		
					// -1 marks an unanswered numeric question, so the row stays blank instead of
					// showing a converted -1.
					if (oQ.CurrentFloatValue !=-1)
					{
						sDisplayValue = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(
							m_oNumericDisplayParameters.ConvertMeasurementValues, 
							m_oNumericDisplayParameters.BackendMeasurementType, 
							m_oNumericDisplayParameters.DisplayMeasurementType, 
							oQ.UOMConversion, 
							m_oNumericDisplayParameters.FractionTolerance, 
							oQ.CurrentFloatValue);
					}
					break;
				case QuestionTypes.StringValue:	//String	
					sDisplayValue = oQ.CurrentStringValue;
					break;
				case QuestionTypes.LookupValue:	//Choice
					qType = PropAttributeType.DropList;

					if (oQ.CurrentAnswer != null)
					{
						// The choice's display name goes through the same measurement conversion
						// as numbers, so a lookup answer that is a measurement shows in the
						// display units.
						sDisplayValue = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(
							m_oNumericDisplayParameters.ConvertMeasurementValues, 
							m_oNumericDisplayParameters.BackendMeasurementType, 
							m_oNumericDisplayParameters.DisplayMeasurementType, 
							oQ.UOMConversion, 
							m_oNumericDisplayParameters.FractionTolerance,
							oQ.CurrentAnswer.DisplayName);
					}

					foreach(Answer oA in oQ.Answers)
					{
						//we only even want to display the answers that are configured to visible=true
						if (oA.Visible)
						{
							PropListAnswer oAnswer = new DorroTo.PropControl.PropListAnswer();
							oAnswer.DisplayName = 
								ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(
								m_oNumericDisplayParameters.ConvertMeasurementValues, 
								m_oNumericDisplayParameters.BackendMeasurementType, 
								m_oNumericDisplayParameters.DisplayMeasurementType, 
								oQ.UOMConversion, 
								m_oNumericDisplayParameters.FractionTolerance,
								oA.DisplayName);

							oAnswer.ID = oA.ID;
							
							oValues.Add(oAnswer);
						}
					}
					break;

				// These answer names are shown exactly as stored, with no measurement conversion.
				case QuestionTypes.ValueListNonEditable:	//Valuelist - as supported by ConfiguratorWin
					qType = PropAttributeType.DropList;

					if (oQ.CurrentAnswer != null)
					{
						sDisplayValue = oQ.CurrentAnswer.DisplayName;
					}

					foreach(Answer oA in oQ.Answers)
					{
						//we only even want to display the answers that are configured to visible=true
						if (oA.Visible)
						{
							PropListAnswer oAnswer = new DorroTo.PropControl.PropListAnswer();
							oAnswer.DisplayName = oA.DisplayName;

							oAnswer.ID = oA.ID;
							
							oValues.Add(oAnswer);
						}
					}
					break;
			}
			PropAttributeItem oQTypeItem;
			oQTypeItem = new PropAttributeItem
				(oQ.DisplayName, 
				sDisplayValue);

			// The tag carries the question back to OnPropChanged, which casts it back to
			// CustomQuestionTag. Any row in this control must be given this tag type.
			oQTypeItem.Tag = new CustomQuestionTag(oQ);
			oQTypeItem.Type = qType;
			oQTypeItem.Locked = oQ.Locked;
			oQTypeItem.Values = oValues;
			oQTypeItem.ID = oQ.QuestionID;
			//style checking is done for enable/disable state.
			oQTypeItem.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, m_oRoom.ParadigmPlusAppConfig.UseGrayBackgroundForLockedFields && oQTypeItem.Locked);
			oPCI.AttributePropItems.Add(oQTypeItem);
		}

		private void OnPropChanged(object o, PropChangeEventArgs e)
		{
			CustomQuestionTag oTag = (CustomQuestionTag) e.Attribute.Tag;

			switch(oTag.oQ.QuestionType)
			{
				case QuestionTypes.FloatValue:
					// Number

					float flC2UnFormattedValue;
					try
					{
						flC2UnFormattedValue = CommonFunctions.ParseFreeNumeric((string)e.Answer, oTag.oQ.UOMConversion ,m_oNumericDisplayParameters.ConvertMeasurementValues,
													m_oNumericDisplayParameters.DisplayMeasurementType, m_oNumericDisplayParameters.BackendMeasurementType);
					}
					catch
					{
						//Go back to the active value if a parse error took place
						flC2UnFormattedValue = oTag.oQ.CurrentFloatValue;
					}			
					// A parse failure falls back to the current value, so bad input never reaches
					// TrackQuestionChange and the row is redrawn with the old answer.
					if (flC2UnFormattedValue != oTag.oQ.CurrentFloatValue)
					{
						//update this question's answer
					
						m_oRoom.TrackQuestionChange(oTag.oQ, flC2UnFormattedValue, AnsweredBy.Seller);
					}
					break;
				
				case QuestionTypes.StringValue:
					//String
					string sString = (string) e.Answer;

					if (sString != oTag.oQ.CurrentStringValue)
					{
						//update this question's answer
						m_oRoom.TrackQuestionChange(oTag.oQ, sString, AnsweredBy.Seller);
					}
					break;
				case QuestionTypes.LookupValue:
				case QuestionTypes.ValueListNonEditable:
					//Lookup
					PropListAnswer oLookupAnswer = null;

					try
					{
						// A row whose answer is not a PropListAnswer makes this cast throw. It is
						// swallowed, the answer stays null and no change is tracked.
						oLookupAnswer = (PropListAnswer) e.Answer;						
					}
					catch
					{
						//will get here if lookups have not happened first
					}

					//if the answer is a PropListAnswer then it has legit data
					if (oLookupAnswer != null)
					{
						// The list answer ID was copied from Answer.ID in AddQuestion, so it is
						// used to look the answer up in the question's Answers.
						Answer oA = oTag.oQ.Answers[oLookupAnswer.ID];

						//Update the question manager as well
						m_oRoom.TrackQuestionChange(oTag.oQ, oA, AnsweredBy.Seller);
					}
					break;
			}			

			// Questions are rebuilt after every edit because a tracked change may alter other
			// questions' visibility, lock state, answers or stop type.
			UpdateQuestions();
		}

				
		private void btnOK_Click(object sender, System.EventArgs e)
		{		
			//declare a variable that we will set depending upon the room answers
			ZALDETIA.CommonLibrary.StopTypeEnum iMostStrictStop = ZALDETIA.CommonLibrary.StopTypeEnum.None;
			
			//go through all room questions
			foreach(Question question in m_oRoom.RoomQuestions)
			{
				if(question.Visible)
				{
					//this function will always return the stricter of its arguments
					iMostStrictStop = CommonFunctions.GetStricterStopType(question.StopType, iMostStrictStop);
				}
			}
			
			bool bContinueSave = true;

			//if the highest stop setting is a hard stop we won't let them save the room
			if(iMostStrictStop == ZALDETIA.CommonLibrary.StopTypeEnum.HardStop)
			{
				MessageBox.Show( this, WeltaRia.RoomConfigurator.RoomConfiguratorResources.Strings.SunroomRoomHardStop, WeltaRia.RoomConfigurator.RoomConfiguratorResources.Strings.SunroomRoomQuestions, MessageBoxButtons.OK);
				bContinueSave = false;
			}
				//if the highest stop setting is a soft stop we'll give them a warning
			else if(iMostStrictStop != ZALDETIA.CommonLibrary.StopTypeEnum.None)
			{
				//throw up a warning dialog

				if(MessageBox.Show( this, WeltaRia.RoomConfigurator.RoomConfiguratorResources.Strings.SunroomRoomSoftStop, WeltaRia.RoomConfigurator.RoomConfiguratorResources.Strings.SunroomRoomQuestions, MessageBoxButtons.OKCancel) != DialogResult.OK)
				{
					bContinueSave = false;
				}
			}

			if(bContinueSave)
			{
				// Setting DialogResult closes the modal dialog. When the save is blocked it is
				// left unset, so the form stays open for corrections.
				this.DialogResult = DialogResult.OK;
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			this.DialogResult = DialogResult.Cancel;
		}


		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				// Unhooks the handler that the constructor added to propControl1.
				propControl1.PropertyChanged -= new PropControl.OnPropertyChangeHandler(OnPropChanged);
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormNewRoom));
			this.pnlPropControl = new System.Windows.Forms.Panel();
			this.propControl1 = new DorroTo.PropControl.PropControl();
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.pnlPropControl.SuspendLayout();
			this.pnlButtons.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlPropControl
			// 
			resources.ApplyResources(this.pnlPropControl, "pnlPropControl");
			this.pnlPropControl.Controls.Add(this.propControl1);
			this.pnlPropControl.Name = "pnlPropControl";
			// 
			// propControl1
			// 
			this.propControl1.AutoAdvanceToAnyProperty = false;
			this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources(this.propControl1, "propControl1");
			this.propControl1.EnableAutoAdvance = false;
			this.propControl1.GoToNextControlOnEnter = true;
			this.propControl1.HelpDisabled = false;
			this.propControl1.HideSelection = true;
			this.propControl1.Name = "propControl1";
			this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			// 
			// pnlButtons
			// 
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Controls.Add(this.btnCancel);
			this.pnlButtons.Controls.Add(this.btnOK);
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// FormNewRoom
			// 
			this.AcceptButton = this.btnOK;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.pnlButtons);
			this.Controls.Add(this.pnlPropControl);
			this.MinimizeBox = false;
			this.Name = "FormNewRoom";
			this.pnlPropControl.ResumeLayout(false);
			this.pnlButtons.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion


	}
}
