using System;
using System.Collections;

namespace WeltaRia
{
    /// <summary>
    /// The answers of a question or dimension, keyed by BackendName like QuestionList.
    /// </summary>
    public class AnswerList : ParadigmPlusArrayList
    {
        public AnswerList() : base() { }
        public AnswerList(int capacity) : base(capacity) { }
        public AnswerList(ICollection collection) : base(collection) { }

        public new Answer this[int indexin]
        {
            get { return (Answer)base[indexin]; }
            set { base[indexin] = value; }
        }

        /// <summary>The PK libraries' name for the answer of that name.</summary>
        public Answer ItemByName(string name) { return this[name]; }

        public new Answer this[string name]
        {
            get { return (Answer)GetValueForKey(name); }
        }

        /// <summary>The answer of a count or size, looked up by the number's text (the grille patterns' form).</summary>
        public Answer this[double value]
        {
            get { return this[Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)]; }
        }

        /// <summary>The answer with that ID; null when there is none.</summary>
        public Answer this[Guid id]
        {
            get
            {
                foreach (Answer a in this)
                    if (a.ID == id) return a;
                return null;
            }
        }

        public void ShowAllAnswers()
        {
            foreach (Answer a in this) a.Visible = true;
        }

        /// <summary>Shows or hides the answer of that name, as the PK libraries' filtering rules call it; false and
        /// nothing changed when the list holds no such answer (GrilleAppList.SetVisible's form).</summary>
        public bool SetVisible(bool visible, string name)
        {
            Answer answer = this[name];
            if (answer != null) answer.Visible = visible;
            return answer != null;
        }

        public void HideAllAnswers()
        {
            foreach (Answer a in this) a.Visible = false;
        }

        /// <summary>Hides every answer but the blank ones, as the PK libraries' filtering does before it shows the valid ones.</summary>
        public void HideAllAnswersExceptBlank()
        {
            foreach (Answer a in this) if (!a.IsBlankAnswer()) a.Visible = false;
        }

        public int VisibleAnswerCount()
        {
            return GetVisibleAnswers().Count;
        }

        /// <summary>Gives each answer back its default visibility.</summary>
        public void ResetVisible()
        {
            foreach (Answer a in this) a.Visible = a.DefaultVisible;
        }

        /// <summary>Adds the answers of them that this list does not hold yet (by BackendName).</summary>
        public void Merge(AnswerList them)
        {
            if (them == null) return;
            foreach (Answer a in them)
                if (this[a.BackendName] == null) Add(a);
        }

        /// <summary>Removes the answers that keep does not hold (by BackendName).</summary>
        public void RemoveAllExcept(AnswerList keep)
        {
            for (int i = Count - 1; i >= 0; i--)
                if (keep == null || keep[this[i].BackendName] == null) RemoveAt(i);
        }

        /// <summary>Inserts the answer before the first one of a higher Order, keeping the list in order.</summary>
        public void InsertInOrder(Answer obj)
        {
            for (int i = 0; i < Count; i++)
            {
                if (this[i].Order > obj.Order)
                {
                    Insert(i, obj);
                    return;
                }
            }
            Add(obj);
        }

        public AnswerList GetVisibleAnswers()
        {
            AnswerList found = new AnswerList();
            foreach (Answer a in this)
                if (a.Visible) found.Add(a);
            return found;
        }

        /// <summary>The first answer whose value is within tolerance of the value; null when none is.</summary>
        public Answer FindByFloatValue(float value, float tolerance)
        {
            foreach (Answer a in this)
                if (Math.Abs(a.FloatValue - value) <= tolerance) return a;
            return null;
        }

        public AnswerList FindAllByFloatValue(float value, float tolerance)
        {
            AnswerList found = new AnswerList();
            foreach (Answer a in this)
                if (Math.Abs(a.FloatValue - value) <= tolerance) found.Add(a);
            return found;
        }

        /// <summary>The mull answer of that mull type and backend name (ignoring case); null when none is.</summary>
        public MullAnswer FindByMullTypeBackendName(MullTypes mullType, string backendName)
        {
            foreach (object o in this)
            {
                MullAnswer a = o as MullAnswer;
                if (a != null && a.mullType == mullType && string.Equals(a.BackendName, backendName, StringComparison.OrdinalIgnoreCase)) return a;
            }
            return null;
        }

        protected override string GetKey(Object target)
        {
            return ((Answer)target).BackendName;
        }
    }
}
