using System;
using System.Linq;
using WeltaRia.Data;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic;
using WeltaRia.DECGraphic.DecGraphicResources;
using System.Diagnostics;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;

namespace WeltaRia.WarmStart
{
	///<summary>
	/// Run the system through a PK, such that the given WSID is ran with standard grilles with a basic answer
	/// And this gets accepted as an LIM. There is no need to check is the given WSID is valid.
	/// If something badly goes wrong you will get a message saying why
	///</summary>
	internal class WarmStartPKWindowset
	{
		#region Data

		///<summary>
		/// Store the handle to the configuration for this object
		///</summary>
		private WarmStartPreloadPKWindowsetConfiguration m_oConfiguration;

		///<summary>
		/// Store the handle to the logger for this class
		///</summary>
		private IWarmStartLogger m_oLogger;

		///<summary>
		/// Handle to the data access
		///</summary>
		private IAppDataAccess m_BrandedDataAccess;

		///<summary>
		/// The ConfiguratorVersionInfo object
		///</summary>
		private ConfiguratorVersionInfo m_ConfiguratorVersionInfo;

		#endregion

		#region Constants

		///<summary>
		/// Store the category this class uses for logging
		///</summary>
		private const string m_cCategory = "PKWindowset";

		#endregion

		#region Constructor

		///<summary>
		/// Construct a new instance
		///</summary>
		/// <param name="configuration">Our configuration</param>
		/// <param name="logger">Our logger</param>
		/// <param name="brandedDataAccess">The data access for the given brand</param>
		/// <param name="configuratorVersionInfo">ConfiguratorVersionInfo object for the given brand</param>
		///<param name="appConfig">Our application configuration.</param>
		public WarmStartPKWindowset(WarmStartPreloadPKWindowsetConfiguration configuration, IWarmStartLogger logger, IAppDataAccess brandedDataAccess, ConfiguratorVersionInfo configuratorVersionInfo, clsApplicationConfiguration appConfig)
		{
			m_oConfiguration = configuration;
			m_oLogger = logger;
			m_BrandedDataAccess = brandedDataAccess;
			m_ConfiguratorVersionInfo = configuratorVersionInfo;
			m_AppConfig = appConfig;
		}

		private clsApplicationConfiguration m_AppConfig;

		#endregion

