/*
 * Holds the answers of an extensible mull question and works on them as a group: lookup by integer
 * ID or by BackendName, bulk show, hide and reset of each answer's Visible flag, and a merge and a
 * trim keyed by BackendName. GetKey supplies the key the base list looks up, so the string
 * indexer, Merge and RemoveAllExcept all match answers by BackendName.
 */
using System;
using System.Collections;

namespace WeltaRia
{
    /// <summary>
    /// The answers of an extensible mull question, keyed by BackendName like AnswerList.
    /// </summary>
    public class ExtensibleMullAnswerList : ParadigmPlusArrayList
    {
        public ExtensibleMullAnswerList() : base() { }

        /// <summary>The answer whose IntID is ID, else null.</summary>
        public ExtensibleMullAnswer AnswerWithID(int ID)
        {
            // This is a linear scan, so when two answers share an IntID the first in list order is
            // returned.
            foreach (ExtensibleMullAnswer oAnswer in this)
            {
                if (oAnswer.IntID == ID)
                {
                    return oAnswer;
                }
            }
            return null;
        }
        public ExtensibleMullAnswerList(int capacity) : base(capacity) { }
        public ExtensibleMullAnswerList(ICollection collection) : base(collection) { }

        /// <summary>
        /// The new modifier hides the base indexer, so callers holding this list as its base type
        /// get untyped objects, and the cast throws if a stored item is not an
        /// ExtensibleMullAnswer.
        /// </summary>
        public new ExtensibleMullAnswer this[int indexin]
        {
            get { return (ExtensibleMullAnswer)base[indexin]; }
            set { base[indexin] = value; }
        }

        /// <summary>
        /// Merge and RemoveAllExcept treat a null result here as no answer with that BackendName.
        /// </summary>
        public new ExtensibleMullAnswer this[string name]
        {
            get { return (ExtensibleMullAnswer)GetValueForKey(name); }
        }

        public void ShowAllAnswers()
        {
            foreach (ExtensibleMullAnswer a in this) a.Visible = true;
        }

        public void HideAllAnswers()
        {
            foreach (ExtensibleMullAnswer a in this) a.Visible = false;
        }

        public ExtensibleMullAnswerList VisibleAnswers
        {
            get { return GetVisibleAnswers(); }
        }

        /// <summary>
        /// A new list is built on each call, but it holds the same answer instances, so changing
        /// Visible through it changes the answers in this list.
        /// </summary>
        public ExtensibleMullAnswerList GetVisibleAnswers()
        {
            ExtensibleMullAnswerList visible = new ExtensibleMullAnswerList();
            foreach (ExtensibleMullAnswer a in this)
                if (a.Visible) visible.Add(a);
            return visible;
        }

        public int VisibleAnswerCount()
        {
            int count = 0;
            foreach (ExtensibleMullAnswer a in this)
                if (a.Visible) count++;
            return count;
        }

        /// <summary>Gives each answer back its default visibility.</summary>
        public void ResetVisible()
        {
            foreach (ExtensibleMullAnswer a in this) a.Visible = a.DefaultVisible;
        }

        /// <summary>Adds the answers of them that this list does not hold yet (by BackendName).</summary>
        public void Merge(ExtensibleMullAnswerList them)
        {
            if (them == null) return;
            foreach (ExtensibleMullAnswer a in them)
                if (this[a.BackendName] == null) Add(a);
        }

        /// <summary>Removes the answers that keep does not hold (by BackendName).</summary>
        public void RemoveAllExcept(ExtensibleMullAnswerList keep)
        {
            // The loop walks backwards so that RemoveAt does not shift indexes still to be
            // visited, and a null keep removes every answer.
            for (int i = Count - 1; i >= 0; i--)
                if (keep == null || keep[this[i].BackendName] == null) RemoveAt(i);
        }

        protected override string GetKey(Object target)
        {
            return ((ExtensibleMullAnswer)target).BackendName;
        }
    }
}
