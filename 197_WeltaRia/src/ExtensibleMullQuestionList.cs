using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Question list for extensible mulls, keyed by BackendName through GetKey.
    /// </summary>
    public class ExtensibleMullQuestionList : ParadigmPlusArrayList
    {
        public ExtensibleMullQuestionList() : base() {}
        public ExtensibleMullQuestionList(int capacity) : base(capacity) {}
        public ExtensibleMullQuestionList(System.Collections.ICollection collection) : base(collection) {}

        public new ExtensibleMullQuestion this[int indexin]
        {
            get
            {
                return (ExtensibleMullQuestion) base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }

        /// <summary>
        /// Lookup by the Guid QuestionID; returns the first match or null.
        /// </summary>
        public ExtensibleMullQuestion this[Guid ID]
        {
            get
            {
                foreach (ExtensibleMullQuestion oQuestion in this)
                {
                    if (oQuestion.QuestionID == ID) 
                    {
                        return oQuestion;
                    }
                }
                return null;
            }
        }

        //changing to QuestionWithID to make sense from indexer style keying
        public ExtensibleMullQuestion QuestionWithID(int ID)
        {
            foreach (ExtensibleMullQuestion oQuestion in this)
            {
                if (oQuestion.IntQuestionID == ID)
                {
                    return oQuestion;
                }
            }
            return null;
        }

        public ExtensibleMullQuestion GetNewQuestion()
        {
            return new ExtensibleMullQuestion();   
        }
        
        /// <summary>
        /// Name lookup goes through the base class's key handling using GetKey, so matching rules
        /// come from the base class.
        /// </summary>
        public new ExtensibleMullQuestion this[string name]
        {
            get
            {
                return (ExtensibleMullQuestion)base.GetValueForKey(name);
            }
            set
            {
                base.SetValueForKey(name, value);
            }
        }
        protected override string GetKey(object target)
        {
            return ((ExtensibleMullQuestion)target).BackendName;
        }
        /// <summary>
        /// The same BackendName can appear under several mull options, so both the name and the
        /// option id identify a question. The setter replaces only the first match.
        /// </summary>
        public ExtensibleMullQuestion this[string name, int mulloptionid]
        {
            get
            {
                foreach (ExtensibleMullQuestion oQuestion in this)
                {
                    if (oQuestion.BackendName.Equals(name, StringComparison.OrdinalIgnoreCase) && oQuestion.MullOptionID == mulloptionid)
                    {
                        return oQuestion;
                    }
                }
                return null;
            }
            set
            {
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].BackendName.Equals(name, StringComparison.OrdinalIgnoreCase) && this[i].MullOptionID == mulloptionid)
                    {
                        this[i] = value;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Orders by QuestionOrder only. Merge and InsertInOrder depend on this ordering.
        /// </summary>
        public override void Sort()
        {
            Sort(new ExtensibleMullQuestionComparer());
        }

        //these shows and hides all questions in a QuestionCollection
        //and toggles the Lock property for all the questions in a 
        //QuestionCollection
        public void ShowAllQuestions()
        {
            foreach (ExtensibleMullQuestion question in this)
                question.Visible = true;
        }
        public void HideAllQuestions()
        {
            foreach (ExtensibleMullQuestion question in this)
                question.Visible = false;
        }
        public void LockAllQuestions(bool Locked)
        {
            foreach (ExtensibleMullQuestion question in this)
                question.Locked = Locked;
        }
        //All question and answers in a QuestionCollection should be
        //ready for retrans; this method does that for the "current"
        //collection passed in.
        public void ResetVisibleAndLocked()
        {
            //resets the locked field of all the extensible mull questions and answers collections to none
            //resets the visibility boolean of all retrans questions within a collection to the has mull or not value
            //resets the answers collections as well so each question and answer have the correct visibility

            foreach (ExtensibleMullQuestion question in this)
            {
                // Restores each question to its default visibility and unlocks it, then resets
                // visibility on its answers.
                question.Visible = question.DefaultVisible;
                question.Locked = false;
                question.Answers.ResetVisible();
            }
        }
        //returns a new ExtensibleMullQuestionCollection with all the
        //visible questions from the original collection
        public ExtensibleMullQuestionList VisibleQuestions
        {
            get
            {
                ExtensibleMullQuestionList toreturn = new ExtensibleMullQuestionList();
                foreach (ExtensibleMullQuestion question in this)
                {
                    if (question.Visible)
                        toreturn.Add(question);
                }
                return toreturn;
            }
        }
        //clones all questions in the collection - DEEP COPY
        public override object Clone()
        {
            // Each question's own Clone decides how deep the copy goes.
            ExtensibleMullQuestionList q = new ExtensibleMullQuestionList();
            foreach (ExtensibleMullQuestion o in this)
                q.Add(o.Clone());
            return q;
        }
        //This method merges two question collections. It takes two sorted
        //question collections and merges them together by question order.
        //Questions with the same order and the same id have their answers
        //merged; questions with the same order but different ids are both kept.
        public void Merge(ExtensibleMullQuestionList them)
        {
            if ((them == null) || (them.Count == 0))
                return; 

            // An empty list just takes all of them; nothing is merged.
            if (this.Count == 0)
            {
                AddRange(them);
                return;
            }

            //this method takes two sorted question collections
            //and merges them together.
            ExtensibleMullQuestionList forTheMix = new ExtensibleMullQuestionList();
            int i = 0, j = 0;
            ExtensibleMullQuestion mine = this[0];
            ExtensibleMullQuestion mate = them[0];
            while (mine != null && mate != null)
            {
                if (mate.QuestionOrder == mine.QuestionOrder)
                {
                    //if they are the same question, merge their answers
                    if (mate.IntQuestionID == mine.IntQuestionID)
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
                    // Both cursors move on together, so a question that shares an order value with
                    // several on the other side is paired only with the first one.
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
        public ExtensibleMullQuestionList RemoveAllExcept(ExtensibleMullQuestionList keep, bool CheckPreserve)
        {
            ExtensibleMullQuestionList remove = new ExtensibleMullQuestionList();
            foreach (ExtensibleMullQuestion question in this)
            {
                // With CheckPreserve set, questions marked PreserveOnTransform are neither removed
                // nor have their answers pruned.
                if (!CheckPreserve || !question.PreserveOnTransform)
                {
                    // A match is found by IntQuestionID, and the question's answers are cut down
                    // to those in keep.
                    ExtensibleMullQuestion SameQuestion = keep.QuestionWithID(question.IntQuestionID);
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

            // Removal happens after the scan, because removing while enumerating this list would
            // break the foreach.
            foreach (ExtensibleMullQuestion q in remove)
            {
                this.Remove(q);
            }

            // Returns the removed questions so the caller can use them.
            return remove;
        }

        //Removes all the questions from this collection that exist in
        //the param toRemove. Uses the backendname to find the questions.
        public void RemoveAllQuestions(ExtensibleMullQuestionList toRemove)
        {

            foreach (ExtensibleMullQuestion oQuestion in toRemove)
            {
                // A match is found by BackendName, so only the first same-named question is
                // removed for each entry.
                ExtensibleMullQuestion oThisQuestion = this[oQuestion.BackendName];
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
            foreach (ExtensibleMullQuestion oQuestion in this)
            {
                // The current answer stays only if an answer with its BackendName still exists in
                // the question's Answers.
                if (oQuestion.CurrentAnswer != null && oQuestion.Answers[oQuestion.CurrentAnswer.BackendName] == null )
                {
                    oQuestion.ClearAnswer();
                }
            }
        }


        //this method inserts the question it gets in the appropriate
        //spot to keep all the questions in order (for DPM)
        public void InsertInOrder(ExtensibleMullQuestion obj)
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
        public StopTypeEnum GetStopType()
        {
            StopTypeEnum eStopType = CommonLibrary.StopTypeEnum.None;

            foreach (ExtensibleMullQuestion oQuestion in this)
            {
                eStopType = CommonFunctions.GetStricterStopType(eStopType, oQuestion.StopType);

                if (eStopType == CommonLibrary.StopTypeEnum.HardStop)
                    break;
            }
            return eStopType;
        }

        /// <summary>
        /// Copies answers by matching BackendName; questions with no match in CopyFrom are left as
        /// they are.
        /// </summary>
        public void ApplyAnswersByBackendname(ExtensibleMullQuestionList CopyFrom)
        {
            foreach (ExtensibleMullQuestion question in this)
            {
                ExtensibleMullQuestion qFrom = CopyFrom[question.BackendName];
                if (qFrom != null)
                {
                    switch (question.QuestionType)
                    {
                        case QuestionTypes.FreeNumeric:
                            // Numeric questions are compared on the float value, but both the
                            // float and string values and AnsweredBy are copied over.
                            if (question.CurrentFloatValue != qFrom.CurrentFloatValue)
                            {
                                question.CurrentFloatValue = qFrom.CurrentFloatValue;
                                question.CurrentStringValue = qFrom.CurrentStringValue;
                                question.AnsweredBy = qFrom.AnsweredBy;
                            }
                            break;
                        case QuestionTypes.FreeText:
                            if (question.CurrentStringValue != qFrom.CurrentStringValue)
                            {
                                question.CurrentFloatValue = qFrom.CurrentFloatValue;
                                question.CurrentStringValue = qFrom.CurrentStringValue;
                                question.AnsweredBy = qFrom.AnsweredBy;
                            }
                            break;
                        default:
                            // Choice answers are matched by answer BackendName within this
                            // question's own Answers, so this question keeps its own answer
                            // object. Answers missing on this side are ignored.
                            if (qFrom.CurrentAnswer != null)
                            {
                                ExtensibleMullAnswer a = question.Answers[qFrom.CurrentAnswer.BackendName];
                                if (a != null)
                                {
                                    if (a != question.CurrentAnswer)
                                    {
                                        question.CurrentAnswer = a;
                                        question.AnsweredBy = qFrom.AnsweredBy;
                                    }
                                }
                            }
                            break;
                    }
                }
            }
        }
    }
}