		///<summary>
		/// Perform the work for this instance
		///</summary>
		/// <returns>A code to indicate if all is well or not</returns>
		public WarmStartResults Run()
		{
			// The outer timer covers the whole run, including failures. Its elapsed time is logged
			// when it is disposed.
			using (var timer = new WarmStartTimer(m_oLogger, System.Diagnostics.TraceLevel.Verbose, (time) => { m_oLogger.Debug($"Took {time} MS to process {m_oConfiguration.HumanInformation}", m_cCategory); }))
			{
				m_oLogger.Debug($"Processing {m_oConfiguration.HumanInformation}", m_cCategory);
				try
				{
					// One app object is shared by the load step and the accept step.
					var oConfigurationObject = new ConfiguratorAppObject(m_BrandedDataAccess.AppPath, m_BrandedDataAccess.ParadigmPlusAppConfig, m_BrandedDataAccess.UserObject);
					// Only LoadWindowGroup or AcceptWindowGroup starts the work.
					// SetPickListDimension or TrackQuestionChange set alone falls through to the
					// Warning below.
					if (m_oConfiguration.Action.HasFlag(WarmStartPreloadPKWindowsetConfiguration.Actions.LoadWindowGroup) || m_oConfiguration.Action.HasFlag(WarmStartPreloadPKWindowsetConfiguration.Actions.AcceptWindowGroup))
					{
						AWindowGroup newWindowGroup = null;
						using (var timerLoad = new WarmStartTimer(m_oLogger, System.Diagnostics.TraceLevel.Verbose, (time) => { m_oLogger.Debug($"Took {time} MS to load windowgroup for {m_oConfiguration.HumanInformation}", m_cCategory); }))
						{
							// Null means no window set was found for this WSID. False and null ask
							// for no screens and let the type be detected automatically.
							newWindowGroup = NewWindowGroupFromWSID(oConfigurationObject, m_oConfiguration.WSID, m_BrandedDataAccess, false, null);
						}

						if (newWindowGroup != null)
						{
							// Dimensions change first, then one question, then acceptance, so the
							// converted line carries both changes.
							if (m_oConfiguration.Action.HasFlag(WarmStartPreloadPKWindowsetConfiguration.Actions.SetPickListDimension))
							{
								SetCallSizeDimension(newWindowGroup);
							}
							if (m_oConfiguration.Action.HasFlag(WarmStartPreloadPKWindowsetConfiguration.Actions.TrackQuestionChange))
							{
								TrackQuestionChange(newWindowGroup);
							}
							if (m_oConfiguration.Action.HasFlag(WarmStartPreloadPKWindowsetConfiguration.Actions.AcceptWindowGroup))
							{
								AcceptWindowGroup(newWindowGroup, oConfigurationObject);
							}
							// The group is disposed before Success is returned.
							newWindowGroup.Dispose();
							return WarmStartResults.Success;
						}
						else
						{
							m_oLogger.Warning($"Failed to process {m_oConfiguration.HumanInformation}. Unable to create the WSID. Does this WSID exist?", m_cCategory);
							return WarmStartResults.Warning;
						}
					}
					else
					{
						// No load or accept flag gives Warning without logging a message.
						return WarmStartResults.Warning;
					}
				}
				catch (System.Threading.ThreadAbortException)
				{
					throw;
				}
				catch (Exception ex)
				{
					m_oLogger.Error($"Failed to process {m_oConfiguration.HumanInformation}. Exception is {ex.ToString()}", m_cCategory);
					return WarmStartResults.Error;
				}
			}
		}

		///<summary>
		/// Check all diminsions on the last window (one that had a grille added) for a pick/blank and apply it. 
		/// Currently, this will only support a single pick/Blank window for several reasons (not all dims are important, the width and height are the dims we should worry about etc)
		///</summary>
		/// <param name="windowGroup">The windowgroup to set the dimenion value on</param>
		private void SetCallSizeDimension(AWindowGroup windowGroup)
		{
			using (var timerSetCallSize = new WarmStartTimer(m_oLogger, System.Diagnostics.TraceLevel.Verbose, (time) => { m_oLogger.Debug($"Took {time} MS to set the dimensions for {m_oConfiguration.HumanInformation}", m_cCategory); }))
			{
				// An empty group is left untouched.
				if (windowGroup.WindowCount() > 0)
				{
					foreach (AWindowset pWS in windowGroup.WindowSets)
					{
						foreach (Dimension pDimension in pWS.Dimensions)
						{
							var pChoiceAnswer = PickAnswerForDimension(pDimension);
							if (pChoiceAnswer != null)
							{
								m_oLogger.Debug($"Applying {pDimension.BackendName} answer {pChoiceAnswer.BackendName} for {m_oConfiguration.HumanInformation}", m_cCategory);
								// FillWindowsWrap runs after every change so the next dimension
								// sees the updated window set.
								pWS.TrackDimensionChange(pDimension, pChoiceAnswer, AnsweredBy.User);
								pWS.FillWindowsWrap();
							}
						}
						foreach (AWindow pWindow in pWS.Windows)
						{
							foreach (Dimension pDimension in pWindow.Dimensions)
							{
								var pChoiceAnswer = PickAnswerForDimension(pDimension);
								if (pChoiceAnswer != null)
								{
									m_oLogger.Debug($"Applying {pDimension.BackendName} answer {pChoiceAnswer.BackendName} for {m_oConfiguration.HumanInformation}", m_cCategory);
									pWindow.TrackDimensionChange(pDimension, pChoiceAnswer, AnsweredBy.User);
									// A change on one window refills the whole window set through
									// pWS.
									pWS.FillWindowsWrap();
								}
							}
						}
					}
				}
			}
		}

