using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia;
using Window = System.Windows.Window; 

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// This class contains methods and properties for the new Global-Changes workflow.
    /// </summary>
    public class GCNewWorkFlow
    {
        /// <summary>
        /// These are set only by Initialize. The workflow dereferences the app object and the
        /// quote, so Initialize must run before any other member.
        /// </summary>
        private Quotation.clsQuotation m_oQuote = null;
        private ApplicationObject.clsApplicationObject m_oAppObject = null;
        private ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Gets or sets the global changes context.
        /// </summary>
        public GlobalChangesContext GlobalChangesContext { get; set; }

        /// <summary>
        /// Gets or sets the CreateConfiguratorFromTestHarness.
        /// </summary>
        public GlobalChangeStatusWPF.CreateConfiguratorDelegate CreateConfiguratorFromTestHarness { private get; set; }

        /// <summary>
        /// Initializes the global changes.
        /// </summary>
        /// <param name="quote">The quote.</param>
        /// <param name="programmingPoints">The programming points.</param>
        /// <param name="appobject">The appobject.</param>
        public void Initialize(Quotation.clsQuotation quote, ProgrammingPoints.AProgrammingPoints programmingPoints, ApplicationObject.clsApplicationObject appobject)
        {
            this.m_oQuote = quote;
            this.m_oAppObject = appobject;
            this.m_oProgrammingPoints = programmingPoints;
            // Resets the context on every call, so a context set before Initialize is lost. It is
            // handed to the status window on the non-assessment path.
            this.GlobalChangesContext = GlobalChangesContext.CenterPoint;
        }

        /// <summary>
        /// Is there anything the user should do after making a change but before actually running the change? This method
        /// determines all the lines that might be affected by the change.  If there are any, we know we need to run the
        /// global changes process even if the SEPDAI research says that there shouldn't be any affected lines.  We see at
        /// least one example of such a case: even with no component pricing grouped together, you still want global changes
        /// to run when you adjust the sub matrix on a mat glide.
        /// </summary>
        /// <param name="editedLIM">The line whos change impact needs to be determined.</param>
        public bool HasCandidatesForGlobalChangeOnEdit(Quotation.clsLineItemMaster editedLIM)
        {
            return HelperClasses.GlobalChangesHelper.HasCandidatesForGlobalChangeOnEdit(this.m_oAppObject, this.m_oQuote, this.m_oProgrammingPoints, editedLIM);
        }


        /// <summary>
        /// Get the lines that are to be part of the global change
        /// </summary>
        public List<Quotation.clsLineItem> GetCandidateLinesForGlobalChanges(Quotation.clsLineItemMaster lineItemMaster, Guid configuratorID, ZALDETIA.CommonLibrary.ConfiguratorTypes configuratorType, bool forAssessment)
        {
            return HelperClasses.GlobalChangesHelper.GetCandidateLinesForGlobalChanges(this.m_oAppObject, this.m_oQuote, this.m_oProgrammingPoints, lineItemMaster, configuratorID, configuratorType, forAssessment);
        }


        /// <summary>
        /// A line can be changed globally if it meets all the following criteria:
        /// a. It is the same brand as the changed line
        /// b. It's active
        /// c. It was created in this configuration or sepdai-ing on the given line won't get us a new instance of the 
        ///   configurator (in which case actually editing such a line manually is the only way to apply the change at hand)
        /// d. It has at least one line item or ESP related setting that can be changed.
        /// </summary>
        public bool IsGloballyChangeableLIM(Quotation.clsLineItemMaster lineItemMaster, Guid configuratorID, ZALDETIA.CommonLibrary.ConfiguratorTypes configuratorType, bool forAssessment)
        {
            return HelperClasses.GlobalChangesHelper.IsGloballyChangeableLIM(this.m_oAppObject, this.m_oQuote, this.m_oProgrammingPoints, lineItemMaster, configuratorID, configuratorType, forAssessment);
        }

        /// <summary>
        /// Applies the provided global changes to lines within the quote.
        /// </summary>
        public Dictionary<Guid, ParadigmPlus.GlobalChangesResultInfoList> GlobalChangesAfterEditWorkflowForAssessment(Quotation.clsLineItemMaster lineItemMaster, ZALDETIA.CommonLibrary.UserConfigurationChangeList userChanges,
            List<Quotation.clsLineItemMaster> RestrictToLines, ZALDETIA.CallOldParadigm.CallConfigurator CCObjectForApplyingGC, out List<Quotation.clsLineItemMaster> ChangedLIMs, BeforeApplyGlobalChangeForLine BeforeApplyGlobalChangeForLine, object State, float customerDiscount)
        {
            // Assessment path: no owner window, and both keep-price flags are true. When
            // RestrictToLines is null the selection dialog is still shown, without an owner.
            return GlobalChangesAfterEditWorkflow(lineItemMaster, userChanges, null, RestrictToLines, true, CCObjectForApplyingGC, out ChangedLIMs, BeforeApplyGlobalChangeForLine, State, customerDiscount, true, true);
        }

        /// <summary>
        /// Applies the provided global changes to lines within the quote.
        /// This version doesn't support GC's initiated from within the configurator (or with a restricted list of lines), since it doesn't have access
        /// to the configurator callout object
        /// </summary>
        public void GlobalChangesAfterEditWorkflowForNonAssessment(Quotation.clsLineItemMaster lineItemMaster,
                                                                   ZALDETIA.CommonLibrary.UserConfigurationChangeList userChanges,
                                                                   object parentWindow,
                                                                   out List<Quotation.clsLineItemMaster> ChangedLIMs,
                                                                   float customerDiscount, bool KeepDealerPrice, bool KeepCustomerPrice)
        {
            // The selection dialog is always shown here because no line restriction is passed. The
            // returned dictionary would be empty on this path and is discarded.
            GlobalChangesAfterEditWorkflow(lineItemMaster, userChanges, parentWindow, null, false, null,
                out ChangedLIMs, null, null, customerDiscount, KeepDealerPrice, KeepCustomerPrice);
        }


        // Private
        /// <summary>
        /// Applies the provided global changes to lines within the quote.
        /// </summary>
        private Dictionary<Guid, ParadigmPlus.GlobalChangesResultInfoList> GlobalChangesAfterEditWorkflow(Quotation.clsLineItemMaster lineItemMaster, ZALDETIA.CommonLibrary.UserConfigurationChangeList userChanges,
            object parentWindow, List<Quotation.clsLineItemMaster> RestrictToLines, bool ForAssessment, ZALDETIA.CallOldParadigm.CallConfigurator CCObjectForApplyingGC, 
            out List<Quotation.clsLineItemMaster> ChangedLIMs, BeforeApplyGlobalChangeForLine BeforeApplyGlobalChangeForLine, object State, float customerDiscount, bool KeepDealerPrices, bool KeepCustomerPrice)
        {
            // Assigned first so that every early return hands the caller an empty list.
            ChangedLIMs = new List<Quotation.clsLineItemMaster>();
            // No changes means no dialog and a null result.
            if (userChanges == null)
            {
                return null;
            }

            // Make sure they are sorted - for conflict resolution resons, since precedence is given to the FIRST one
            userChanges.Sort(ZALDETIA.CommonLibrary.UserConfigurationChange.SortByAllOrders);

            ConfiguratorStructList allConfigurators = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false);
            ConfiguratorStruct configStruct = null;
            // Every later use of configStruct assumes that one of these branches found a
            // configurator. Outside assessment, or when the edited line has its own configurator,
            // that configurator is used.
            if (!ForAssessment || lineItemMaster.ConfiguratorID != Guid.Empty)
            {
                configStruct = allConfigurators.GetConfiguratorByID(lineItemMaster.ConfiguratorID);
            }
            else // We're doing a global change from the assessment message window, so find the Assessment Configurator
            {
                foreach (ConfiguratorStruct cfg in allConfigurators)
                {
                    // The type is stored as an int, so the enum is converted before comparing. The
                    // first Assessment configurator found wins.
                    if (cfg.ConfiguratorType == Convert.ToInt32(ZALDETIA.CommonLibrary.ConfiguratorTypes.Assessment))
                    {
                        configStruct = cfg;
                        break;
                    }
                }
            }

            // Create a Candidate-LineItems structure per UserChange, to allow the UI to draw conflicts and won't-bes well
            List<GCLineItemCollection> displayInfo = new List<GCLineItemCollection>();
            // displayInfo[i], SelectionsPerChange[i] and userChanges[i] share the index i. That is
            // why the sort above must happen before these lists are built.
            foreach (ZALDETIA.CommonLibrary.UserConfigurationChange userChange in userChanges)
            {
                displayInfo.Add(new GCLineItemCollection());
            }

            // Find all LIM with candidate lines
            List<UserSelectionsPerLIM> selectionsPerLIM = new List<UserSelectionsPerLIM>();
            foreach (Quotation.clsLineItemMaster candidateLIM in this.m_oQuote)
            {
                bool brandDoesntMatch;
                if (ForAssessment)
                {
                    // A candidate matches only when it has a touch with an assessment unit
                    // configuration of the edited line's assessment brand. The edited line's
                    // TouchQuote is read without a check.
                    brandDoesntMatch = ((candidateLIM.TouchQuote == null) || !(candidateLIM.TouchQuote.HasAssessmentUnitConfiguration()) || (candidateLIM.TouchQuote.AssessmentBrandID != lineItemMaster.TouchQuote.AssessmentBrandID));
                }
                else
                {
                    // Touches with an assessment unit configuration of the same assessment brand but no native unit configuration are included
                    if ((candidateLIM.TouchQuote != null) && (candidateLIM.TouchQuote.HasAssessmentUnitConfiguration()) && ((candidateLIM.UnitConfigurationNative == null || candidateLIM.UnitConfigurationNative.Length == 0)) && (candidateLIM.TouchQuote.AssessmentBrandID == lineItemMaster.TouchQuote.AssessmentBrandID))
                    {
                        brandDoesntMatch = false;
                    }
                    else
                    {
                        brandDoesntMatch = (candidateLIM.BrandID != lineItemMaster.BrandID); // If BrandID equal it gets done
                    }
                }

                // The edited line itself is never a candidate.
                if (!brandDoesntMatch && candidateLIM.LineItemMasterID != lineItemMaster.LineItemMasterID)
                {
                    // A restricted list limits candidates to those lines. It also skips the
                    // selection dialog below, which is why every visible row then counts as
                    // selected.
                    if (RestrictToLines != null)
                    {
                        bool forceUse = false;
                        foreach (Quotation.clsLineItemMaster li in RestrictToLines)
                        {
                            if (li.LineItemMasterID == candidateLIM.LineItemMasterID)
                            {
                                forceUse = true;
                                break;
                            }
                        }
                        if (!forceUse)
                        {
                            continue;
                        }
                    }

                    List<Quotation.clsLineItem> candidateLines = GetCandidateLinesForGlobalChanges(candidateLIM, configStruct.ConfiguratorID, (ZALDETIA.CommonLibrary.ConfiguratorTypes)configStruct.ConfiguratorType, ForAssessment);
                    if (candidateLines != null && candidateLines.Count > 0)
                    {
                        UserSelectionsPerLIM lim = new UserSelectionsPerLIM(candidateLIM, candidateLines, userChanges.Count);
                        selectionsPerLIM.Add(lim);

                        // Display LineItem data
                        GCLineItemCollection limDisplayInfo = CreateDisplayInfoForCandidateLines(candidateLIM, candidateLines, (selectionsPerLIM.Count % 2) == 1);

                        for (Int32 i = 0; i < userChanges.Count; i++)
                        {
                            // Each change gets its own deep copy, so ticking a line under one
                            // change does not tick it under another. The same copy goes into
                            // lim.SelectionsPerChange[i] and into displayInfo[i], so whatever the
                            // dialog sets on displayInfo is what gets read back when the change
                            // lists are built.
                            GCLineItemCollection limDisplayCopy = limDisplayInfo.DeepClone();
                            lim.SelectionsPerChange[i] = limDisplayCopy;
                            displayInfo[i].AddRange(limDisplayCopy);
                        }
                    } // line found with candidate
                }
            }// next changedLine

            // ASK THE USER WHICH CHANGES HE WANTS
            if (RestrictToLines == null)
            {
                // The dialog edits the shared clones built above. Closing it without ExitValue
                // returns null, and nothing is applied.
                ApplyGlobalChanges parent = new ApplyGlobalChanges(m_oAppObject.AppConfig.ApplicationIconActual, userChanges, displayInfo, lineItemMaster.NumberForDisplay, this.m_oAppObject);
                // parentWindow must be a WinForms Form, a WPF Window or null; any other type fails
                // the cast.
                if (parentWindow is Form)
                {
                    UIHelper.SetWPFWindowWithWinFormsParentWindow(parent, (Form)parentWindow);
                }
                else
                {
                    parent.Owner = (Window)parentWindow;
                    parent.WindowStartupLocation = WindowStartupLocation.CenterOwner;
                }
                parent.ShowDialog();
                if (!parent.ExitValue)
                {
                    return null;
                }
            }

            // Create global change's limsToChange[]
            List<Quotation.LineItemsForMaster> limsToChangeList = new List<Quotation.LineItemsForMaster>();
            Dictionary<Int32, ZALDETIA.CommonLibrary.GlobalChangeList> limsChangesDict = new Dictionary<Int32, ZALDETIA.CommonLibrary.GlobalChangeList>();
            foreach (UserSelectionsPerLIM limSelections in selectionsPerLIM)
            {
                ZALDETIA.CommonLibrary.GlobalChangeList limGlobalChanges = new ZALDETIA.CommonLibrary.GlobalChangeList();
                for (Int32 i = 0; i < userChanges.Count; i++)
                {
                    bool changeUsed;
                    if (RestrictToLines == null)
                        changeUsed = limSelections.SelectionsPerChange[i].Any(gcli => gcli.IsChecked && gcli.IsVisible == Visibility.Visible);
                    else
                        //When dealing with restricted lines (when change was initited from within the config widget),
                        //there's no way user didn't pick all the lines.
                        changeUsed = limSelections.SelectionsPerChange[i].Any(gcli => gcli.IsVisible == Visibility.Visible);

                    if (changeUsed)
                    {
                        limGlobalChanges.Add(CreateGlobalChangeForUserChange(userChanges[i]));
                    }
                }

                if (limGlobalChanges.Count != 0)
                {
                    limsToChangeList.Add(limSelections.LIM);
                    // The key is this LIM's index in limsToChangeList, which becomes
                    // LineItemMastersToChange, so Changes[k] pairs with
                    // LineItemMastersToChange[k]. A LIM with nothing selected takes no index: if
                    // the first of three LIMs selects nothing, the second one gets key 0.
                    limsChangesDict.Add(limsToChangeList.Count - 1, limGlobalChanges);
                }
            } // Change… foreach

            // Also reached when no other line had candidate lines or nothing was ticked.
            if (limsToChangeList.Count == 0)
            {
                return null; // User canceled, or canceled at questions step
            }

            // SeparateChangesPerLIM is set because each LIM carries its own change list in
            // Changes.
            GlobalChangeOptions options = new GlobalChangeOptions
            {
                SeparateChangesPerLIM = true,
                Changes = limsChangesDict,
                ConfiguratorType = (ConfiguratorTypes)configStruct.ConfiguratorType,
                LineItemMastersToChange = limsToChangeList.ToArray()
            };

            Dictionary<Guid, ParadigmPlus.GlobalChangesResultInfoList> bigGCResults = new Dictionary<Guid, ParadigmPlus.GlobalChangesResultInfoList>();
            if (ForAssessment)
            {
                // These are declared outside the loop; each line's call sets them (out).
                bool bProductChange = false, bOutputFlag = false, bKeepDealerPricing = false, bKeepCustomerPricing = false;
                string sOutputNotes = null;
                List<string> outputMessages = null;

                int iCount = options.LineItemMastersToChange.Length;
                for (int i = 0; i < iCount; i++)
                {
                    //Let it move on to the next percentage to show the changes have been applied
                    Quotation.LineItemsForMaster LFM = options.LineItemMastersToChange[i];
                    // LineItemsForMaster holds only IDs, so the live line is looked up in the
                    // quote by its ID.
                    Quotation.clsLineItemMaster LIM = this.m_oQuote.LineItemMasters.GetLineItemMaster(LFM.LineItemMasterID);
                    // Index is 1-based: with three lines the callback gets 1/3, 2/3 and 3/3. It is
                    // invoked without a null check, so callers of the assessment path must supply
                    // one whenever a line is to change.
                    BeforeApplyGlobalChangeForLine(i + 1, iCount, LIM.NumberForDisplay, State); //Initiates a UI update of status...
                    
                    // i is the same index used as the key in options.Changes, so this call lines
                    // up with the change list built for this LIM.
                    GlobalChangesStatic.ApplyGlobalChangesToSpecificLine(m_oAppObject, m_oQuote, this.m_oProgrammingPoints, false, out bool bIsConfigured, out bool bSuccess, out bool bQuoteRepriced,
                                                                                                                                         false, options, out string sDealerPriceSummaryNotes, out string sTempAllErrs,
                                                                                                                                         -1, -2, out GlobalChangesResultInfoList oGCInfoDetails,
                                                                                                                                         true, true, i, ref LIM, // LIM gets passed by ref, but we don't need it here... For CC, perhaps we should always use the clone.
                                                                                                                                         out bool bLineChanged, true,
                                                                                                                                         -1, ForAssessment, new GlobalChangesStatic.PerformGlobalChangesConfiguratorCall(DoPerformGlobalChangesConfiguratorCall), // Don't remove NULL, needed to access correct override
                                                                                                                                         null, null, CCObjectForApplyingGC);
                    
                    HelperClasses.GlobalChangesHelper.DetermineGlobalChangesToSpecificLineOutput(ref oGCInfoDetails, m_oAppObject, sDealerPriceSummaryNotes, false, bSuccess, bQuoteRepriced,
                                                                                                 false, bLineChanged, true, LIM, m_oProgrammingPoints, sTempAllErrs, out bProductChange, out bOutputFlag,
                                                                                                 out sOutputNotes, out outputMessages, out bKeepDealerPricing, out bKeepCustomerPricing,
                                                                                                 (System.ComponentModel.BackgroundWorker)null, (System.ComponentModel.DoWorkEventArgs)null);
                    RemoveNonDisplayResults(oGCInfoDetails); // When applying GC for specific individual lines, some change codes are still reported on lines they don't apply to
                    HelperClasses.GlobalChangesHelper.AfterApplyGlobalChangesToSpecificLine(m_oQuote, LIM, bProductChange, m_oAppObject, false, bLineChanged, this.m_oProgrammingPoints,
                                                                                            null);
                    if (bLineChanged)
                    {
                        ChangedLIMs.Add(LIM);
                    }

                    bigGCResults.Add(LIM.LineItemMasterID, oGCInfoDetails);
                }
            }
            else
            {
                // This path hands the apply step and its progress to the status window.
                // bigGCResults is never filled here, so the caller gets an empty dictionary, not
                // null.
                GlobalChangeStatusWPF window = new GlobalChangeStatusWPF(options, this.m_oQuote, this.m_oAppObject, KeepDealerPrices, KeepCustomerPrice,
                                                                         configStruct, System.Threading.Thread.CurrentThread.CurrentUICulture, this.GlobalChangesContext, false,
                                                                         m_oAppObject.AppConfig.ApplicationIconActual, this.m_oProgrammingPoints, ForAssessment);
                window.CreateConfiguratorFromTestHarness = CreateConfiguratorFromTestHarness;
                window.GlobalChangesInitiatedFromConfigurator = true;

                if (parentWindow is Form)
                {
                    UIHelper.SetWPFWindowWithWinFormsParentWindow(window, (Form)parentWindow);
                }
                else
                {
                    window.Owner = (Window)parentWindow;
                    window.WindowStartupLocation = WindowStartupLocation.CenterOwner;
                }

                window.ShowDialog();
                bool windowCanceled = !window.WasAccepted;
                bool bSuccess = window.Success;
                bool bQuoteRepriced = window.HasEditedLine;
                List<System.Guid> affectedIds = window.AffectedLineItemMasters;
                window = null;

                // Follow-up runs whenever something succeeded or a line was edited, even if the
                // window was canceled. Only the AfterGlobalChanges programming point is skipped on
                // cancel.
                if (bSuccess || bQuoteRepriced)
                {
                    foreach (Guid g in affectedIds)
                    {
                        ChangedLIMs.Add(m_oQuote.GetLineItemMaster(g));
                    }
                    HelperClasses.GlobalChangesHelper.AfterRunGlobalChanges(m_oQuote, affectedIds, false, false, customerDiscount, m_oAppObject, m_oProgrammingPoints);

                    if (!windowCanceled && !m_oProgrammingPoints.AfterGlobalChanges(m_oQuote, m_oAppObject))
                    {
                        bSuccess = false;
                    }
                }
            }

            return bigGCResults;
        }
                 
        private void DoPerformGlobalChangesConfiguratorCall(
            ParadigmPlus.GlobalChangesParameters oParams, Quotation.clsQuotation Quote, bool KeepCustomDealerPricing, bool KeepCustomCustomerPricing, ref bool bTempSuccess, bool IsProductChange, Quotation.clsLineItemMaster lim1,
            ZALDETIA.CallOldParadigm.CallConfigurator CallConfiguratorObjectForApplyingGC)
        {
            // Fits the PerformGlobalChangesConfiguratorCall delegate. The callout's result becomes
            // the line's success flag.
            bTempSuccess = CallConfiguratorObjectForApplyingGC.ApplyGlobalChanges(oParams, KeepCustomDealerPricing, KeepCustomCustomerPricing);
        }

        /// <summary>
        /// Index runs from 1 to MaxCount; LineNumber is the line's display number.
        /// </summary>
        public delegate void BeforeApplyGlobalChangeForLine(int Index, int MaxCount, int LineNumber, object State);

        /// <summary>
        /// See XFC-2759.  Any lines with results that would not be displayed to the end-user actually get persisted for GlobalChanges.  It has
        /// been deemed okay to nuke the results of those lines at this step because they will never be needed.  (When they were persisted, we
        /// got deadlocks inside CCGC - the tons of .Inserts inside the foreach when something happens.)
        /// </summary>
        public static void RemoveNonDisplayResults(GlobalChangesResultInfoList results)
        {
            // Matches are collected first and removed afterwards, so the list is not changed while
            // the first loop enumerates it.
            List<GlobalChangesResultInfo> removeUs = new List<GlobalChangesResultInfo>();
            foreach (GlobalChangesResultInfo result in results)
            {
                if (result.ResultCode == GlobalChangeResult.NoResultAffects) // No-result Results are used to display the "can't be" status of a line.
                {
                    removeUs.Add(result);
                }
            }
            foreach (GlobalChangesResultInfo result in removeUs)
            {
                results.Remove(result);
            }
        }

    #region Create Global Change User Selection Structures

        private GCLineItemCollection CreateDisplayInfoForCandidateLines(Quotation.clsLineItemMaster candidateLIM, List<Quotation.clsLineItem> candidateLines, bool switchBackgroundColor)
        {
            GCLineItemCollection gcliSelections = new GCLineItemCollection();
            bool hasMultipleLines = false;

            // Add a 'header' entry with the LIM number and description
            if (candidateLines.Count > 1)
            {
                GCLineItem gcli = new GCLineItem();
                gcli.LineItemNumber = candidateLIM.NumberForDisplay.ToString();
                if (string.IsNullOrEmpty(candidateLIM.Description))
                {
                    gcli.DisplayDescription = "-------------------------------";                    
                }
                else
                {
                    gcli.DisplayDescription = candidateLIM.Description;
                }
                
                gcli.IsLIMWithMultipleLines = true;
                gcli.LineItemMasterID = candidateLIM.LineItemMasterID;
                gcli.SwitchBackgroundColor = switchBackgroundColor;
                gcli.BrandID = candidateLIM.BrandID;

                hasMultipleLines = true;
                gcliSelections.Add(gcli);
            }

            // Add an entry for each line
            foreach (Quotation.clsLineItem item in candidateLines)
            {
                GCLineItem gcli = new GCLineItem();

                if (this.m_oAppObject.AppConfig.ShowFirstLIOnlyOnLIControl)
                {
                    gcli.LineItemNumber = candidateLIM.NumberForDisplay.ToString();
                }
                else
                {
                    gcli.LineItemNumber = candidateLIM.NumberForDisplay.ToString() + "-" + item.Number.ToString();
                }

                // Line breaks and tabs are removed so the description stays on one row.
                gcli.DisplayDescription = item.Description.Replace("\n", "").Replace("\r", "").Replace("\t","");
                gcli.CommentRoom = item.Room;
                gcli.LineItemID = item.LineItemID;
                gcli.LineItemMasterID = candidateLIM.LineItemMasterID;
                gcli.SwitchBackgroundColor = switchBackgroundColor;
                gcli.IsLIMWithMultipleLines = hasMultipleLines;
                gcli.IsVisible = hasMultipleLines ? Visibility.Hidden : Visibility.Visible;
                gcli.BrandID = candidateLIM.BrandID;
                gcliSelections.Add(gcli);
            }

            return gcliSelections;
        }

        /// <summary>
        /// The question becomes the change name and the answer the replacement value. Brand, tag
        /// and product-selection flag are carried over unchanged.
        /// </summary>
        private ZALDETIA.CommonLibrary.GlobalChange CreateGlobalChangeForUserChange(ZALDETIA.CommonLibrary.UserConfigurationChange change)
        {
            return new ZALDETIA.CommonLibrary.GlobalChange
            {
                MatchUnanswered = true,
                Name = change.Question,
                ReplacementValue = change.Answer,
                GroupBackendName = string.Empty,
                BrandID = change.BrandID,
                Tag = change.Tag,
                IsProductSelection = change.IsProductSelection
            };
        }

        /// <summary>
        /// One per candidate LIM. LIM lists only the candidate lines' IDs, so applied changes are
        /// limited to those lines. SelectionsPerChange has one slot per user change, filled by
        /// index.
        /// </summary>
        private class UserSelectionsPerLIM
        {
            public Quotation.LineItemsForMaster LIM { get; set; }
            public GCLineItemCollection[] SelectionsPerChange { get; set; }

            public UserSelectionsPerLIM(Quotation.clsLineItemMaster lineItemMaster, List<Quotation.clsLineItem> lines, int changeCount)
            {
                this.LIM = new Quotation.LineItemsForMaster()
                {
                    LineItemMasterID = lineItemMaster.LineItemMasterID,
                    LineItemIDs = lines.Select(li => li.LineItemID).ToList()
                };
                // Slots stay null until the workflow loop fills each one.
                this.SelectionsPerChange = new GCLineItemCollection[changeCount];
            }
        }
    #endregion

    }
}
