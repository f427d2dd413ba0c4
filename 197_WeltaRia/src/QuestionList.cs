using System;
using System.Collections;
using ZALDETIA.CommonLibrary;
using System.Text;

namespace WeltaRia
{
    /// <summary>
    /// Question list keyed by BackendName through GetKey.
    /// </summary>
    public class QuestionList : ParadigmPlusArrayList
    {
        public QuestionList() : base() { }
        public QuestionList(int capacity) : base(capacity) { }
        public QuestionList(ICollection collection) : base(collection) { }

        //Gets or sets the Question at the specified index.
        public new Question this[int indexin]
        {
            get
            {
                return (Question)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }

        //this is retrieving by questionid, which is guaranteed to be unique 
        //within a particular question _collection_
        public Question this[Guid ID]
        {
            get
            {
                foreach (Question oQuestion in this)
                {
                    if (oQuestion.QuestionID == ID)
                    {
                        return oQuestion;
                    }
                }
                return null;
            }
        }

        //This method returns a new QuestionCollection containing only the 
        //visible questions in this.
        public QuestionList VisibleQuestions
        {
            get
            {
                QuestionList toreturn = new QuestionList();
                foreach (Question oQuestion in this)
                {
                    if (oQuestion.Visible)
                    {
                        toreturn.Add(oQuestion);
                    }
                }
                return toreturn;
            }
        }
        //this is mainly a debug method because it should not be called if
        //the retrofit works correctly.
        public QuestionList QuestionsWithInvalidAnswers
        {
            get
            {
                QuestionList toreturn = new QuestionList();
                foreach (Question oQuestion in this)
                {
                    if (oQuestion.QuestionType == QuestionTypes.MultiChoiceNumeric || oQuestion.QuestionType == QuestionTypes.MultiChoiceText)
                    {
                        if (!oQuestion.IsAssignedAnswerValid())
                        {
                            toreturn.Add(oQuestion);
                        }
                    }
                }
                return toreturn;
            }
        }

        public Question GetNewQuestion()
        {
            return new Question();
        }

        /// <summary>
        /// Marked obsolete as an error, so any call fails to compile.
        /// </summary>
        [Obsolete("This has been replaced with binary serialization", true)]
        public String GetVSAScript(String ObjectName, String CollectionName, bool AddToCollection, ref int Counter, Translator oTranslator, TranslationTables eQuestionsTable, TranslationTables eAnswersTable, StringBuilder questionSubFunctions)
        {
            return string.Empty;
        }

        //Get or Set the Question for the specified question name.
        public new Question this[string name]
        {
            get
            {
                return (Question)GetValueForKey(name);
            }
            set
            {
                base.SetValueForKey(name, value);
            }
        }
        //implementation of the method that assumes that the name for question is keyed
        //by backendname
        protected override string GetKey(Object target)
        {
            return ((Question)target).BackendName;
        }

        public override void Sort()
        {
            Sort(new QuestionComparer());
        }

        //these shows and hides all questions in a QuestionCollection
        //and toggles the Lock property for all the questions in a 
        //QuestionCollection
        public void ShowAllQuestions()
        {
            foreach (Question question in this)
                question.Visible = true;
        }
        public void HideAllQuestions()
        {
            foreach (Question question in this)
                question.Visible = false;
        }

        public StopTypeEnum GetStopType()
        {
            StopTypeEnum eStopType = CommonLibrary.StopTypeEnum.None;

            foreach (Question oQuestion in this)
            {
                eStopType = CommonFunctions.GetStricterStopType(eStopType, oQuestion.StopType);

                if (eStopType == CommonLibrary.StopTypeEnum.HardStop)
                    break;
            }
            return eStopType;
        }

        /*this method toggles the "locked" property of all the questions in
        this collection.*/
        public void LockAllQuestions(bool Locked)
        {
            foreach (Question question in this)
                question.Locked = Locked;
        }
        //All question and answers in a QuestionCollection should be
        //ready for retrans; this method does that for the "current"
        //collection passed in.
        public void ResetVisibleAndLocked()
        {
            //resets the locked field of all the questions and answers collections to none
            //resets the visibility boolean of all retrans questions within a collection to the has mull or not value
            //resets the answers collections as well so each question and answer have the correct visibility

            foreach (Question question in this)
            {
                question.Visible = question.DefaultVisible;
                question.Locked = false;
                question.Answers.ResetVisible();
            }
        }
       

        //clones all questions in the collection - DEEP COPY
        public override object Clone()
        {
            QuestionList q = new QuestionList();
            foreach (Question o in this)
                q.Add(o.Clone());
            return q;
        }
        //This method merges two question collections. It takes two sorted
        //question collections and merges them together by question order.
        //Questions with the same order and the same id have their answers
        //merged; questions with the same order but different ids are both kept.
        public void Merge(QuestionList them)
        {
            if ((them == null) || (them.Count == 0))
                return;

            if (this.Count == 0)
            {
                AddRange(them);
                return;
            }

            //this method takes two sorted question collections
            //and merges them together.
            QuestionList forTheMix = new QuestionList();
            int i = 0, j = 0;
            Question mine = this[0];
            Question mate = them[0];
            while (mine != null && mate != null)
            {
                if (mate.QuestionOrder == mine.QuestionOrder)
                {
                    //if they are the same question, merge their answers
                    if (mate.QuestionID == mine.QuestionID)
                    {
                        mine.Answers.Merge(mate.Answers);
                        forTheMix.Add(mine);
                    }
                    else
                    {
                        //if they are different questions, then different retran
                        //question entities, hence keep both since their ids are different
                        forTheMix.Add(mine);
                        forTheMix.Add(mate);
                    }
                    // Both cursors move on together after an equal order; see the matching note in
                    // ExtensibleMullQuestionList.
                    if ((++i) < this.Count)
                        mine = this[i];
                    else
                        mine = null;

                    if ((++j) < them.Count)
                        mate = them[j];
                    else
                        mate = null;
                }
                else
                {
                    //if they have different orders, add the one with the lower order first
                    if (mate.QuestionOrder < mine.QuestionOrder)
                    {
                        forTheMix.Add(mate);
                        if ((++j) < them.Count)
                            mate = them[j];
                        else
                            mate = null;
                    }
                    else
                    {
                        forTheMix.Add(mine);
                        if ((++i) < this.Count)
                            mine = this[i];
                        else
                            mine = null;
                    }
                }
            }
            //copy the rest of the questions
            if (mine != null)
            {
                for (; i < this.Count; i++)
                    forTheMix.Add(this[i]);
            }
            else if (mate != null)
            {
                for (; j < them.Count; j++)
                    forTheMix.Add(them[j]);
            }
            //the two collections were tossed into forTheMix, put this one into this
            if (this.Count != forTheMix.Count)
            {
                this.Clear();
                this.AddRange(forTheMix);
            }
        }

        //removes all questions in this instance that do not exist in 
        //the param keep. CheckPreserve checks the property "PreserveOnTransform"
        //and if true obeys the read directive and does not remove the question.
        public QuestionList RemoveAllExcept(QuestionList keep, bool CheckPreserve)
        {
            QuestionList remove = new QuestionList();
            foreach (Question question in this)
            {
                if ((CheckPreserve == false) || (question.PreserveOnTransform == false))
                {
                    Question SameQuestion = keep[question.QuestionID];
                    if (SameQuestion == null)
                    {
                        remove.Add(question);
                    }
                    else
                    {
                        question.Answers.RemoveAllExcept(SameQuestion.Answers);
                    }
                }
            }

            // Removal happens after the scan so the foreach over this list stays valid.
            foreach (Question q in remove)
            {
                this.Remove(q);
            }

            return remove;
        }

        //Removes all the questions from this collection that exist in
        //the param toRemove. Uses the backendname to find the questions.
        public void RemoveAllQuestions(QuestionList toRemove)
        {

            foreach (Question oQuestion in toRemove)
            {
                Question oThisQuestion = this[oQuestion.BackendName];
                if (oThisQuestion != null)
                {
                    this.Remove(oThisQuestion);
                }
            }
        }
        //clears the current answer of every question whose answer
        //no longer exists in that question's own answers.
        public void ClearInvalidAnswers()
        {
            foreach (Question oQuestion in this)
            {
                if (oQuestion.CurrentAnswer != null)
                {
                    if (oQuestion.Answers[oQuestion.CurrentAnswer.BackendName] == null)
                    {
                        oQuestion.ClearAnswer();
                    }
                }
            }
        }
        //this method inserts the question it gets in the appropriate
        //spot to keep all the questions in order (for DPM)
        public void InsertInOrder(Question obj)
        {
            bool added = false;

            for (int i = 0; i < this.Count; i++)
            {
                if (this[i].QuestionOrder > obj.QuestionOrder)
                {
                    added = true;
                    this.Insert(i, obj);
                    break;
                }
            }

            if (!added)
            {
                this.Add(obj);
            }
        }
    }
}
