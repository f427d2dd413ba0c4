/*
 * Moves a quoted line's window group onto another product series, or onto preset targets when the
 * sync context is WindowGroupTransformation. ApplyGlobalChangesSeries converts the line item into
 * a window group and picks a target windowset for each of its windowsets, either from the final
 * mappings or from GetTargetWSID plus a library override. It then builds a new group, rebuilds its
 * mulls, checks hard limitations and writes the group back to a line item.
 * ApplyGCSeriesPreferences compares new and old answers, mulls and counts, and records what did
 * not carry across as XML rows and a stop type. The new group is also left in the windowgroup
 * field.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.ABTesting;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DecGraphic;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SQLite;
using System.Linq;
using System.Text;
using System.Xml;
namespace WeltaRia
{
	public partial class WindowAndDoorConfigurator : MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
	{
		/// <summary>
		/// Used for applying GlobalChanges - IE. Change the entire product from one series to the next.
		/// </summary>
		public bool ApplyGlobalChangesSeries(GlobalChangesSeriesParameters Params)
		{
			// Inputs are unpacked from Params. ErrorMessage is a local copy that is only written
			// back to Params at the end, together with the LIM, the PK update messages and the
			// result XML.
			clsLineItemMaster LIM = Params.LIM;
			string Change = Params.Change;
			string SeriesList = Params.SeriesList; 
			string ErrorMessage = Params.ErrorMessage;
			int SpecificWSID = Params.SpecificWSID;
			bool ShowAdditionalInfo = Params.ShowAdditionalInfo;
			bool DoUpdateLinesLogic = Params.DoUpdateLinesLogic;
			// The context arrives as an integer and is cast to the enum. WindowGroupTransformation
			// switches every later lookup from the series list to the transformation mappings.
			SynchronizationContext syncCon = (SynchronizationContext)Params.SynchronizationContextInt;

			// These two are only read on the transformation path. Other paths load windowsets
			// through oDA instead.
			IDataAccess dataAccess = this.m_oTargetDataAccess;
			Dictionary<AWindowset, TransformationMapping> mappings = this.m_dctFinalMappings;

			// Populate with resulting message
			String sMiscInfo = string.Empty;
			// The XML report is always built, but it is only returned in ResultXml when
			// ShowAdditionalInfo is set.
			StringBuilder sbXML = new StringBuilder();
			XmlWriter oXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

			oXmlTextWriter.WriteStartElement("GlobalChanges");

			// This text becomes the Result element. Failures set it to "Unsuccessful", and the
			// preference pass can set it to "Incomplete".
			String sResultBool = "Successful";


			// The method stays false on every path except a complete build with no hard limitation
			// errors.
			bool returnValue = false;
			bool bIncompleteError = false;

			// When the user holds AllowHardLimitations security, hard limitation messages are
			// never collected, so they cannot fail the change.
			bool hasHardLimitatoinOverrideSecurity = ValidateSecurity("AllowHardLimitations");
			var eStopTypeForReturn = StopTypeEnum.None;
			try
			{
				// This is paired with the false call in the finally block, so it is reset even
				// when an exception escapes.
				ModfifyPkErrorXML(true);
				ConvertLIMToWGParams oConvertParams;

				Convertor fConvert = GetConvertor();
				// CheckPKUpdate needs both DoUpdateLinesLogic and the config flag. Preferences are
				// only passed when lost answers should receive preferences on update.
				oConvertParams = new ConvertLIMToWGParams()
				{
					DataAccess = (IDataAccess)oDA,
					ScreensRequired = bScreensRequired,
					ParentConfiguratorType = this.ParentConfiguratorType,
					CheckPKUpdate = DoUpdateLinesLogic && this.m_oAppConfigCP.DisplayWarningsOnPKUpdate,
					Preferences = oDA.ParadigmPlusAppConfig.ApplyPrefsToLostAnswersOnUpdate ? m_lPreferences : null,
					ForCopy = false,
					LoadAssessmentConfiguration = TQWinAssessmentTypes.None,
					UpdateTheWorld = true,
					ResetIDs = DoUpdateLinesLogic
				};
				// Old is the current configuration rebuilt from the line. The conversion fills
				// PKUpdateMessages on the params object, and these are copied back to the caller.
				AWindowGroup Old = fConvert.ConvertLIMToWG(LIM, oConvertParams);
				Params.PKUpdateMessages = oConvertParams.PKUpdateMessages;

				ZALDETIA.CommonLibrary.SeriesList lSeriesList = new ZALDETIA.CommonLibrary.SeriesList();
				// The serialized series list is only loaded when it will be searched.
				// Transformation uses the mappings instead.
				if (syncCon != SynchronizationContext.WindowGroupTransformation)
				{
					lSeriesList.LoadSerialization(SeriesList, Old.ParadigmPlusAppConfig.UseProductGroupDates, Old.LibraryObject.clientInfo.ClientID);
				}

				// Groups with custom mull units are rejected unless this is a transformation. The
				// else branch reports that the unit must be edited by hand.
				if (!Old.HasCustomMullUnits() || syncCon == SynchronizationContext.WindowGroupTransformation)
				{
					// Old is drawn and has its grilles set up and applied before anything is
					// copied from it, then it is drawn again.
					Old.DrawMe();
					Old.GrilleEngine.SetupSteps();
					Old.GrilleEngine.ApplyGrilles();
					Old.DrawMe();

					AWindowGroup oCreateWG = null;
					if (syncCon != SynchronizationContext.WindowGroupTransformation)
					{
						// Outside transformation, the configurator's current window group object
						// is reused as the target.
						oCreateWG = (AWindowGroup)this.GetWindowGroup();
					}
					else
					{
						oCreateWG = (AWindowGroup) dataAccess.GetWindowGroupStandardObject();
						var transformationParams = new TransformationParameters();
						transformationParams.SourceWindowGroup = Old;
						transformationParams.TargetWindowGroup = oCreateWG;
						// The library's BeforeTransformation hook runs before any data is synced.
						// The matching AfterTransformation call runs only after the new group is
						// fully built.
						Old.LibraryObject.BeforeTransformation(transformationParams);
					}
					oCreateWG.LineItemMasterID = LIM.LineItemMasterID;
					oCreateWG.Context = WindowGroupContexts.Transformation;

					// Group-level data is copied first. Transformation then also copies group
					// properties.
					SyncWindowGroupObject.SyncWindowgroupData(Old, oCreateWG, LIM.Number, bDebug, bScreensRequired, Old.ParadigmPlusAppConfig.ShowWindowGroupDimensions, syncCon);
					if (syncCon == SynchronizationContext.WindowGroupTransformation)
					{
						SyncWindowGroupObject.SyncWindowgroupPropertiesForTransformation(Old, oCreateWG);
					}

					// Width sync by call size is decided once for the whole group, while height
					// sync is decided per windowset inside the loop.
					bool bCanSyncByCallWidth = Old.ParadigmPlusAppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallWidth(Old, Old.ParadigmPlusAppConfig.CustomDimensionNameWidth, true);

					// Each old windowset gets a target WSID, and -1 means no target was found. A
					// failure on any windowset breaks the loop and sets bIncompleteError, which
					// skips the rest of the build.
					foreach (AWindowset oWSOld in Old.WindowSets)
					{
						int iOldWSID = oWSOld.WSID;
						int iNewWSID = -1;

						if (syncCon == SynchronizationContext.WindowGroupTransformation)
						{
							// The first mapping whose SourceWSID matches is used.
							foreach (TransformationMapping mapping in mappings.Values)
							{
								if (mapping.SourceWSID == oWSOld.WSID)
								{
									iNewWSID = mapping.TargetWSID;
									break;
								}
							}
						}
						else if (SpecificWSID > -1) // If a specific Windowset has been selected then use that
						{
							// A specific WSID is applied to every old windowset, not just one.
							iNewWSID = SpecificWSID;
						}
						else
						{
							// The series list gives the default target. The library may then
							// replace it through the parameters object, and that replacement value
							// is what gets used.
							iNewWSID = GetTargetWSID(iOldWSID, Change, lSeriesList, CurrentBrandID);

							//Allow overriding of the target WSID using the OveveSeries Mapping function in IAdjust
							OverrideSeriesChangeMappingParameters oOverParams = new OverrideSeriesChangeMappingParameters(oWSOld, Change, iNewWSID);
							oWSOld.LibraryObject.OverrideSeriesChangeMapping(oOverParams);
							iNewWSID = oOverParams.TargetWSID;
						}
						
						if (iNewWSID == -1)
						{
							ErrorMessage = Strings.UnableToConvertThisUnitThereIsNoMatchingUnitInTheSelectedSeries;
							sResultBool = "Unsuccessful";
							returnValue = false;
							bIncompleteError = true;
							break;
						}

						if (syncCon == SynchronizationContext.WindowGroupTransformation)
						{
							// Transformation loads the target from the target data access and,
							// beyond the normal sync, also copies windowset properties.
							AWindowset oWSNew = (AWindowset)dataAccess.GetWindowSet(iNewWSID, false);
							if (oWSNew != null)
							{
								oCreateWG.WindowSets.Add(oWSNew);

								bool bCanSyncByCallHeight = Old.ParadigmPlusAppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallHeight(oWSOld, Old.ParadigmPlusAppConfig.CustomDimensionNameHeight);
								SyncWindowSetObjects.SyncWindowSetData(oCreateWG, oWSOld, ref oWSNew, true,
										Old.ParadigmPlusAppConfig.CustomDimensionNameWidth, Old.ParadigmPlusAppConfig.CustomDimensionNameHeight, bCanSyncByCallWidth, bCanSyncByCallHeight, syncCon);

								SyncWindowSetObjects.SyncWindowsetPropertiesForTransformation(oWSOld, oWSNew);
							}
							else
							{
								ErrorMessage = string.Format(Strings.UnableToConvertThisUnitTargetWindowset0DoesNotExist, iNewWSID);
								sResultBool = "Unsuccessful";
								returnValue = false;
								bIncompleteError = true;
								break;
							}
						}
						else if (iOldWSID != iNewWSID || Old.ParadigmPlusAppConfig.SameSeriesChangeOK)
						{
							AWindowset oWSNew = (AWindowset)((IDataAccess)oDA).GetWindowSet(iNewWSID, false);
							if (oWSNew != null)
							{
								oCreateWG.WindowSets.Add(oWSNew);

								bool bCanSyncByCallHeight = Old.ParadigmPlusAppConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallHeight(oWSOld, Old.ParadigmPlusAppConfig.CustomDimensionNameHeight);
								SyncWindowSetObjects.SyncWindowSetData(oCreateWG, oWSOld, ref oWSNew, true,
										Old.ParadigmPlusAppConfig.CustomDimensionNameWidth, Old.ParadigmPlusAppConfig.CustomDimensionNameHeight, bCanSyncByCallWidth, bCanSyncByCallHeight, syncCon);
							}
							else
							{
								ErrorMessage = string.Format(Strings.UnableToConvertThisUnitTargetWindowset0DoesNotExist, iNewWSID);
								sResultBool = "Unsuccessful";
								returnValue = false;
								bIncompleteError = true;
								break;
							}

						}
						else
						{
							sResultBool = "Unsuccessful";
							ErrorMessage = Strings.UnitIsAlreadyInTheDesiredProduct;
							returnValue = false;
							bIncompleteError = true;
							break;
						}
					}

					if (!bIncompleteError)
					{
						// Group mulls are rebuilt from scratch, one entry per old mull that can be
						// placed on some window.
						oCreateWG.mulls.Clear();
						foreach (Mull oMullOld in Old.mulls)
						{
							if (oMullOld.MullOrientation == MullOrientations.Horizontal)
							{
								AWindowset oWSOld = null;
								// A horizontal mull is attributed to the windowset of the leftmost
								// window whose TopMulls contain it. For example, windows starting
								// at X 30 and X 0 give X 0, and that window's windowset is used.
								float fWidestX = float.MaxValue;
								foreach (AWindowset oWS in Old.WindowSets)
								{
									foreach (AWindow oWin in oWS.Windows)
									{
										if (oWin.TopMulls.Contains(oMullOld) && oWin.StartX < fWidestX)
										{
											fWidestX = oWin.StartX;
											oWSOld = oWS;
										}
									}
								}

								// If the value is still float.MaxValue, no window touches the
								// mull. The exception falls to the general catch, which reports
								// its full ToString text.
								if (fWidestX != float.MaxValue)
								{
									Mull oMNew = null;
									if (syncCon == SynchronizationContext.WindowGroupTransformation)
									{
										// This loop does not break, so when several mappings share
										// the SourceWSID, the last one seen supplies the template
										// mull.
										foreach (TransformationMapping mapping in mappings.Values)
										{
											if (mapping.SourceWSID == oWSOld.WSID)
											{
												oMNew = (Mull)dataAccess.GetWindowSetHMull(mapping.TargetWSID);
											}
										}
									}
									else
									{
										// Outside transformation, the template mull comes from the
										// old windowset's WSID and keeps the old MullID, so later
										// lookups by old MullID find it.
										oMNew = (Mull)Old.DataAccess.GetWindowSetHMull(oWSOld.WSID);
										oMNew.MullID = oMullOld.MullID;
									}

									oCreateWG.mulls.Add(oMNew);
								}
								else
								{
									throw new Exception(Strings.AMullNnTheWindowgroupCouldntBeFoundOnAnyWindows);
								}
							}
							else if (oMullOld.MullOrientation == MullOrientations.Vertical)
							{
								AWindowset oWSOld = null;
								// A vertical mull is attributed to the windowset of the window
								// with the lowest bottom edge, StartY + Height. For example, a
								// window at Y 0 with height 40 gives 40, and one at Y 10 with
								// height 50 gives 60, so the second window's windowset wins.
								float iLowestY = float.MinValue;
								foreach (AWindowset oWS in Old.WindowSets)
								{
									foreach (AWindow oWin in oWS.Windows)
									{
										if (oWin.RightMulls.Contains(oMullOld) && oWin.StartY + oWin.Height > iLowestY)
										{
											iLowestY = oWin.StartY + oWin.Height;
											oWSOld = oWS;
										}
									}
								}

								if (iLowestY != float.MinValue)
								{
									Mull oMNew = null;
									if (syncCon == SynchronizationContext.WindowGroupTransformation)
									{
										foreach (TransformationMapping mapping in mappings.Values)
										{
											if (mapping.SourceWSID == oWSOld.WSID)
											{
												// As with horizontal mulls, the last matching
												// mapping supplies the template, and no old MullID
												// is copied on this path.
												oMNew = (Mull)dataAccess.GetWindowSetVMull(mapping.TargetWSID);
											}
										}
									}
									else
									{
										oMNew = (Mull)Old.DataAccess.GetWindowSetVMull(oWSOld.WSID);
										oMNew.MullID = oMullOld.MullID;
									}
									oCreateWG.mulls.Add(oMNew);
								}
								else
								{
									throw new Exception(Strings.AMullNnTheWindowgroupCouldntBeFoundOnAnyWindows);
								}
							}
						}

						//To Set the New windows as the TopWindows and BottomWindows
						for (int x = 0; x < oCreateWG.WindowSets.Count; x++)
						{
							// Windowsets are paired by index, because the loop above appended one
							// new windowset for each old one in the same order.
							AWindowset oWSNew = oCreateWG.WindowSets[x];
							AWindowset oWSOld = Old.WindowSets[x];

							foreach (Mull oMOld in oWSOld.BottomMulls)
							{
								// A fresh template mull is fetched for each old bottom mull. It
								// replaces the group entry under the old MullID only when
								// SyncMullData returns true, but PreviousBox is copied either way.
								Mull oMNew = (Mull)oCreateWG.DataAccess.GetWindowSetHMull(oWSNew.WSID);
								if (oMNew != null)
								{
									if (oCreateWG.LibraryObject != null)
									{
										// The library is given a hook before and after each mull
										// sync, using the same old and new pair.
										oCreateWG.LibraryObject.BeforeSyncMullData(new SeriesChangeSyncMullDataParameters(Old, oCreateWG, oMOld, oMNew, true));
									}

									if (SyncMullObjects.SyncMullData(oCreateWG, oMOld, oMNew, true))
									{
										oCreateWG.mulls[oMOld.MullID] = oMNew;
									}

									if (oCreateWG.LibraryObject != null)
									{
										oCreateWG.LibraryObject.AfterSyncMullData(new SeriesChangeSyncMullDataParameters(Old, oCreateWG, oMOld, oMNew, true));
									}

									oMNew.PreviousBox = oMOld.PreviousBox;
								}
							}

							// With SkipVerticalMullSyncOnSeriesChange set, vertical mulls are not
							// synced here or below, and window left and right mull links are not
							// reassigned.
							if (!oCreateWG.ParadigmPlusAppConfig.SkipVerticalMullSyncOnSeriesChange)
							{
								foreach (Mull oMOld in oWSOld.RightMulls)
								{
									Mull oMNew = (Mull)oCreateWG.DataAccess.GetWindowSetVMull(oWSNew.WSID);
									if (oMNew != null)
									{
										if (oCreateWG.LibraryObject != null)
										{
											oCreateWG.LibraryObject.BeforeSyncMullData(new SeriesChangeSyncMullDataParameters(Old, oCreateWG, oMOld, oMNew, true));
										}

										if (SyncMullObjects.SyncMullData(oCreateWG, oMOld, oMNew, true))
										{
											oCreateWG.mulls[oMOld.MullID] = oMNew;
										}

										if (oCreateWG.LibraryObject != null)
										{
											oCreateWG.LibraryObject.AfterSyncMullData(new SeriesChangeSyncMullDataParameters(Old, oCreateWG, oMOld, oMNew, true));
										}

										oMNew.PreviousBox = oMOld.PreviousBox;
									}
								}
							}

							// When vertical sync is skipped, the new windowset's own vertical
							// mulls are saved so they survive the clear that follows.
							MullList oMulls = new MullList();
							if (oCreateWG.ParadigmPlusAppConfig.SkipVerticalMullSyncOnSeriesChange)
							{
								foreach (Mull oMOld in oWSNew.mulls)
								{
									//If the mull is vertical (needs to be saved)
									if (oMOld.MullOrientation == MullOrientations.Vertical)
									{
										oMulls.Add(oMOld);
									}
								}
							}

							//Clear out old mulls
							oWSNew.mulls.Clear();

							//Add back the saved vertical mulls
							if (oMulls.Count > 0)
							{
								foreach (Mull oMOld in oMulls)
								{
									oWSNew.mulls.Add(oMOld);
								}
							}

							//Sync Mulls from old to new
							foreach (Mull oMOld in oWSOld.mulls)
							{
								Mull oMNew = null;

								switch (oMOld.MullOrientation)
								{
									case MullOrientations.Horizontal:
										// Each old mull gets a template by orientation. Vertical
										// ones get none while the skip flag is set, so they fall
										// through the null check.
										oMNew = (Mull)oCreateWG.DataAccess.GetWindowSetHMull(oWSNew.WSID);
										break;
									case MullOrientations.Vertical:
										if (!oCreateWG.ParadigmPlusAppConfig.SkipVerticalMullSyncOnSeriesChange)
										{
											oMNew = (Mull)oCreateWG.DataAccess.GetWindowSetVMull(oWSNew.WSID);
										}
										break;
								}

								if (oMNew != null)
								{
									if (oCreateWG.LibraryObject != null)
									{
										oCreateWG.LibraryObject.BeforeSyncMullData(new SeriesChangeSyncMullDataParameters(Old, oCreateWG, oMOld, oMNew, true));
									}

									if (SyncMullObjects.SyncMullData(oCreateWG, oMOld, oMNew, true))
									{
										// A mull joins the windowset only when the sync succeeded,
										// and it also replaces the group entry keyed by the old
										// MullID.
										oCreateWG.mulls[oMOld.MullID] = oMNew;
										oWSNew.mulls.Add(oMNew);
									}

									if (oCreateWG.LibraryObject != null)
									{
										oCreateWG.LibraryObject.AfterSyncMullData(new SeriesChangeSyncMullDataParameters(Old, oCreateWG, oMOld, oMNew, true));
									}

									oMNew.PreviousBox = oMOld.PreviousBox;
								}
							}

							// Windows are paired by index with the old windowset. Extra new
							// windows have no old counterpart and are left as they are.
							for (int i = 0; i < oWSNew.Windows.Count && i < oWSOld.Windows.Count; i++)
							{
								AWindow oWNew = oWSNew.Windows[i];
								AWindow oWOld = oWSOld.Windows[i];

								// Top mulls are not reassigned for windows in the last windowset.
								// Every other link is looked up in the group mulls using the old
								// mull's MullID.
								if (oWOld.TopMull != null && x != oCreateWG.WindowSets.Count - 1)
								{
									oWNew.TopMull = oCreateWG.mulls[oWOld.TopMull.MullID];
								}
								if (oWOld.BottomMull != null)
								{
									oWNew.BottomMull = oCreateWG.mulls[oWOld.BottomMull.MullID];
								}
								if (!oCreateWG.ParadigmPlusAppConfig.SkipVerticalMullSyncOnSeriesChange)
								{
									if (oWOld.RightMull != null)
									{
										oWNew.RightMull = oCreateWG.mulls[oWOld.RightMull.MullID];
									}

									if (oWOld.LeftMull != null)
									{
										oWNew.LeftMull = oCreateWG.mulls[oWOld.LeftMull.MullID];
									}
								}
							}

							//If the widths or heighst changed but we were not able to resize width/height the windowset. There is an issue with mulls being moved.
							if (!GeneralMath.EqualWithinFiveDecimals(oWSNew.Width, oWSOld.Width))
							{
								//Check the bottom mulls
								foreach (Mull oMOld in oWSOld.BottomMulls)
								{
									//Fix mulls that connected to the right.
									if (GeneralMath.EqualWithinFiveDecimals(oWSOld.EndX, oMOld.EndX))
									{
										// Only bottom mulls whose right end met the old
										// windowset's right edge are stretched by the width
										// change. For example, old width 60 and new width 62 add 2
										// to such a mull.
										Mull oMNew = oCreateWG.mulls[oMOld.MullID];
										if (oMNew != null){
											//Get the difference between the Old and New
											//Add the difference directly to the Mull
											oMNew.Width += oWSNew.Width - oWSOld.Width;
										}
									}
								}
							}

							if (!oCreateWG.ParadigmPlusAppConfig.SkipVerticalMullSyncOnSeriesChange){
								if (!GeneralMath.EqualWithinFiveDecimals(oWSNew.Height, oWSOld.Height))
								{
									//Check the right mulls
									foreach (Mull oMOld in oWSOld.RightMulls)
									{
										//Fix mulls that connected to the bottom.
										if (GeneralMath.EqualWithinFiveDecimals(oWSOld.EndY, oMOld.EndY))
										{
											// Likewise, right mulls that reached the old bottom
											// edge grow by the height change. For example, old
											// height 48 and new height 45 take 3 off.
											Mull oMNew = oCreateWG.mulls[oMOld.MullID];
											if (oMNew != null){
												//Get the difference between the Old and New
												//Add the difference directly to the Mull
												oMNew.Height += oWSNew.Height - oWSOld.Height;
											}
										}
									}
								}
							}

						}

						// Reset references so that mull is associated with the correct windows
						oCreateWG.ResetMullToWindowReferences();
						// Mull to window references are rebuilt first, because the StartY
						// calculation follows them.
						oCreateWG.CalculateStartYs();

						foreach (AWindowset oWSNew in Old.WindowSets)
						{
							foreach (AWindow oWNew in oWSNew.Windows)
							{
								if (oWNew.Grillepattern != null)
								{
									oWNew.Grillepattern.ApplyLayout();
								}
							}
						}

						foreach (AWindowset oWS in oCreateWG.WindowSets)
						{
							// Every windowset needs its parent set before mull window groups are
							// calculated and synced from Old.
							oWS.ParentWindowGroup = oCreateWG;
						}
						oCreateWG.CalcMullWindowGroups(false);
						oCreateWG.SyncWindowGroups(Old, true);
						oCreateWG.DrawMe();

						bool bLimitsError = false;
						ArrayList limitationsMessages = null;
						// Only HardLimitation entries count. Softer levels in the returned list
						// are ignored here.
						limitationsMessages = oCreateWG.CalcAllLimitations(true, false);
						// Only HardLimitation messages are collected as errors here. They
						// make the method return false, but the new group is still built and
						// written to the line.
						if (limitationsMessages != null && limitationsMessages.Count > 0 && !hasHardLimitatoinOverrideSecurity)
						{
							foreach (Limitations limitation in limitationsMessages)
							{
								if (limitation.LimitationLevel == LimitationLevels.HardLimitation)
								{
									ErrorMessage += limitation.Message + Environment.NewLine;
									bLimitsError = true;
									sResultBool = "Unsuccessful";
								}
							}
						}

						if (!bLimitsError)
						{
							// The preference pass runs only without a hard limitation error, and
							// only when preferences exist or detail was requested.
							if ((m_lPreferences != null && m_lPreferences.Count > 0) || ShowAdditionalInfo)
							{
								ApplyGCSeriesPreferences(oCreateWG, Old, m_lPreferences, Change, oXmlTextWriter, ShowAdditionalInfo, ref sResultBool, ref eStopTypeForReturn);
							}
						}

						if (bLimitsError)
						{
							returnValue = false;
						}
						else
						{
							returnValue = true;
						}

						// StartYs are recalculated explicitly only when drawing does not update
						// them itself.
						if (!oCreateWG.DrawMeUpdatesStartYs)
						{
							oCreateWG.CalculateStartYs();
						}

						oCreateWG.DrawMe();
						oCreateWG.GrilleEngine.SetupSteps();
						oCreateWG.GrilleEngine.ApplyGrilles();

						// The field must hold the new group before ConvertWGToLIMForExistingLine,
						// which receives it as the window group to write.
						windowgroup = oCreateWG;

						if (syncCon == SynchronizationContext.WindowGroupTransformation)
						{
							var transformationParams = new TransformationParameters();
							transformationParams.SourceWindowGroup = Old;
							transformationParams.TargetWindowGroup = oCreateWG;
							Old.LibraryObject.AfterTransformation(transformationParams);
						}

						clsLineItemMaster oLIM = ConvertWGToLIMForExistingLine(
							LIM,
							windowgroup,
							false,
							true,
							false,
							true,
							DoUpdateLinesLogic,
							DoUpdateLinesLogic,
							true,
							InitialConfigurationMethods.BrowseToFirstPageOnFirstWindowSet,
							false,
							null,
							false);

						// && binds tighter than ||, so Incomplete always overrides the line's stop
						// type. DoNotSendToOrders only overrides it when the line's stop type is
						// None.
						if (eStopTypeForReturn == StopTypeEnum.DoNotSendToOrders && oLIM.StopType == StopTypeEnum.None || eStopTypeForReturn == StopTypeEnum.Incomplete)
						{
							oLIM.StopType = eStopTypeForReturn;
						}

						Params.LIM = oLIM;

						// Any approval change requested on Old is carried over to the
						// configurator.
						if (Old.ForceQuoteSpecialOrderApproval != QuoteSpecialOrderApprovalChanges.NoChange)
						{
							this.ForceQuoteSpecialOrderApproval = Old.ForceQuoteSpecialOrderApproval;
						}
					}

				}
				else
				{
					ErrorMessage = Strings.UnableToConvertThisUnitACustomMulledWindowsetIsInTheConfigurationThisUnitMustBeManuallyEdited;
					sResultBool = "Unsuccessful";
					returnValue = false;
					bIncompleteError = true;
				}
			}
			catch (MissingWindowsetException ex)
			{
				ErrorMessage = ex.Message;
				sResultBool = "Unsuccessful";
				returnValue = false;
			}
			catch (MissingSeriesException ex)
			{
				ErrorMessage = ex.Message;
				sResultBool = "Unsuccessful";
				returnValue = false;
			}
			catch (FilteredWindowsetException ex)
			{
				ErrorMessage = ex.Message;
				sResultBool = "Unsuccessful";
				returnValue = false;
			}
			catch (Exception ex)
			{
				ErrorMessage = ex.ToString();
				sResultBool = "Unsuccessful";
				returnValue = false;
			}
			finally
			{
				// This always undoes the true call made at the start of the try block.
				ModfifyPkErrorXML(false);
			}

			// The Result element is written inside GlobalChanges, whose start element is then
			// closed. The writer is flushed before the StringBuilder is read.
			oXmlTextWriter.WriteStartElement("Result");
			oXmlTextWriter.WriteString(sResultBool);
			oXmlTextWriter.WriteEndElement();
			oXmlTextWriter.WriteEndElement();
			oXmlTextWriter.Flush();
			oXmlTextWriter.Close();

			if (ShowAdditionalInfo)
			{
				// Without ShowAdditionalInfo, ResultXml is left as the empty string.
				sMiscInfo = sbXML.ToString();
			}

			Params.ErrorMessage = ErrorMessage;
			Params.ResultXml = sMiscInfo;
			return returnValue;
		}

		/// <summary>
		/// Searches two passes over the series list, using only series with BrandID -1 or the given
		/// brand. The first pass takes the Switch of the first entry holding CurrentWSID. The
		/// second pass returns the WSID that has the same Switch in the series named Series. For
		/// example, WSID 12 with switch S1, and series B holding WSID 40 with S1, gives 40. The
		/// method returns -1 when either pass finds nothing.
		/// </summary>
		private int GetTargetWSID(int CurrentWSID, string Series, ZALDETIA.CommonLibrary.SeriesList sl, int BrandID)
		{
			int iNewWSID = -1;
			string sSwitch = null;
			bool bFound = false;
			foreach (ZALDETIA.CommonLibrary.Series oS in sl)
			{
				if (oS.BrandID == -1 || oS.BrandID == BrandID)
				{
					foreach (ZALDETIA.CommonLibrary.SeriesWSID oSWS in oS.WSIDList)
					{
						if (oSWS.WSID == CurrentWSID)
						{
							sSwitch = oSWS.Switch;
							bFound = true;
							break;
						}
					}
					// The first matching series ends the search, so a WSID listed in several
					// series takes its switch from the earliest one.
					if (bFound) break;
				}
			}

			if (sSwitch != null)
			{
				foreach (ZALDETIA.CommonLibrary.Series oS in sl)
				{
					if (oS.Name == Series)
					{
						if (oS.BrandID == -1 || oS.BrandID == BrandID)
						{
							// The break only leaves this inner loop. If several allowed series
							// share the name, the last one with a matching switch decides the
							// result.
							foreach (ZALDETIA.CommonLibrary.SeriesWSID oSWS in oS.WSIDList)
							{
								if (oSWS.Switch == sSwitch)
								{
									iNewWSID = oSWS.WSID;
									break;
								}
							}
						}
					}
				}
			}
			return iNewWSID;
		}

		/// <summary>Applies preferences if they're in the list of Preferences</summary>
		private void ApplyGCSeriesPreferences(AWindowGroup wgNew, AWindowGroup wgOld, ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alPreferences, string sNewSeries, XmlWriter oXmlTextWriter, bool bReturnDetail, ref string sResult, ref StopTypeEnum eStopTypeForReturn)
		{
			// The three flags flip to true at the first index past the old group's count, for
			// windowsets, windows and wrapped mull window groups. Once set, they stay true for
			// every later item, because they are declared outside the loops.
			bool bIsWindowSetBad = false;
			bool bIsWindowBad = false;
			bool bIsWrapBad = false;
			AWindowset oWindowSetNew = null;
			for (Int32 i = 0; i < wgNew.WindowSets.Count; i++)
			{
				oWindowSetNew = wgNew.WindowSets[i];
				if (wgOld.WindowSets.Count == i)
				{
					bIsWindowSetBad = true;
				}

				// Question, dimension and mull detail is only compared when detail is requested
				// and both groups have the same number of windowsets, so the old windowset at
				// index i exists.
				if (bReturnDetail && wgNew.WindowSets.Count == wgOld.WindowSets.Count)
				{
					foreach (Question oQs in oWindowSetNew.LayoutQuestions)
					{
						//Original QuestionSelections
						Question oOldQs = wgOld.WindowSets[i].LayoutQuestions[oQs.BackendName];

						// If Unanswered
						if (oQs.Visible)
						{
							if (oQs.IsNotAnswered())
							{
								// The stop type is overwritten by each finding, so the last
								// finding across the whole pass is the one the caller sees.
								eStopTypeForReturn = StopTypeEnum.Incomplete;
								sResult = "Incomplete";
								UpdateGlobalChangesResult(oXmlTextWriter, oQs.DisplayName, string.Empty, "Unanswered", string.Empty);
							}
							//Preference Could NOT be applied.
							else if (oQs != null && 
									  oQs.SyncOnSeriesChange &&
									  SyncedQuestionAnswersDiffer(oQs, oOldQs))
							{
								eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
								UpdateGlobalChangesResult(oXmlTextWriter, oQs.DisplayName, oQs.CurrentStringValue, "Could Not Sync", "Defaulted");
							}
						}
					}
				}
				// Dimensions Start
				if (bReturnDetail && wgNew.WindowSets.Count == wgOld.WindowSets.Count)
				{
					foreach (Dimension oQd in oWindowSetNew.Dimensions)
					{
						Dimension oOldQd = wgOld.WindowSets[i].Dimensions[oQd.BackendName];

						if (oQd.Visible)
						{
							if (oQd.IsNotAnswered())
							{
								eStopTypeForReturn = StopTypeEnum.Incomplete;
								UpdateGlobalChangesResult(oXmlTextWriter, oQd.DisplayName, string.Empty, "Unanswered", string.Empty);
								sResult = "Incomplete";
							}
							else if (SyncedDimensionAnswersDiffer(oQd, oOldQd, wgOld.ParadigmPlusAppConfig))
							{
								eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
								UpdateGlobalChangesResult(oXmlTextWriter, oQd.DisplayName, oQd.Value.ToString(), "Could Not Sync", "Defaulted");
							}
						}
					}
				}

				// Mulls Start
				if (bReturnDetail && wgNew.WindowSets.Count == wgOld.WindowSets.Count)
				{
					// A changed mull count is reported once, with no per-mull rows. Equal counts
					// are compared mull by mull by index, using answer backend names.
					if (oWindowSetNew.mulls.Count != wgOld.WindowSets[i].mulls.Count)
					{
						eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
						string sTheNumberOfMullsHaveChangedInWindowset = string.Format(Strings.TheNumberOfMullsHaveChangedInWindowset0, oWindowSetNew.DisplayName);
						UpdateGlobalChangesResult(oXmlTextWriter, "Mull Count", string.Empty, "Could Not Sync", sTheNumberOfMullsHaveChangedInWindowset);
					}
					else
					{
						Mull oNewMull = null;
						Mull oOldMull = null;

						for (Int32 x = 0; x < oWindowSetNew.mulls.Count; x++)
						{
							oNewMull = oWindowSetNew.mulls[x];
							oOldMull = wgOld.WindowSets[i].mulls[x];

							// A missing answer on either side counts as a mismatch.
							if (oNewMull.CurrentAnswer == null ||
								oOldMull.CurrentAnswer == null ||
								oNewMull.CurrentAnswer.BackendName != oOldMull.CurrentAnswer.BackendName)
							{
								eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
								UpdateGlobalChangesResult(oXmlTextWriter, oNewMull.DisplayName, string.Empty, "Could Not Sync", "Defaulted");
							}
						}
					}
				}
				// Mulls End

				AWindow oWNew = null;
				AWindow oWOld = null;
				for (Int32 x = 0; x < oWindowSetNew.Windows.Count; x++)
				{
					oWNew = oWindowSetNew.Windows[x];
					// When the windowset is already bad, short-circuiting skips indexing the old
					// group. Past the old window count, no old window is read and the overload is
					// told the window is unmatched.
					if (bIsWindowSetBad || (wgOld.WindowSets[i].Windows.Count == x))
					{
						bIsWindowBad = true;
					}

					if (!bIsWindowBad)
					{
						oWOld = wgOld.WindowSets[i].Windows[x];
					}
					// Window-level preferences and reporting are handled by the overload, which
					// receives the unmatched flag.
					ApplyGCSeriesPreferences(oWNew, oWOld, alPreferences, sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, bIsWindowBad);
				}

				// If a new bad Window or Windowset was added
				if (bReturnDetail)
				{
					// Extra windows are reported before fewer windows. The fewer-windows check
					// first makes sure an old windowset exists at this index.
					if (bIsWindowBad)
					{
						eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
						string sTheCurrentUnit0HasMoreWindowsThanTheOriginal = string.Format(Strings.TheCurrentUnit0HasMoreWindowsThanTheOriginal, oWindowSetNew.Name);
						UpdateGlobalChangesResult(oXmlTextWriter, "General", string.Empty, sTheCurrentUnit0HasMoreWindowsThanTheOriginal, string.Empty);
					}
					else if (wgOld.WindowSets.Count > i && wgOld.WindowSets[i].Windows.Count > oWindowSetNew.Windows.Count)
					{
						eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
						string sTheCurrentUnit0HasFewerWindowsThanTheOriginal = string.Format(Strings.TheCurrentUnit0HasFewerWindowsThanTheOriginal, oWindowSetNew.Name);
						UpdateGlobalChangesResult(oXmlTextWriter, "General", string.Empty, sTheCurrentUnit0HasFewerWindowsThanTheOriginal, string.Empty);
					}
				}
			}

			// Group-level count differences are reported after all windowsets, with extra
			// windowsets taking precedence over fewer windowsets.
			if (bReturnDetail)
			{
				if (bIsWindowSetBad)
				{
					eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
					UpdateGlobalChangesResult(oXmlTextWriter, "General", string.Empty, Strings.TheCurrentUnitHasMoreWindowsetsThanTheOriginal, string.Empty);
				}
				else if (wgOld.WindowSets.Count > wgNew.WindowSets.Count)
				{
					eStopTypeForReturn = StopTypeEnum.DoNotSendToOrders;
					UpdateGlobalChangesResult(oXmlTextWriter, "General", string.Empty, Strings.TheCurrentUnitHasFewerWindowsetsThanTheOriginal, string.Empty);
				}
			}

			// The new group's mull window groups are paired by index with the old group's list,
			// which is read as it stands.
			MullWindowGroupList oMWGs = wgNew.GetMullWindowGroups(true);
			AMullWindowGroup oMWG = null;
			for (Int32 i = 0; i < oMWGs.Count; i++)
			{
				oMWG = oMWGs[i];
				if (wgOld.mullWindowGroups.Count == i)
				{
					bIsWrapBad = true;
				}

				if (oMWG.WrappingDLL != null)
				{
					foreach (QuestionGroup oQG in oMWG.WrappingDLL.QuestionGroups)
					{
						QuestionGroup oOldQG = null;
						// The old question group is only looked up when a partner exists at this
						// index and it has a wrapping object. Otherwise every question is compared
						// against null.
						if (!bIsWrapBad && wgOld.mullWindowGroups[i].WrappingDLL != null)
						{
							oOldQG = wgOld.mullWindowGroups[i].WrappingDLL.QuestionGroups[oQG.BackendName];
						}
						foreach (Question oQs in oQG.Questions)
						{
							if (oQs.Visible)
							{
								Question oOldQs = null;
								if (oOldQG != null)
								{
									oOldQs = oOldQG.Questions[oQs.BackendName];
								}

								// If Unanswered
								if (oQs.IsNotAnswered())
								{
									// Unanswered wrap questions and answered ones that differ from
									// the old answers both go to ApplyPreferenceToWrapQuestion.
									// The last argument tells it which case applies.
									ApplyPreferenceToWrapQuestion(oMWG.WrappingDLL, oQs, alPreferences, sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, false);
								}
								//Preference Could NOT be applied.
								else if (SyncedQuestionAnswersDiffer(oQs, oOldQs))
								{
									ApplyPreferenceToWrapQuestion(oMWG.WrappingDLL, oQs, alPreferences, sNewSeries, oXmlTextWriter, bReturnDetail, ref sResult, ref eStopTypeForReturn, true);
								}
							}
						}
					}
				}
			}
		}
	}

}
