/*
 * Handles the schedule grid's context actions. Each handler takes the selected view tags, reads
 * current values through m_oDataAccess, often shows a modal dialog, writes the change back and
 * calls DoSearch to reload the grid. Several write handlers call AbortThreadAll before updating so
 * background work stops before the data changes. Shared state lives in the control's fields: the
 * current master schedule, view type, status view, configuration and the active view. Most
 * handlers catch the product's exception types and pass them to ExceptionHandler.ShowException, so
 * a failed action is reported and the control stays usable.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;
using ZALDETIA.View;
using ZALDETIA.Errorhandler;


namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	public partial class MainSchedulesControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Forwards the request only when a ViewEditFilter subscriber is attached and the view list
		/// is not empty. The subscriber reports the user's choice through the ref Button. A
		/// returned value of 1 starts DoSearch; any other value leaves the grid as it is.
		/// </summary>
		private void OnViewEditFilter(System.Collections.ArrayList oView, ref byte Button)
		{
			if (ViewEditFilter != null && oView.Count > 0)
			{
				ViewEditFilter.Invoke(oView, ref Button);
				if (Button == (byte)1) //user hit okay, let's search
				{
					DoSearch();
				}
			}
			
		}

		/// <summary>
		/// Prefills the completion dialog with the first selected item's load date. On OK, it
		/// writes the chosen date to every selected item as the queue date. With no items selected,
		/// the dialog opens with DateTime.MinValue.
		/// </summary>
		private void OnChangeLoadDate(System.Collections.ArrayList items, DateTime loadDate)
		{
			try
			{
				DateTime currentLoadDate = DateTime.MinValue;
				IViewTag tag1 = null;
				string itemsString;
				byte MasterScheduleID;

				if (items.Count > 0)
				{
					tag1 = (IViewTag) items[0];
					Guid id1 = Guid.Empty;
					itemsString = id1.ToString();
					// Master schedule ID 1 is the default; assembly-to-workcenter and
					// assembly-to-schedule tags switch the load-date lookup to 2.
					MasterScheduleID = 1;
					if (tag1 is AssemblyToWorkcenterViewTag || tag1 is AssemblyToScheduleViewTag)
						MasterScheduleID = 2;

					// Only the first tag's SequenceID is looked up, so the other selected items do
					// not affect the prefilled date.
					itemsString = tag1.SequenceID;

					currentLoadDate = m_oDataAccess.GetLoadDate(itemsString, MasterScheduleID);
				}

				FormChangeCompletion dlg = new FormChangeCompletion(this.ParentForm.Icon, currentLoadDate, true, false);

				DialogResult result = dlg.ShowDialog(this);

				if (result == DialogResult.OK)
				{
					this.Refresh();
					// Background threads are stopped before the update is written, and DoSearch
					// then reloads the grid with the new date.
					AbortThreadAll();
					this.Cursor = Cursors.WaitCursor;
					m_oDataAccess.UpdateDateValueFromData(items,
						m_eCurrentViewType,
						dlg.CompletionDate,
						FilterTypeDateSchedule.queueDate);
					
					DoSearch();
					this.Cursor = Cursors.Default;
				}

				dlg.Close();
				dlg.Dispose();
				dlg = null;
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}
		}

		/// <summary>
		/// Prefills the change-start dialog from the first selected tag's start date and shift, and
		/// passes it every selected item's key. On OK, the dialog's StartDateOption picks one of
		/// three update paths before the grid is reloaded.
		/// </summary>
		private void OnChangeStart(System.Collections.ArrayList items, DateTime startDate, string shiftID)
		{
			try
			{
				this.Cursor = Cursors.WaitCursor;
				DateTime currentStartDate = DateTime.MinValue;
				Guid shiftGuid = Guid.Empty;
				string currentShiftID = shiftGuid.ToString();

				List<string> indexIDs = new List<string>();

				if (items.Count > 0)
				{
					IViewTag tag = (IViewTag) items[0];
					currentStartDate = tag.StartDate;
					currentShiftID = tag.ShiftID;

					// Work-order tags contribute their SequenceID and every other tag its
					// WorkOrderID. These keys later index dlg.DaysChangedByWO in the
					// all-assemblies path, so each key must be present there.
					for (int i = 0; i < items.Count; i++)
					{
						IViewTag theTag = (IViewTag)items[i];
						if (theTag is WorkOrderViewTag)
						{
							indexIDs.Add(theTag.SequenceID);
						}
						else
						{
							indexIDs.Add(theTag.WorkOrderID);
						}
					}
				}

				FormChangeStart dlg = new FormChangeStart();

				dlg.Initialize(
					m_oDataAccess.GetAllCompanyShifts(), 
					currentStartDate, 
					currentShiftID, 
					m_oConfig, 
					m_oDataAccess, 
					this.ParentForm.Icon,
					m_clsAppObject,
					m_InvAppObject,
					m_oCurrentMasterSchedule,
					items,
					indexIDs);

				DialogResult result = dlg.ShowDialog(this);
				// The wait cursor, set before shifts are loaded, is reset once the dialog returns.
				// The finally block resets it again if an exception ends the work early.
				this.Cursor = Cursors.Default;
				if (result == DialogResult.OK)
				{
					this.Refresh();
					AbortThreadAll();
					this.Cursor = Cursors.WaitCursor;

					// Default shift when the dialog returns none: "0" under the FENMERO schema,
					// otherwise the all-zero GUID string.
					string shiftId = "0";
					if (!m_oConfig.UseFENMEROSchema)
					{
						Guid g = new Guid();
						shiftId = g.ToString();
					}

					// The type of dlg.Shift follows the schema: NameInt under FENMERO, NameGUID
					// otherwise. The cast must match UseFENMEROSchema.
					if (dlg.Shift != null)
					{
						if (m_oConfig.UseFENMEROSchema)
						{
							NameInt shift = (NameInt)dlg.Shift;
							shiftId = shift.ID.ToString();
						}
						else
						{
							NameGUID shift = (NameGUID)dlg.Shift;
							Guid id = shift.ID;

							shiftId = id.ToString();
						}
					}

					// DaysChanged is an offset, not a date. The child-schedule path adds it to
					// each child assembly's own stored start, so children keep their spacing.
					// Example: a child starting on the 10th with DaysChanged 3 moves to the 13th.
					int DaysChanged = dlg.DaysChanged;

					if (dlg.StartDateOption == SchedulerChangeStartDateOption.CurrentScheduleAndChildSchedules) //ChildAssemblies
					{
						AssemblySequencesList ChildAssemblies = dlg.ChildAssemblies;
						DateTime currentStartDateToMove = DateTime.Now;
						DateTime dt = DateTime.Now;
						string childShiftID = "0";
						if (!m_oConfig.UseFENMEROSchema)
						{
							Guid g = new Guid();
							childShiftID = g.ToString();
						}

						foreach (AssemblySequenceArray asa in ChildAssemblies)
						{
							// The start date and shift variables are passed by ref for the data
							// layer to fill with this child's current values. The update then
							// writes shiftId, the shift picked in the dialog, to each child.
							m_oDataAccess.GetAssemblyToScheduleStartInfo(asa.AssemblySequenceID, asa.MasterScheduleID, ref currentStartDateToMove, ref childShiftID, ref dt);
							m_oDataAccess.UpdateMasterScheduleAssemblyStartDateAndShift(asa.AssemblySequenceID, asa.MasterScheduleID, 
								currentStartDateToMove.AddDays(DaysChanged), shiftId);
						}
					}
					else if (dlg.StartDateOption == SchedulerChangeStartDateOption.AllAssembliesInWorkOrder)
					{
						foreach (string index in indexIDs)
						{
							// Each work order moves by its own day count from DaysChangedByWO;
							// dlg.StartDate and the work-calendar setting are passed along.
							m_oDataAccess.UpdateAssemblyStartDateByWorkOrderID(index, dlg.DaysChangedByWO[index], dlg.StartDate, m_oConfig.UseWorkCalendar, true);
						}

					}
					else //DependentOnly
					{
						// Dependent-only path: just the selected items on the current schedule
						// receive the new start date and shift.
						m_oDataAccess.UpdateAssemblyViewItemBySchedule(items, m_eCurrentViewType, m_oCurrentMasterSchedule.ScheduleID, dlg.StartDate, shiftId);
					}

					DoSearch();
				}

				dlg.Close();
				dlg.Dispose();
				dlg = null;
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			finally
			{
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Asks for confirmation. On Yes, it stops background threads, flags every selected item as
		/// rush and reloads the grid; on No nothing is written. rush is true whenever the update
		/// runs, so this handler only sets the flag.
		/// </summary>
		private void OnMarkAsRush(System.Collections.ArrayList items)
		{
			try
			{
				bool rush = false;
				ViewTypes viewType = this.m_eCurrentViewType;
				DialogResult result;
				result = ZALDETIABox.Show(
					"Do you want to mark this work order and all of its assemblies as rush?",
					"Rush Work Order", 
					MessageBoxButtons.YesNo);

				if (result == DialogResult.Yes)
				{
					rush = true;
				}

				if (rush)
				{
					AbortThreadAll();
					m_oDataAccess.UpdateAssemblyViewItem(items, viewType, true, rush);
					DoSearch();
				}
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}
		}

		/// <summary>
		/// Read-only action: loads the purchased parts for the selection under the current view
		/// type and shows them. No search follows because nothing changes.
		/// </summary>
		private void OnViewPurchasedParts(System.Collections.ArrayList items)
		{
			try
			{

				PartList parts = m_oDataAccess.GetPurchaseParts(items,
					m_eCurrentViewType);

				FormViewPurchasedParts dlg = new FormViewPurchasedParts(parts);

				dlg.ShowDialog(this);

				dlg.Close();
				dlg.Dispose();
				dlg = null;

			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}
		}

		/// <summary>
		/// Collects SequenceIDs from the assembly-type tags only and asks the data layer for every
		/// sequence sharing their sales order, which also fills SO by ref. It returns true when the
		/// result's count differs from the selection's count, and then pushes the result into the
		/// active status grid, or the all-items grid under m_bShowAll. Example: 2 selected
		/// assemblies whose order holds 5 sequences give 5 != 2, so true.
		/// </summary>
		private bool GetAssemblySequenceBySalesOrder(System.Collections.ArrayList items, ref string SO, int ScheduleId, AssemblyStatus oAssemblyStatus)
		{
			bool fields = false;
			ArrayList Selected = items;
			ArrayList TempItemHolder = new ArrayList();
			ArrayList result = new ArrayList();


			for (int i = 0; i < Selected.Count; i++)
			{
				IViewTag tag = (IViewTag) Selected[i];
				if (tag is AssemblyViewTag || tag is AssemblyToScheduleViewTag || tag is AssemblyToWorkcenterViewTag)
					TempItemHolder.Add(tag.SequenceID);
			}

			result = m_oDataAccess.GetAssemblySequenceBySalesOrder(TempItemHolder, ref SO, ScheduleId, oAssemblyStatus);

			if (Selected.Count != result.Count)
			{
				fields = true;
				if (m_bShowAll)
					allControl1.SetItems(result);
				else
				{
				  // A status other than Pending, WIP or Complete matches no case, and no grid is
				  // updated.
				  switch (m_eCurrentStatusView)
				  {
					  case AssemblyStatus.Pending:
						  this.pendingControl1.SetItems(result);
						  break;
					  case AssemblyStatus.WIP:
						  this.wipControl1.SetItems(result);
						  break;
					  case AssemblyStatus.Complete:
						  this.completeControl1.SetItems(result);
						  break;
				  }
				}
			}
			else
				fields = false;
			return fields;
		}

		/// <summary>
		/// Runs only when ReleaseRelatedWOBySO is on. When related sequences exist, the user is
		/// asked whether to release them all. On Yes, items is replaced through ref with the
		/// selection read back from the grid that SetItems just filled, so the caller releases the
		/// wider set. On No, the original items stay.
		/// </summary>
		private void MultiSelectRelated(ref System.Collections.ArrayList items, int ScheduleId, AssemblyStatus oAssemblyStatus)
		{
			if (m_oConfig.ReleaseRelatedWOBySO == true)
			{
				DialogResult result = DialogResult.No;
				string SO = "";

				bool bHASRELATED = GetAssemblySequenceBySalesOrder(items, ref SO, ScheduleId, oAssemblyStatus);

				if (bHASRELATED)
				{
					result = ZALDETIABox.Show("Do you want to release all related WorkOrder for this Sales Order # : " + SO + " ?",
						"Warning",
						MessageBoxButtons.YesNo);

					if (result == DialogResult.Yes)
					{
						if (m_bShowAll == false)
						{
							switch (m_eCurrentStatusView)
							{
								case AssemblyStatus.Pending:
									items = pendingControl1.GetSelectedItems();
									break;
								case AssemblyStatus.WIP:
									items = wipControl1.GetSelectedItems();
									break;
								case AssemblyStatus.Complete:
									items = completeControl1.GetSelectedItems();
									break;
							}
						}
						else
							items = allControl1.GetSelectedItems();

					}
					// The control is repainted whenever related items were found, whatever the
					// answer, since SetItems has already changed the grid's contents.
					this.Refresh();
				}
			}
		}

		/// <summary>
		/// The order matters. Inventory warnings are checked first and can cancel the release, the
		/// view is built before MultiSelectRelated can widen items, and the release routine is then
		/// chosen by schedule type. DoSearch runs only when that routine reports a refresh is
		/// needed.
		/// </summary>
		private void OnReleaseToWIP(System.Collections.ArrayList items)
		{
			try
			{
				this.Cursor = Cursors.WaitCursor;
				//check inventory warnings
				if (m_oConfig.ShowReleaseWarnings)
				{
					// False means the warnings dialog was closed with something other than OK.
					// Returning here releases nothing, and the finally block restores the cursor.
					if (ShowInventoryWarnings(items, m_oCurrentMasterSchedule.ScheduleID) == false)
					{
						return;
					}
				}
				
				ZALDETIA.View.IView oView = this.CreateViewWithSelectedItems();

				MultiSelectRelated(ref items, m_oCurrentMasterSchedule.ScheduleID, AssemblyStatus.Pending);

				bool flagRefresh = false;
				
				if (m_oCurrentMasterSchedule.ScheduleType == ScheduleTypes.Assembly)
				{
					MasterScheduleList rel_Schedules = m_oDataAccess.GetRelatedSchedulesCount(m_oCurrentMasterSchedule.ScheduleID, m_clsAppObject.User.UserID.ToString());
					// For assembly schedules, any related-schedule count other than exactly 1,
					// including 0, goes through the related-schedules release.
					if(rel_Schedules.Count != 1)
						flagRefresh = DoReleaseToWIPRelatedSchedules(rel_Schedules, oView, items, m_eCurrentStatusView, m_eCurrentViewType, m_oCurrentMasterSchedule.ScheduleID);
					else 
						flagRefresh = DoReleaseToWIPNew(oView, items, m_eCurrentStatusView, m_eCurrentViewType, m_oCurrentMasterSchedule.ScheduleID, ScheduleTypes.Assembly);
				}
				else if (m_oCurrentMasterSchedule.ScheduleType == ScheduleTypes.WorkOrder)
				{
					flagRefresh = 	DoReleaseToWIPNew(oView, items, m_eCurrentStatusView, m_eCurrentViewType, m_oCurrentMasterSchedule.ScheduleID, ScheduleTypes.WorkOrder);
				}
				// For a schedule type other than Assembly or WorkOrder, nothing is released,
				// flagRefresh stays false and no search runs.
				if(flagRefresh)
					DoSearch();

				this.Cursor = Cursors.Default;
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}
			finally
			{
				this.Cursor = Cursors.Default;
			}
		}

		/// <summary>
		/// Returns true (go ahead) unless the warnings dialog was shown and closed with something
		/// other than OK. With no items, no IDs, no warnings found or an exception during
		/// preparation, the result stays OK. IDs are staged in session storage under the key
		/// returned by AddSessionSpecificValues, the dialog reads them by that key, and the finally
		/// block deletes them afterwards.
		/// </summary>
		private bool ShowInventoryWarnings(System.Collections.ArrayList items, int MasterScheduleID)
		{
			DialogResult dlgResult = System.Windows.Forms.DialogResult.OK;
			if (items.Count > 0)
			{
				DateTime startDate = DateTime.Now;
				DateTime completionDate = DateTime.Now;

				List<string> selectedAssemblyInstanceIDs = new List<string>();

				foreach (IViewTag tag in items)
				{
					//fenmero=AssemblyInstanceID
					//non-fenmero=AssemblySequenceID
					if (m_eCurrentViewType == ViewTypes.WorkOrder)
					{
						// In the work-order view a tag stands for a whole work order, so its
						// Number expands into every assembly sequence on this schedule; other
						// views give one sequence per tag.
						AssemblySequenceList asyncList = m_oDataAccess.GetAssemblySequence(tag.Number, MasterScheduleID);
						foreach (AssemblySequence async in asyncList)
						{
							selectedAssemblyInstanceIDs.Add(async.AssemblySequenceID.ToString());
						}
					}
					else
					selectedAssemblyInstanceIDs.Add(tag.SequenceID);
				}

				if (selectedAssemblyInstanceIDs.Count > 0)
				{
					// guid_ID is declared outside the try so the finally block can delete the rows
					// staged under it.
					string guid_ID = "";

					try
					{
						//ASSEMBLY_INSTANCE_ID is the FENMERO schema type (flag #2)
						string ASSEMBLY_INSTANCE_ID = "";

						if (this.m_oConfig.UseFENMEROSchema)
						{
							ASSEMBLY_INSTANCE_ID = "AssemblyInstanceID";
						}

						else
						{
							ASSEMBLY_INSTANCE_ID = "AssemblySequenceID";
						}

						// The column name passed with the IDs follows the schema setting chosen
						// just above.
						guid_ID = m_oDataAccess.AddSessionSpecificValues(selectedAssemblyInstanceIDs, ASSEMBLY_INSTANCE_ID);

						FormShowInventoryWarning dlgInvWarning = new FormShowInventoryWarning();
						dlgInvWarning.Initialize(guid_ID, this.m_oConfig, m_oDataAccess, MasterScheduleID, m_clsAppObject);
						dlgInvWarning.AppObject = m_clsAppObject;
						dlgInvWarning.Icon = this.ParentForm.Icon;
						DateTime t1 = DateTime.Now;
						// The dialog is shown only when Initialize found warnings; otherwise
						// dlgResult stays OK and the release continues.
						if (dlgInvWarning.WarningsFound == true)
						{
							dlgInvWarning.ShowDialog();
							dlgResult = dlgInvWarning.DialogResult;
							dlgInvWarning.Dispose();
						}
					}

					catch (Exception ex)
					{
						ZALDETIA.Errorhandler.ErrorHandler dlgError = new ZALDETIA.Errorhandler.ErrorHandler(ex);
						dlgError.ShowDialog();
						dlgError.Dispose();
					}

					finally
					{
						m_oDataAccess.DeleteSessionSpecificValues(guid_ID);
					}
				}

			}

			return (dlgResult == DialogResult.OK);
		}
		
		/// <summary>
		/// Wraps ReleaseToPending with the wait cursor and the standard exception handling, then
		/// reloads the grid. ReleaseToPending also calls DoSearch when it succeeds.
		/// </summary>
		private void OnReleaseToPending(System.Collections.ArrayList items)
		{
			try
			{
				this.Cursor = Cursors.WaitCursor;
				ReleaseToPending(items, m_oCurrentMasterSchedule.ScheduleType);
				this.Cursor = Cursors.Default;

				DoSearch();
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}
		}

		/// <summary>
		/// Sends every selected tag's SequenceID, with the user and machine IDs, to
		/// ReleaseScheduleBackToPending for the current schedule.
		/// </summary>
		private void ReleaseToPending(System.Collections.ArrayList items, ScheduleTypes oScheduleTypes)
		{
			System.Collections.ArrayList SequenceIDs = new System.Collections.ArrayList();

			for (int i = 0; i < items.Count; i++)
			{
				IViewTag item = (IViewTag) items[i];

				SequenceIDs.Add(item.SequenceID);
			}

			bool success = m_oDataAccess.ReleaseScheduleBackToPending(SequenceIDs,
				m_clsAppObject.User.UserID.ToString(),
				m_clsAppObject.User.MachineID.ToString(),
				oScheduleTypes,
				m_oCurrentMasterSchedule.ScheduleID);

			if (success)
			{
				DoSearch();
			}
		}

		/// <summary>
		/// Releases the given sequences on the given schedule, which may differ from the current
		/// one, and returns the data layer's success flag. RefreshOnSuccess lets a caller that
		/// loops over several schedules skip the search on each call.
		/// </summary>
		private bool ReleaseToComplete(System.Collections.ArrayList SequenceIDs, ScheduleTypes oScheduleTypes,
			int ScheduleID, bool RefreshOnSuccess)
		{
			bool complete = false;
			complete = m_oDataAccess.ReleaseScheduleToComplete(SequenceIDs,
				m_clsAppObject.User.UserID.ToString(),
				m_clsAppObject.User.MachineID.ToString(),
				oScheduleTypes,
				ScheduleID);

			if (complete)
			{
				if (RefreshOnSuccess)
				{
					DoSearch();
				}
					
			}
			return complete;

		}

		/// <summary>
		/// Completes the selection in one of three ways. With BackgroundReleaseSchedules on for an
		/// assembly schedule, it queues the release. When child completion was chosen, it releases
		/// schedule by schedule across the related schedules. Otherwise it releases on the current
		/// schedule alone. Afterwards, for assembly schedules, a below-reorder-point report file
		/// may be shown and is then deleted, and the grid is reloaded.
		/// </summary>
		private void OnReleaseToComplete(System.Collections.ArrayList items)
		{
			try
			{
				this.Cursor = Cursors.WaitCursor;
				// Without a loaded schedule the user is asked to choose one and nothing is released.
				if (m_oCurrentMasterSchedule == null)
				{
					this.Cursor = Cursors.Default;
					ZALDETIABox.Show("Please choose a schedule.", "Warning", MessageBoxButtons.OK);
					return;
				}
				ScheduleTypes scheduleType = m_oCurrentMasterSchedule.ScheduleType;

				MasterScheduleList mslist = m_oDataAccess.GetRelatedSchedulesCount(m_oCurrentMasterSchedule.ScheduleID, m_clsAppObject.User.UserID.ToString());
				DialogResult msgresult = DialogResult.No;

				// Child completion applies only with more than one related schedule. The config
				// either asks the user or forces Yes; any other setting leaves No.
				if (mslist.Count > 1)
				{
					if (m_oConfig.RelatedChildScheduleCompletionBehavior == RelatedChildScheduleCompletionBehaviors.Prompt)
					{
						msgresult = MessageBox.Show("Would you like to complete all assemblies on related child schedules?", "Complete Child Schedule Assemblies", MessageBoxButtons.YesNo);
					}
					else if (m_oConfig.RelatedChildScheduleCompletionBehavior == RelatedChildScheduleCompletionBehaviors.Force)
					{
						msgresult = DialogResult.Yes;
					}
				}

				System.Collections.ArrayList SequenceIDs = new System.Collections.ArrayList();

				for (int i = 0; i < items.Count; i++)
				{
					IViewTag item = (IViewTag) items[i];

					SequenceIDs.Add(item.SequenceID);
				}

				ViewBatch viewBatch = new ViewBatch();
				viewBatch.StartDate = DateTime.Now;
				viewBatch.CompletionDate = DateTime.Now;
				// The batch is named with the schedule's next batch number and is used only by the
				// queued background release.
				viewBatch.Name = m_oDataAccess.GetNextBatchNumber(m_oCurrentMasterSchedule.ScheduleID);

				// On the background path, the child-schedule answer is passed to the queue as its
				// last argument instead of being acted on here.
				if ((m_oConfig.BackgroundReleaseSchedules == true) && (scheduleType == ScheduleTypes.Assembly))
				{
                    //Queue the release for background processing:
                    m_oDataAccess.AddToScheduleReleaseQueue(SequenceIDs, viewBatch, m_clsAppObject.User.UserID, m_clsAppObject.User.MachineID,
                        Guid.Empty.ToString(), scheduleType,
                        2, m_oCurrentMasterSchedule.ScheduleID, null, null, msgresult == DialogResult.Yes);
				}
				else if (msgresult == DialogResult.Yes)
				{
					// All WIP child assemblies for the related schedules are loaded once. They are
					// then filtered per schedule so each schedule's sequences are released under
					// its own ScheduleID.
					AssemblySequencesList ChildAssemblies = m_oDataAccess.GetAssemblySequenceForRelatedSchedule(AssemblyStatus.WIP, mslist, items);
					AssemblySequencesList ChildAssembliesForSchedule;
					System.Collections.ArrayList Seqs = new System.Collections.ArrayList();
					bool complete = false;
					foreach (MasterSchedule ms in mslist)
					{
						
						ChildAssembliesForSchedule = MyUtilities.FindDataAllAssemblySequenceForRelatedSchedule(ChildAssemblies, ms.ScheduleID);
						// Seqs is reused across schedules, so it is emptied before each one.
						Seqs.Clear();
						if (ChildAssembliesForSchedule.Count > 0)
						{
							foreach (AssemblySequenceArray asa in ChildAssembliesForSchedule)
								Seqs.Add(asa.AssemblySequenceID);

							complete &= ReleaseToComplete(Seqs, scheduleType, ms.ScheduleID, false);
						}
					}
						
					if (complete)
						DoSearch();
				}
				else
				{
					System.Collections.ArrayList candidates = new System.Collections.ArrayList();
					foreach (IViewTag tag in items)
						candidates.Add(tag.SequenceID);
					ReleaseToComplete(candidates, scheduleType, m_oCurrentMasterSchedule.ScheduleID, true);
				}

				if (scheduleType == ScheduleTypes.Assembly)
				{
					// The report file is Report.txt in the directory of the assembly that defines
					// BaseDataAccess.
					string path = Path.GetDirectoryName(typeof(BaseDataAccess).Assembly.Location) + @"\Report.txt";
					if (this.m_oConfig.ShowReportOnBelowReorderPoint)
					{
						if (File.Exists(path))
						{
							//check if report has value...or report is empty)
							FileStream fs = new FileStream(path, FileMode.Open);
							// An existing but empty file shows no report. In both branches the
							// stream is closed before any dialog opens, and the file is deleted
							// afterwards, so the next completion starts without a leftover report.
							if (fs.Length > 0)
							{
								fs.Close();

								FormReportBelowReorderPoint report = new FormReportBelowReorderPoint();
								report.Initialize(path, m_oDataAccess);
								report.ShowDialog(this);
								report.Close();
								report.Dispose();
								report = null;
							}
							else
							{
								fs.Close();
							}

							File.Delete(path);
						}
					}
				}

				this.Cursor = Cursors.Default;
				// The grid is reloaded after every completion path, including the background queue
				// path, which has no search of its own.
				DoSearch();
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

		}

		/// <summary>
		/// Stores the given items' current order as the sort order for the current schedule and
		/// view type, then reloads so the grid shows the stored order.
		/// </summary>
		private void OnSaveSortOrder(System.Collections.ArrayList items)
		{
			try
			{
				m_oDataAccess.UpdateAssemblyViewItemSortOrderByScheduleID(items,
					m_eCurrentViewType,
					m_oCurrentMasterSchedule.ScheduleID);

				DoSearch();
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}
		}

		/// <summary>
		/// Opens the bin dialog with empty cart and bin values. On OK, it applies the entered
		/// locations to the first selected item only, and warns when more than one item was
		/// selected.
		/// </summary>
		private void OnSetBinLocation(System.Collections.ArrayList items)
		{
			try
			{
				string CartLocation = "";
				string BinLocation = "";
				DateTime CurrentReorderPoint = DateTime.MinValue;

				if (items.Count == 1)
				{
					IViewTag tag = (IViewTag) items[0];
				}

				FormSetBinLocation dlg = new FormSetBinLocation();

				dlg.Initialize(CartLocation, BinLocation);

				DialogResult result = dlg.ShowDialog(this);

				if (result == DialogResult.OK)
				{
					AbortThreadAll();

					System.Collections.ArrayList tempItems = new ArrayList();
					tempItems.Add(items[0]);
					//should only apply to one item...
					m_oDataAccess.UpdateAssemblyViewItem(tempItems, dlg.BinLocation, dlg.CartLocation);
					// The first element of items is replaced with the list entry passed to the
					// update, so the caller's list holds what the one-item list holds after the
					// call.
					items[0] = tempItems[0];
					if (items.Count > 1)
					{
						ZALDETIABox.Show("Cart and Bin location can be only applied to one item. The first item has been set.", "Warning");
					}
					DoSearch();
				}
			}

			catch (ViewNotReadyException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (UserNotPermittedException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (LockViolationException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (NetworkException exc)
			{
				ExceptionHandler.ShowException(exc);
			}

			catch (GeneralException exc)
			{
				ExceptionHandler.ShowException(exc);
			}
		}

		private void OnChangeView(IView view)
		{
			// m_bOnChangeView is set just for this one DoSearch call and cleared after it returns.
			m_oView = view;
			m_bOnChangeView = true;
			DoSearch();
			m_bOnChangeView = false;
		}

		/// <summary>
		/// Builds sorter rows from the active view and lets the user edit them. On OK, it saves the
		/// result as user preferences, restarts at page 1 with 75 rows per page and searches.
		/// Cancel changes nothing.
		/// </summary>
		private void OnSort()
		{
			ArrayList sort = m_oView.GenerateSorterStructs();

			FormSort dlg = new FormSort(sort, m_oView.ViewSortFields);

			ArrayList resultSet = null;

			DialogResult result = dlg.ShowDialog(this);

			if (result == DialogResult.OK)
			{
				// The result set is read here because the dialog is disposed before the
				// preferences are saved.
				resultSet = dlg.ResultSet;
			}

			dlg.Close();
			dlg.Dispose();
			dlg = null;

			if (result == DialogResult.OK)
			{
				SaveUserPreferences(resultSet);
				m_oView.Paging.PageNo = 1;
				m_oView.Paging.PageSize = 75;
				DoSearch();
			}
		}

		private void OnRemoveOverridenSort()
		{
			// Saves an empty override list as the user's sort preferences, then reloads the grid.
			ArrayList overRides = new ArrayList();
			SaveUserPreferences(overRides);
			DoSearch();
		}

		/// <summary>
		/// Requires at least one selected item and a loaded schedule. It loads the SchedulerView
		/// reports configured for the schedule and opens the report chooser, wired to a
		/// ViewReportingLogic instance for printing and viewing. The selection is kept in the
		/// m_SelectedItemsWithArrayList field.
		/// </summary>
		private void OnDisplayReports()
		{
			m_SelectedItemsWithArrayList = CreateViewWithSelectedItemsWithArrayList();

			if(m_SelectedItemsWithArrayList.Count == 0)
			{
				ZALDETIABox.Show("Please select at least one item !", 
					"Warning",
					MessageBoxButtons.OK);
				return;
			}

			System.Collections.ArrayList reportCollection = new ArrayList();

			if (m_oCurrentMasterSchedule == null)
			{
				ZALDETIABox.Show("Please choose a schedule.", "Warning", MessageBoxButtons.OK);
				return;
			}


			System.Collections.ArrayList reports = new ArrayList();

			reports.Add(SchedulerActiveReportTypes.SchedulerView);

			reportCollection = this.m_oDataAccess.GetScheduleReportsForMasterSchedule(
				this.m_oCurrentMasterSchedule.ScheduleID, reports, (Guid.Empty).ToString());

			ViewReportingLogic vrl = new ViewReportingLogic(this.m_oDataAccess, this.m_oConfig);

			// GetPathFile is hooked up before the chooser opens, so the handler is in place before
			// any report is printed or viewed.
			vrl.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(this.GetPathFile);


			ReportChooser dlg = new ReportChooser(reportCollection);

			dlg.PrintReports += new ReportChooser.OnPrintReportsHandler(vrl.PrintReportsWithoutCreatingData);
			dlg.ViewReportObject += new ReportChooser.OnViewReportHandlerObject(vrl.ViewReportWithoutCreatingData);
			dlg.ShowDialog(this);
			dlg.Close();
			dlg.Dispose();
			dlg = null;
			// The data-source files the reporting logic created are deleted once the chooser has
			// closed.
			vrl.DeleteDataSourceFiles();
			vrl = null;
		}
	}
}
