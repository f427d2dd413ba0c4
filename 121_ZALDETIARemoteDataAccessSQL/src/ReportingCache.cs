/*
 * Keeps ActiveReport objects in the process-wide default MemoryCache, keyed by report ID, and
 * reads them back. Readers scan every cache entry and keep only values whose runtime type is
 * exactly ActiveReport, so other entries sharing the default cache are skipped. Writers add
 * entries with an absolute expiration, three hours ahead by default.
 */
using System;
using System.Linq;
using ZALDETIA.CommonLibrary;
using System.Runtime.Caching;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public static class ReportingCache
    {
        private static readonly MemoryCache _cache;
        static ReportingCache() { _cache = MemoryCache.Default; }

        public static bool CacheIsEmpty
        {
            get { return !_cache.Any(x => x.Value.GetType() == typeof(ActiveReport)); }
        }

        public static ActiveReportList GetAllReports()
        {
            // Stays null when no report is cached, so callers get null rather than an empty list.
            ActiveReportList retVal = null;
            var reports = _cache.Where(x => x.Value.GetType() == typeof(ActiveReport));

            if (reports.Count() > 0)
            {
                retVal = new ActiveReportList();
                foreach (var item in reports)
                {
                    retVal.Add((ActiveReport)item.Value);
                }
            }
            
            if (retVal != null)
                retVal.Sort(delegate (ActiveReport x, ActiveReport y)
                {
                    // Ascending by Order.
                    return x.Order.CompareTo(y.Order);
                });

            return retVal;
        }

        public static ActiveReport GetReportById(Guid quoteId)
        {
            // Looks up the Guid's string form; a missing key yields null.
            return (ActiveReport)_cache[quoteId.ToString()];
        }

        public static ActiveReport GetReportByName(string reportName)
        {
            var retVal = _cache.FirstOrDefault(x => x.Value.GetType() == typeof(ActiveReport) && ((ActiveReport)x.Value).Name == reportName);

            // When nothing matches, FirstOrDefault returns a default pair whose Value is null.
            if (retVal.Value != null)
                return (ActiveReport)retVal.Value;
            else
                return null;
        }

        public static ActiveReportList GetAllSubReports()
        {
            ActiveReportList retVal = null;

            // Only entries flagged SubReport are taken; unlike GetAllReports, the result is not
            // sorted.
            var subReports = _cache.Where(x => x.Value.GetType() == typeof(ActiveReport) && ((ActiveReport)x.Value).SubReport);

            if (subReports.Count() > 0)
            {
                retVal = new ActiveReportList();
                foreach (var item in subReports)
                {
                    retVal.Add((ActiveReport)item.Value);
                }
            }

            return retVal;
        }

        public static void SetCachedReport(ActiveReport report)
        {
            // The local DateTime converts implicitly to a DateTimeOffset.
            SetCachedReport(report, DateTime.Now.AddHours(3));
        }

        public static void SetCachedReport(ActiveReport report, DateTimeOffset absoluteExpiration)
        {
            // Set replaces any entry with the same ID, resetting its expiration.
            _cache.Set(report.ID, report, absoluteExpiration);
        }

        public static void SetCachedReportList(ActiveReportList reportList)
        {
            SetCachedReportList(reportList, DateTime.Now.AddHours(3));
        }

        public static void SetCachedReportList(ActiveReportList reportList, DateTimeOffset absoluteExpiration)
        {
            foreach (ActiveReport report in reportList)
            {
                // IDs already cached are skipped, so they keep their earlier expiration.
                if (!_cache.Contains(report.ID))
                {
                    SetCachedReport(report, absoluteExpiration);
                }
            }
        }   
    }
}
