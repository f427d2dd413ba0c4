/*
 * Sets out how callers record performance data: timed records from a start and end time, totals
 * counted per operation, averages, and updates from custom code. Most methods come in pairs, one
 * with a trailing nullable BrandID and one without, so a caller that has no brand can leave it
 * out. Every insert method takes the local-operation flag and the configurator type. The interface
 * has no members that return anything, so callers get no result back from a write.
 */
using System;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    public interface IAddPerformanceData
    {
        /// <summary>
        /// The elapsed time comes from the two DateTime arguments; this overload has no brand.
        /// </summary>
        void InsertPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, bool IsConfiguratorData);
        void InsertPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, bool IsConfiguratorData, int? BrandID);
        /// <summary>
        /// Adds the configuration description, the session Guid and the new-configurator flag to
        /// the timed record.
        /// </summary>
        void InsertConfiguratorPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, string configurationDescription, Guid configuratorSessionID, bool newConfiguratorUsed);
        void InsertConfiguratorPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, string configurationDescription, Guid configuratorSessionID, bool newConfiguratorUsed, int? BrandID);
        /// <summary>
        /// Takes a list of preference totals in place of a plain count of uses.
        /// </summary>
        void InsertPerformanceRecordOperationTotals(OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, PreferenceTotalsInfoList PrefsList, bool IsConfiguratorData, string operationSubType, int? BrandID);
        void InsertPerformanceRecordOperationTotals(OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, PreferenceTotalsInfoList PrefsList, bool IsConfiguratorData, string subOperationData);
        /// <summary>
        /// Records a plain int count of uses; the overloads below add a brand and then a
        /// sub-operation string.
        /// </summary>
        void InsertPerformanceRecordOperationTotals(OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, int Uses, bool IsConfiguratorData);
        void InsertPerformanceRecordOperationTotals(OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, int Uses, bool IsConfiguratorData, int? BrandID);
        void InsertPerformanceRecordOperationTotals(OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, int Uses, bool IsConfiguratorData, int? BrandID, string SubOperationData);
        void UpdatePerformanceData(CustomCodeInfo CustomCodeInfo);
        /// <summary>
        /// Takes an OperationAverageType, which is a different enum from the OperationType used by
        /// the totals methods.
        /// </summary>
        void InsertPerformanceOperationAverage(int operationCount, OperationAverageType operation, bool localOperation, ConfiguratorTypes configuratorType, bool isConfiguratorData, int? brandID);
    }
}