		///<summary>
		/// Pick the first visible, non blank answer other than the current one
		/// for a visible, unlocked, unanswered multi choice dimension
		///</summary>
		/// <param name="d">The dimension to pick an answer for</param>
		/// <returns>The answer to apply. Can be null</returns>
		private Answer PickAnswerForDimension(Dimension d)
		{
			// Only visible, unlocked, multi-choice dimensions that are still unanswered are
			// changed. Answered ones keep their value.
			if (d.IsMultiChoice() && d.Visible && !d.Locked && d.IsNotAnswered(true))
			{
				foreach (Answer pAnswer in d.Answers)
				{
					// The first qualifying answer in list order wins. If only the current answer
					// and blank answers exist, the result is null.
					if (pAnswer.Visible && pAnswer != d.CurrentAnswer && !pAnswer.IsBlankAnswer())
					{
						return pAnswer;
					}
				}
			}
			return null;
		}

		///<summary>
		/// TrackQuestionChange against a question whose answers share data. If we change it up correctly then 
		/// consolidate sql stored proc is invoked that does drops and selects against DB
		///</summary>
		/// <param name="windowGroup">The windowgroup to set the dimenion value on</param>
		private void TrackQuestionChange(AWindowGroup windowGroup)
		{
			using (var timerTrackQuestionChange = new WarmStartTimer(m_oLogger, System.Diagnostics.TraceLevel.Verbose, (time) => { m_oLogger.Debug($"Took {time} MS to run a track question change for {m_oConfiguration.HumanInformation}", m_cCategory); }))
			{
				if (windowGroup.WindowCount() > 0)
				{
					foreach (AWindowset pWS in windowGroup.WindowSets)
					{
						foreach (AWindow pWindow in pWS.Windows)
						{
							foreach (QuestionGroup pQuestionGroup in pWindow.QuestionGroups)
							{
								foreach (Question pQuestion in pQuestionGroup.Questions)
								{
									// Unlike dimensions, questions are not required to be
									// unanswered here.
									if (pQuestion.Visible && pQuestion.IsMultiChoice() && !pQuestion.Locked)
									{
										foreach (Answer pAnswer in pQuestion.Answers)
										{
											if (pAnswer.Visible && pAnswer != pQuestion.CurrentAnswer && !pAnswer.IsBlankAnswer())
											{
												m_oLogger.Debug($"Applying {pQuestion.BackendName} answer {pAnswer.BackendName} for {m_oConfiguration.HumanInformation}", m_cCategory);
												pWindow.TrackQuestionChange(pQuestion, pAnswer, AnsweredBy.User);
												pWS.FillWindowsWrap();
												// The method stops after the first change, so at
												// most one question is changed per group.
												return;
											}
										}
									}
								}
							}
						}
					}
				}
			}
		}

		///<summary>
		/// Convert the WG into an LIM, so we hit several branches of code that regular PK does not reach
		///</summary>
		/// <param name="windowGroup">The windowgroup to conver into the LIM</param>
		/// <param name="configuration">Our configuration</param>
		private void AcceptWindowGroup(AWindowGroup windowGroup, ConfiguratorAppObject configuration)
		{
			using (var timerConvertor = new WarmStartTimer(m_oLogger, System.Diagnostics.TraceLevel.Verbose, (time) => { m_oLogger.Debug($"Took {time} MS to convert windowgroup into LIM for {m_oConfiguration.HumanInformation}", m_cCategory); }))
			{
				// The converted line item is built with quantity 1, status Incomplete and no
				// sizer. It is not stored anywhere after this method.
				var pConvertor = new Convertor(true, configuration, true);
				var pLIM = new clsLineItemMaster();
				pConvertor.ConvertWGToLIMForNewLine(pLIM, windowGroup,
													ConfigurationStatus.Incomplete,
													m_AppConfig,
													//SendToSizer,
													false,
													//ReplacePartNumberAndCost,
													false,
													//AddQty,
													false,
													m_ConfiguratorVersionInfo,
													//AfterConvertingToLIM,
													null,
													//Additionaldesc,
													WeltaRia.DECGraphic.DecGraphicResources.Strings.SpecialDescription,
													//iQty,
													1,
													//eInitialConfigurationMethod,
													InitialConfigurationMethods.WindowRules,
													//IsAddingAGrille
													true);
			}
		}

