/*
 * Declares the status and speed-level enums of a difference engine, and the list interface it
 * compares item by item.
 */
using System;

namespace ZALDETIA.CommonLibrary.DifferenceEngine
{
    internal enum DiffStatus
    {
        Matched = 1,
        NoMatch = -1,
        Unknown = -2,
    }

    public enum DiffEngineLevel
    {
        FastImperfect = 0,
        Medium = 1,
        SlowPerfect = 2,
    }

    public enum DiffResultSpanStatus
    {
        NoChange = 0,
        Replace = 1,
        DeleteSource = 2,
        AddDestination = 3
    }

    /// <summary>
    /// Items come back as IComparable, so two entries can be compared through CompareTo.
    /// </summary>
    public interface IDiffList
    {
        int Count();
        IComparable GetByIndex(int index);
    }
}
