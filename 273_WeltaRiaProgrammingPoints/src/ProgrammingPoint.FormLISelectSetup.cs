using System;
using System.Collections.Generic;
using System.Linq;

using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Provides a way of changing the behavior of Product Lookup (SPL)
    /// component
    /// </summary>
    public class FormLISelectSetup
    {
        /// <summary>
        /// Structured data queries (SQD) to execute.
        /// </summary>
        public List<object> SQDs = new List<object>();

        /// <summary>
        /// Overriding the standard options: the types of searchs that the user
        /// can do.
        /// </summary>
        public bool[] Options = new bool[8];

        /// <summary>
        /// Overriding the standard groupbox names of the SPL form.
        /// </summary>    
        public string[] Names = new string[3];

        /// <summary>
        /// Overriding the default filter of the lines when building the
        /// group box for displaying them.
        /// </summary>            
        public Func<clsLineItemMaster, clsLineItem, bool> LineFilter = NoFilter;

        /// <summary>
        /// Programming point that gets created by any line item that gets
        /// created on product lookup.
        /// </summary>
        public Action<clsLineItemMaster, clsLineItem> NewLineStatus = LeaveStatus;

        /// <summary>
        /// Gets or sets a flag specifying whether or not the lines created
        /// with product lookup must be set as booked.
        /// </summary>
        public bool OrderOnAccept = false;

        /// <summary>
        /// Gets or sets a flag specifying wether or not the bom warning must be
        /// skipped if <see cref='OrderOnAccept'/> is true.
        /// </summary>
        public bool SkipBOMOnOrder = true;
        
        /// <summary>
        /// Gets or sets a flag specifying whether or not the display 
        /// component must be read only if <see cref='OrderOnAccept'/> is true.
        /// </summary>
        public bool ReadOnlyIfOrdered = true;

        /// <summary>
        /// Gets or sets a flag for hidding buttons such Select Unit and Select Multiple Lines.
        /// </summary>
        public bool HideSelectButtons = false;
        
        /// <summary>
        /// Gets or sets a flag that specifies wether or not save with no lines is permited.
        /// </summary>
        public bool SaveWithNoRows = true;

        /// <summary>
        /// Gets or sets a flag that specifies wether or not the lines with a lock
        /// type must be created locked.
        /// </summary>
        public bool LockLinesWithLockType = false;

        /// <summary>
        /// Gets or sets a flag that specifies wether the modified line item master
        /// must be shown or not.
        /// </summary>
        public bool ShowLineItemMaster = false;

        /// <summary>
        /// Default line filter: keeps everything
        /// </summary>
        /// <param name="oLIM"></param>
        /// <param name="oLI"></param>
        /// <returns></returns>
        public static bool NoFilter(clsLineItemMaster oLIM, clsLineItem oLI) { return false; }
        
        /// <summary>
        /// Default programming point: leaves the lines' status unchanged
        /// </summary>
        /// <param name="oLIM"></param>
        /// <param name="oLI"></param>
        public static void LeaveStatus(clsLineItemMaster oLIM, clsLineItem oLI) { }
    }
}