		///<summary>
		/// Generate a windowgroup from a windowset id (WSID)
		///</summary>
		/// <param name="appObj">The appobject to base the generation off of</param>
		/// <param name="WSID">The Windowset to generate from</param>
		/// <param name="brandDataAccess">The data access to the brands db</param>
		/// <param name="screensRequired">WIll be set to non-default if there are no vaues available for this WSID</param>
		/// <param name="parentConfiguratorType">Whether this is a door or window or null for auto identification</param>
		/// <returns>The windowgroup generated</returns>
		internal static AWindowGroup NewWindowGroupFromWSID(ConfiguratorAppObject appObj, int WSID, IAppDataAccess brandDataAccess, bool screensRequired, ConfiguratorTypes? parentConfiguratorType)
		{
			var m_AppLogic = new AddFormBusinessLogic(new MultiBrandDataAccess(brandDataAccess), appObj, false);
			var oWindowGroup = Convertor.GetNewWindowGroup(null, brandDataAccess, false, ConfiguratorTypes.WindowAndDoor, true);
			var args = new WindowSetImages()
			{
				BrandID = brandDataAccess.CurrentBrandID,
				CanDisplayNumberWide = false,
				WindowSetID = WSID
			};
			// A null result means no window set matched this WSID. The new group is disposed and
			// null is returned.
			var selectedWindowSetObject = m_AppLogic.RetrieveChosenWindowsetObject(args, oWindowGroup, false, false);

			if (selectedWindowSetObject == null)
			{
				//we may leave some cruft behind, but not a huge portion since the parent
				//window does not hold a reference to this, and we never took a ref to it
				//thus cancel it out and return a null
				oWindowGroup.Dispose();
				return null;
			}

			//run defaulting rules to get rid of some cruft
			bool addingFirstWindow;
			// Unit type CU with an empty Guid and null extras adds the window set with its
			// defaulting rules.
			m_AppLogic.RunLogicForWindowSetAdd(out addingFirstWindow, ref oWindowGroup, selectedWindowSetObject, EUnitType.Custom, null, Guid.Empty, null);

			//verify there are mulls in the screen, and rework all prior knowledge
			m_AppLogic.PerformMullValidation(oWindowGroup, selectedWindowSetObject);
			//only recalc the grilles required for the final mull
			foreach (AWindow pWindow in selectedWindowSetObject.Windows)
			{
				pWindow.DrawMe();
				pWindow.GrilleEngine.SetupSteps();
				pWindow.GrilleEngine.ApplyGrilles();
			}

			//ensure screen drawn
			oWindowGroup.LoadGrillesTruncations(true);
			oWindowGroup.GrilleEngine.SetupSteps();
			oWindowGroup.CalcMullWindowGroups(true);
			// CalcMullWindowGroups runs again afterwards because the start Ys may have changed.
			if (!oWindowGroup.DrawMeUpdatesStartYs)
			{
				oWindowGroup.CalculateStartYs();
			}
			oWindowGroup.CalcMullWindowGroups(true);
			oWindowGroup.DrawMe();
			oWindowGroup.GrilleEngine.ApplyGrilles();
			// Truncations are loaded with true before grilles are applied and with false after,
			// then the group is drawn again with the final state.
			oWindowGroup.LoadGrillesTruncations(false);
			oWindowGroup.DrawMe();
			return oWindowGroup;
		}
	}
}
