/*
 * Builds the aggregate object that keeps a running value for a group column, choosing it from an
 * AggregateAction. A parent aggregate's Action takes precedence over the action passed in. When a
 * parent is given, the new aggregate is wrapped so that each value it receives is also passed to
 * the parent. Chaining these wrappers lets one value update every enclosing group level.
 */
using System;

namespace DorroTo.GroupGrid.Aggregates
{
    public static class AggregateFactory
    {
        /// <summary>
        /// Makes a new aggregate of the parent's kind, chained to it, so that values added at a
        /// nested group level also reach the parent.
        /// </summary>
        public static IGroupAggregate GetAggregate(IGroupAggregate Parent)
        {
            return GetAggregate(Parent, AggregateAction.None);
        }

        /// <summary>
        /// Makes a stand-alone aggregate with no parent, so values added to it go nowhere else.
        /// </summary>
        public static IGroupAggregate GetAggregate(AggregateAction Action)
        {
            return GetAggregate(null, Action);
        }

        public static IGroupAggregate GetAggregate(IGroupAggregate Parent, AggregateAction DefaultAction)
        {

            IGroupAggregate oReturn;
             // When Parent is non-null, DefaultAction is ignored and the parent's Action decides
             // the kind.
             AggregateAction oAction = Parent == null ? DefaultAction : Parent.Action;

            switch (oAction)
            {
                #region Main Group By Functions

                case AggregateAction.None:
                    oReturn = new AggregateNoOperation();
                    break;
                case AggregateAction.First:
                    oReturn = new AggregateFirst();
                    break;
                case AggregateAction.Last:
                    oReturn = new AggregateLast();
                    break;
                case AggregateAction.Count:
                    oReturn = new AggregateCount();
                    break;
                #endregion

                #region Single Value Aggregates

                case AggregateAction.NumericMax:
                    oReturn = new AggregateNumericMax();
                    break;
                case AggregateAction.NumericMin:
                    oReturn = new AggregateNumericMin();
                    break;
                case AggregateAction.NumericRange:
                    oReturn = new  AggregateNumericRange();
                    break;
                case AggregateAction.NumericSum:
                    oReturn = new AggregateNumericSum();
                    break;
                case AggregateAction.NumericAverage:
                    oReturn = new AggregateNumericAverage();
                    break;

                case AggregateAction.DateMax:
                    oReturn = new AggregateDateMax();
                    break;
                case AggregateAction.DateMin:
                    oReturn = new AggregateDateMin();
                    break;
                case AggregateAction.DateRange:
                    oReturn = new AggregateDateRange();
                    break;

                case AggregateAction.YesNoAll:
                    oReturn = new AggregateYesNoAll();
                    break;
                case AggregateAction.YesNoAny:
                    oReturn = new AggregateYesNoAny();
                    break;

                #endregion

                // Any action without a case here falls through to the no-op aggregate, which
                // always formats as an empty string. Examples are PercentAll and Median.
                default:
                    oReturn = new AggregateNoOperation();
                    break;
            }

            // Wrapping only when a parent exists keeps top-level aggregates plain. Each wrapped
            // level passes values to its parent, which may itself be a wrapper, so they climb the
            // whole chain.
            if (Parent == null)
                return oReturn;
            else
                return new BubbleAggregate(oReturn, Parent);

        }
    }
}
