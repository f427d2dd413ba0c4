/*
 * Bundles the inputs and result fields of a lineal optimization run in one object derived from
 * MarshalByRefObject, so code across an application domain boundary reaches it through a proxy
 * rather than a copy.
 */
using System;

namespace ZALDETIA.SchedulerNET
{
    public class LinealOptimizationParameters : MarshalByRefObject
    {
        #region Member Variables
        public StockBarList            StockBars;
        public int                     NumberOfPartsCutAtOnce;
        public double                  KerfThickness;
        public double                  BarWaste;
        public double                  CutWaste;
        public string                  OutputFileName;
        public double                  OutCalculatedScrapAmount;
        public string                  OutErrorMessage;
        public bool                    OutOptimizationSuccess;
        #endregion

        #region Constructor(s)
        /// <summary>
        /// Starts with an empty stock bar list, one part per cut, zero kerf and waste, an empty
        /// output file name and error message, zero scrap and success false.
        /// </summary>
        public LinealOptimizationParameters()
        {
            StockBars               = new StockBarList();
            NumberOfPartsCutAtOnce  = 1;
            KerfThickness           = 0;
            BarWaste                = 0;
            CutWaste                = 0;
            OutputFileName          = string.Empty;
            OutErrorMessage         = string.Empty;
            OutCalculatedScrapAmount = 0;
            OutOptimizationSuccess  = false;
        }
        #endregion
    }
}
