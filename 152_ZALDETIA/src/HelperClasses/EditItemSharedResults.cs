using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.HelperClasses
{
   #region EditItemSharedResults()
/// <summary>This class provides the results of operations used between the 
/// Cab/Non-Spec Item Entry, Edit Item, Show All and Selected dialogs.</summary>
/// <remarks>Instead of having to return a large bool or a massive out parameters, we collect those results
/// into this class which can easily be passed to the parent screen to determine what updates need to be done.
/// This will hopefully make future maintanance easier, as just a new bool would need to be added rather than
/// changing out the code for each dialog. Hopefully you wouldn't want toCTRL-F everything out when going about
/// these changes again.</remarks>
public class EditItemSharedResults
{
   /// <summary>The Quote that the lines were updated for</summary>
   public clsQuotation Quote { get; private set; }
   /// <summary>The LineItemMaster that was edited</summary>
   public Guid EditedLine { get; set; }
   /// <summary>Any new cancellation fee LineItemMasters that were added. USE CAREFULLY.</summary>
   public List<Guid> AddedCancelFeeLines { get; private set; }
   /// <summary>Any new lines that were added. NOTE: Currently only one line can get added at
   /// a time from a single form, so this list only ever should contain one item.</summary>
   public List<Guid> AddedLines { get; private set; }
   /// <summary>Indicates whether or not the quote should be displayed</summary>
   public bool DisplayQuote { get; set; }
   /// <summary>Indicates whether all lines need to be refreshed, e.g. after tiered pricing was applied to them.</summary>
   public bool RefreshAllLines { get; set; }
   /// <summary>Indicates whether the totals in the side panel should be updated</summary>
   public bool UpdatePricingTotals { get; set; }
   /// <summary>Indicates that the quote had changes other than newly viewing it which should be saved to it</summary>
   public bool QuoteSetDirty { get; set; }
   /// <summary>Indicates whether or not the type changed at somepoint due to a cancellation</summary>
   public bool OrderTypeChanged { get; set; }
   /// <summary>The Line to select after operations complete</summary>
   public Guid LineToSelect { get; set; }
   /// <summary>Any lines that were cancelled. previous quantity was saved off earlier in case this changes!!!</summary>
   public List<Tuple<Guid, CanceledStatus>> CanceledLines { get; private set; }
   /// <summary>Any lines that were deleted. Currently expected to be restricted to just PO items.</summary>
   public List<Guid> DeletedLines { get; private set; }
   /// <summary>Any lines that had their Quantity changed. Note this should not be used when the lines are
   /// canceled or not, the CanceledLines contains the previous quantity and should be used for that. This 
   /// should be used when the Quantity of any lines change for anyother reason.</summary>
   public List<Guid> QuantityChangedLines { get; private set; }
   /// <summary>Any lines that had some sort of global-changed. This is only used when applying global multipliers,
   /// to updating the quantities of each one of the lines in the LIM.</summary>
   public List<Guid> GloballyChangedLines { get; private set; }

   /// <summary>Constructor</summary>
   /// <param name="quote">The quote that has the lines</param>
   public EditItemSharedResults(clsQuotation quote)
   {
      // The quote is fixed for the life of this object; only the flags and lists below change as
      // dialogs report their results.
      Quote = quote;
      // Every list starts empty rather than null so AnyChanges and callers can read Count and add
      // to them without null checks.
      AddedCancelFeeLines = new List<Guid>();
      AddedLines = new List<Guid>();
      QuantityChangedLines = new List<Guid>();
      CanceledLines = new List<Tuple<Guid, CanceledStatus>>();
      DeletedLines = new List<Guid>();
      GloballyChangedLines = new List<Guid>();
   }

   /// <summary>Indicates if any of the properties are set fortheir default state because no where they would
   /// create needed changes</summary>
   public bool AnyChanges
   {
      // True as soon as any single flag is set, any Guid is non-empty or any list holds an entry;
      // a fresh instance with nothing recorded returns false. OrderTypeChanged and LineToSelect
      // are not tested, so setting only those reports no changes.
      get
      {
         // Notice there is no need to check for OrderTypeChanged. This is used as a sub-action to
         // another already included change (You have to Cancel a line first, which will get in here, and
         // if the OrderTypeChanged gets set. THere isa NEED to save, and there is a need to display them
         // so the type cell gets updated. Therefore, those two cases because of it are already operating.
         return (EditedLine != Guid.Empty) ||
            (AddedCancelFeeLines.Count > 0) ||
            (AddedLines.Count > 0) ||
            DisplayQuote ||
            RefreshAllLines ||
            UpdatePricingTotals ||
            QuoteSetDirty ||
            (CanceledLines.Count > 0) ||
            (DeletedLines.Count > 0) ||
            (QuantityChangedLines.Count > 0) ||
            (GloballyChangedLines.Count > 0);
      }
   }
}
   #endregion
}
