// The schedule tabs' events (BaseToolBarControl raises the first three with no arguments; the list control raises the
// others with its selected items, and the tab controls, BatchControl among them, hand them on to the host).
using System;
using System.Collections;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// These three take no arguments, so a handler gets nothing from the call itself and has to
    /// read any state it needs from elsewhere.
    /// </summary>
    public delegate void DisplayReportsEventHandler();
    public delegate void ExportReportXmlEventHandler();
    public delegate void ModelEventHandler();
    /// <summary>
    /// Button is passed by ref, so a handler can change it and the raiser sees the new value after
    /// the call; with several handlers attached, each one sees the value the previous one left.
    /// </summary>
    public delegate void SearchFilterEventHandler(object Object, ref byte Button);
    /// <summary>
    /// The same ref rule applies here, and the views arrive as an untyped ArrayList that handlers
    /// must cast element by element.
    /// </summary>
    public delegate void OnViewEditFilterEventHandler(ArrayList oView, ref byte Button);
    /// <summary>
    /// SortOrder is the Windows Forms enum, so Order can be None as well as Ascending or
    /// Descending.
    /// </summary>
    public delegate void ZALDETIAColumnClickEventHandler(int ColumnNumber, SortOrder Order);
    /// <summary>
    /// Only the start change carries a shift ID with its date; the completion, date and load date
    /// changes carry a date alone.
    /// </summary>
    public delegate void ChangeStartEventHandler(ArrayList items, DateTime startDate, string shiftID);
    public delegate void ChangeCompletionEventHandler(ArrayList items, DateTime completionDate);
    public delegate void ChangeDateEventHandler(ArrayList items, DateTime date);
    public delegate void ChangeHoldEventHandler(ArrayList items, bool hold);
    public delegate void ChangeLoadDateEventHandler(ArrayList items, DateTime loadDate);
    /// <summary>
    /// From here on every delegate takes only an ArrayList, so one method can be attached to any of
    /// them.
    /// </summary>
    public delegate void MarkAsRushEventHandler(ArrayList items);
    public delegate void ViewPurchasedPartsEventHandler(ArrayList items);
    public delegate void ChangeWorkcenterStatusEventHandler(ArrayList items);
    public delegate void SetBinLocationEventHandler(ArrayList items);
    public delegate void ReleaseToWIPEventHandler(ArrayList items);
    public delegate void ReleaseToPendingEventHandler(ArrayList items);
    public delegate void ReleaseToCompleteEventHandler(ArrayList items);
    public delegate void OnMoveItemEventHandler(ArrayList items);
    public delegate void OnRemoveItemEventHandler(ArrayList items);
    public delegate void OnAddItemEventHandler(ArrayList items);
    public delegate void LoadBalanceEventHandler(ArrayList items);
    public delegate void SaveSortOrderEventHandler(ArrayList items);
}
