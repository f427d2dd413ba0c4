/*
 * Handles the schedule screen's item actions and view export. It collects the selected tags from
 * whichever status control is active and turns them into view data written to a temporary XML
 * file. It also moves, adds or removes assemblies and work orders between master schedules through
 * m_oDataAccess. Export runs in a fixed order: OnExportReportXml stores the selection in
 * m_SelectedItemsWithArrayList, and GetDataFromView then reads it, so that field must be set
 * before GetDataFromView is called. Schedule edits stop background work with AbortThreadAll before
 * writing. The code also maps the date filter controls to and from a TabPreference and prepares
 * CNC integration output for selected work orders or assembly sequences.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.IO;

using ZALDETIA.Errorhandler;
using ZALDETIA.ApplicationObject;
using ZALDETIA.View;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET.Preference;
namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	/// <summary>
	/// Base WorkOrder Schedules
	/// </summary>
	public partial class MainSchedulesControl: System.Windows.Forms.UserControl
	{
		#region UserControl methods

		/// <summary>
		/// Builds report XML for the current selection and returns the path of a temporary file
		/// holding it. It returns an empty string when the view has no items, the XML is empty or
		/// any step throws. The tags come from m_SelectedItemsWithArrayList rather than a
		/// parameter, so the caller must fill that field first. A non-null oIView is used as given;
		/// otherwise ViewID is looked up, with a generated default view as fallback. The caller
		/// owns the returned file and must delete it.
		/// </summary>
		private string GetDataFromView( int Type, string ViewID, ZALDETIA.View.IView oIView)
		{
			string sFile= string.Empty;
			// Stays empty in batch mode; when filled, the finally block purges the filter IDs it
			// names, so it starts as an empty string for the Length check there.
			string sQueryFilterIDs ="";
			string sFilePath="";

			System.Collections.ArrayList alTags = m_SelectedItemsWithArrayList;
			ZALDETIA.View.IView   oIViewTmp=null;

			try
			{
				if ( oIView == null)
				{
					oIViewTmp = m_oDataAccess.GetView( ViewID);
					// When no stored view matches the ID, a default view is generated to match the
					// current schedule's type; with no schedule selected the work-order default is
					// used.
					if ( oIViewTmp == null)
					{
						
						//checking current schedule type to generate dafult view if schedule has View
						//it has default
						//else workOrder
						//bug fix because of bug number 1390-BugTracker
						if(m_oCurrentMasterSchedule != null)
						{
							if(m_oCurrentMasterSchedule.ScheduleType == ScheduleTypes.Assembly)
                                oIViewTmp = ZALDETIA.View.AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
							else
								oIViewTmp = ZALDETIA.View.WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
						}
						else
						{
							//added to prevent error Bugfix#1584
                            oIViewTmp = ZALDETIA.View.WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
						}

						
					}
				}
				else
				{
					oIViewTmp = oIView;

					// A cut-list view sets Type to 16 whatever the caller passed, so the dispatch
					// below takes the cut-list retrieval path.
					if (oIViewTmp.ViewType == ZALDETIA.View.ViewTypes.Cutlist)
						Type = 16;
				}

				// The temporary file sits beside the loaded assembly under a fresh GUID name, so
				// repeated exports get distinct files; if that folder cannot be written, the catch
				// below returns an empty path.
				string path = typeof(MainSchedulesControl).Assembly.Location;
				sFilePath = Path.GetDirectoryName(path) + "\\"
					+ System.Guid.NewGuid().ToString() + ".xml";

				Guid oGuidEmpty = Guid.Empty;
				string sScheduleID = oGuidEmpty.ToString();

				if ( m_oCurrentMasterSchedule != null)
					sScheduleID = m_oCurrentMasterSchedule.ScheduleID.ToString();

				ArrayList alTagStrings= new ArrayList();

				// Outside batch mode the entries are view tags whose SequenceIDs are registered
				// through PopulateViewFilterIDs, and the returned key goes to the refresh calls;
				// in batch mode the entries are passed as their ToString values with no filter
				// key.
				if ( m_eCurrentStatusView != ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Batch)
				{
					foreach(ZALDETIA.View.IViewTag viewTag in alTags)
					{
						// Null entries in the selection are skipped rather than throwing.
						if (viewTag != null)
							alTagStrings.Add(viewTag.SequenceID);
						
					}

					sQueryFilterIDs = m_oDataAccess.PopulateViewFilterIDs(alTagStrings);
				}
				else
				{
					for ( int i = 0; i < alTags.Count; i ++)
					{
						alTagStrings.Add( alTags[i].ToString());
					}
				}

				// Assembly schedules choose cut-list or normal retrieval by Type, while work-order
				// schedules ignore Type. Batch status uses the FromBatch data-access calls. With
				// no current schedule, the empty-master-schedule refresh runs even in batch mode.
				if(m_oCurrentMasterSchedule != null)
				{
					if ( m_oCurrentMasterSchedule.ScheduleType == ScheduleTypes.Assembly)
					{
						if ( Type == 16)
						{
							if ( m_eCurrentStatusView == ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Batch)
								m_oDataAccess.GetAssemblySequenceCutListViewItemsFromBatch(oIViewTmp,
									alTagStrings, string.Empty, false);
							else
								DoRefreshViewRelatedScheduleCutList( oIViewTmp, alTagStrings, sScheduleID,
									string.Empty, sQueryFilterIDs);
						}
						else
						{
							if ( m_eCurrentStatusView == ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Batch)
								m_oDataAccess.GetAssemblySequenceViewItemsFromBatch(oIViewTmp, alTagStrings,
									string.Empty, false);
							else
								DoRefreshViewRelatedSchedule(oIViewTmp,alTagStrings, sScheduleID, string.Empty,
									ScheduleTypes.Assembly, sQueryFilterIDs);
						}

					}
					else
					{
						if ( m_eCurrentStatusView == ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Batch)
							m_oDataAccess.GetWorkOrderViewItemsFromBatch(oIViewTmp, alTagStrings,false);
						else
							DoRefreshViewRelatedSchedule(oIViewTmp,alTagStrings, sScheduleID, string.Empty,
								ScheduleTypes.WorkOrder, sQueryFilterIDs);
					}
				}
				else
				{
					DoRefreshViewRelatedSchedule(oIViewTmp,alTagStrings, sScheduleID, string.Empty,
						ScheduleTypes.Empty_Master_Schedule, sQueryFilterIDs);
				}

				string sXml="";

				// GenerateReportXml is called only when retrieval filled ViewItems; otherwise sXml
				// stays empty and the method returns an empty path.
				if ( oIViewTmp.ViewItems.Count > 0)
					sXml = oIViewTmp.GenerateReportXml(null,
						m_oConfig.ViewTagUseColumnName);
				
				// Removes any file already at this name before CreateText writes the XML.
				if ( System.IO.File.Exists(sFilePath))
					System.IO.File.Delete(sFilePath);

				if ( sXml.Length > 0)
				{
					System.IO.StreamWriter oStreamWriter =
						System.IO.File.CreateText(sFilePath);
					oStreamWriter.Write( sXml);
					oStreamWriter.Flush();
					oStreamWriter.Close();
					oStreamWriter = null;	
				}
				else
				{
					// An empty path tells the caller there is nothing to export.
					sFilePath = string.Empty;
				}
			}
			catch(System.Exception e)
			{
				// Any failure is shown to the user and reported to the caller as an empty path; it
				// is not rethrown.
				ErrorHandler eh = new ErrorHandler(e);
				eh.ShowDialog();
				eh.Dispose();

				sFilePath = string.Empty;
			}
			finally
			{
				// Runs on success and failure alike, so filter IDs registered above are released
				// either way.
				if ( sQueryFilterIDs.Length > 0)
					m_oDataAccess.PurgeViewFilterIDs(sQueryFilterIDs);
			}
			return sFilePath;
		}

		/// <summary>
		/// Returns the file where the data is stored
		/// </summary>
		/// <param name="Type"></param>
		/// <param name="oIActiveReport"></param>
		/// <returns></returns>
		private string GetPathFile( int Type, ZALDETIA.CommonLibrary.IActiveReport oIActiveReport)
		{
			// Passes null for the view so GetDataFromView loads the report's stored view by ID;
			// m_SelectedItemsWithArrayList must already hold the selection.
			return GetDataFromView( Type, oIActiveReport.ViewID.ToString(), null);
		}

		private System.Collections.ArrayList GetSelectedItems()
		{
			// Returns the selection of the 'all' control when m_bShowAll is set, otherwise that of
			// the control for the current status. Batch status has no case here, so it and any
			// other unlisted status return this new empty list.
			System.Collections.ArrayList alItems = new ArrayList();
			if(m_bShowAll)
			{
				alItems = allControl1.GetSelectedItems();
			}
			else
			{
				switch(m_eCurrentStatusView)
				{
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Pending:
						alItems = pendingControl1.GetSelectedItems();
						
						break;
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.WIP:
						alItems = wipControl1.GetSelectedItems();
						break;
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Complete:
						alItems = completeControl1.GetSelectedItems();
						break;
				}
			}

			return alItems;
		}

		/// <summary>
		/// Retrieves the selected items of the current control
		/// </summary>
		/// <returns></returns>
		private ArrayList CreateViewWithSelectedItemsWithArrayList()
		{
			// Unlike GetSelectedItems, this also covers batch status by asking ctlBatch for its
			// selection with true; an unlisted status returns the empty list created here.
			ArrayList alItems = new ArrayList();
			if(m_bShowAll)
			{
				alItems = allControl1.GetSelectedItems();
			}
			else
			{
				switch(m_eCurrentStatusView)
				{
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Pending:
						alItems = pendingControl1.GetSelectedItems();
						break;
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Batch:
						//grab new batch creation code
						alItems = ctlBatch.GetSelectedItems(true); 						
						break;
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.WIP:
						alItems = wipControl1.GetSelectedItems();
						break;
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Complete:
						alItems = completeControl1.GetSelectedItems();
						break;
				}
			}

			return alItems;
		}		

		/// <summary>
		/// Retrieves the selected items of the current control and creates a new view
		/// </summary>
		/// <returns>A view with the selected items</returns>
		private ZALDETIA.View.IView CreateViewWithSelectedItems()
		{
			// Uses a clone of m_oView, emptied of items, as the base for the new view; m_oView
			// must not be null.
			IView oIView = m_oView.CloneMe();
			oIView.ViewItems.Clear();

			ArrayList alItems = new ArrayList();
			if(m_bShowAll)
			{
				alItems = allControl1.GetSelectedItems();
			}
			else
			{
				// Batch status has no case here, so in that state the returned view has no items.
				switch(m_eCurrentStatusView)
				{
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Pending:
						alItems = pendingControl1.GetSelectedItems();
						break;
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.WIP:
						alItems = wipControl1.GetSelectedItems();
						break;
					case ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus.Complete:
						alItems = completeControl1.GetSelectedItems();
						break;
				}
			}
				
			// Each selected entry must be an IViewTag or the cast throws; each one is wrapped in a
			// new ViewItem that carries the tag.
			for(int i = 0; i < alItems.Count; i ++)
			{
				IViewTag oTag = (IViewTag)alItems[i];
				IViewItem oItem = new ZALDETIA.View.ViewItem();
				oItem.Tag = oTag;
				oIView.ViewItems.Add(oItem);
			}

			return oIView;
		}
		
		/// <summary>
		/// Exports the current selection through a view the user chooses, into an XML file the user
		/// names. The temporary file from GetDataFromView is copied to that name, then deleted
		/// whether or not the save dialog was confirmed.
		/// </summary>
		private void OnExportReportXml()
		{	
			// Kept in the field because GetDataFromView reads the selection from there.
			m_SelectedItemsWithArrayList = CreateViewWithSelectedItemsWithArrayList();

			if (m_SelectedItemsWithArrayList.Count == 0)
			{
				ZALDETIABox.Show("Please select at least one item !",
					"Warning", MessageBoxButtons.OK);
				return;
			}

			// Lists the views available to the current user, with the view now shown preselected.
			ArrayList alViews = m_oDataAccess.GetAllViews( m_clsAppObject.User.UserID.ToString(), false);

			FormChangeView frm = new FormChangeView( alViews, m_eCurrentViewType);
			frm.Text = "Choose View";
			frm.SelectedView = m_oView;

			frm.ShowDialog(this);
			if (frm.DialogResult == DialogResult.OK)
			{
				this.Cursor = Cursors.WaitCursor;
				// Type 0 with an explicit view; GetDataFromView changes it to 16 only for a
				// cut-list view.
				string sTmpFile = GetDataFromView( 0, string.Empty, frm.SelectedView);

				if ( sTmpFile.Length > 0)
				{
					string CurrentDirectory = System.IO.Directory.GetCurrentDirectory();

					//Save dialog
					SaveFileDialog saveFileDialog1 = new SaveFileDialog();											
					saveFileDialog1.DefaultExt = "xml";
					saveFileDialog1.Filter = "XML Files(*.xml)|*.xml|All files (*.*)|*.*";
					saveFileDialog1.Title = "Save File As";
					saveFileDialog1.AddExtension = true;
					saveFileDialog1.CreatePrompt = false;
					saveFileDialog1.RestoreDirectory = true;
					// The wait cursor is dropped while the save dialog waits on the user and set
					// again for the copy.
					this.Cursor = Cursors.Default;
					System.Windows.Forms.DialogResult eRes = saveFileDialog1.ShowDialog(this);
					
					if( eRes == DialogResult.OK)
					{						
						this.Cursor = Cursors.WaitCursor;
						// The target is deleted first because File.Copy without the overwrite flag
						// throws when the destination exists.
						if (File.Exists(saveFileDialog1.FileName))
							File.Delete(saveFileDialog1.FileName);

						File.Copy(sTmpFile, saveFileDialog1.FileName);
						this.Cursor = Cursors.Default;
					}

					saveFileDialog1.Dispose();
					saveFileDialog1 = null;

					if ( File.Exists( sTmpFile))
						File.Delete( sTmpFile);

					// Restores the working directory captured before the dialog, since file
					// dialogs can change it.
					System.IO.Directory.SetCurrentDirectory(CurrentDirectory);
				}
				else
				{
					this.Cursor = Cursors.Default;
					MessageBox.Show("The selected view contains no data for this schedule.");
				}
			}
		}
		/// <summary>
		/// Moves each tag from the current master schedule to one picked in FormListSchedules: add
		/// to the target, update the assembly/work-order link, then delete from the current
		/// schedule, in that order. Tags already present in the target are left in place and their
		/// numbers collected for a single warning. m_oCurrentMasterSchedule must be set.
		/// </summary>
		private void OnMoveItem(System.Collections.ArrayList items)
		{
			FormListSchedules frm = new FormListSchedules(this.ParentForm.Icon, m_alMasterSchedules,m_oCurrentMasterSchedule.ScheduleID);
		
			if(frm.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
			{
				// Background threads are stopped before the data changes.
				AbortThreadAll();
				this.Refresh();
				byte type = 0;
				System.Collections.ArrayList alWorkOrderIDAlreadyExist = new ArrayList();
				bool bAlreadyExists = false;
				this.Cursor = Cursors.WaitCursor;
				foreach(ZALDETIA.View.IViewTag oTag in items)
				{
                    string strWorkOrderNumber = "";
                    // The existence check runs before the tag's kind is tested and may fill
                    // strWorkOrderNumber; any non-empty value is collected below for the warning.
                    bAlreadyExists = m_oDataAccess.CheckAssemblyWorkOrderToMasterScheduleExists(oTag,oTag.SequenceID, frm.SelectedSchedule.ScheduleID, ref strWorkOrderNumber);
					if(oTag is ZALDETIA.View.AssemblyViewTag || oTag is ZALDETIA.View.AssemblyToScheduleViewTag || oTag is ZALDETIA.View.AssemblyToWorkcenterViewTag)
					{
						// type records the kind of the last tag processed and chooses the label of
						// the warning.
						type = 1;
						if(!bAlreadyExists)
						{
							m_oDataAccess.AddAssemblyToMasterSchedule(oTag.SequenceID,frm.SelectedSchedule.ScheduleID);
							m_oDataAccess.UpdateAssemblyWorkOrderToMasterSchedule(oTag,oTag.SequenceID,m_oCurrentMasterSchedule.ScheduleID,
								frm.SelectedSchedule.ScheduleID);
							m_oDataAccess.DeleteAssemblyToMasterSchedule(oTag.SequenceID,m_oCurrentMasterSchedule.ScheduleID);
						}
						
					}
					else if(oTag is ZALDETIA.View.WorkOrderViewTag || oTag is ZALDETIA.View.WorkOrderToScheduleViewTag || oTag is ZALDETIA.View.WorkOrderToWorkcenterViewTag)
					{
						type = 2;
						if(!bAlreadyExists)
						{

							//bug id#1377
							//to avoid DataIntegrityException in the OnTrackingDataSourceChangedCallBack() function
							//from TrackingControl.cs when during the move item section the item has existed already
							//in the other schedule.
							m_oDataAccess.AddWorkOrderToMasterSchedule(oTag.SequenceID,frm.SelectedSchedule.ScheduleID);
							m_oDataAccess.UpdateAssemblyWorkOrderToMasterSchedule(oTag,oTag.SequenceID,m_oCurrentMasterSchedule.ScheduleID,
								frm.SelectedSchedule.ScheduleID);
							m_oDataAccess.DeleteWorkOrderToMasterSchedule(oTag.SequenceID,m_oCurrentMasterSchedule.ScheduleID);

						}

					}
					else
					{	
						// An unsupported tag ends the whole move; tags handled before it stay
						// moved.
						ZALDETIABox.Show("Tag of type " + oTag.GetType().ToString() + " not supported.","Error",MessageBoxButtons.OK);
						return;
					}

					if(strWorkOrderNumber.Trim().Length > 0)
					{
						alWorkOrderIDAlreadyExist.Add(strWorkOrderNumber);
					}
				
					
				}
				
				this.Cursor = Cursors.Default;

				//when move item and item already exist
				if(alWorkOrderIDAlreadyExist.Count > 0)
				{
					string strWorkOrderNumber = "";
					if(type == 1)
					{
						strWorkOrderNumber = " Sequence Number # : ";
					}
					else
					{
						strWorkOrderNumber = " WorkOrder Number # : ";
					}

					for(int i = 0; i < alWorkOrderIDAlreadyExist.Count; i ++)
					{
						strWorkOrderNumber = strWorkOrderNumber + alWorkOrderIDAlreadyExist[i].ToString() + ", ";
					}
					// Drops the leading space and the trailing ", ": with numbers A and B, "
					// WorkOrder Number # : A, B, " becomes "WorkOrder Number # : A, B".
					strWorkOrderNumber = strWorkOrderNumber.Substring(1, strWorkOrderNumber.Length - 3);
					
					ZALDETIABox.Show(strWorkOrderNumber  + " already exists in master schedule : " +  frm.SelectedSchedule.Name,"Warning",MessageBoxButtons.OK);

				}
				// bAlreadyExists holds only the last tag's result, so the reload runs when that
				// last tag was actually moved.
				if(!bAlreadyExists)
				{
					DoSearch();
				}
			}

			frm.Close();
			frm.Dispose();
			frm = null;

		}

		/// <summary>
		/// After confirmation, removes each tag's link to the current master schedule according to
		/// its kind, then reloads with DoSearch. An unsupported tag stops the loop and skips the
		/// reload; removals already made stay.
		/// </summary>
		private void OnRemoveItem(System.Collections.ArrayList items)
		{
			if (MessageBox.Show(this, "Are you sure you want to remove these items?", "Delete",
				MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
			{
				AbortThreadAll();
				foreach(ZALDETIA.View.IViewTag oTag in items)
				{
					if(oTag is ZALDETIA.View.AssemblyViewTag ||oTag is ZALDETIA.View.AssemblyToScheduleViewTag  || oTag is ZALDETIA.View.AssemblyToWorkcenterViewTag)
					{
						m_oDataAccess.DeleteAssemblyToMasterSchedule(oTag.SequenceID,m_oCurrentMasterSchedule.ScheduleID);
					}
					else if(oTag is ZALDETIA.View.WorkOrderViewTag || oTag is ZALDETIA.View.WorkOrderToScheduleViewTag || oTag is ZALDETIA.View.WorkOrderToWorkcenterViewTag)
					{
						m_oDataAccess.DeleteWorkOrderToMasterSchedule(oTag.SequenceID,m_oCurrentMasterSchedule.ScheduleID);
					}
					else
					{
						ZALDETIABox.Show("Tag of type " + oTag.GetType().ToString() + " not supported.","Error",MessageBoxButtons.OK);
						return;
					}
				}

				DoSearch();
			}
		}

		/// <summary>
		/// Adds each tag to a schedule picked in FormListSchedules while it stays in the current
		/// one, skipping tags already in the target. Assembly tags also get their work-order link
		/// updated; work-order tags are only added. No DoSearch follows, and skipped items are not
		/// reported.
		/// </summary>
		private void OnAddItem(System.Collections.ArrayList items)
		{
			FormListSchedules frm = new FormListSchedules(this.ParentForm.Icon, m_alMasterSchedules,m_oCurrentMasterSchedule.ScheduleID);
		
			if(frm.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
			{	
				this.Refresh();
				
				AbortThreadAll();
				this.Cursor = Cursors.WaitCursor;
				foreach(ZALDETIA.View.IViewTag oTag in items)
				{
                    string strWorkOrderNumber = "";
                    bool bAlreadyExist = m_oDataAccess.CheckAssemblyWorkOrderToMasterScheduleExists(oTag, oTag.SequenceID, frm.SelectedSchedule.ScheduleID, ref strWorkOrderNumber);
					if(oTag is ZALDETIA.View.AssemblyViewTag ||oTag is ZALDETIA.View.AssemblyToScheduleViewTag  || oTag is ZALDETIA.View.AssemblyToWorkcenterViewTag)
					{
						if (!bAlreadyExist)
						{
							m_oDataAccess.AddAssemblyToMasterSchedule(oTag.SequenceID,frm.SelectedSchedule.ScheduleID);
							m_oDataAccess.UpdateAssemblyWorkOrderToMasterSchedule(oTag,oTag.SequenceID,m_oCurrentMasterSchedule.ScheduleID,
								frm.SelectedSchedule.ScheduleID);
						}
					}
					else if(oTag is ZALDETIA.View.WorkOrderViewTag || oTag is ZALDETIA.View.WorkOrderToScheduleViewTag || oTag is ZALDETIA.View.WorkOrderToWorkcenterViewTag)
					{
						if (!bAlreadyExist)
							m_oDataAccess.AddWorkOrderToMasterSchedule(oTag.SequenceID,frm.SelectedSchedule.ScheduleID);
					}
					else
					{	
						ZALDETIABox.Show("Tag of type " + oTag.GetType().ToString() + " not supported.","Error",MessageBoxButtons.OK);
						return;
					}
				}
				this.Cursor = Cursors.Default;
			}
			
			frm.Close();
			frm.Dispose();

			frm = null;
		}

		/// <summary>
		/// Opens tracking for the work order behind a tag. Assembly tags are resolved through data
		/// access from their SequenceID; work-order tags supply ID, SequenceID and Number directly.
		/// </summary>
		private void OnViewEditWorkOrder(ZALDETIA.View.IViewTag Tag)
		{
			string sWorkOrderID;
			string sWorkOrderSequenceID;
			string sWorkOrderNumber;

			// Both IDs start equal to Guid.Empty's string, so the check further down can tell
			// whether either was filled.
			System.Guid oGuidEmpty = System.Guid.Empty;
			sWorkOrderID = oGuidEmpty.ToString();
			System.Guid oGuidEmpty2 = System.Guid.Empty;
			sWorkOrderSequenceID = oGuidEmpty2.ToString();
			sWorkOrderNumber = "";

			if(Tag is ZALDETIA.View.AssemblyViewTag || Tag is ZALDETIA.View.AssemblyToScheduleViewTag || Tag is ZALDETIA.View.AssemblyToWorkcenterViewTag)
			{
				sWorkOrderID = m_oDataAccess.GetLineItemIDForAssemblySequence(Tag.SequenceID);
				sWorkOrderSequenceID = m_oDataAccess.GetWorkOrderIDForAssemblySequence(Tag.SequenceID);
				sWorkOrderNumber = m_oDataAccess.GetWorkOrderNumber(Tag.SequenceID);
			}
			else if(Tag is ZALDETIA.View.WorkOrderViewTag || Tag is ZALDETIA.View.WorkOrderToScheduleViewTag || Tag is ZALDETIA.View.WorkOrderToWorkcenterViewTag)
			{
				sWorkOrderID = Tag.ID;
				sWorkOrderSequenceID = Tag.SequenceID;
				sWorkOrderNumber = Tag.Number;
			}
			else if(Tag == null)
			{
				ZALDETIABox.Show("Tag is null.","Error",MessageBoxButtons.OK);
			}
			else
			{	
				ZALDETIABox.Show("Tag of type " + Tag.GetType().ToString() + " not supported.","Error",MessageBoxButtons.OK);
				return;
			}
			//to make it re-initializes.
			this.Refresh();

			// The form opens if either ID was found, and is pointed at the work order by its
			// number.
			if(sWorkOrderID != System.Guid.Empty.ToString() || sWorkOrderSequenceID != System.Guid.Empty.ToString())
			{
                this.Cursor = Cursors.WaitCursor;
                CompleteTrackingForm frm = new CompleteTrackingForm();
				frm.Initialize(m_oDataAccess, m_oConfig, this.ParentForm.Icon, m_clsAppObject, m_InvAppObject.BusinessLogic);
				frm.SelectTrackingDisplay(CompleteTrackingForm.TrackingDisplay.byWorkOrder, sWorkOrderNumber);
				// Shown modeless, so the method returns while the tracking form stays open.
				frm.Show();
				this.Cursor = Cursors.Default;
			}
			else if(Tag != null)
			{
				ZALDETIABox.Show("Couldn't find work order: ID=" + Tag.ID.ToString() + ",SeqID=" + Tag.SequenceID.ToString(),"Error",MessageBoxButtons.OK);
				return;
			}

		}

		/// <summary>
		/// This event selects the schedule and begins a search
		/// to fill the GUI.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnFind_Click(object sender, System.EventArgs e)
		{
			System.Windows.Forms.TreeNode oSelNode = tvSchedules.SelectedNode;
			if ( oSelNode != null)
			{
				// Node tags are expected to be MasterSchedule objects; the cast throws otherwise.
				MasterSchedule oMasterSchedule = (MasterSchedule) oSelNode.Tag;

				// Only a change of schedule resets m_oView, the view type and the node highlight;
				// choosing the same schedule again just reloads.
				if ( m_oCurrentMasterSchedule == null ||
					( m_oCurrentMasterSchedule != null && oMasterSchedule.ScheduleID != m_oCurrentMasterSchedule.ScheduleID))
				{
					m_oCurrentMasterSchedule = oMasterSchedule;

					m_oView = null;
					m_eCurrentViewType = m_oCurrentMasterSchedule.ScheduleType == ScheduleTypes.Assembly ? ViewTypes.Assembly : ViewTypes.WorkOrder;
					SetViewType();
					
					tvSchedules.BeginUpdate();
					if (m_oSelectedNode != null)
					{
						// Clears the highlight on the previously chosen node before the new node
						// is highlighted and remembered.
						m_oSelectedNode.BackColor = tvSchedules.BackColor;
						m_oSelectedNode.NodeFont = new Font(tvSchedules.Font, FontStyle.Regular);
					}
					oSelNode.BackColor = Color.LightBlue;
					oSelNode.NodeFont = new Font(tvSchedules.Font, FontStyle.Bold);

					m_oSelectedNode = oSelNode;
					tvSchedules.EndUpdate();
				}

				System.Windows.Forms.TabPage tpSelectedTab = tabSchedules.SelectedTab;
				// The batch tab is recognised by its caption text, and the batch control refreshes
				// only when tab index 1 is the selected one.
				if ( tpSelectedTab.Text == "Batched")
				{
					ctlBatch.CurrentSchedule = (MasterSchedule)this.tvSchedules.SelectedNode.Tag;
					
					if ( tabSchedules.SelectedIndex == 1)
					{
						ctlBatch.RefreshControl();
					}
				}
				else
				{
					DoSearch();
				}

				// The title update is raised only when something has subscribed.
				if ( UpdateTitle != null)
					UpdateTitle("CalnoVio - Schedules - " + m_oCurrentMasterSchedule.Name);
			}
		}

		private void OnRefresh( object sender, System.EventArgs e)
		{	
			DoSearch();
		}

		private void OnScanBarcode(object sender, System.EventArgs e)
		{
			// Opened modally and disposed as soon as it closes.
			FormUpdateAssemblyStatusRevised formStatus = new FormUpdateAssemblyStatusRevised();
            formStatus.Initialize( m_oDataAccess, m_oConfig, m_clsAppObject);
			formStatus.ShowDialog(this);
			formStatus.Close();
			formStatus.Dispose();
            formStatus = null;
		}

		private void OnSearchFilter( System.Object Object, ref byte Button)
		{
			// Forwards the filter request; Button is passed by reference, so a subscriber's change
			// reaches the caller.
			if ( SearchFilter != null)
				SearchFilter( Object, ref Button);
		}

		/// <summary>
		/// Opens load balancing prefilled with the quote numbers of the selected items.
		/// </summary>
		private void OnLoadBalance(System.Collections.ArrayList items)
		{
			FormLoadBalance frm = new FormLoadBalance();
			frm.SearchFor = "Line Items";

			System.Text.StringBuilder sb = new System.Text.StringBuilder();

			bool first = true;
			// The foreach casts each item to AssemblyToScheduleViewTag, so any other tag type
			// throws InvalidCastException.
			foreach(ZALDETIA.View.AssemblyToScheduleViewTag oTag in items)
			{
				// first puts commas between entries only: quotes Q1 and Q2 give "Q1,Q2".
				if (first)
				{
					first = false;
				}
				else
				{
					sb.Append(",");
				}

				sb.Append(m_oDataAccess.GetQuoteNumberByQuoteID(oTag.QuoteID));
			}

			frm.QuoteNumberForInitialSearch = sb.ToString();
			frm.Initialize(m_oDataAccess, m_clsAppObject, this.ParentForm.Icon);
			frm.Show();

		}

		/// <summary>
		/// Writes CNC output files through the integration object, and returns true when no such
		/// object is created. With a list, one file per work-order ID is requested and the loop
		/// stops at the first failure. With null, one call is made with an empty ID and the
		/// assembly sequence string.
		/// </summary>
		private bool OutputCNCMachineFiles(ArrayList alSelectedWorkOrderID, string assemblySequenceID)
		{
			bool bRes = true;

			ICreateMachineIntegrationFile iCreateMachineIntegrationFile = CreateMachineIntegrationObject("Scheduler.CNCIntegration", "ZALDETIA.SchedulerNET.CNCIntegration");

			if(iCreateMachineIntegrationFile != null)
			{
				iCreateMachineIntegrationFile.DataAccess = m_oDataAccess;
				iCreateMachineIntegrationFile.ConfigXML = m_oConfig.GetLoadedXML("MachineIntegrationParams");

				if(alSelectedWorkOrderID != null)
				{
					for (int i = 0; i < alSelectedWorkOrderID.Count; i++)
					{
						// The &= keeps bRes false once any call has failed.
						bRes &= iCreateMachineIntegrationFile.CreateOutputFile(Convert.ToString(alSelectedWorkOrderID[i]), assemblySequenceID);
						if(bRes == false) // Filed to create
							break;
					}
				}
				else
				{
					bRes &= iCreateMachineIntegrationFile.CreateOutputFile(string.Empty, assemblySequenceID);
				}
			}

			return bRes;
		}

		private bool IsRelatedToCNCIntegration(ArrayList alSelectedMachines)
		{
			// True when any selected machine's Class matches the CNC integration class name,
			// ignoring case; an empty list gives false, and the loop checks every machine even
			// after a match.
			bool bRes = false;
			
			for (int i = 0; i < alSelectedMachines.Count; i++)
			{
				Machine oMachine = (Machine)alSelectedMachines[i];

				if (oMachine.Class.ToLower().Equals("ZALDETIA.SchedulerNET.CNCIntegration".ToLower()))
				{
					bRes = true;
				}
			}

			return bRes;
		}

		/// <summary>
		/// Splits the selection for OutputCNCMachineFiles by the kind of the first tag. Work-order
		/// tags fill alSelectedWorkOrderID with SequenceIDs and leave the string empty. Assembly
		/// tags join their SequenceIDs with ";" and leave the list null. viewTagItems must hold at
		/// least one item, because index 0 is read first.
		/// </summary>
		private  bool ValidationForCNCIntegration(ArrayList viewTagItems, out ArrayList alSelectedWorkOrderID, out string selectedAssemblySequenceIDs)
		{
			bool bRes = true;
			
			alSelectedWorkOrderID = null;
			selectedAssemblySequenceIDs = string.Empty;

			IViewTag viewTag = (IViewTag)viewTagItems[0];			

			if(viewTag is ZALDETIA.View.WorkOrderViewTag || viewTag is ZALDETIA.View.WorkOrderToScheduleViewTag || viewTag is ZALDETIA.View.WorkOrderToWorkcenterViewTag) 
			{
				if(viewTagItems.Count > 0)
				{
					alSelectedWorkOrderID = new ArrayList();
				}

				for (int i = 0; i < viewTagItems.Count; i++)
				{
					viewTag = (IViewTag)viewTagItems[i];
					alSelectedWorkOrderID.Add(viewTag.SequenceID);
				}
			}
			else if(viewTag is ZALDETIA.View.AssemblyViewTag ||viewTag is ZALDETIA.View.AssemblyToScheduleViewTag  || viewTag is ZALDETIA.View.AssemblyToWorkcenterViewTag)
			{				
				for (int i = 0; i < viewTagItems.Count; i++)
				{
					viewTag = (IViewTag)viewTagItems[i];

					// Sequences a, b and c give "a;b;c".
					if(i == 0)
					{
						selectedAssemblySequenceIDs = viewTag.SequenceID.ToString();
					}
					else
					{
						selectedAssemblySequenceIDs = selectedAssemblySequenceIDs + ";" + viewTag.SequenceID.ToString();
					}
				}
			}
			else
			{
				// Any other kind of first tag rejects the whole selection with an informational
				// message.
				ZALDETIABox.Show("CNC Integration only use WorkOrder or Assembly Level Schedule ","Information");
				bRes = false;
			}

			return bRes;
		}

		#endregion

		#region Properties
		
		/// <summary>
		/// The getter rebuilds the preference from the date controls on every read; the setter
		/// stores the value and pushes it onto those controls.
		/// </summary>
		public TabPreference TabPreference
		{
			get
			{
				GetTabPreferences();
				return m_TabPreference;
			}
			set
			{
				
				m_TabPreference = value;
				
				SetTabPreferences();
			}
		}
		//sets user saved tab preferences
		private void SetTabPreferences()
		{
			// A conversion failure is swallowed and leaves later fields unapplied; an unparsable
			// String1, for example, keeps both dates unchanged.
			try
			{
				if(m_TabPreference != null)
				{
					// String holds the date-filter combo index, and String1 and String2 hold the
					// start and end dates; a blank field leaves its control as it is.
					if( m_TabPreference.String.Trim().Length > 0)
					{
						comboxBoxTypeDate.SelectedIndex = Convert.ToInt32(m_TabPreference.String);
						// The combo index is also kept in m_eDateFilterType, cast to the filter
						// type enum.
						m_eDateFilterType = (FilterTypeDateSchedule)comboxBoxTypeDate.SelectedIndex;
					}
					if ( m_TabPreference.String1.Trim().Length > 0)
					{
						dtStartDate.Value = Convert.ToDateTime(m_TabPreference.String1);
						m_dtStartDate = (dtStartDate.Value);
					}
					if(m_TabPreference.String2.Trim().Length > 0)
					{
						dtEndDate.Value = Convert.ToDateTime(m_TabPreference.String2);
						m_dtEndDate = (dtEndDate.Value);
					}
				}
			}
			catch
			{}
		}
		//gets user saved tab preferences
		private void GetTabPreferences()
		{
			try
			{

				// A fresh object is built on each read. CurrentTab is always WorkOrder, and String
				// keeps its default when the combo has no selection.
				m_TabPreference = new TabPreference();
				m_TabPreference.CurrentTab = CurrentTab.WorkOrder;
				if(comboxBoxTypeDate.SelectedItem != null)
				{
					m_TabPreference.String = comboxBoxTypeDate.SelectedIndex.ToString();
				}
				
					// Dates are stored with ToShortDateString, which follows the current culture,
					// and read back by Convert.ToDateTime in SetTabPreferences under that same
					// culture.
					m_TabPreference.String1 = dtStartDate.Value.ToShortDateString();
					m_TabPreference.String2 = dtEndDate.Value.ToShortDateString();
				


			}
			catch
			{}
		}
		#endregion

		#region Methods


		public void RefreshTabStripPanel()
		{
			// Convenience overload that passes false, 1 and null to the full overload.
			RefreshTabStripPanel(false, 1, null);
		}

		/// <summary>
		/// This will check the search style  with store procedure
		/// or with virtual list view.
		/// </summary>
		/// <param name="oIView"></param>
		private void CheckSearchStyleWithVirtualListview(ZALDETIA.View.IView oIView)
		{
			//this is done if the user has changed from grid
			//to virtual list view. To remove pagers.
			if (m_oConfig.SearchStyleWithVirtualListview == 2)
			{
				oIView.Paging.PageSize = -1;
			}
		}

		#endregion
	}
}
