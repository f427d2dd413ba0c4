using System;

namespace DorroTo.GroupGrid.Aggregates
{
    public enum AggregateAction
    {
        None,
        First,
        Last,
        Count,
        NumericSum,
        NumericAverage,
        NumericMax,
        NumericMin,
        NumericRange,
        DateMax,
        DateMin,
        DateRange,
        YesNoAll,
        YesNoAny,
        // The names the view library's grid adapters (075) use; those with no aggregate here show none.
        PercentAll, PercentGroup, CountDistinct, SumDistinct, CalculateFromAggregates, Median
    }

    /// <summary>
    /// Add is called once per cell value, and GetFormattedValue gives the summary text for display.
    /// </summary>
    public interface IGroupAggregate
    {
        AggregateAction Action { get; }
        void Add(Object Value); 
        string GetFormattedValue();
    }
}
