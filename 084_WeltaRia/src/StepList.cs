/*
 * Holds Step objects in list order and finds the first step whose window's grille pattern has any
 * bars. The indexer casts each stored item back to Step.
 */
using System.Collections.Generic;


namespace WeltaRia
{
    public class StepList : CommonLibrary.ZALDETIAArrayList
    {
        public StepList()
            : base() { }

        public StepList(int capacity)
            : base(capacity) { }

        public StepList(System.Collections.ICollection collection)
            : base(collection) { }

        public new Step this[int indexin]
        {
            set { base[indexin] = value; }
            get { return (Step)base[indexin]; }
        }// end public new Step this[int indexin]

        public Step GetFirstStepWithBars()
        {
            Step step = null;

            foreach (Step currentStep in this)
            {
                // Steps are checked in list order, so the earliest step with at least one bar
                // wins.
                if (currentStep.window.Grillepattern.GrilleBars.Count > 0)
                {
                    step = currentStep;
                    break;
                }
            }

            // Null when the list is empty or no step has bars.
            return step;
        }
    }// end class StepList : ZALDETIAArrayList
}// end namespace
