/*
 * Carries one boneyard queue row as auto-properties with no logic: integer IDs, quote, line and
 * work order numbers, a description, a part code and a location list held in one string.
 */
namespace ZALDETIA.SchedulerNET
{
    public class BoneyardQueueInfo
    {
        #region Constructors

        public BoneyardQueueInfo()
        {
        }

        #endregion Constructors

        #region Properties
 
        /// <summary>
        /// Nothing initializes these properties, so the strings start null and the integers zero.
        /// </summary>
        public int BoneyardQueueID { get; set; }
 
        public int ItemMasterID { get; set; }
 
        public int WorkOrderID { get; set; }
 
        public string QuoteNumber { get; set; }
 
        public string LineNumber { get; set; }
 
        public string WorkOrderNumber { get; set; }
 
        public string Description { get; set; }
 
        public int OriginalItemLocationID { get; set; }
 
        public int SelectedItemLocationID { get; set; }
 
        public string ItemLocationsList { get; set; }
 
        public string PartCode { get; set; }
        #endregion Properties
    }
}
