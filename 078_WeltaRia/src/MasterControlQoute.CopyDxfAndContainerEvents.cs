/*
 * Handles line-level actions on the quote shown in m_oQuote. It copies the selected line, sending
 * dealer vendor lines to the host and copying the rest locally with timing records. It keeps the
 * quote's lock-out service lines in step with its managed accessories. It imports and exports a
 * master's drawing as DXF, and it responds to the line item container's events for totals,
 * discounts, view switches, price recalculation, assessments, cash deposits and dealer price
 * visibility. Most paths end by redisplaying the quote, marking it dirty or refreshing the toolbar
 * buttons through members shared with the rest of the partial class.
 */
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using static ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.LineItemControl;
using DorroTo.RenderControl;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl.Primes;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccess;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
namespace WeltaRia {
	public partial class MasterControlQoute : UserControl {
		#region copy line support methods
		/// <summary>
		/// The ref parameter is overwritten with the current selection, so the value passed in is
		/// never read. Only a failed local copy returns false; a vendor line, or having no
		/// selection at all, returns true.
		/// </summary>
		private bool CopyItemAction(bool copyAndInsert, int newLineNumber, ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster selectedItem) {
			var performanceDataStartTime = DateTime.Now;
			var message = string.Empty;
			bool bOK = true;
			selectedItem = this.FindSelectedLIM();
			if (selectedItem != null) {
				// Dealer vendor lines are copied inside the vendor system. The request carries the
				// vendor's quote ID and this line's ID, and the host handles it through
				// VendorLineEditRequest. When no handler is attached, the user is told to copy the
				// line from the vendor system.
				if (selectedItem.IsDealerVendorLine) {
					if (this.VendorLineEditRequest != null) {
						var vendorRequest = new QuoteInputData();
						vendorRequest.LineEditRequest = ZALDETIA.CommonLibrary.LineEditRequestType.CopyLine;
						vendorRequest.QuoteID = selectedItem.DealerVendor.QuoteID;
						vendorRequest.LineItemMasterID = selectedItem.LineItemMasterID;
						this.VendorLineEditRequest(vendorRequest);
						// The handler may change LineItemMasterID on the request object, and the
						// UI then selects whatever ID the request holds afterwards.
						UpdateUIAfterVendorEvent(vendorRequest.LineItemMasterID);
					} else {
						ZALDETIA.CommonLibrary.ZALDETIABox.Show(HelperClasses.Resources.Strings.ThisLineMustBeCopiedFromWithinTheVendorSystem, CenterpointQuoteControlsResources.Strings.RequestValidation);
					}
				} else {
					SaveSelectedPOViewCells();
					AppObject.GetQuoteDirtyData(m_oQuote);
					var NewLineGuid = System.Guid.Empty;
					// CopyItem fills message when it fails; an empty message falls back to the
					// generic copy error text.
					bOK = CopyItem(selectedItem, false, false, ref NewLineGuid, copyAndInsert, newLineNumber, ref message);
					RestoreSelectedPOViewCells();
					if (!bOK) {
						ZALDETIA.CommonLibrary.ZALDETIABox.Show(!string.IsNullOrEmpty(message) ? message : CenterpointQuoteControlsResources.Strings.AnErrorHasOccurredWhileCopyingTheLine, CenterpointQuoteControlsResources.Strings.CopyFailure);
					}
				}
			}
			if (bOK) {
				// Timing is measured from the start of this method. It is recorded for every
				// successful call that had a selection, including a copy handed to the vendor
				// system, and is tagged with the selected line's brand.
				if (performanceDataStartTime != DateTime.MinValue && selectedItem != null) {
					AddPerformanceDataObject.InsertPerformanceRecordTimed(performanceDataStartTime, DateTime.Now, TimedInfoOperation.CopyLineInQuote, true, default(ConfiguratorTypes), false, selectedItem.BrandID);
				}
			}
			return bOK;
		}
		/// <summary>
		/// Selects the line named by the vendor request when the quote still holds it. If the ID is
		/// empty or the line is gone, the first displayed line is selected and the toolbar
		/// refreshed. When no lines are displayed, nothing is selected.
		/// </summary>
		private void UpdateUIAfterVendorEvent(System.Guid LineItemMasterID) {
			if (LineItemMasterID != System.Guid.Empty && m_oQuote.GetLineItemMaster(LineItemMasterID) != null) {
				SelectLineItemMaster(LineItemMasterID);
			} else if (this.wpfLineItemControl.LineItemContainer.LineItemCollection.Count > 0) {
				this.wpfLineItemControl.LineItemContainer.SelectLineItemMaster(this.wpfLineItemControl.LineItemContainer.LineItemCollection[0].LineItemMaster);
				UpdateToolbarButtons();
			}
		}
		#endregion
		#region lockout service methods
		/// <summary>
		/// Each configured lock-out value whose name matches a managed accessory with its flag set
		/// gets a locked lock-out line, and every other value's lines are deleted. The method
		/// returns true when the feature is off or when oQuote is not the quote shown. Otherwise it
		/// returns false if any NewItem call failed.
		/// </summary>
		private bool CheckForLockOutServiceLineItem(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote) {
			if (!AppConfig.EnableLockOutServiceFlag) {
				return true;
			}
			if (m_oQuote != oQuote) {
				return true;
			}
			var retVal = true;
			bool bLocked = false;
			ZALDETIA.CommonLibrary.ConfiguratorStructList oConfigs = null;
			ZALDETIA.CommonLibrary.ConfiguratorStruct oConfig = null;
			System.Collections.Hashtable hshConfigs = null;
			var lockedLI_NcpCodes = new List<string>();
			var unlockedLI_NcpCodes = new List<string>();
			var lockOutServiceList = AppConfig.LockOutServiceValues;
			var managedAccessories = m_oQuote.ManagedAccessories;
			var lockOutServiceValueFound = false;
			foreach (ZALDETIA.ApplicationConfiguration.LockOutServiceValue lockOutService in lockOutServiceList) {
				lockOutServiceValueFound = false;
				foreach (ZALDETIA.CommonLibrary.Quotation.ManagedAccessory managedAccessory in managedAccessories) {
					// The name comparison ignores case. Only the first accessory with a matching
					// description decides the outcome. A match with the flag off ends the search
					// just like having no match, so the value counts as unlocked. For example,
					// values A and B with accessory "a" flagged and "b" unflagged give A locked
					// and B unlocked.
					if (lockOutService.Name.ToLower() == managedAccessory.Description.ToLower()) {
						if (!managedAccessory.LockOutServiceFlag) {
							break;
						}
						lockOutServiceValueFound = true;
						break;
					}
				}
				if (lockOutServiceValueFound) {
					lockedLI_NcpCodes.Add(lockOutService.NCPQuickCode);
				} else {
					unlockedLI_NcpCodes.Add(lockOutService.NCPQuickCode);
				}
			}
			ZALDETIA.CommonLibrary.Quotation.clsLineItem lockOutLineItem = null;
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lockOutLineItemMaster = null;
			// Each pass finds the first lock-out line with this product code, removes it and
			// deletes its master. The search then restarts instead of continuing over the
			// collections it has just changed, and stops after a full pass finds no such line, so
			// every duplicate goes.
			foreach (string unlockedLI_NcpCode in unlockedLI_NcpCodes) {
				bLocked = true;
				while (bLocked) {
					bLocked = false;
					foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim in m_oQuote.LineItemMasters) {
						foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in lim.LineItems) {
							if (li.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.LockOutService && li.ProductCode == unlockedLI_NcpCode) {
								bLocked = true;
								lockOutLineItem = li;
								break;
							}
						}
						if (bLocked) {
							lockOutLineItemMaster = lim;
							break;
						}
					}
					if (bLocked) {
						// The line and its master are unlocked before removal, and the whole
						// master is deleted, not just the line.
						lockOutLineItem.IsLocked = false;
						lockOutLineItemMaster.LineItems.Remove(lockOutLineItem);
						lockOutLineItemMaster.IsLocked = false;
						m_oQuote.DeleteLineItemMaster(lockOutLineItemMaster);
					}
				}
			}
			// For each value that should be locked, an existing lock-out line with its product
			// code is reused, and otherwise a new one is created. In either case the master's
			// first line is set to Included, and both the master and that line are locked.
			foreach (string lockedLI_NcpCode in lockedLI_NcpCodes) {
				bLocked = false;
				foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim in m_oQuote.LineItemMasters) {
					foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in lim.LineItems) {
						if (li.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.LockOutService && li.ProductCode == lockedLI_NcpCode) {
							bLocked = true;
							lockOutLineItem = li;
							break;
						}
					}
					if (bLocked) {
						lockOutLineItemMaster = lim;
						break;
					}
				}
				if (!bLocked) {
					// Configurators are read at most once per call, and only when a line has to be
					// created. The hashtable keyed by ConfiguratorID is what NewItem receives.
					if (oConfigs == null) {
						oConfigs = AppObject.LocalDataAccess.GetAllConfigurators(false, false);
					}
					if (hshConfigs == null) {
						hshConfigs = new System.Collections.Hashtable();
						foreach (ZALDETIA.CommonLibrary.ConfiguratorStruct c in oConfigs) {
							hshConfigs.Add(c.ConfiguratorID, c);
						}
					}
					if (oConfig == null) {
						oConfig = new ZALDETIA.CommonLibrary.ConfiguratorStruct();
					}
					// The lock-out service configurator is searched for only while oConfig is not
					// of that type. If none exists, oConfig stays the new empty struct and the
					// search repeats for the next code.
					if (oConfig.ConfiguratorType != (int)ZALDETIA.CommonLibrary.ConfiguratorTypes.LockOutService) {
						foreach (ZALDETIA.CommonLibrary.ConfiguratorStruct c in oConfigs) {
							if (c.ConfiguratorType == (int)ZALDETIA.CommonLibrary.ConfiguratorTypes.LockOutService) {
								oConfig = c;
								break;
							}
						}
					}
					var bPriceSpecs = false;
					var copyConfig = false;
					// The new master takes the quote's next master number, and this value's quick
					// code goes to NewItem.
					var oNewLineItemMaster = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster(m_oQuote.NextLineItemMasterNumber);
					// The CreateLockOutServiceLines handler is detached while NewItem runs and
					// reattached afterwards, so the programming points cannot call back into it
					// during this creation.
					m_oProgrammingPoints.CreateLockOutServiceLines -= CreateLockOutServiceLines;
					ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo sessionInfo;
					ZALDETIA.CommonLibrary.Quotation.LineItemMasterList losLineItemMasters = null;
					bool bOkay = NewItem(bPriceSpecs, oConfig, ref oNewLineItemMaster, lockedLI_NcpCode, copyConfig, hshConfigs, false, oNewLineItemMaster.DealerVendor.VendorID, false, DateTime.Now, out sessionInfo, out losLineItemMasters);
					
					// One failed creation makes the whole call return false, but the remaining
					// codes are still processed.
					retVal &= bOkay;
					m_oProgrammingPoints.AfterNewLineItemAttempt(m_oQuote, AppObject);

					m_oProgrammingPoints.CreateLockOutServiceLines += CreateLockOutServiceLines;
					lockOutLineItemMaster = oNewLineItemMaster;
				}
				// Setting the first line to Included needs a master that holds at least one line.
				if (lockOutLineItemMaster != null && lockOutLineItemMaster.LineItems.Count > 0) {
					lockOutLineItem = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)lockOutLineItemMaster.LineItems[0];
					lockOutLineItem.Installable = ZALDETIA.CommonLibrary.Quotation.Installable.Included;
				}
				if (lockOutLineItemMaster != null) {
					lockOutLineItemMaster.IsLocked = true;
				}
				if (lockOutLineItem != null) {
					lockOutLineItem.IsLocked = true;
				}
				var info = new WeltaRia.ProgrammingPoints.LockOutServiceInfo(AppObject, m_oQuote);
				info.LineItemMaster = null;
			}
			return retVal;
		}
		#endregion
		#region drawing & dxf support methods
		/// <summary>
		/// Both CAD menu items refresh the toolbar after the action, whether or not the import or
		/// export completed.
		/// </summary>
		private void tsmiCADExport_Click(System.Object sender, System.EventArgs e) {
			ExportToDXF();
			UpdateToolbarButtons();
		}
		private void tsmiCADImport_Click(System.Object sender, System.EventArgs e) {
			ImportDXF();
			UpdateToolbarButtons();
		}

		/// <summary>
		/// For a line of the Cnt configurator, the quantity change must first pass
		/// ValidateQuantityChange against the master's configurator version, while lines of other
		/// configurators skip that check. On success, AfterPOOrderQtyChange may replace oNewLIM
		/// through its ref. The method returns false when the Cnt version is unknown or the check
		/// fails.
		/// </summary>
		private bool ValidateAndUpdateServiceChargeForPOQtyChange(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oNewLIM, float fQty, System.Guid gLIConfigID) {
			bool retVal = false;
			bool bCntConfigSuccess = false;
			System.Guid gConfigID = AppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.Cnt);
			if (gLIConfigID == gConfigID) {
				ConfiguratorStruct oConfig = AppObject.LocalDataAccess.GetVersionInfo(oNewLIM.ConfiguratorVersion);
				if (oConfig != null && oConfig.ConfiguratorID != System.Guid.Empty) {
					bCntConfigSuccess = ValidateQuantityChange(ref oNewLIM, fQty, oConfig);
				}
			}
			if (bCntConfigSuccess || gLIConfigID != gConfigID) {
				if (oNewLIM != null) {
					m_oProgrammingPoints.AfterPOOrderQtyChange(m_oQuote, ref oNewLIM, AppObject);
				}
				retVal = true;
			}
			return retVal;
		}
		/// <summary>
		/// Reads a DXF file into the selected line's drawing, its master's drawing, or both.
		/// Nothing happens when no master is selected or its row is collapsed.
		/// </summary>
		private void ImportDXF() {
			bool bImportToLine = false;
			bool bImportToMaster = false;
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oMaster = FindSelectedLIM();
			ZALDETIA.CommonLibrary.Quotation.clsLineItem oLine = FindSelectedLI();
			bool bOkay = true;
			if (oMaster != null) {
				var lim = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItemMaster(oMaster.LineItemMasterID);
				if (lim == null || lim.DisplayStatus == LineItemDisplayStatus.Collapsed) {
					return;
				}
				// With only the master selected, the master gets the drawing, and so does the line
				// when exactly one Configurable line exists. With a line selected and one
				// Configurable line, both get it. Otherwise the user is asked: Yes adds the
				// master, No keeps only the line, and Cancel stops the import.
				if (oLine == null) {
					bImportToMaster = true;
					if (oMaster.ConfiguratorTypeCount(ZALDETIA.CommonLibrary.ConfiguratorTypes.Configurable) == 1) {
						bImportToLine = true;
					}
				} else {
					bImportToLine = true;
					if (oMaster.ConfiguratorTypeCount(ZALDETIA.CommonLibrary.ConfiguratorTypes.Configurable) == 1) {
						bImportToMaster = true;
					} else {
						var returned = ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.UpdateMasterDrawingAlso, CenterpointQuoteControlsResources.Strings.Import, MessageBoxButtons.YesNoCancel);
						if (returned != DialogResult.Cancel) {
							if (returned == DialogResult.Yes) {
								bImportToMaster = true;
							}
						} else {
							bOkay = false;
						}
					}
				}
				if (bOkay) {
					string filePath = "";
					var fileDlg = new OpenFileDialog();
					fileDlg.CheckFileExists = false;
					fileDlg.InitialDirectory = @"C:\";
					fileDlg.Filter = "DXF files (*.dxf)|*.dxf|All Files (*.*)|*.*";
					fileDlg.FilterIndex = 0;
					fileDlg.RestoreDirectory = true;
					if (fileDlg.ShowDialog() == DialogResult.OK) {
						filePath = fileDlg.FileName;
					}
					// Cancelling the file dialog leaves filePath empty and ends the import.
					if (string.IsNullOrEmpty(filePath)) {
						return;
					}
					try {
						var f = new FileInfo(filePath);
						// A path that does not exist ends the import silently, because the dialog
						// does not check it. Any exception while reading or converting shows the
						// import error.
						if (f.Exists) {
							StreamReader reader = File.OpenText(filePath);
							var drawPrimes = new RenderDXF().RenderDXFDrawing(reader);
							if (drawPrimes != null && drawPrimes.Count > 0) {
								if (bImportToLine) {
									// With only the master selected, the drawing goes to its first
									// Configurable line.
									if (oLine == null) {
										foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem l in oMaster.LineItems) {
											if (l.ConfiguratorType == ConfiguratorTypes.Configurable) {
												oLine = l;
												break;
											}
										}
									}
									if (oLine != null) {
										// Special order units keep the drawing in
										// SpecialUnitDrawing together with its Set flag. Other
										// lines and masters keep it as SerializedDrawingPrimes.
										// Each target gets its own conversion of the primes.
										if (oLine.SpecialOrderUnit) {
											oLine.SpecialUnitDrawing = new PrimeConverter().ConvertPrimeToStream(drawPrimes);
											oLine.SpecialUnitDrawingSet = true;
										} else {
											oLine.SerializedDrawingPrimes = new PrimeConverter().ConvertPrimeToStream(drawPrimes);
										}
									}
								}
								if (bImportToMaster) {
									if (oMaster.HasSpecialOrderDrawing()) {
										oMaster.SpecialUnitDrawing = new PrimeConverter().ConvertPrimeToStream(drawPrimes);
										oMaster.SpecialUnitDrawingSet = true;
									} else {
										oMaster.SerializedDrawingPrimes = new PrimeConverter().ConvertPrimeToStream(drawPrimes);
									}
								}
							}
							// The master is saved and the quote redisplayed whenever the file
							// exists, even if it yielded no primitives. The master is then
							// reselected and the quote marked dirty.
							reader.Close();
							reader = null;
							m_oQuote.EditLineItemMaster(oMaster);
							DisplayQuote(m_bOpenFromOrderHoldForm);
							wpfLineItemControl.LineItemContainer.SelectLineItemMaster(oMaster);
							QuoteSetDirty(true, m_oQuote);
						}
					} catch {
						ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.FailedToImportDXF, CenterpointQuoteControlsResources.Strings.Error);
					}
				}
			}
		}
		/// <summary>
		/// For a special order drawing, the primes come from the first line's SpecialUnitDrawing.
		/// The working directory is captured first and restored at the end, because the save dialog
		/// starts from the current directory and may change it.
		/// </summary>
		private void ExportToDXF() {
			string oldCurDir = Directory.GetCurrentDirectory();
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oMaster = FindSelectedLIM();
			if (oMaster != null) {
				var li = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItemMaster(oMaster.LineItemMasterID);
				if (li == null || li.DisplayStatus == LineItemDisplayStatus.Collapsed) {
					return;
				}
				System.Collections.ArrayList drawPrimes = null;
				if (oMaster.HasSpecialOrderDrawing()) {
					drawPrimes = new PrimeConverter().ConvertStreamToPrimes(((ZALDETIA.CommonLibrary.Quotation.clsLineItem)oMaster.LineItems[0]).SpecialUnitDrawing);
				} else {
					drawPrimes = new PrimeConverter().ConvertStreamToPrimes(oMaster.SerializedDrawingPrimes);
				}
				if (drawPrimes != null) {
					var saveDlg = new SaveFileDialog() {
						InitialDirectory = ".",
						Filter = "DXF files (*.dxf)|*.dxf|All files (*.*)|*.*",
						FilterIndex = 1,
						OverwritePrompt = true
					};
					if (saveDlg.ShowDialog() == DialogResult.OK) {
						Stream dxfStream = null;
						// Nothing is written when OpenFile returns null.
						if ((dxfStream = saveDlg.OpenFile()) != null) {
							LineItemMasterHelper.LoadDXFDrawing(drawPrimes, dxfStream, AppObject);
						}
					}
				}
			}
			Directory.SetCurrentDirectory(oldCurDir);
		}
		/// <summary>
		/// For the selected line item with a drawing, export drawing prims as dxf and optionally save it.
		/// </summary>
		/// <param name="Save">Optional Value To Save A File Or Not</param>
		/// <param name="dScale">Drawing scale requested</param>
		private void ScaledDrawing(bool Save, double dScale) {
			ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oMaster = null;
			string oldCurDir = Directory.GetCurrentDirectory();
			//Fetch the Selected Line Item
			oMaster = FindSelectedLIM();
			if (oMaster != null) {
				// The unit size is 12 for imperial inches and 304.8 for any other measurement
				// type. It is passed with the requested scale to ScaledDrawingForDXF.
				double UOMsizeOfCrntLIMConfigurator = GetUOMSizeFromLineItemMaster(oMaster);
				var li = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItemMaster(oMaster.LineItemMasterID);
				if (li == null || li.DisplayStatus == LineItemDisplayStatus.Collapsed) {
					return;
				}
				System.Collections.ArrayList drawPrimes = null;
				if (oMaster.HasSpecialOrderDrawing()) {
					drawPrimes = new PrimeConverter().ConvertStreamToPrimes(((ZALDETIA.CommonLibrary.Quotation.clsLineItem)oMaster.LineItems[0]).SpecialUnitDrawing);
				} else {
					drawPrimes = new PrimeConverter().ConvertStreamToPrimes(oMaster.SerializedDrawingPrimes);
				}
				LineItemMasterHelper.ScaledDrawingForDXF(drawPrimes, Save, dScale, UOMsizeOfCrntLIMConfigurator, userObject);
			}
			Directory.SetCurrentDirectory(oldCurDir);
		}

		/// <summary>
		/// Asks the master's configurator for its measurement type for the master's brand. If the
		/// version is unknown or anything in that lookup throws, it falls back to the backend type
		/// in the app config.
		/// </summary>
		private double GetUOMSizeFromLineItemMaster(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster SourceLineItemMaster) {
			var FromConfigurator = AppObject.LocalDataAccess.GetVersionInfo(SourceLineItemMaster.ConfiguratorVersion);
			if (FromConfigurator != null) {
				try {
					var oConfigs = AppObject.LocalDataAccess.GetAllConfigurators(true);
					var htConfigurators = new Hashtable();
					foreach (ZALDETIA.CommonLibrary.ConfiguratorStruct c in oConfigs) {
						htConfigurators.Add(c.ConfiguratorID, c);
					}
					var oCallConfig = new CallConfigurator(FromConfigurator, AppObject, m_oProgrammingPoints, m_oQuote, htConfigurators);
					oCallConfig.ParentWindowHandle = this.ParentForm.Handle;
					return GetUOMSizeFromMeasurementType(oCallConfig.GetMeasurementType(SourceLineItemMaster.BrandID));
				} catch {
				}
			}
			return GetUOMSizeFromMeasurementType(AppConfig.BackendType);
		}

		private double GetUOMSizeFromMeasurementType(ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes SourceMeasurementType) {
			if (SourceMeasurementType == ManufacturerMeasurementTypes.ImperialInches) {
				return 12;
			}
			return 304.8;
		}

		#endregion
		#region event definition

		/// <summary>
		/// lineItemMasterContainer event handlers
		/// </summary>
		private void lineItemMasterContainer_PriceDirty(object sender, System.EventArgs e) {
			// Only the first dirty total, in this order, is copied to the quote and has its flag
			// cleared; any other dirty total stays flagged for a later call. Dealer totals also
			// carry their override values.
			if (lineItemMasterContainer.TotalFreightDirty) {
				m_oQuote.TotalFreightCharges = lineItemMasterContainer.TotalFreight;
				lineItemMasterContainer.TotalFreightDirty = false;
			} else if (lineItemMasterContainer.TotalSalesTaxDirty) {
				m_oQuote.TotalSalesTax = lineItemMasterContainer.TotalSalesTax;
				lineItemMasterContainer.TotalSalesTaxDirty = false;
			} else if (lineItemMasterContainer.TotalDlrTaxDirty1) {
				m_oQuote.TotalDealerTax1 = lineItemMasterContainer.TotalDealerTax1;
				m_oQuote.TotalDealerTax1OverRide = lineItemMasterContainer.TotalDlrTaxOverRide1;
				lineItemMasterContainer.TotalDlrTaxDirty1 = false;
			} else if (lineItemMasterContainer.TotalDlrTaxDirty2) {
				m_oQuote.TotalDealerTax2 = lineItemMasterContainer.TotalDealerTax2;
				m_oQuote.TotalDealerTax2OverRide = lineItemMasterContainer.TotalDlrTaxOverRide2;
				lineItemMasterContainer.TotalDlrTaxDirty2 = false;
			} else if (lineItemMasterContainer.TotalDlrSHDirty) {
				m_oQuote.TotalDealerSH = lineItemMasterContainer.TotalDealerSH;
				m_oQuote.TotalDealerSHOverRide = lineItemMasterContainer.TotalDlrSHOverRide;
				lineItemMasterContainer.TotalDlrSHDirty = false;
			} else if (lineItemMasterContainer.TotalDlrHDirty) {
				m_oQuote.TotalDealerH = lineItemMasterContainer.TotalDealerH;
				m_oQuote.TotalDealerHOverRide = lineItemMasterContainer.TotalDlrHOverRide;
				lineItemMasterContainer.TotalDlrHDirty = false;
			} else if (lineItemMasterContainer.TotalDlrMiscDirty) {
				m_oQuote.TotalDealerMisc = lineItemMasterContainer.TotalDealerMiscl;
				m_oQuote.TotalDealerMiscOverRide = lineItemMasterContainer.TotalDlrMiscOverRide;
				lineItemMasterContainer.TotalDlrMiscDirty = false;
			} else {
				// we need this to avoid the checking of the final else part for TotalLaborDirty.
				lineItemMasterContainer.TotalLaborDirty = false;
			}
			// Totals are recomputed and the quote marked dirty in every case, including when no
			// flag was set.
			UpdatePricingTotals();
			QuoteSetDirty(true, m_oQuote);
		}

		private void lineItemMasterContainer_QuoteDiscountDlrPrice(object sender, System.EventArgs e) {
			var tdqd = new TotalDealerQuoteDiscount(this.ParentForm.Icon, m_oQuote, AppObject);
			tdqd.ShowDialog();
		}

		private void lineItemMasterContainer_QuoteDiscountCtrPrice(object sender, System.EventArgs e) {
			string headerText = CenterpointQuoteControlsResources.Strings.Customer;
			// The header uses the configured customer price name, falling back to the resource
			// text only when AppConfig is null.
			if (AppConfig != null) {
				headerText = AppConfig.SystemNameCustomerPriceSingular;
			}
			TotalCustomerQuoteDiscount tcqd = new TotalCustomerQuoteDiscount(  this.ParentForm.Icon, headerText + " " + CenterpointQuoteControlsResources.Strings.quotediscounts, m_oQuote, AppObject);
			tcqd.ShowDialog();
		}

		private void lineItemMasterContainer_TotalCtrCustomPrice(object sender, System.EventArgs e) {
			// Unlike the discount dialog, this header falls back to a literal text.
			string HeaderCustomerText = "Customer";
			if (AppConfig != null) {
				HeaderCustomerText = AppConfig.SystemNameCustomerPriceSingular;
			}
			var tccp = new TotalCtrCustomPricing(stCtrCustomPrice, HeaderCustomerText);
			tccp.ShowDialog();
		}

		private void lineItemMasterContainer_TotalDlrCustomPrice(object sender, System.EventArgs e) {
			string HeaderMiscText = string.Empty;
			// The misc name stays empty when the app object or its config is missing.
			if (AppObject != null && AppObject.AppConfig != null) {
				HeaderMiscText = AppObject.AppConfig.SystemNameDealerMisc;
			}
			var tdcp = new TotalDlrCustomPrice(stDlrCustomPrice, HeaderMiscText, AppObject);
			tdcp.ShowDialog();
		}
		private void lineItemMasterContainer_LineItemViewChanged() {
			// Switching to PO view is undone when master numbers repeat, and the rest of the
			// handler is skipped.
			if(!lineItemMasterContainer.QuoteView && !DuplicateMasterNumberValidation()) { // if change from QuoteView to PO view, need to do a validation on duplicated master number
				lineItemMasterContainer.ShowView(true);
				return;
			}
			UpdateToolbarButtons();
			// A pending refresh request redisplays the quote once and is then cleared.
			if (m_bRefreshQuoteWhenSwitchView) {
				DisplayQuote(m_bOpenFromOrderHoldForm);
				m_bRefreshQuoteWhenSwitchView = false;
			}
			if (lineItemMasterContainer.QuoteView) {
				AutoCreateLineForEmptyQuoteIfAppropriate();
			}
		}

		/// <summary>
		/// per application preferences, when the quote is new and
		/// empty, a new line action will triggered.
		/// </summary>
		private void AutoCreateLineForEmptyQuoteIfAppropriate() {
			// The flag is set before the line count is checked, so the automatic configurator
			// prompt is tried at most once per control even if the quote already had lines. If no
			// line results and KeepQuoteOpenWithNoLines is off, the quote is closed.
			if (m_oQuote != null) {
				if (!m_bAlreadyPoppedConfigSelectAutomaticallyOnce) {
					if (AppConfig.AutomaticallyShowConfiguratorSelectOnEmptyQuote) {
						m_bAlreadyPoppedConfigSelectAutomaticallyOnce = true;
						if (m_oQuote.LineItemMasters.Count == 0) {
							CreateNewLineWithoutContext();
							if (!(AppConfig.KeepQuoteOpenWithNoLines) && m_oQuote.LineItemMasters.Count == 0) {
								m_oQVH.CloseQuote(true);
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Uses the user's default configurator choice. The progress dialog is closed whether or
		/// not a line was made, and clean-up timing is recorded only after a configuration session
		/// that finished.
		/// </summary>
		private void CreateNewLineWithoutContext() {
			ConfigurationSessionPerformanceInfo sessionInfo;
			bool bOkay = NewItem(false, false, userObject.ApplicationPreferences.DefaultConfiguratorChoice, out sessionInfo);
			CloseQuoteOpenProgressDialog();
			if (bOkay && sessionInfo != null && sessionInfo.ConfigurationFinishedTime != System.DateTime.MinValue && AddPerformanceDataObject != null) {
				AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(sessionInfo.ConfigurationFinishedTime, System.DateTime.Now, TimedInfoOperation.ConfigurationSessionEnvironmentCleanUp, true, sessionInfo.ConfiguratorType, string.Empty, sessionInfo.ConfigurationSessionID, sessionInfo.UseUXConfigurator, sessionInfo.BrandID);
			}
		}

		private void lineItemMasterContainer_DisplayQuote() {
			DisplayQuote();
		}

		/// <summary>
		/// Prices are updated only when both the keep-overrides dialog and RunUpdatePK return OK.
		/// Each master then gets the customer discount when it may be applied, and a margin update
		/// wrapped by the before and after programming points. After that, tiered promotion margins
		/// are applied and the quote is redisplayed.
		/// </summary>
		private void lineItemMasterContainer_CalculatePrices(object sender, System.EventArgs e) {
			if (m_oQuote != null) {
				bool bUpdateCustomCOP;
				bool bUpdateMarkupMargin;
				bool bUserCanOverridePrice = userObject.ValidateSecurity("EditDlrPrice") || userObject.ValidateSecurity("EditCustomPriceMods");
				if (ZALDETIA.ApplicationPrefs.FormPriceOverRide.DetermineIfKeepOverridePricesQuote(m_oQuote, AppObject.User.ApplicationPreferences, AppObject.AppConfig, bUserCanOverridePrice, this, true, true, out bUpdateCustomCOP, out bUpdateMarkupMargin) == System.Windows.Forms.DialogResult.OK) {
					var returned = RunUpdatePK(null, bUpdateCustomCOP, bUpdateMarkupMargin, System.Globalization.CultureInfo.InvariantCulture.LCID);
					if (returned == DialogResult.OK) {
						//Update the margin infomation as well
						ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oCurLM;
						for (int x = 0; x <= (m_oQuote.LineItemMasterCount() - 1); x++) {
							oCurLM = m_oQuote.LineItemMasters[x];
							if (ZALDETIA.HelperClasses.PricingHelper.CanUpdateQuoteDiscount(fCustomerDiscount, m_oQuote, AppObject, bReOrderQuote)) {
								ZALDETIA.CommonLibrary.Pricing.UpdatePricing(oCurLM, fCustomerDiscount, AppConfig.DiscountUserEnteredParts);
							}
							m_oProgrammingPoints.BeforeUpdateMargin(new WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters(WeltaRia.ProgrammingPoints.BeforeUpdateMarginParametersTypes.LineItemMaster, m_oQuote, oCurLM, null, AppObject));
							AppObject.UpdateMarginFromQuote(oCurLM, m_oQuote, true, bUseCustomerListPriceCodes);
							m_oProgrammingPoints.AfterUpdateMargin(new WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters(WeltaRia.ProgrammingPoints.AfterUpdateMarginParametersTypes.LineItemMaster, m_oQuote, oCurLM, null, AppObject));
						}
						ZALDETIA.HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID));
						DisplayQuote(m_bOpenFromOrderHoldForm);
					}
				}
			}
		}

		private void DisplayAssessmentScreen() {
			if (this.OpenAssessmentForm != null) {
				// The assessment opens read-only when the control is read-only or new lines cannot
				// be added.
				var readOnly = ReadOnly || !this.tsbtnNewLine.Enabled;
				if (!readOnly && m_oQuote.LineItemMasters.Count == 0) {
					//NOTE: We should do this to avoid overriding VAT rates modified in the line items
					lineItemMasterContainer.UpdateQuotePricingPreferences();
				}
				var result = CommonLibrary.AssessmentFormFinishStatus.NotStarted;
				this.OpenAssessmentForm(m_oQuote.QuotationID, readOnly, fCustomerDiscount, ref result);
				// Canceled reloads the lines, redisplays the quote and marks it dirty; Finished
				// saves it; any other result changes nothing here.
				switch (result) {
					case ZALDETIA.CommonLibrary.AssessmentFormFinishStatus.Canceled:
						LineItemEdited(Guid.Empty);
						DisplayQuote();
						QuoteSetDirty(true, m_oQuote);
						break;
					case ZALDETIA.CommonLibrary.AssessmentFormFinishStatus.Finished:
						SaveQuote(this, new SaveQuoteEventArgs(true));
						break;
				}
			}
		}

		private void lineItemMasterContainer_PricingUpdated() {
			UpdatePricing();
		}

		private void lineItemMasterContainer_CashDeposit(object sender, System.EventArgs e) {
			if (m_oQuote != null) {
				bool success = true;
				// CashDeposit can clear success and end the handler. When deposits are processed
				// as payments, a quote without a user quote number is refused.
				CashDeposit(ref success);
				if (success) {
					if(AppConfig.ProcessCashDepositsAsPayments && string.IsNullOrEmpty(m_oQuote.UserQuoteNumber)) {
						ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseSaveYourQuoteBeforeAddingAny + AppConfig.CashDepositsDisplayNamePlural + ".", AppConfig.CashDepositsDisplayNamePlural);
						return;
					}
					ZALDETIA.CenterpointUI.CashDeposits cashForm = new ZALDETIA.CenterpointUI.CashDeposits(this.appIcon, m_oQuote.QuotePayments, AppObject, m_oQuote);
					if (cashForm.ShowDialog(this) == DialogResult.OK) {
						// After OK, the quote is marked clean unless deposits are payments and the
						// user is a manufacturer. A non-manufacturer whose deposits are payments
						// also saves the quote at once.
						if ((!AppConfig.ProcessCashDepositsAsPayments) || (!AppObject.User.Manufacturer)) {
							QuoteSetDirty(false, m_oQuote);
						}
						UpdatePricingTotals();
						if (AppConfig.ProcessCashDepositsAsPayments && !AppObject.User.Manufacturer) {
							SaveQuote(this, new SaveQuoteEventArgs(false));
						}
					}
				}
			}
		}

		private void lineItemMasterContainer_ShowHideTotalDlrPrice(object sender, EventArgs e) {
			// Flips dealer price visibility in the shared settings, then rebuilds the price menu
			// items, clears and redraws the columns, and redisplays the quote.
			if (this.wpfLineItemControl.LineItemContainer.Settings != null) {
				this.wpfLineItemControl.LineItemContainer.Settings.DealerPriceVisible = !this.wpfLineItemControl.LineItemContainer.Settings.DealerPriceVisible;
				this.lineItemMasterContainer.SetLineItemPriceMenuItems(this.wpfLineItemControl.LineItemContainer.Settings);
				this.wpfLineItemControl.LineItemContainer.ClearAllItems(true);
				this.wpfLineItemControl.LineItemContainer.ReDrawColumns(this.wpfLineItemControl.LineItemContainer.Settings.LineItemControlView); //NOTE: We need to clear any sorting as redrawing the columns will remove the sort icon
				DisplayQuote();
			}
		}
		#endregion
	}
}
