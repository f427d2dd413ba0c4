/*
 * Presents a dialog in which the user picks answers to grouped preference questions, and keeps a
 * working list of selected preferences that the caller reads back through GetSelectedAttributes.
 * The constructor stores the question set and puts the caller's selections into a list of its own.
 * On Load, InitializeProplist builds the property grid from the full question set, seeds each row
 * from the matching selections, and shows selections left unmatched in a locked "Attributes"
 * category. Each edit raised by the grid removes the question's old entries, adds new ones through
 * UpdateSelectedAttributes, and then rebuilds the grid. A separate check-box handler keeps the "No
 * Change" and "All Answers" items of multi-select drop-downs in step with the individual answers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.PKTesting
{
   public partial class FormSelectAttributes : Form
   {
      /// <summary>
      /// Set up in the constructor so that help requests on the form open the topic below from the
      /// compiled help file.
      /// </summary>
      private HelpProvider hpHelpProvider;
      private const string HELP_FILE_NAME = @"CenterPoint.chm";
      private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/PK_Testing.htm";

      // local instances of the Dictionaries of (Header names,QuestionList(with Answers)) and selected attributes		
      ZALDETIA.CommonLibrary.PreferenceGroup m_oAllAttributes;
      /// <summary>
      /// Working list of selections that this form edits in place. The constructor creates it as a
      /// new list and adds the caller's items to it, and GetSelectedAttributes returns it.
      /// </summary>
      ZALDETIA.CommonLibrary.Preferences.clsPreferencesList m_oSelectedAttributes;

      readonly Dictionary<string, List<ZALDETIA.CommonLibrary.Preferences.clsPreferencesList>> m_oAllAttributesList =
                          new Dictionary<string, List<ZALDETIA.CommonLibrary.Preferences.clsPreferencesList>>();
      /// <summary>
      /// Marker texts that the grid offers as extra values alongside a question's real answers.
      /// </summary>
      private const string c_sNoChangeAnswer = "No Change";
      private const string c_sAllAnswers = "All Answers";
      /// <summary>
      /// Fixed by the constructor. When true, multi-choice questions become check-box drop-downs
      /// that can hold several selections for one question. When false they are single-choice drop
      /// lists.
      /// </summary>
      private bool m_bAllowMultipleSelections;

      /// <summary>
      /// Null arguments are accepted. A missing question set becomes an empty group, and a missing
      /// selection list leaves the working list empty.
      /// </summary>
      public FormSelectAttributes(
          ZALDETIA.CommonLibrary.PreferenceGroup allAttributes,
          ZALDETIA.CommonLibrary.Preferences.clsPreferencesList selectedAttributes,
          bool readOnly,
          bool allowMultipleSelections)
      {
         InitializeComponent();
         hpHelpProvider = new HelpProvider();
         HelpButton = true;
         hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
         hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
         hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
         hpHelpProvider.SetShowHelp(this, true);

         m_bAllowMultipleSelections = allowMultipleSelections;

         // Both handlers are attached before Load. Edits made after InitializeProplist fills the
         // grid therefore reach OnPropChanged and the check-box handler, and this includes
         // read-only mode.
         propControl1.PropertyChanged += OnPropChanged;
         propControl1.PropCheckBoxComboBoxItemChanged += propControl1_PropCheckBoxComboBoxItemChanged;
         if (readOnly)
         {
            btnAccept.Visible = false;
            btnCancel.Visible = false;
            propControl1.Dock = DockStyle.Fill;
         }
         m_oAllAttributes = allAttributes;
         if (m_oAllAttributes == null)
         {
            m_oAllAttributes = new ZALDETIA.CommonLibrary.PreferenceGroup();
         }

         m_oSelectedAttributes = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();
         if (selectedAttributes != null)
         {
            m_oSelectedAttributes.AddRange(selectedAttributes);
         }
      }

      /// <summary>
      /// Returns the live working list itself, so later edits also show in the returned object.
      /// </summary>
      public ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetSelectedAttributes()
      {
         return m_oSelectedAttributes;
      }

      /// <summary>
      /// Only the accept button sets OK here. Cancel relies on the DialogResult set for it in the
      /// designer.
      /// </summary>
      private void btnAccept_Click(object sender, EventArgs e)
      {
         DialogResult = DialogResult.OK;
      }

      // creates the proplist with given  categories 
      private void InitializeProplist()
      {
         // The grid's state is saved before it is cleared and restored at the end. This keeps the
         // view the control records across the rebuild that follows every edit. Layout is
         // suspended while the categories are refilled.
         propControl1.SaveState();
         propControl1.ClearMe();
         propControl1.SuspendLayout();

         DorroTo.PropControl.PropAttributeItem cAE;
         String sDefaultAnswer = string.Empty;
         // Collects every selection tied to a question during this pass. Any entry in the working
         // list that is not collected here is handled by the final loop.
         List<ZALDETIA.CommonLibrary.Preferences.clsPreferences> alProcessedAttributes = new List<ZALDETIA.CommonLibrary.Preferences.clsPreferences>(m_oSelectedAttributes.Count);
         // create the category in the propControl and then add its related question
         foreach (var headerQuestions in m_oAllAttributes.Headers)
         {
            Guid catID = propControl1.AddCategory(headerQuestions.ToString());
            foreach (var question in headerQuestions.Questions)
            {
               bool defExists = false;
               // A non-blank default becomes the row's starting text; otherwise the row starts at
               // No Change. defExists also decides below whether No Change is offered as a value.
               if (question.DefaultAnswer.Trim().Length > 0)
               {
                  sDefaultAnswer = question.DefaultAnswer;
                  defExists = true;
               }
               else
               {
                  sDefaultAnswer = c_sNoChangeAnswer;
               }
               List<ZALDETIA.CommonLibrary.Preferences.clsPreferences> selectedMultiAnswer = new List<ZALDETIA.CommonLibrary.Preferences.clsPreferences>();
               bool foundSelectedAnswer = false;
               // A selection matches a question by its name and by this group's name, and each
               // match is stamped with the group's brand and backend names. For a multi-select
               // question every match is gathered. For any other question, the first match whose
               // answer is not All Answers sets the row text and ends the search.
               foreach (ZALDETIA.CommonLibrary.Preferences.clsPreferences pref in m_oSelectedAttributes)
               {
                  // do we have the name group to match ?
                  if (question.Name == pref.Name && m_oAllAttributes.GroupName == pref.GroupName)
                  {
                     pref.BrandID = m_oAllAttributes.BrandID;
                     pref.BackendGroupName = m_oAllAttributes.BackendName;
                     if (m_bAllowMultipleSelections &&
                         (question.QuestionType == WeltaRia.QuestionTypes.MultiChoiceText ||
                          question.QuestionType == WeltaRia.QuestionTypes.MultiChoiceNumeric))
                     {
                        selectedMultiAnswer.Add(pref);
                        foundSelectedAnswer = true;
                        alProcessedAttributes.Add(pref);
                     }
                     else
                     {
                        // if not then match the answer with selected attributes answer name
                        if (pref.AnswerName != c_sAllAnswers)
                        {
                           sDefaultAnswer = pref.AnswerName;
                           foundSelectedAnswer = true;
                           alProcessedAttributes.Add(pref);
                           break;
                        }
                     }
                  }
               }
               bool multiAnswerPropCreated = false;
               // Gathered answers are joined into the check-box text. For example, matches with
               // answers A and B give "A, B", which OnPropChanged later splits on commas.
               if (selectedMultiAnswer.Count > 0)
               {
                  sDefaultAnswer = string.Join(", ", selectedMultiAnswer.Select(p => p.AnswerName).ToArray());
                  multiAnswerPropCreated = true;
               }

               // Hidden questions get no row. Selections matched to them above still count as
               // processed, so the final loop keeps them in the list.
               if (question.Visible)
               {
                  cAE = new DorroTo.PropControl.PropAttributeItem(question.ToString(), sDefaultAnswer);
                  if (question.QuestionType == WeltaRia.QuestionTypes.MultiChoiceText ||
                     question.QuestionType == WeltaRia.QuestionTypes.MultiChoiceNumeric)
                  {
                     cAE.Type = m_bAllowMultipleSelections ? DorroTo.PropControl.PropAttributeType.DropDownCheckBox :
                                                             DorroTo.PropControl.PropAttributeType.DropList;
                  }
                  else
                  {
                     cAE.Type = DorroTo.PropControl.PropAttributeType.EditText;
                  }
                  cAE.BackGroundColor = question.Color;
                  // add the no change answers to the list
                  if (!defExists || cAE.Type == DorroTo.PropControl.PropAttributeType.DropDownCheckBox)
                  {
                     cAE.Values.Add(c_sNoChangeAnswer);
                  }
                  else if (!(foundSelectedAnswer || multiAnswerPropCreated))
                  {
                     var selAttrib = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
                     selAttrib.Name = question.Name;
                     selAttrib.OverrideName = question.ToString();
                     selAttrib.AnswerName = sDefaultAnswer;
                     selAttrib.OverrideQuestionAnswerName = sDefaultAnswer;
                     selAttrib.AnswerValue = "";
                     selAttrib.GroupName = m_oAllAttributes.GroupName;
                     selAttrib.BrandID = m_oAllAttributes.BrandID;
                     selAttrib.BackendGroupName = m_oAllAttributes.BackendName;
                     if (!m_oSelectedAttributes.Contains(selAttrib))
                     {
                        m_oSelectedAttributes.Add(selAttrib);
                     }
                     alProcessedAttributes.Add(selAttrib);
                  }
                  // Check-box lists also get All Answers. No Change was added first, so it sits at
                  // index 0, which the counting loop in the check-box handler starts after.
                  if (cAE.Type == DorroTo.PropControl.PropAttributeType.DropDownCheckBox)
                  {
                     cAE.Values.Add(c_sAllAnswers);
                  }
                  // Answers that are hidden or have blank text are not offered.
                  foreach (var answer in question.Answers)
                  {
                     if (answer.Visible &&
                        answer.ToString().Trim().Length > 0)
                     {
                        cAE.Values.Add(answer.ToString());
                     }
                  }
                  // Keeping the question in Tag is how OnPropChanged recognises question rows and
                  // knows which question to update.
                  cAE.Tag = question;
                  // add the fields to the proplist
                  propControl1.AddCategoryAttribute(catID, ref cAE);
               }
            }
         }

         // Second pass, walked backwards so that RemoveAt does not shift items not yet visited. An
         // unprocessed selection is dropped if it is answered No Change or All Answers, or if it
         // shares name and group with a processed one. The rest are shown as locked text rows
         // under Attributes, using the override texts when they are set.
         DorroTo.PropControl.PropCategoryItem unprocessedAttributeCategory = new DorroTo.PropControl.PropCategoryItem("Attributes");
         for (int i = m_oSelectedAttributes.Count - 1; i >= 0; i--)
         {
            ZALDETIA.CommonLibrary.Preferences.clsPreferences oP = m_oSelectedAttributes[i];
            if (!alProcessedAttributes.Contains(oP))
            {
               if (oP.AnswerName == c_sAllAnswers ||
                  oP.AnswerName == c_sNoChangeAnswer)
               {
                  m_oSelectedAttributes.RemoveAt(i);
                  continue;
               }
               if (alProcessedAttributes.Any(pref =>
                  pref.Name == oP.Name &&
                  pref.GroupName == oP.GroupName))
               {
                  m_oSelectedAttributes.RemoveAt(i);
                  continue;
               }

               string sPrefName = string.IsNullOrEmpty(oP.OverrideName) ? oP.Name : oP.OverrideName;
               string sPrefAnswer = string.IsNullOrEmpty(oP.OverrideQuestionAnswerName) ? oP.AnswerName : oP.OverrideQuestionAnswerName;

               cAE = new DorroTo.PropControl.PropAttributeItem(sPrefName, sPrefAnswer);
               cAE.Type = DorroTo.PropControl.PropAttributeType.EditText;
               cAE.Locked = true;
               unprocessedAttributeCategory.AttributePropItems.Add(cAE);
            }
         }
         // The category is added only when it has rows, so an empty Attributes heading never
         // appears.
         if (unprocessedAttributeCategory.AttributePropItems.Count > 0)
         {
            propControl1.AddCategory(unprocessedAttributeCategory);
         }
         propControl1.ResumeLayout();
         propControl1.UpdateMe();
         propControl1.RestoreState();
      }

      // this event is fired when property is changed in the proplist
      // this event fires when combobox value or textbox value or checkbox value is changed
      private void OnPropChanged(object o, DorroTo.PropControl.PropChangeEventArgs e)
      {
         // don't need to deal with headers
         if ((null == e.Answer) || (null == e.Attribute) || (null == e.Attribute.Tag))
            return;

         // Rows without a Tag, such as the locked leftover rows, have already been turned away by
         // the guard above.
         DorroTo.PropControl.PropAttributeItem cAE = e.Attribute;
         ZALDETIA.CommonLibrary.clsPrefQuestion qst = (ZALDETIA.CommonLibrary.clsPrefQuestion)cAE.Tag;

         //check the answer  that is changed is in the current list of  preferences
         //if present then remove the preference from the current list of preferences
         for (int i = m_oSelectedAttributes.Count - 1; i >= 0; i--)
         {
            ZALDETIA.CommonLibrary.Preferences.clsPreferences pref = m_oSelectedAttributes[i];
            if (pref.Name == qst.Name && m_oAllAttributes.GroupName == pref.GroupName)
            {
               m_oSelectedAttributes.RemoveAt(i);
               // For a single-choice row, only the last matching entry is removed. For a check-box
               // row, every entry for the question is removed, since each ticked answer was stored
               // as its own entry.
               if (cAE.Type != DorroTo.PropControl.PropAttributeType.DropDownCheckBox)
               {
                  break;
               }
            }
         }

         if (cAE.Type == DorroTo.PropControl.PropAttributeType.DropDownCheckBox)
         {
            // The check-box text is split on commas and each piece is trimmed. For example, "A, B"
            // gives A and B, each stored as its own selection; empty pieces are skipped.
            foreach (string sAttribute in cAE.Attribute.Split(new[] {','}, StringSplitOptions.RemoveEmptyEntries))
            {
                UpdateSelectedAttributes(qst, sAttribute.Trim());
            }
         }
         else
         {
             UpdateSelectedAttributes(qst, cAE.Attribute);
         }

         // Rebuilding after every change refreshes the row texts, the stored defaults and the
         // leftover category from the updated list.
         InitializeProplist();
      }

      /// <summary>
      /// Adds one selection for the question unless the answer is No Change, so choosing No Change
      /// leaves the question with no entry. The answer is looked up by name among the question's
      /// answers. When it is found, its name, value and display text are stored; otherwise the
      /// given text serves as both name and value, as for free-text rows.
      /// </summary>
      private void UpdateSelectedAttributes(ZALDETIA.CommonLibrary.clsPrefQuestion prefQuestion, string answerName)
      {
          if (answerName != c_sNoChangeAnswer)
          {
              ZALDETIA.CommonLibrary.Preferences.clsPreferences pref = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
              pref.Name = prefQuestion.Name;
              pref.OverrideName = prefQuestion.ToString();
              pref.GroupName = m_oAllAttributes.GroupName;
              pref.BrandID = m_oAllAttributes.BrandID;
              pref.BackendGroupName = m_oAllAttributes.BackendName;

              ZALDETIA.CommonLibrary.clsPrefAnswer prefAnswer = FindPreferenceAnswer(prefQuestion.Name, answerName);
              if (prefAnswer != null)
              {
                  pref.AnswerName = prefAnswer.Name;
                  pref.AnswerValue = prefAnswer.Value;
                  pref.OverrideQuestionAnswerName = prefAnswer.ToString(); //Answer Answer name could have "No Band"
              }
              else
              {
                  pref.AnswerName = answerName;
                  pref.AnswerValue = answerName;
              }
              m_oSelectedAttributes.Add(pref);
          }
      }

      /// <summary>
      /// Linear search across all headers. The first question with that name and its first answer
      /// with that name win, and null means nothing matched.
      /// </summary>
      private ZALDETIA.CommonLibrary.clsPrefAnswer FindPreferenceAnswer(string questionName, string answerName)
      {
         foreach (var header in m_oAllAttributes.Headers)
         {
            foreach (var question in header.Questions)
            {
               if (question.Name == questionName)
               {
                  foreach (var answer in question.Answers)
                  {
                     if (answer.Name == answerName)
                     {
                        return answer;
                     }
                  }
               }
            }
         }
         return null;
      }

      private void propControl1_PropCheckBoxComboBoxItemChanged(object o, DorroTo.PropControl.CheckBoxComboBoxItemChangedEventArgs e)
      {
         var checkBoxComboBox = e.ParentCheckBoxComboBox;
         // Keeps a check-box drop-down consistent. Ticking No Change unticks every other item, and
         // ticking All Answers ticks every item except No Change. Unticking either of these
         // re-ticks it and returns. Ticking a real answer unticks No Change, and unticking one
         // unticks All Answers.
         if (e.ChangedItem.Text == c_sNoChangeAnswer)
         {
            if (e.ChangedItem.Checked)
            {
               foreach (var item in checkBoxComboBox.Items)
               {
                  item.Checked = item.Text == c_sNoChangeAnswer;
               }
            }
            else
            {
               checkBoxComboBox.Items.Find(c => c.Text == c_sNoChangeAnswer).Checked = true;
               return;
            }
         }
         else if (e.ChangedItem.Text == c_sAllAnswers)
         {
            if (e.ChangedItem.Checked)
            {
               foreach (var item in checkBoxComboBox.Items)
               {
                  item.Checked = item.Text != c_sNoChangeAnswer;
               }
            }
            else
            {
               checkBoxComboBox.Items.Find(c => c.Text == c_sAllAnswers).Checked = true;
               return;
            }
         }
         else
         {
            if (e.ChangedItem.Checked)
            {
               checkBoxComboBox.Items.Find(c => c.Text == c_sNoChangeAnswer).Checked = false;
            }
            else
            {
               checkBoxComboBox.Items.Find(c => c.Text == c_sAllAnswers).Checked = false;
            }
            // Counts ticked real answers from index 1 on, skipping both marker items.
            // areAllAnwersChecked stays null until a ticked item is seen and becomes false on any
            // unticked item. The loop stops once both a ticked and an unticked item have been
            // seen. For example, with A and B ticked and C not, the count reaches 2 and the flag
            // ends false, so neither marker is ticked.
            int checkedCount = 0;
            bool? areAllAnwersChecked = null;
            for (int i = 1; i < checkBoxComboBox.Items.Count; i++)
            {
               var item = checkBoxComboBox.Items[i];
               if (item.Text != c_sAllAnswers && item.Text != c_sNoChangeAnswer)
               {
                  if (item.Checked)
                  {
                     checkedCount++;
                     if (!areAllAnwersChecked.HasValue) areAllAnwersChecked = true;
                  }
                  else
                  {
                     areAllAnwersChecked = false;
                  }
                  if (checkedCount > 0 && areAllAnwersChecked.HasValue && areAllAnwersChecked.Value == false)
                     break;

               }
            }

            // If we don't have any checked items, we want the No Change answer
            if (checkedCount == 0)
            {
               checkBoxComboBox.Items.Find(c => c.Text == c_sNoChangeAnswer).Checked = true;
            }
            // If all the items are checked (two cases here), we want the All Answers answer
            else if (areAllAnwersChecked.HasValue && areAllAnwersChecked.Value == true)
            {
               checkBoxComboBox.Items.Find(c => c.Text == c_sAllAnswers).Checked = true;
            }
         }
      }

      /// <summary>
      /// The grid is first filled on Load, after the constructor has stored the question set and
      /// the selections.
      /// </summary>
      private void FormSelectAttributes_Load(object sender, EventArgs e)
      {
         InitializeProplist();
      }
   }
}
