/*
 * Wraps one aggregate so that each value added to it is first passed to a parent aggregate. The
 * wrapper reports the Action and the formatted text of the wrapped aggregate only.
 */
using System;

namespace DorroTo.GroupGrid.Aggregates
{
    public class BubbleAggregate : IGroupAggregate
    {
        private IGroupAggregate m_oAggregate;
        private IGroupAggregate m_oParent;

        public BubbleAggregate(IGroupAggregate Current, IGroupAggregate Parent)
        {
            m_oAggregate = Current;
            m_oParent = Parent;
        }

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return m_oAggregate.Action; }
        }

        public void Add(object Value)
        {
            // The parent gets the value before the wrapped aggregate does, and a null parent is
            // simply skipped.
            if (m_oParent != null)
                m_oParent.Add(Value);

            m_oAggregate.Add(Value);
        }

        public string GetFormattedValue()
        {
            return m_oAggregate.GetFormattedValue();
        }
        #endregion

    }
}
