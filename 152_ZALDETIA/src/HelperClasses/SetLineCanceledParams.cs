/*
 * Carries the values used when marking a line item master canceled. These are the quote and
 * master, the cancel status, UI and cancel-fee options, and the shared application and
 * programming-point objects, so they pass as one object.
 */
using System;
using System.Drawing;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.HelperClasses
{
    public class SetLineCanceledParams
    {
        public clsQuotation Quote { get; set; }
        public clsLineItemMaster LIM { get; set; }
        public CanceledStatus CancelledStatus { get; set; }
        public bool SuppressUI { get; set; }
        public string FailureMessage { get; set; }
        /// <summary>
        /// Takes an Icon and a double and returns a double.
        /// </summary>
        public Func<Icon, double, double> ShowCancelFee { get; set; }
        public bool HardDeleted { get; set; }
        public bool CustomerCancel { get; set; }
        public clsApplicationObject AppObject { get; set; }
        public AProgrammingPoints ProgrammingPoints { get; set; }
        public clsLineItemMaster CanceledFeeLIM { get; set; }
        public bool SecondMeasure { get; set; }
        public double? PresetCancelFee { get; set; }
    }
}
