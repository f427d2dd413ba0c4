/*
 * Records one returned unit against a line item, with its adjusted price, who received and
 * affirmed it and when. Clone makes an independent copy.
 */
using ZALDETIA.CommonLibrary.Scheduling;
using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class ReturnedUnit
    {
        /// <summary>
        /// Starts with zero ID and price, an empty Guid, empty strings and DateTime.MinValue dates,
        /// so no property is null on a new instance.
        /// </summary>
        public ReturnedUnit()
        {
            this.ReturnedUnitID = 0;
            this.LineItemID = Guid.Empty;
            this.AdjustedPrice = 0.00m;
            this.ReceivedDate = DateTime.MinValue;
            this.ReceivedUser = string.Empty;
            this.ReceivedComment = string.Empty;
            this.AffirmDate = DateTime.MinValue;
            this.AffirmUser = string.Empty;
        }
        /// <summary>
        /// Returns a typed ReturnedUnit instead of going through ICloneable. All eight properties
        /// are values or strings, so the copy shares nothing mutable.
        /// </summary>
        public ReturnedUnit Clone()
        {
            return new ReturnedUnit()
            {
                ReturnedUnitID = this.ReturnedUnitID,
                LineItemID = this.LineItemID,
                AdjustedPrice = this.AdjustedPrice,
                ReceivedDate = this.ReceivedDate,
                ReceivedUser = this.ReceivedUser,
                ReceivedComment = this.ReceivedComment,
                AffirmUser = this.AffirmUser,
                AffirmDate = this.AffirmDate,
            };
        }
        public int ReturnedUnitID { get; set; }
        public Guid LineItemID { get; set; }
        public decimal AdjustedPrice { get; set; }
        public DateTime ReceivedDate { get; set; }
        public string ReceivedUser { get; set; }
        public string ReceivedComment { get; set; }
        public string AffirmUser { get; set; }
        public DateTime AffirmDate { get; set; }
    }
}
