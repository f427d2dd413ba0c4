/*
 * Writes the output files that machine integration modules produce for each selected machine in a
 * schedule batch, and runs optional binning logic for a master schedule. OutputMachineFiles walks
 * the selected machines and builds, for each one, the list of sequence IDs to export. It hands
 * each machine to CreateOutputMachine, which loads the machine's integration object by assembly
 * and class name and configures it from this control's data access and config. CreateOutputMachine
 * then resolves the output file paths through one of the two GetOutputFileMachineIntegration
 * overloads and calls CreateOutputFile. Path resolution may show a save dialog, deletes any file
 * already at the chosen path, and saves the machine record when defaults were filled in.
 * RunBinLogic and RunBinLogicPMS look up a master schedule in m_alMasterSchedules and, if it names
 * a binning assembly and class, run that object's bin creation.
 */
using System;
using System.Collections;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	/// <summary>
	/// Summary description for MainSchedulesControl.
	/// </summary>
	public partial class MainSchedulesControl : UserControl
	{
		#region machine integration

		/// <summary>
		/// Builds the ICreateMachineIntegrationFile2 implementation named by the machine's assembly
		/// and class. When either name is empty it shows a message box and returns null, so callers
		/// must check for null before use.
		/// </summary>
		private ICreateMachineIntegrationFile2 CreateMachineIntegrationObject2(string assemblyName, string className)
		{
			ICreateMachineIntegrationFile2 oMachineIntegration = null;

			if(assemblyName.Length > 0 && className.Length > 0)
			{
				// Assembly.Load takes a display name, not a file path. CreateInstance is called
				// with ignoreCase true, so the class name may differ in case from the type's full
				// name, and it returns null when the assembly has no such type.
				System.Reflection.Assembly asm = System.Reflection.Assembly.Load(assemblyName);
				if(asm != null)
					oMachineIntegration = (ICreateMachineIntegrationFile2)asm.CreateInstance(className, true);
				else
				{
					ZALDETIA.CommonLibrary.ZALDETIABox.Show("Error occurred when attempting to create ICreateMachineIntegrationFile object " + assemblyName + "." + className, "Error", MessageBoxButtons.OK);
				}
			}
			else
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show("Machine's assembly and/or class fields are not set; please setup the machine and try again.", "Error", MessageBoxButtons.OK);
			}
			// Null here means nothing was created; the caller then skips output for this machine
			// and leaves its result unchanged.
			return oMachineIntegration;
		}

		/// <summary>
		/// Creates the output files for one machine and returns false if path resolution or the
		/// integration's CreateOutputFile reports failure. oID holds the sequence IDs, as strings,
		/// to export for this machine. A machine with no assembly or no class returns true without
		/// doing anything.
		/// </summary>
		private bool CreateOutputMachine(MachineSchedule oM, ArrayList oID, string BatchID, string sCounter)
		{
			bool result = true;

			// only create the output for those machines which have the assembly and class defined
			if(oM.Assembly.Length > 0 && oM.Class.Length > 0)
			{
				// Class names are compared upper-cased, so case does not matter. The four classes
				// listed here go through the ICreateMachineIntegrationFile2 interface in the else
				// branch; every other class goes through ICreateMachineIntegrationFile.
				if (oM.Class.ToUpper() != "ZALDETIA.SCHEDULERNET.WEGOMAINTEGRATION"   
					 && oM.Class.ToUpper() != "ZALDETIA.SCHEDULERNET.JOSEPHINTEGRATION"   
                     && oM.Class.ToUpper() != "ZALDETIA.SCHEDULERNET.DEMICHELE"
                     && oM.Class.ToUpper() != "ZALDETIA.SCHEDULERNET.UrbanWelder".ToUpper()) // Urban Integration Machine
				{
					// The object is configured before path resolution and CreateOutputFile, so
					// both steps see the same data access, integration config section and view
					// settings.
					ICreateMachineIntegrationFile oMachineIntegration = this.CreateMachineIntegrationObject(oM.Assembly, oM.Class);
					if(oMachineIntegration != null)
					{
						oMachineIntegration.DataAccess = m_oDataAccess;
						oMachineIntegration.ConfigXML = m_oConfig.GetLoadedXML("MachineIntegrationParams");
						// UseView is true only when the machine has a view ID that is neither the
						// empty GUID nor "0" and the current master schedule has no lineal
						// optimization. OutputMachineFiles uses the same test to rebuild oID from
						// that view, so the IDs passed in then follow the view's order.
						oMachineIntegration.UseView = oM.ViewID.ToString() != Guid.Empty.ToString() && oM.ViewID.ToString() != "0" && !m_oCurrentMasterSchedule.HasLinealOptimization;
						// Both output steps below are combined with &=, which does not
						// short-circuit. CreateOutputFile therefore still runs when
						// GetOutputFileMachineIntegration returns false after a cancelled dialog,
						// and the method then returns false.
						oMachineIntegration.CurrentViewType = m_eCurrentViewType;
						// for the CNC integration, the outputs are handled elsewhere
						// so this clause must exist here; do not remove it
						if(!oM.Assembly.ToLower().Equals("Scheduler.CNCIntegration".ToLower()))
						{
							// get the path and file name for the output files; this logic is brought here
							// from the integration modules and standardized because all of them use the same
							// logic
							result &= GetOutputFileMachineIntegration(ref oMachineIntegration, oM, String.Empty, sCounter);
							// create the output file; the subarrays specify only a sub-array of the work orders,
							// not all of them
							result &= oMachineIntegration.CreateOutputFile(BatchID, oM.MachineID.ToString(), oID);
						}
					}
				}
				else
				{
					// Same setup as above, but through the second interface, whose
					// CreateOutputFile takes an extra list argument.
					ICreateMachineIntegrationFile2 oMachineIntegration = this.CreateMachineIntegrationObject2(oM.Assembly, oM.Class);
					if(oMachineIntegration != null)
					{
						oMachineIntegration.DataAccess = m_oDataAccess;
						oMachineIntegration.ConfigXML = m_oConfig.GetLoadedXML("MachineIntegrationParams");
						oMachineIntegration.UseView = oM.ViewID.ToString() != Guid.Empty.ToString() && oM.ViewID.ToString() != "0" && !m_oCurrentMasterSchedule.HasLinealOptimization;
						oMachineIntegration.CurrentViewType = m_eCurrentViewType;
						// for the CNC integration, the outputs are handled elsewhere
						// so this clause must exist here; do not remove it
						if(!oM.Assembly.ToLower().Equals("Scheduler.CNCIntegration".ToLower()))
						{					
							// get the path and file name for the output files; this logic is brought here
							// from the integration modules and standardized because all of them use the same
							// logic
                            if (oM.Assembly.ToLower().Equals("Scheduler.PMCGlassIntegration".ToLower()))
                            {
                                // For this one assembly the current batch name is passed, and
                                // GetOutputFileMachineIntegration uses it as the file extension.
                                // For example, batch "B12" with stored name "cut" and counter "2"
                                // gives "cut2.B12" in the machine's folder.
                                result &= GetOutputFileMachineIntegration(ref oMachineIntegration, oM, m_sBatchName, sCounter);
                            }
                            else
                            {
							    // Other assemblies pass an empty batch name, so the extension
							    // comes from the machine record or from the integration's default
							    // file name.
							    result &= GetOutputFileMachineIntegration(ref oMachineIntegration, oM, String.Empty, sCounter);
                            }
						}

						// for the Urban Welder integration, there is a different structure
						// of arguments to the call; I solved this by having the new urban integration
						// object not extend the current interface, but one which is identical except
						// for the method signature
						if (oM.Assembly.ToLower().Equals("Scheduler.UrbanIntegration".ToLower()))
						{
							// The extra list carries the current batch name as its single entry.
							ArrayList alBatchIDs = new ArrayList();
							alBatchIDs.Add(this.m_sBatchName);
							result &= oMachineIntegration.CreateOutputFile(BatchID, oM.MachineID.ToString(), alBatchIDs, oID);
						}
						// for the CNC integration, the outputs are handled elsewhere
						// so this clause must exist here; do not remove it
						else if(!oM.Assembly.ToLower().Equals("Scheduler.CNCIntegration".ToLower()))
						{
							// in this instance, the additional subarrays specify the barcodes and optionally
							// an array of transactions
							result &= oMachineIntegration.CreateOutputFile(BatchID, oM.MachineID.ToString(), this.AssBatchOrders, oID);
						}
					}
				}
			}
			// Stays true when nothing was attempted: no assembly or class, a null integration
			// object, or the CNC assembly on the first interface.
			return result;
		}

		/// <summary>
		/// Exports every selected machine for one batch. The sequence IDs are read once from the
		/// items of view that carry a tag. Machines with a usable view of their own get a list
		/// rebuilt in that view's order; the others receive the original list. Returns the AND of
		/// every machine's result, and a machine whose output throws is reported in an error dialog
		/// without changing the result.
		/// </summary>
		private bool OutputMachineFiles(IView view, ArrayList alSelectedMachines, string BatchID, string sCounter, string ScheduleID, ScheduleTypes oScheduleTypes,
			string sessionID)
		{			
			bool result = true;
			// seqIDs keeps the raw IDs for DoRefreshViewRelatedSchedule. seqStrings keeps the same
			// IDs as strings, which is the form CreateOutputMachine passes on to the integration.
			ArrayList seqIDs = new ArrayList();
			ArrayList seqStrings = new ArrayList();
			// gather all seqIDs
			for(int i = 0; i < view.ViewItems.Count; i ++)
			{
				IViewItem oVI = view.ViewItems[i];
				if(oVI.Tag != null)
				{
					seqIDs.Add(oVI.Tag.SequenceID);
					seqStrings.Add(oVI.Tag.SequenceID.ToString());
				}
			}

			for(int i = 0; i < alSelectedMachines.Count; i ++)
			{	
				ArrayList origSeqStrings = new ArrayList();
				// Each machine starts from its own shallow copy, so rebuilding the list for one
				// machine does not alter what the next machine receives.
				origSeqStrings = (ArrayList) seqStrings.Clone();
				MachineSchedule oMS = (MachineSchedule) alSelectedMachines[i];
				// This is the same view test as UseView in CreateOutputMachine; only when it
				// passes is the list replaced by the IDs from the machine's own view.
				if(oMS.ViewID.ToString() != Guid.Empty.ToString() && oMS.ViewID.ToString() != "0" && 
					!m_oCurrentMasterSchedule.HasLinealOptimization)
				{
					IView view2 = null;
					if(oMS.ViewID.ToString() != Guid.Empty.ToString() && oMS.ViewID.ToString() != "0")
					{
						view2 = m_oDataAccess.GetView(oMS.ViewID.ToString());
					}
					// If the machine's view could not be loaded, the view passed in is used
					// instead. Its items are then cleared and refilled below, so this call changes
					// the caller's view.
					if(view2 == null)
						view2 = view;
					// A default assembly or work-order view is generated, chosen by the schedule
					// type, only when both the machine's view and the passed view are null.
					if(view2 == null)
					{
						if(oScheduleTypes == ScheduleTypes.Assembly)
						{
							view2 = AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
						}
						else
						{
							view2 = WorkOrderView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
						}
					}
					// Items are cleared so that the refresh repopulates them for the gathered
					// sequence IDs, which are then read back. The exported list follows the view's
					// item order and holds only IDs whose items carry a tag.
					view2.ViewItems.Clear();
					DoRefreshViewRelatedSchedule(view2, seqIDs, ScheduleID, string.Empty, oScheduleTypes, sessionID);
					origSeqStrings.Clear();
					for(int j = 0; j < view2.ViewItems.Count; j ++)
					{
						IViewItem oVI = view2.ViewItems[j];
						if(oVI.Tag != null)
						{
							origSeqStrings.Add(oVI.Tag.SequenceID.ToString());
						}
					}
				}
                // The try wraps one machine at a time, so a failing integration shows the error
                // handler dialog and the loop moves on to the next machine.
                try
                {
				    result &= CreateOutputMachine(oMS, origSeqStrings, BatchID, sCounter);
                }
                catch(Exception ex)
                {
                    ZALDETIA.Errorhandler.ErrorHandler ehErr = new ZALDETIA.Errorhandler.ErrorHandler(ex);
                    ehErr.ShowDialog();
                    ehErr.Dispose();
                }
            }
			seqIDs.Clear();
			seqIDs = null;
			seqStrings.Clear();
			seqStrings = null;
			return result;
		}

		/// <summary>
		/// Get the path, filename, and extension for the output file to the integration module.
		/// This logic is moved to this module in order to standardize this logic among all integration modules.
		/// </summary>
		private bool GetOutputFileMachineIntegration(ref ICreateMachineIntegrationFile oMachineIntegration, Machine oM, string sBatchName, string sCounter)
		{
			// Resolves the first and optional second output file paths for an
			// ICreateMachineIntegrationFile and stores them in OutputFilePath1 and
			// OutputFilePath2. The extension comes from the batch name first, then the machine's
			// override extension, then its stored extension, then the text after the first dot of
			// the integration's default name. The name comes from the stored name or from the text
			// before that dot. Returns false only when the user cancels a save dialog; in that
			// case the machine is not saved and the second file is not resolved.
			string outputFilePath = string.Empty;
			bool databaseUpdated = false;
			
			string fileName = string.Empty;
			string fileExt = string.Empty;
			string path = string.Empty;

			char c = Convert.ToChar(".");

			// A counter of "0" adds nothing to the name, so the first file of a run is "cut.txt"
			// while counter "2" gives "cut2.txt".
			if(sCounter == "0")
				sCounter = string.Empty;

			
			// Split always returns at least one element, so when no file name is stored, the part
			// before the first dot is used even if it is empty. A default of "cut.txt" gives name
			// "cut" and extension "txt", while "a.b.c" gives extension "b".
			string [] subList1 = oMachineIntegration.DefaultFileName1.Split(c);
			if (sBatchName != string.Empty)
			{
				// The batch name takes priority over every stored extension but is not written to
				// the machine. databaseUpdated is set only when no extension is stored.
				fileExt = sBatchName.Trim();
				if (oM.FileExt1 == string.Empty)
				{
					databaseUpdated = true;
				}
			}
			else if (oM.OverrideExt1 != string.Empty)
			{
				fileExt = oM.OverrideExt1;
			}
			else if(oM.FileExt1 != string.Empty)
			{
				fileExt = oM.FileExt1;
			}
			else if(subList1.Length > 1)
			{
				fileExt = subList1[1].Trim();
				// Defaults taken from the integration are written into the machine record here,
				// and databaseUpdated makes the method save that record at the end.
				oM.FileExt1 = fileExt;
				databaseUpdated = true;
			}

			if(oM.FileName1 != string.Empty)
			{
				fileName = oM.FileName1;
			}
			else if(subList1.Length > 0)
			{
				fileName = subList1[0].Trim();
				oM.FileName1 = fileName;
				databaseUpdated = true;
			}
			if(oM.FilePath != string.Empty)
			{
				// A stored folder that does not exist is ignored and the path stays empty, which
				// forces the save dialog below.
				if(System.IO.Directory.Exists(oM.FilePath))
				{
					path = oM.FilePath;
					if(!path.EndsWith("\\"))
						path = path.Trim() + "\\";
				}
				else
					databaseUpdated = true;
			}
			else
			{
				databaseUpdated = true;
				// With no stored folder, the integration's current OutputFilePath1 is used if it
				// is an existing directory, and it becomes the machine's folder.
				if(oMachineIntegration.OutputFilePath1 != string.Empty && System.IO.Directory.Exists(oMachineIntegration.OutputFilePath1))
				{
					path = oMachineIntegration.OutputFilePath1;
					oM.FilePath = path;
					if(!path.EndsWith("\\"))
						path = path.Trim() + "\\";
				}
			}

			// The path is built directly only when a folder, a stored name and a stored or
			// override extension all exist. For example, folder "C:\out" (backslash added above),
			// name "cut", counter "2" and extension "txt" give "C:\out\cut2.txt". Otherwise the
			// user picks the file in a save dialog pre-filled with the same pieces.
			if(path.Trim() != string.Empty && oM.FileName1.Trim() != string.Empty && (oM.FileExt1.Trim() != string.Empty || oM.OverrideExt1.Trim() != string.Empty))
			{
				outputFilePath = path.Trim() + fileName.Trim() + sCounter.Trim() + "." + fileExt;
			}
			else
			{
				SaveFileDialog sfd = new SaveFileDialog();
				if(fileExt != string.Empty)
				{
					sfd.DefaultExt = fileExt;
					sfd.Filter = fileExt + " Files(*." + fileExt + ")|*." + fileExt + "|All files (*.*)|*.*";
				}
				else
					sfd.Filter = "All files (*.*)|*.*";
				sfd.Title = "Save File As";
				sfd.FileName = fileName + sCounter.Trim();
				if(fileExt.Trim() != string.Empty)
				{
					sfd.FileName = fileName.Trim() + sCounter.Trim() + "." + fileExt;
				}
				if(path.Trim() != string.Empty)
				{
					sfd.FileName = path + sfd.FileName;
				}
				sfd.AddExtension = true;
				sfd.CreatePrompt = false;
				// OverwritePrompt asks the user to confirm before an existing file is chosen,
				// which matters because the chosen file is deleted below.
				sfd.OverwritePrompt = true;
				sfd.RestoreDirectory = true;
				DialogResult dlgr = sfd.ShowDialog();
				if (dlgr != DialogResult.OK)
					return false;
				outputFilePath = sfd.FileName;
				// The folder is everything up to and including the last backslash.
				path = outputFilePath.Substring(0, outputFilePath.LastIndexOf("\\") + 1);
				
				// strip off path and get file ext
				string [] sParsedName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1).Split(c);
				fileName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1);
				fileExt = string.Empty;
				if(sParsedName.Length > 1)
				{
					fileName = sParsedName[0];
					fileExt = sParsedName[1];
				}
				// note that the name is parsed only to the first delimiter
				// e.g., aa.aaa.aaa has the file name aa
				if(fileName.Length > 100)
					fileName = fileName.Substring(0, 100);
				if (fileExt.Length > 100)
					fileExt = fileExt.Substring(0, 5);
			}
			// Any existing file at the resolved path is deleted before the integration writes, so
			// the integration starts with no file at that path.
			oMachineIntegration.OutputFilePath1 = outputFilePath;
			if(System.IO.File.Exists(outputFilePath))
				System.IO.File.Delete(outputFilePath);

			// get second output file
			if(oMachineIntegration.DefaultFileName2 != string.Empty || oM.FileExt2 != string.Empty || oM.FileName2 != string.Empty || oM.FilePath2 != string.Empty)
			{
				fileName = string.Empty;
				fileExt = string.Empty;
				path = string.Empty;
				string [] subList2 = oMachineIntegration.DefaultFileName2.Split(c);
				if (sBatchName != string.Empty)
				{
					fileExt = sBatchName.Trim();
					if (oM.FileExt1 == string.Empty)
					{
						databaseUpdated = true;
					}
				}
				else if (oM.OverrideExt2 != string.Empty)
				{
					fileExt = oM.OverrideExt2;
				}
				else if(oM.FileExt2 != string.Empty)
				{
					fileExt = oM.FileExt2;
				}
				else if(subList2.Length > 1)
				{
					fileExt = subList2[1].Trim();
					oM.FileExt2 = fileExt;
					databaseUpdated = true;
				}
				if(oM.FileName2 != string.Empty)
				{
					fileName = oM.FileName2;
				}
				else if(subList2.Length > 0)
				{
					fileName = subList2[0].Trim();
					oM.FileName2 = fileName;
					databaseUpdated = true;
				}
				if(oM.FilePath2 != string.Empty)
				{
					if(System.IO.Directory.Exists(oM.FilePath2))
					{
						path = oM.FilePath2;
						if(!path.EndsWith("\\"))
							path = path.Trim() + "\\";
					}
					else
						databaseUpdated = true;
				}
				else
					databaseUpdated = true;
				// Unlike the first file, there is no fallback to the integration's own path when
				// FilePath2 is empty, so the path stays empty and the dialog is shown.
				if(path.Trim() != string.Empty && oM.FileName2.Trim() != string.Empty && (oM.FileExt2.Trim() != string.Empty || oM.OverrideExt2 != string.Empty))
				{
					outputFilePath = path.Trim() + fileName.Trim() + sCounter.Trim() + "." + fileExt;
				}
				else
				{
					SaveFileDialog sfd = new SaveFileDialog();
					if(fileExt != string.Empty)
					{
						sfd.DefaultExt = fileExt;
						sfd.Filter = fileExt + " Files(*." + fileExt + ")|*." + fileExt + "|All files (*.*)|*.*";
					}
					else
						sfd.Filter = "All files (*.*)|*.*";
					sfd.Title = "Save File As";
					sfd.FileName = fileName + sCounter.Trim();
					if(fileExt.Trim() != string.Empty)
					{
						sfd.FileName = fileName.Trim() + sCounter.Trim() + "." + fileExt;
					}
					if(path.Trim() != string.Empty)
					{
						sfd.FileName = path + sfd.FileName;
					}
					sfd.AddExtension = true;
					sfd.CreatePrompt = false;
					sfd.OverwritePrompt = true;
					sfd.RestoreDirectory = true;
					DialogResult dlgr = sfd.ShowDialog();
					if (dlgr != DialogResult.OK)
						return false;
					outputFilePath = sfd.FileName;

					path = outputFilePath.Substring(0, outputFilePath.LastIndexOf("\\") + 1);

					// strip off path and get file ext
					string [] sParsedName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1).Split(c);
					fileName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1);
					fileExt = string.Empty;
					if(sParsedName.Length > 1)
					{
						fileName = sParsedName[0];
						fileExt = sParsedName[1];
					}
					// note that the name is parsed only to the first delimiter
					// e.g., aa.aaa.aaa has the file name aa
					if(fileName.Length > 100)
						fileName = fileName.Substring(0, 100);
					if (fileExt.Length > 100)
						fileExt = fileExt.Substring(0, 5);

				}
				oMachineIntegration.OutputFilePath2 = outputFilePath;
				if(System.IO.File.Exists(outputFilePath))
					System.IO.File.Delete(outputFilePath);
			}
			// needed when there is no default
			if(databaseUpdated)
			{
				// The machine is saved once, after both files, and only when a default was filled
				// in or a stored value was missing or unusable.
				m_oDataAccess.SaveMachine(oM);
			}
			// Reached only when no dialog was cancelled.
			return true;
		}

		/// <summary>
		/// Get the path, filename, and extension for the output file to the integration module.
		/// This logic is moved to this module in order to standardize this logic among all integration modules.
		/// </summary>
		private bool GetOutputFileMachineIntegration(ref ICreateMachineIntegrationFile2 oMachineIntegration, Machine oM, string sBatchName, string sCounter)
		{
			// Performs the same resolution for ICreateMachineIntegrationFile2, with three
			// differences. There is no override extension, and defaults are not copied into the
			// machine as they are found. Instead, the final folder, name and extension of each
			// file, including any picked in a dialog, are written into the machine after
			// resolution. Because the direct-path test reads the stored name and extension, a
			// machine with none stored gets the dialog even when the integration has a default
			// name, and that choice is saved for the next run.
			string outputFilePath = string.Empty;
			bool databaseUpdated = false;

			string fileName = string.Empty;
			string fileExt = string.Empty;
			string path = string.Empty;

			char c = Convert.ToChar(".");

			if(sCounter == "0")
				sCounter = string.Empty;

			
			string [] subList1 = oMachineIntegration.DefaultFileName1.Split(c);
			if (sBatchName != string.Empty)
			{
				fileExt = sBatchName.Trim();
				if (oM.FileExt1 == string.Empty)
				{
					databaseUpdated = true;
				}
			}
			else if(oM.FileExt1 != string.Empty)
			{
				fileExt = oM.FileExt1;
			}
			else if(subList1.Length > 1)
			{
				fileExt = subList1[1].Trim();
				databaseUpdated = true;
			}

			if(oM.FileName1 != string.Empty)
			{
				fileName = oM.FileName1;
			}
			else if(subList1.Length > 0)
			{
				fileName = subList1[0].Trim();
				databaseUpdated = true;
			}
			if(oM.FilePath != string.Empty)
			{
				if(System.IO.Directory.Exists(oM.FilePath))
				{
					path = oM.FilePath;
					if(!path.EndsWith("\\"))
						path = path.Trim() + "\\";
				}
				else
					databaseUpdated = true;
			}
			else
			{
				databaseUpdated = true;
				// With no stored folder, the integration's OutputFilePath1 is used when it is an
				// existing directory. Unlike the other overload, it reaches the machine only
				// through the write-back below.
				if(oMachineIntegration.OutputFilePath1 != string.Empty && System.IO.Directory.Exists(oMachineIntegration.OutputFilePath1))
				{
					path = oMachineIntegration.OutputFilePath1;
					if(!path.EndsWith("\\"))
						path = path.Trim() + "\\";
				}
			}

			if(path.Trim() != string.Empty && oM.FileName1.Trim() != string.Empty && oM.FileExt1.Trim() != string.Empty)
			{
				outputFilePath = path.Trim() + fileName.Trim() + sCounter.Trim() + "." + fileExt;
			}
			else
			{
				SaveFileDialog sfd = new SaveFileDialog();
				if(fileExt != string.Empty)
				{
					sfd.DefaultExt = fileExt;
					sfd.Filter = fileExt + " Files(*." + fileExt + ")|*." + fileExt + "|All files (*.*)|*.*";
				}
				else
					sfd.Filter = "All files (*.*)|*.*";
				sfd.Title = "Save File As";
				sfd.FileName = fileName + sCounter.Trim();
				if(fileExt.Trim() != string.Empty)
				{
					sfd.FileName = fileName.Trim() + sCounter.Trim() + "." + fileExt;
				}
				if(path.Trim() != string.Empty)
				{
					sfd.FileName = path + sfd.FileName;
				}
				sfd.AddExtension = true;
				sfd.CreatePrompt = false;
				sfd.OverwritePrompt = true;
				sfd.RestoreDirectory = true;
				DialogResult dlgr = sfd.ShowDialog();
				if (dlgr != DialogResult.OK)
					return false;
				outputFilePath = sfd.FileName;
				path = outputFilePath.Substring(0, outputFilePath.LastIndexOf("\\") + 1);
				
				// strip off path and get file ext
				string [] sParsedName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1).Split(c);
				fileName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1);
				fileExt = string.Empty;
				if(sParsedName.Length > 1)
				{
					fileName = sParsedName[0];
					fileExt = sParsedName[1];
				}
				// note that the name is parsed only to the first delimiter
				// e.g., aa.aaa.aaa has the file name aa
				if(fileName.Length > 100)
					fileName = fileName.Substring(0, 100);
				if (fileExt.Length > 100)
					fileExt = fileExt.Substring(0, 5);
			}
			// Written back whether or not the dialog ran. A folder taken from a dialog keeps its
			// trailing backslash, and the stored name and extension are the parts around the first
			// dot of the chosen file name. When a batch name was given and the path was built
			// directly, the batch name becomes the stored extension here.
			oM.FilePath = path;
			oM.FileName1 = fileName;
			oM.FileExt1 = fileExt;
			oMachineIntegration.OutputFilePath1 = outputFilePath;
			if(System.IO.File.Exists(outputFilePath))
				System.IO.File.Delete(outputFilePath);

			// get second output file
			if(oMachineIntegration.DefaultFileName2 != string.Empty || oM.FileExt2 != string.Empty || oM.FileName2 != string.Empty || oM.FilePath2 != string.Empty)
			{
				fileName = string.Empty;
				fileExt = string.Empty;
				path = string.Empty;
				string [] subList2 = oMachineIntegration.DefaultFileName2.Split(c);
				if (sBatchName != string.Empty)
				{
					fileExt = sBatchName.Trim();
					if (oM.FileExt1 == string.Empty)
					{
						databaseUpdated = true;
					}
				}
				else if(oM.FileExt2 != string.Empty)
				{
					fileExt = oM.FileExt2;
				}
				else if(subList2.Length > 1)
				{
					fileExt = subList2[1].Trim();
					databaseUpdated = true;
				}
				if(oM.FileName2 != string.Empty)
				{
					fileName = oM.FileName2;
				}
				else if(subList2.Length > 0)
				{
					fileName = subList2[0].Trim();
					databaseUpdated = true;
				}
				if(oM.FilePath2 != string.Empty)
				{
					if(System.IO.Directory.Exists(oM.FilePath2))
					{
						path = oM.FilePath2;
						if(!path.EndsWith("\\"))
							path = path.Trim() + "\\";
					}
					else
						databaseUpdated = true;
				}
				else
					databaseUpdated = true;
				if(path.Trim() != string.Empty && oM.FileName2.Trim() != string.Empty && oM.FileExt2.Trim() != string.Empty)
				{
					outputFilePath = path.Trim() + fileName.Trim() + sCounter.Trim() + "." + fileExt;
				}
				else
				{
					SaveFileDialog sfd = new SaveFileDialog();
					if(fileExt != string.Empty)
					{
						sfd.DefaultExt = fileExt;
						sfd.Filter = fileExt + " Files(*." + fileExt + ")|*." + fileExt + "|All files (*.*)|*.*";
					}
					else
						sfd.Filter = "All files (*.*)|*.*";
					sfd.Title = "Save File As";
					sfd.FileName = fileName + sCounter.Trim();
					if(fileExt.Trim() != string.Empty)
					{
						sfd.FileName = fileName.Trim() + sCounter.Trim() + "." + fileExt;
					}
					if(path.Trim() != string.Empty)
					{
						sfd.FileName = path + sfd.FileName;
					}
					sfd.AddExtension = true;
					sfd.CreatePrompt = false;
					sfd.OverwritePrompt = true;
					sfd.RestoreDirectory = true;
					DialogResult dlgr = sfd.ShowDialog();
					if (dlgr != DialogResult.OK)
						return false;
					outputFilePath = sfd.FileName;

					path = outputFilePath.Substring(0, outputFilePath.LastIndexOf("\\") + 1);

					// strip off path and get file ext
					string [] sParsedName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1).Split(c);
					fileName = outputFilePath.Substring(outputFilePath.LastIndexOf("\\") + 1);
					fileExt = string.Empty;
					if(sParsedName.Length > 1)
					{
						fileName = sParsedName[0];
						fileExt = sParsedName[1];
					}
					// note that the name is parsed only to the first delimiter
					// e.g., aa.aaa.aaa has the file name aa
					if(fileName.Length > 100)
						fileName = fileName.Substring(0, 100);
					if (fileExt.Length > 100)
						fileExt = fileExt.Substring(0, 5);

				}
				// Same write-back for the second file, using the fields ending in 2.
				oM.FilePath2 = path;
				oM.FileName2 = fileName;
				oM.FileExt2 = fileExt;
				oMachineIntegration.OutputFilePath2 = outputFilePath;
				if(System.IO.File.Exists(outputFilePath))
					System.IO.File.Delete(outputFilePath);
			}
			// needed when there is no default
			if(databaseUpdated)
			{
				m_oDataAccess.SaveMachine(oM);
			}
			return true;
		}


		#endregion

		/// <summary>
		/// Searches the cached master schedules in order for the first one with the given ID, and
		/// returns null when none matches.
		/// </summary>
		private MasterSchedule GetMasterSchedule(int scheduleID)
		{
			MasterSchedule mSchedule = null;
			for(int i = 0;i < m_alMasterSchedules.Count;i++)
			{
				MasterSchedule oSchedule = m_alMasterSchedules[i];
				if(oSchedule.ScheduleID == scheduleID)
				{
					mSchedule = oSchedule;
					break;
				}
			}
			return mSchedule;
		}

		/// <summary>
		/// Returns true when the schedule is not cached, names no binning assembly or class, or its
		/// binning object could not be created. Otherwise returns what CreateBins reports for
		/// items.
		/// </summary>
		private bool RunBinLogic(int scheduleID, ArrayList items)
		{
			bool run = false;
			MasterSchedule schedule = GetMasterSchedule(scheduleID);
			if(schedule != null && schedule.BinningAssembly.Length > 0 && schedule.BinningClass.Length > 0)
			{
				IBinLogic oL = CreateBinLogicObject(schedule.BinningAssembly, schedule.BinningClass);
				if(oL != null)
				{
					// The config is cloned so the per-schedule BinsPerCart override does not
					// change this control's shared m_oConfig. A BinsPerCart of zero or less keeps
					// the configured value.
					SchedulerConfiguration oC = m_oConfig.Clone();
					// The bin count comes from the schedule as loaded through data access, while
					// the binning assembly and class come from the cached copy.
					MasterSchedule ms = m_oDataAccess.GetMasterSchedule(scheduleID.ToString());
					if(ms != null && ms.BinsPerCart > 0)
						oC.BinsPerCart = ms.BinsPerCart;
					// Initialize runs before CreateBins so the binning object has the data access
					// and the adjusted configuration.
					oL.Initialize(m_oDataAccess, oC);
					run = oL.CreateBins(items);
				}
				else
					run = true;
			}
			else
				run = true;
			return run;
		}
        /// <summary>
        /// Follows the same steps as RunBinLogic, but calls the binning object's CreateBinsPMS
        /// instead of CreateBins.
        /// </summary>
        private bool RunBinLogicPMS(int scheduleID, ArrayList items)
        {
            bool run = false;
            MasterSchedule schedule = GetMasterSchedule(scheduleID);
            if (schedule != null && schedule.BinningAssembly.Length > 0 && schedule.BinningClass.Length > 0)
            {
                IBinLogic oL = CreateBinLogicObject(schedule.BinningAssembly, schedule.BinningClass);
                if (oL != null)
                {
                    SchedulerConfiguration oC = m_oConfig.Clone();
                    MasterSchedule ms = m_oDataAccess.GetMasterSchedule(scheduleID.ToString());
                    if (ms != null && ms.BinsPerCart > 0)
                        oC.BinsPerCart = ms.BinsPerCart;
                    oL.Initialize(m_oDataAccess, oC);
                    run = oL.CreateBinsPMS(items);
                }
                else
                    run = true;
            }
            else
                run = true;
            return run;
        }
	}
}
