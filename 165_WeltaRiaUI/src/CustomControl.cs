using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using DorroTo.PropControl;//the PropControl and its supporting classes are from this namespace
using WeltaRia.BusinessLogic;

namespace WeltaRia.UI
{
public class CustomControl : System.Windows.Forms.UserControl
	{
		
		public CustomControl()
		{
			
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}/* the constructor*/
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (propControl1 != null)
				{
					// Unhook the handler added in Initialize so a late property change cannot call
					// Update on a disposed control.
					propControl1.PropertyChanged -= new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChanged);
				}
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomControl));
			this.propControl1 = new DorroTo.PropControl.PropControl();
			this.propControl1.GoToNextControlOnEnter = true;
			this.SuspendLayout();
			// 
			// propControl1
			// 
			this.propControl1.AutoAdvanceToAnyProperty = false;
			this.propControl1.BackColor = System.Drawing.SystemColors.ControlLightLight;
			resources.ApplyResources(this.propControl1, "propControl1");
			this.propControl1.EnableAutoAdvance = false;
			this.propControl1.HelpDisabled = false;
			this.propControl1.HideSelection = true;
			this.propControl1.Name = "propControl1";
			this.propControl1.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
			// 
			// CustomControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.propControl1);
			this.Name = "CustomControl";
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary> 
		/// This method sets a reference to the Window Set
		/// </summary>
		/// <param name="oWS">reference to the current window set</param>
		public void Initialize(AWindowset oWS, bool ShowNumberWide, string CategoryName, bool OnlyShowNumberWide, ConfiguratorAppObject oConfigApp, Answer NumberWideAnswer)
		{
			// The business rules object is created before the handler is hooked and before Update,
			// because both OnPropChanged and the default answer below rely on it.
			m_oBusinessLogicLayoutQuestions = new BusinessLogicLayoutQuestions(oConfigApp, false);
			propControl1.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(OnPropChanged);
			m_sCatName = CategoryName;
			bShowNumberWide = ShowNumberWide;
			m_OnlyShowNumberWide = OnlyShowNumberWide;
			this.oWS = oWS;
			m_oConfigApp = oConfigApp;
			// With no category name the grid is set not to group by category, but a fallback name
			// is still needed because Update always adds one category.
			if (string.IsNullOrEmpty(m_sCatName))
			{
				propControl1.SetupStyle(false);//don't group by category
				m_sCatName = "Layout Questions";
			}
			// The default NumberWide answer is applied before the first Update so the grid shows
			// it straight away.
			m_oBusinessLogicLayoutQuestions.DefaultNumberWideQuestion(oWS, ShowNumberWide, NumberWideAnswer);
			Update();
			
		}// end of Initialize
		/// <summary>
		/// Updates the window
		/// </summary>
		public void Update()
		{
			// Reset before the rebuild because AddQuestion only ever sets it to true; without
			// this, HasAnyQuestionsOtherThanNumberWide would stay true after such questions
			// disappear.
			m_bHasQuestionOtherThanNumberWide = false;
			// The grid is cleared and rebuilt on every update, so its state is saved first and
			// restored after UpdateMe, after the new attributes exist to restore it onto.
			propControl1.SaveState();//Saves state of the PropertyListbox
			propControl1.ClearMe();
			//The user control "suspends" its layout, which should speed things up
			propControl1.SuspendLayout();
			//checks to see if category exists - returns category id
            Guid oCategoryId = propControl1.AddCategory(m_sCatName);
        	foreach (Question oQuestion in oWS.LayoutQuestions.VisibleQuestions) 
        	{
				AddQuestion(oQuestion, oCategoryId); //adds question by adding an attribute to the PropertyListbox
            }

			propControl1.ResumeLayout();
			
			propControl1.UpdateMe(); //Updates the PropertyListbox with the propControl having all the attributes that were just added
			propControl1.RestoreState();
		
		}//End of Update function
		
		/// <summary>
		/// Add properties one at a time to the PropertyListbox (when editing it adds an attribute to the PropertyListBox)
		/// </summary>
		/// <param name="oQ"></param>
		/// <param name="gCategoryID"></param>
		public void AddQuestion(Question oQ, Guid gCategoryID)
        {
            // The NumberWide question is shown only when bShowNumberWide is set; every other
            // question is skipped when m_OnlyShowNumberWide is set, and that return comes before
            // the flag is raised, so the flag counts only questions that are really added.
            if (oQ.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
            {
                if (!bShowNumberWide)
                {
                    return;//don't bother
                }
            }
            else
            {
                if (m_OnlyShowNumberWide)
                {
                    return;
                }
                m_bHasQuestionOtherThanNumberWide = true;
            }
            PropAttributeItem oPropItem;
            //handles all the different types of QUESTIONS
            string sCurrentSelectedString;
            switch (oQ.QuestionType)
            {
            	//If it is a Question, it has Answers.
                case QuestionTypes.Question:
                case QuestionTypes.Text:
                    
                    // A question with no current answer shows an empty selection rather than
                    // failing on null.
                    if (oQ.CurrentAnswer != null)
                        sCurrentSelectedString = oQ.CurrentAnswer.DisplayName;
                    else
                        sCurrentSelectedString = "";
                    oPropItem = new PropAttributeItem(oQ.DisplayName, sCurrentSelectedString);
                    oPropItem.Type = DorroTo.PropControl.PropAttributeType.DropList;//A UIComboBox is a Select List
                    oPropItem.ID = oQ.QuestionID; 
                    // Only visible answers become choices, so the current answer's text may not
                    // match any item in the list.
                    foreach (Answer oA in oQ.Answers.GetVisibleAnswers())
                    {
                        oPropItem.Values.Add((object)CreateAnswer(oA));
                    }
                    oPropItem.Tag = oQ; //tags the attribute with the question that it was created from
                    
                    propControl1.AddCategoryAttribute(gCategoryID, ref oPropItem);
                    break;
                case QuestionTypes.Integer:
                case QuestionTypes.Float:
                    // A Float question shows CurrentFloatValue, whose ToString follows the current
                    // culture; an Integer question shows CurrentStringValue as given.
                    if (oQ.QuestionType == QuestionTypes.Float)
                        oPropItem = new PropAttributeItem(oQ.DisplayName, oQ.CurrentFloatValue.ToString());
                    else
                        oPropItem = new PropAttributeItem(oQ.DisplayName, oQ.CurrentStringValue);
                    oPropItem.Type = DorroTo.PropControl.PropAttributeType.EditText;
                    oPropItem.ID = oQ.QuestionID;
                    oPropItem.Tag = oQ;
                    propControl1.AddCategoryAttribute(gCategoryID, ref oPropItem);
                    break;
			}//End of Switch
		}//End of AddQuestion
		//Create the answer - it will become a select item when it shows up
		//It is called from AddQuestion above
		private PropListAnswer CreateAnswer(Answer answer)
		{
			PropListAnswer answ = new PropListAnswer();
			answ.DisplayName = answer.DisplayName;
			answ.ID = answer.ID;
			return answ;
		}
		
		private void OnPropChanged(object o, DorroTo.PropControl.PropChangeEventArgs e)
		{
			// Every attribute added by AddQuestion has its Question in Tag, so this cast depends
			// on AddQuestion being the only way attributes reach this grid.
			Question oQ = (Question)((DorroTo.PropControl.PropAttributeItem)e.Attribute).Tag;
			
			// Drop-down picks arrive as a PropListAnswer and are resolved by ID; text-box entries
			// arrive as a string. Any other value, or null, skips SetAnswer but still refreshes
			// the grid.
			if (e.Answer != null &&  e.Answer is PropListAnswer)
			{
				m_oBusinessLogicLayoutQuestions.SetAnswer(oQ, ((PropListAnswer)e.Answer).ID, oWS, AnsweredBy.User);
			}
			else if (e.Answer != null && e.Answer is string )
			{
				m_oBusinessLogicLayoutQuestions.SetAnswer(oQ, (string)e.Answer, oWS, AnsweredBy.User);
			}
			// The answer can change which questions and answers are visible, so the whole list is
			// rebuilt rather than the single row edited.
			Update();
		}
		
		public void SetFocusToFirstItem()
		{
			propControl1.GotoFirstUnlockedControl();
		}//End of SetFocusToFirstItem function
		
		/// <summary>
		/// Detects if there are any Questions, other than NumberWide, visible.
		/// </summary>
		public bool HasAnyQuestionsOtherThanNumberWide
		{
			get { return m_bHasQuestionOtherThanNumberWide; }
		}
		
		private AWindowset oWS;
		/// <summary>
		/// true if number wide questions are to be shown
		/// </summary>
		private bool bShowNumberWide;
		private string m_sCatName;
		private bool m_OnlyShowNumberWide;
		private ConfiguratorAppObject m_oConfigApp;
		//true if there are questions besides NumberWide
		private bool m_bHasQuestionOtherThanNumberWide;
		
		private BusinessLogicLayoutQuestions m_oBusinessLogicLayoutQuestions;
		private System.ComponentModel.Container components = null;
		private DorroTo.PropControl.PropControl propControl1;
	}//endof the class

}//end of the namespace
