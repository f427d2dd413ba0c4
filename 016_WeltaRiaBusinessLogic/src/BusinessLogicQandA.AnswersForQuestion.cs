/*
 * Builds the answer choices offered for a question and marks the one that matches the current
 * state; it also turns hard-coded images into streams. GetAnswersForQuestionUncached picks a
 * single source in a fixed order: the model question, then the dimension, grille apps, grille
 * patterns, and finally a fixed set of answers chosen by QuestionClass. It wraps each usable entry
 * in an AnswerTag and asks the window group's library object to fill in display-property
 * overrides. It then builds the tooltip from the overridden values. GetHardCodedImage maps an
 * image type to a resource image, an icon, or a keyed entry in a GraphicDEC image list built on
 * demand, and saves it into a new MemoryStream. The IsBlankAnswer helpers treat a grille app or
 * pattern whose display name is null, empty or whitespace as blank.
 */
using System;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Resources;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.BusinessLogic.Resources;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Handle methods relating to question/answering.
    /// </summary>
    public partial class BusinessLogicQandA
    {
        #region GetAnswersForQuestion methods.
        
        /// <summary>
        /// [Uncached]
        /// Get list for answer list for an attribute or question (within a group).
        /// </summary>
        /// <param name="QuestionInfo">
        /// Object containing information about the question or dimension.
        /// </param>
        /// <param name="SelectedAnswer">
        /// Returned answer that is selected / was last answered.
        /// </param>
        /// <param name="NumericDisplayParameters">
        /// Parameter describing the UOM in which to display numeric answers (answers that may require
        /// dimensional knowledge, such as dimensions or mull values).
        /// </param>
        /// <param name="WindowGroup">
        /// The window group the question belongs to.
        /// </param>
        /// <param name="IncludeInvisibleAnswers">
        /// Whether answers that are not visible are included as well.
        /// </param>
        /// <param name="AllDataAccess">
        /// Data access used to randomize the order of the brand filter answers.
        /// </param>
        /// <returns>
        /// AnswerTagList list of answers available for the question and which is the currently ansewred
        /// answer.
        /// </returns>
        /// <remarks>
        /// For answers, this only ever uses the back-end name to store the answered state, to make this
        /// independent from the language, which may change dynamically.  This way, if the language
        /// is switched, we can retrieve the answers for the hard-coded answers (yes/no) from the new
        /// resources, but the state in our window group will still be the same.
        /// </remarks>
        static AnswerTagList GetAnswersForQuestionUncached(QuestionInformation QuestionInfo,
            out AnswerTag SelectedAnswer, NumericDisplayParameters NumericDisplayParameters,
            AWindowGroup WindowGroup, bool IncludeInvisibleAnswers, MultiBrandDataAccess AllDataAccess)
        {
            // WindowGroup is used before any branch, so it must be non-null even for window-set
            // and mull questions that otherwise read their state from QuestionInfo. The config
            // read here supplies the sizing answer names, the brands, the tooltip settings and the
            // rule for placing the default answer.
            ParadigmPlusAppConfig config = WindowGroup.ParadigmPlusAppConfig;

            // SelectedAnswer is an out parameter, so it starts null and stays null when no tag
            // matches the current state. Callers must handle a null selection as well as an empty
            // list.
            SelectedAnswer = null;
            bool InsertAtStart;
            AnswerTag tempans;
            AnswerTag DefaultTag = null;
            // Collects the tags in display order. The brand-filter case may replace this list with
            // a reordered one before it is returned.
            AnswerTagList alPossibleAnswers = new AnswerTagList();
            string DefAnswer;
            QuestionTypes QuesType;
            AWindow window;
            #region MMR - Answers for the question

            // The answer source is chosen by precedence: a non-null Question wins, then Dimension,
            // then GrilleApps, then GrillePatterns. Only when all four are null does the
            // QuestionClass switch build hard-coded answers, and a class that switch does not
            // handle yields an empty list.
            if (QuestionInfo.Question != null)
            {
                // The default answer name and the question type are read once, so IsDefaultAnswer
                // below can test each answer against them.
                DefAnswer = QuestionInfo.Question.DefaultAnswer;
                QuesType = QuestionInfo.Question.QuestionType;

                foreach (Answer ans in QuestionInfo.Question.Answers)
                {
                    // Only this branch honours IncludeInvisibleAnswers. The dimension, grille and
                    // mull branches always skip entries whose Visible flag is false.
                    if (ans.Visible || IncludeInvisibleAnswers)
                    {
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;

                        // The raw display name is used here; unlike the dimension branch, no unit
                        // conversion is applied to model question answers.
                        tempans.AnswerText = ans.DisplayName;

                        tempans.Answer = ans;

                        // The question class decides which override lookup fills
                        // tempans.OverriddenProperties. Other classes keep the answer's own
                        // display properties, and the tooltip after the switch reads the
                        // RespectingOverrides values either way.
                        switch (QuestionInfo.QuestionClass)
                        {
                            case QuestionClass.WindowQuestion:
                            case QuestionClass.CommonQuestion:
                                // Apply any answer display property overrides defined in the VT/MB/GCWindow or TMAppSWindow.
                                if (QuestionInfo.TargetWindows != null && QuestionInfo.TargetWindows.Count > 0)
                                {
                                    // Check to see whether the question group for this question exists on the current window only.
                                    window = QuestionInfo.TargetWindows[0];
                                    // Overrides are looked up on the window that actually holds
                                    // the question group, matched by back-end name. If the first
                                    // target window holds it, that window is used. Otherwise only
                                    // its direct AWindow sub-units are searched, and the first one
                                    // that holds it is taken. If none does, the first target
                                    // window is still passed on.
                                    if (!window.QuestionGroups.OfType<QuestionGroup>().Any(qg =>
                                            qg.BackendName == QuestionInfo.QuestionGroup.BackendName))
                                    {
                                        // This question group does not exist on the current window.  It should exist somewhere
                                        // in one of the child subwindows of the current window.  

                                        // Iterate through every subwindow of the current window, looking for the
                                        // first subwindow containing a question group of the same name as the
                                        // question's question group.
                                        foreach (var subwindow in window.SubUnits.OfType<AWindow>())
                                        {
                                            // Does the subwindow contain the question group?
                                            if (subwindow.QuestionGroups.OfType<QuestionGroup>().Any(qg =>
                                                    qg.BackendName == QuestionInfo.QuestionGroup.BackendName))
                                            {
                                                // Hey, we found it.  Let's use this subwindow to look for properties to override.
                                                window = subwindow;
                                                // Stopping at the first match makes the search order
                                                // decide: if sub-units S1 and S2 both hold the
                                                // group, S1 is used for the override lookup.
                                                break;
                                            }
                                        }
                                    }

                                    // The library object writes any overrides into
                                    // tempans.OverriddenProperties, which is handed over inside
                                    // the parameter object. The tooltip computed after the switch
                                    // therefore already reflects them.
                                    WindowGroup.LibraryObject.OverrideAnswerDisplayPropertiesWindowAnswer(
                                        new OverrideAnswerDisplayPropertiesWindowAnswerParam
                                        {
                                            AnswerBackendName = tempans.Answer.BackendName,
                                            QuestionBackendName = QuestionInfo.Question.BackendName,
                                            QuestionGroupBackendName = QuestionInfo.QuestionGroup.BackendName,
                                            Window = window,
                                            WindowGroup = WindowGroup,
                                            OverriddenAnswerDisplayProperties = tempans.OverriddenProperties
                                        });
                                }
                                break;
                            // Wrapping questions need a valid index into mullWindowGroups. With
                            // two mull window groups, a WrappingIndex of 1 passes, while 2 or null
                            // skips the override call and leaves the answer's own properties.
                            case QuestionClass.WrappingQuestion:
                                // Apply any answer display property overrides defined in VT/MB/GCWindow/WindowSet or TMAppSWindow or TMAppSWindowSet.
                                if (WindowGroup.mullWindowGroups != null && WindowGroup.mullWindowGroups.Count > 0 &&
                                    QuestionInfo.WrappingIndex != null &&
                                    WindowGroup.mullWindowGroups.Count > QuestionInfo.WrappingIndex)
                                {
                                    // take the wrapping object from the mullWindowGroup at index WrappingIndex
                                    MIREVELWrapping wrapping =
                                        WindowGroup.mullWindowGroups[(int)QuestionInfo.WrappingIndex].WrappingDLL;

                                    // Apply any answer display property overrides defined in the VT/MB/GCWindow or TMAppSWindow.
                                    WindowGroup.LibraryObject.OverrideAnswerDisplayPropertiesWrappingAnswer(
                                        new OverrideAnswerDisplayPropertiesWrappingAnswerParam
                                        {
                                            AnswerBackendName = tempans.Answer.BackendName,
                                            QuestionBackendName = QuestionInfo.Question.BackendName,
                                            QuestionGroupBackendName = QuestionInfo.QuestionGroup.BackendName,
                                            WindowGroup = WindowGroup,
                                            OverriddenAnswerDisplayProperties = tempans.OverriddenProperties,
                                            Wrapping = wrapping
                                        });
                                }

                                break;
                            case QuestionClass.WindowGrilleTypeQuestion:
                            case QuestionClass.CommonGrilleTypeQuestion:
                                // Apply any answer display property overrides defined in the VT/MB/GCWindow or TMAppSWindow.
                                if (QuestionInfo.TargetWindows != null && QuestionInfo.TargetWindows.Count > 0)
                                {
                                    // -1 is the fallback GAI. It is used when neither the parent
                                    // window set's current common grille app nor any target
                                    // window's grille app supplies one.
                                    int? gai = -1;
                                    // The current common grille app of the first target window's
                                    // parent window set gives the first candidate GAI. It is used
                                    // when no target window carries its own grille app.
                                    if (QuestionInfo.TargetWindows[0].ParentWindowset != null && QuestionInfo.TargetWindows[0].ParentWindowset.CurrentCommonGrilleApp != null)
                                    {
                                        gai = QuestionInfo.TargetWindows[0].ParentWindowset.CurrentCommonGrilleApp.GAI;
                                    }

                                    AWindow TheWindow = QuestionInfo.TargetWindows[0];
                                    // The first target window that has a Grilleapp replaces both
                                    // the window and the GAI. For target windows W0 (no grille
                                    // app) and W1 (grille app with GAI 7), the lookup uses W1 and
                                    // 7. When no target window has one, W0 is used with the
                                    // set-level GAI or -1.
                                    foreach (AWindow targetWindow in QuestionInfo.TargetWindows)
                                    {
                                        if (targetWindow.Grilleapp != null)
                                        {
                                            TheWindow = targetWindow;
                                            gai = targetWindow.Grilleapp.GAI;
                                            break;
                                        }
                                    }

                                    // Grille-type answers are overridden per grille app, keyed by
                                    // the chosen GAI and window together with the answer and
                                    // question back-end names; the question group name is not
                                    // passed.
                                    WindowGroup.LibraryObject.OverrideAnswerDisplayPropertiesGrilleAppAnswer(
                                        new OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
                                        {
                                            AnswerBackendName = tempans.Answer.BackendName,
                                            QuestionBackendName = QuestionInfo.Question.BackendName,
                                            WindowGroup = WindowGroup,
                                            Window = TheWindow,
                                            OverriddenAnswerDisplayProperties = tempans.OverriddenProperties,
                                            GAI = gai
                                        });
                                }
                                break;
                        }

                        // The tooltip is built from the help text and info-link values after
                        // overrides are applied. The switch above must therefore run first, or an
                        // overridden description would not show.
                        tempans.AdditionalInfo = BusinessLogicQandA.ComputeToolTip(
                            tempans.HelpDescriptionRespectingOverrides,
                            tempans.InfoLinkURLRespectingOverrides,
                            tempans.InfoLinkIconURLRespectingOverrides,
                            tempans.InfoLinkToolTipMessageRespectingOverrides,
                            config);

                        // Only the first answer equal to the question's current answer is
                        // selected; the null check stops a later equal answer from replacing it.
                        if (SelectedAnswer == null && ans.Equals(QuestionInfo.Question.CurrentAnswer))
                        {
                            SelectedAnswer = tempans;
                        }

                        // Reset for every answer, so only the tag recognised as the default can be
                        // moved to the front.
                        InsertAtStart = false;
                        // Only the first answer reported as default is recorded. When
                        // ApplyUnansweredInsteadOfDefaultAnswer is set, that tag goes to index 0.
                        // For answers A, B and C with B as the default, the list becomes B, A, C;
                        // otherwise it stays A, B, C.
                        if (DefaultTag == null && ans.IsDefaultAnswer(DefAnswer, QuesType))
                        {
                            DefaultTag = tempans;
                            // Determine if we want to put default answer at start of collection
                            InsertAtStart =
                                config.ApplyUnansweredInsteadOfDefaultAnswer;
                        }

                        if (InsertAtStart)
                        {
                            alPossibleAnswers.Insert(0, tempans);
                        }
                        else
                        {
                            alPossibleAnswers.Add(tempans);
                        }
                    }
                }
            }
            else if (QuestionInfo.Dimension != null)
            {
                // Dimension answers ignore IncludeInvisibleAnswers and list only visible answers.
                foreach (Answer ans in QuestionInfo.Dimension.Answers)
                {
                    if (ans.Visible)
                    {
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;

                        // The display text is the answer's display name run through
                        // DoFrontEndConversion, using the display parameters and the dimension's
                        // own ConvertUOM flag. Numeric names can therefore appear in the chosen
                        // display unit.
                        tempans.AnswerText = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(
                            NumericDisplayParameters.ConvertMeasurementValues,
                            NumericDisplayParameters.BackendMeasurementType,
                            NumericDisplayParameters.DisplayMeasurementType,
                            QuestionInfo.Dimension.ConvertUOM, 
                            NumericDisplayParameters.FractionTolerance, ans.DisplayName);

                        tempans.Answer = ans;

                        tempans.AdditionalInfo = BusinessLogicQandA.ComputeToolTip(
                            ans.HelpDescription, ans.InfoLinkURL, ans.InfoLinkIconURL,
                            ans.InfoLinkToolTipMessage, config);

                        // Selection compares answer IDs rather than answer objects, and is skipped
                        // when the dimension has no current answer. The first matching ID wins.
                        if (SelectedAnswer == null && QuestionInfo.Dimension.CurrentAnswer != null)
                        {
                            if (ans.ID.Equals(QuestionInfo.Dimension.CurrentAnswer.ID))
                            {
                                SelectedAnswer = tempans;
                            }
                        }
                        alPossibleAnswers.Add(tempans);
                    }
                }
            }
            else if (QuestionInfo.GrilleApps != null)
            {
                // Each visible grille app becomes a tag that carries the app in GrilleApp. The
                // override lookup is keyed by the app's GAI and the first target window, so
                // TargetWindows must hold at least one window here.
                foreach (AGrilleApp app in QuestionInfo.GrilleApps)
                {
                    if (app.Visible)
                    {
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.AnswerText = app.DisplayName;
                        tempans.GrilleApp = app;

                        WindowGroup.LibraryObject.OverrideAnswerDisplayPropertiesGrilleAppPattern(
                            new OverrideAnswerDisplayPropertiesGrilleAppPatternParam
                            {
                                WindowGroup = WindowGroup,
                                OverriddenAnswerDisplayProperties = tempans.OverriddenProperties,
                                GAI = app.GAI,
                                Window = QuestionInfo.TargetWindows[0]
                            });

                        // AdditionalInfo is set only when a help description exists after
                        // overrides; no info-link tooltip is composed for grille apps.
                        if (tempans.HelpDescriptionDefinedRespectingOverrides())
                        {
                            tempans.AdditionalInfo = tempans.HelpDescriptionRespectingOverrides;
                        }

                        // The selected app is matched by GAI rather than by reference, so a
                        // different instance with the same GAI still selects this tag. The first
                        // match wins.
                        if (SelectedAnswer == null && QuestionInfo.SelectedGrilleApp != null && app.GAI == QuestionInfo.SelectedGrilleApp.GAI)
                        {
                            SelectedAnswer = tempans;
                        }

                        alPossibleAnswers.Add(tempans);
                    }
                }
            }
            else if (QuestionInfo.GrillePatterns != null)
            {
                // Patterns follow the same path as grille apps, except that the override lookup is
                // keyed by GPI instead of GAI and selection compares GPI values. The first target
                // window is again indexed directly.
                foreach (AGrillePattern pattern in QuestionInfo.GrillePatterns)
                {
                    if (pattern.Visible)
                    {
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.AnswerText = pattern.DisplayName;
                        tempans.GrillePattern = pattern;

                        WindowGroup.LibraryObject.OverrideAnswerDisplayPropertiesGrilleAppPattern(
                            new OverrideAnswerDisplayPropertiesGrilleAppPatternParam
                            {
                                WindowGroup = WindowGroup,
                                OverriddenAnswerDisplayProperties = tempans.OverriddenProperties,
                                GPI = pattern.GPI,
                                Window = QuestionInfo.TargetWindows[0]
                            });

                        if (tempans.HelpDescriptionDefinedRespectingOverrides())
                        {
                            tempans.AdditionalInfo = tempans.HelpDescriptionRespectingOverrides;
                        }

                        if (SelectedAnswer == null && QuestionInfo.SelectedGrillePattern != null && pattern.GPI == QuestionInfo.SelectedGrillePattern.GPI)
                        {
                            SelectedAnswer = tempans;
                        }

                        alPossibleAnswers.Add(tempans);
                    }
                }
            }
            else
            {
                switch (QuestionInfo.QuestionClass)
                {
                    // Two fixed answers represent the window group's GrowSize flag: grow-as-needed
                    // first, keep-size second. Exactly one is selected, because the flag is either
                    // true or false. Configured names replace the localized defaults when they are
                    // non-empty.
                    case QuestionClass.WindowGroupSizing:
                        // Default is GrowsASNeeded
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.GrowSize = true;
                        tempans.AnswerText = (!string.IsNullOrEmpty(config.SizingGrowAsNeededAnswerName) ? config.SizingGrowAsNeededAnswerName : Strings.GrowAsNeeded);
                        if (WindowGroup.GrowSize) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);

                        tempans = new AnswerTag();
                        tempans.GrowSize = false;
                        tempans.AnswerText = (!string.IsNullOrEmpty(config.SizingKeepSizeAnswerName) ? config.SizingKeepSizeAnswerName : Strings.KeepSize);

                        if (!WindowGroup.GrowSize) SelectedAnswer = tempans; 
                        alPossibleAnswers.Add(tempans);
                        break;
                    case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
                        // A helper builds the tip-to-tip entry answers. It receives the window
                        // group and no window set, appends to the same list, and can set the
                        // selection through the ref argument.
                        AddApplicationTipToTipMeasurementEntryTypeAnswers(WindowGroup, null, QuestionInfo,
                            ref SelectedAnswer, alPossibleAnswers, config);

                        break;
                    // Left is listed before Right. If QuestionInfo.FacingType is neither value, no
                    // facing answer is selected.
                    case QuestionClass.WindowFacing:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;

                        // FacingType is an enum.
                        tempans.FacingType = FacingTypes.Left;

                        tempans.AnswerText = Strings.Left;

                        if (QuestionInfo.FacingType == FacingTypes.Left) SelectedAnswer = tempans; 

                        alPossibleAnswers.Add(tempans);

                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.FacingType = FacingTypes.Right;
                        tempans.AnswerText = Strings.Right;
                        if (QuestionInfo.FacingType == FacingTypes.Right) SelectedAnswer = tempans; 

                        alPossibleAnswers.Add(tempans);
                        break;
                    // Same pair as window-group sizing, but the selection comes from
                    // QuestionInfo.Windowset.GrowSize. Windowset must therefore be non-null for
                    // this case and the other window-set cases below.
                    case QuestionClass.WindowSetSizing:
                        // Default is GrowsASNeeded
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.GrowSize = true;
                        tempans.AnswerText = (!string.IsNullOrEmpty(config.SizingGrowAsNeededAnswerName) ? config.SizingGrowAsNeededAnswerName : Strings.GrowAsNeeded); 
                        if (QuestionInfo.Windowset.GrowSize) SelectedAnswer =  tempans;
                        alPossibleAnswers.Add(tempans);
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.GrowSize = false;
                        tempans.AnswerText = (!string.IsNullOrEmpty(config.SizingKeepSizeAnswerName) ? config.SizingKeepSizeAnswerName : Strings.KeepSize); 
                        if (!QuestionInfo.Windowset.GrowSize) { SelectedAnswer = tempans; }
                        alPossibleAnswers.Add(tempans);
                        break;
                    case QuestionClass.WindowSetFacing:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.FacingType = FacingTypes.Left;
                        tempans.AnswerText = Strings.Left;

                        if (QuestionInfo.Windowset.Facing == FacingTypes.Left) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.FacingType = FacingTypes.Right;
                        tempans.AnswerText = Strings.Right;
                        if (QuestionInfo.Windowset.Facing == FacingTypes.Right) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        break;
                    // No is listed before Yes, and the window set's XOffSetOverRide flag selects
                    // exactly one of them. The Y override case below mirrors this using
                    // YOffSetOverRide.
                    case QuestionClass.WindowSetStartXOverride:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = false;
                        tempans.AnswerText = Strings.No;
                        if (!QuestionInfo.Windowset.XOffSetOverRide) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = true;
                        tempans.AnswerText = Strings.Yes;
                        if (QuestionInfo.Windowset.XOffSetOverRide) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        break;
                    case QuestionClass.WindowSetStartYOverride:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = false;
                        tempans.AnswerText = Strings.No;
                        if (!QuestionInfo.Windowset.YOffSetOverRide) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = true;
                        tempans.AnswerText = Strings.Yes;
                        if (QuestionInfo.Windowset.YOffSetOverRide) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        break;
                    case QuestionClass.WindowSetTipToTipMeasurementEntryType:
                        // The window-set variant passes the window set, and no window group, to
                        // the same helper used for the window-group case.
                        AddApplicationTipToTipMeasurementEntryTypeAnswers(null, QuestionInfo.Windowset,
                            QuestionInfo, ref SelectedAnswer, alPossibleAnswers, config);

                        break;
                    // IsSpecialOrder is read through Value, so it must hold a value here;
                    // Nullable.Value throws InvalidOperationException when it is empty.
                    case QuestionClass.IsSpecialOrder:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = false;
                        tempans.AnswerText = Strings.No;
                        if (!QuestionInfo.IsSpecialOrder.Value) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = true;
                        tempans.AnswerText = Strings.Yes;
                        if (QuestionInfo.IsSpecialOrder.Value) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        break;
                    // Yes comes before No, and each answer carries its own localized tooltip. No
                    // selection is made, so SelectedAnswer stays null for this class.
                    case QuestionClass.ApplyLineDefaults:
                        tempans = new AnswerTag();
                        tempans.HardcodedTrueFalseAnswer = true;
                        tempans.AnswerText = Strings.Yes;
                        tempans.AdditionalInfo = Strings.ApplyLineDefaults_Yes_ToolTip;
                        alPossibleAnswers.Add(tempans);
                        tempans = new AnswerTag();
                        tempans.HardcodedTrueFalseAnswer = false;
                        tempans.AnswerText = Strings.No;
                        tempans.AdditionalInfo = Strings.ApplyLineDefaults_No_ToolTip;
                        alPossibleAnswers.Add(tempans);
                        break;
                    // One tag is built per entry in QuestionInfo.MullTypes, named through
                    // BusinessLogicMulls.GetDisplayName. The selection has no null guard, so if a
                    // type appeared twice the later tag would be the one selected.
                    case QuestionClass.MullType:
                        foreach (MullTypes mullType in QuestionInfo.MullTypes)
                        {
                            tempans = new AnswerTag();
                            tempans.CanDisplayHover = true;
                            tempans.MullType = mullType;
                            tempans.AnswerText = BusinessLogicMulls.GetDisplayName(mullType, config);

                            if (mullType == QuestionInfo.CurrentMullType) SelectedAnswer = tempans;
                            alPossibleAnswers.Add(tempans);
                        }
                        break;
                        
                    case QuestionClass.MullOption:
                        // Each mull option becomes a tag. Its help description is used as the
                        // tooltip only when it contains non-whitespace text. As with mull types, a
                        // later match overwrites an earlier selection.
                        foreach (MullOption mullOption in QuestionInfo.MullOptions)
                        {
                            tempans = new AnswerTag();
                            tempans.CanDisplayHover = true;
                            tempans.AnswerText = mullOption.DisplayName;
                            tempans.MullOption = mullOption;
                            if (mullOption.HelpDescription != null && mullOption.HelpDescription.Trim().Length > 0)
                            {
                                tempans.AdditionalInfo = mullOption.HelpDescription;
                            }

                            if (mullOption == QuestionInfo.CurrentMullOption) SelectedAnswer = tempans;
                            alPossibleAnswers.Add(tempans);
                        }
                        break;
                        
                    case QuestionClass.MullValue:
                        // Custom mull values are ordered just like all other mull values, so we want
                        // NumericDisplay to remain false.  So, we are pulling the SourceMull.ConvertUOM value.
                        // Note that the sourcemull.backendmeasurementtype value is still being set because
                        // of things like axis and 'standard' leg.  We take the value from the mull because it is
                        // already transposed by AxisHeight, whereas the ones from windows and window groups are not.
                        bool convert = QuestionInfo.SourceMulls[0].ConvertUOM;

                        foreach (Answer ans in QuestionInfo.MullValues)
                        {
                            if (ans.Visible)
                            {
                                tempans = new AnswerTag();
                                tempans.CanDisplayHover = true;
                                tempans.MullValue = ans;
                                tempans.AdditionalInfo = BusinessLogicQandA.ComputeToolTip(
                                    ans.HelpDescription, ans.InfoLinkURL, ans.InfoLinkIconURL,
                                    ans.InfoLinkToolTipMessage, config);

                                tempans.AnswerText = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(
                                    NumericDisplayParameters.ConvertMeasurementValues,
                                    NumericDisplayParameters.BackendMeasurementType,
                                    NumericDisplayParameters.DisplayMeasurementType,
                                    convert,
                                    NumericDisplayParameters.FractionTolerance, ans.DisplayName);

                                // The first visible mull value equal to CurrentMullValue is
                                // selected. Invisible values can never be selected, because they
                                // are never added.
                                if (SelectedAnswer == null && QuestionInfo.CurrentMullValue == ans) SelectedAnswer = tempans;
                                alPossibleAnswers.Add(tempans);
                            }
                        }
                        // The custom entry always goes last. Its selection is assigned without
                        // checking SelectedAnswer, so a non-null CurrentCustomMullValue overrides
                        // any listed value selected above.
                        if (QuestionInfo.AllowCustomMullValue)
                        {
                            tempans = new AnswerTag();
                            tempans.CanDisplayHover = true;
                            tempans.IsCustomMullValue = true;
                            tempans.AnswerText = BusinessLogicMulls.CUSTOMMULLVALUE_ANSWER_DISPNAME;

                            if (QuestionInfo.CurrentCustomMullValue != null) SelectedAnswer = tempans;
                            alPossibleAnswers.Add(tempans);
                        }
                        break;
                        
                    // No is listed before Yes. If CurrentMullMirror is neither value, no mirror
                    // answer is selected.
                    case QuestionClass.MullMirror:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.MullMirror = CommonMirrorAnswer.No;

                        tempans.AnswerText = BusinessLogicMulls.MIRROR_NO_DISPLAYNAME;
                        if (QuestionInfo.CurrentMullMirror == CommonMirrorAnswer.No) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);

                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.MullMirror = CommonMirrorAnswer.Yes;
                        tempans.AnswerText = BusinessLogicMulls.MIRROR_YES_DISPLAYNAME;
                        if (QuestionInfo.CurrentMullMirror == CommonMirrorAnswer.Yes) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);

                        break;

                    case QuestionClass.MullExtensibleQuestion:
                        // Reuses the variable declared in the mull value case; the same rule
                        // applies that at least one source mull must exist.
                        convert = QuestionInfo.SourceMulls[0].ConvertUOM;

                        // QuesType is overwritten with the extensible question's type, which
                        // decides below whether display names get unit conversion.
                        QuesType = QuestionInfo.ExtensibleMullQuestion.QuestionType;

                        foreach (ExtensibleMullAnswer ans in QuestionInfo.ExtensibleMullQuestion.Answers)
                        {
                            if (ans.Visible)
                            {
                                tempans = new AnswerTag();
                                tempans.CanDisplayHover = true;
                                tempans.ExtensibleMullAnswer = ans;
                                tempans.AdditionalInfo = BusinessLogicQandA.ComputeToolTip(
                                    ans.HelpDescription, ans.InfoLinkURL, ans.InfoLinkIconURL,
                                    ans.InfoLinkToolTipMessage, config);

                                //  Displayed value is only converted for numeric answers. 
                                if (QuesType == QuestionTypes.FreeNumeric)
                                {

                                    tempans.AnswerText = ZALDETIA.CommonLibrary.GeneralMath.DoFrontEndConversion(
                                        NumericDisplayParameters.ConvertMeasurementValues,
                                        NumericDisplayParameters.BackendMeasurementType,
                                        NumericDisplayParameters.DisplayMeasurementType,
                                        convert,
                                        NumericDisplayParameters.FractionTolerance, ans.DisplayName);

                                }
                                else
                                {
                                    tempans.AnswerText = ans.DisplayName;
                                }

                                // Selection compares integer IDs and is skipped when the
                                // extensible question has no current answer; the first match wins.
                                if (SelectedAnswer == null && QuestionInfo.ExtensibleMullQuestion.CurrentAnswer != null)
                                {
                                    int newInt = ans.IntID;

                                    if (newInt.Equals(QuestionInfo.ExtensibleMullQuestion.CurrentAnswer.IntID))
                                    {
                                        SelectedAnswer = tempans;
                                    }

                                }
                                alPossibleAnswers.Add(tempans);
                            }
                        }
                        break;

                    // The brand filter builds its own Answer objects. A blank unanswered entry
                    // with a null BrandID always comes first, followed by one entry for each
                    // configured brand ID that resolves.
                    case QuestionClass.NonemclatureBrandFilter:
                        //FIRST HARD CODED ANSWER
                        //Unanswered Answer
                        tempans = new AnswerTag();
                        tempans.AnswerText = string.Empty;
                        tempans.Answer = new Answer();
                        tempans.Answer.DisplayName = " ";
                        // The unanswered entry is identified by this fixed back-end name rather
                        // than by its text, so its state does not depend on the display language.
                        tempans.Answer.BackendName = "Unanswered";
                        tempans.Answer.HelpImage = QuestionInfo.UnansweredAnswerImagePath;
                        tempans.BrandID = null;
                        alPossibleAnswers.Add(tempans);

                        // Because the unanswered entry's BrandID is null, it is selected only when
                        // AnswerBrandID equals null.
                        if (SelectedAnswer == null && tempans.BrandID == QuestionInfo.AnswerBrandID)
                            SelectedAnswer = tempans;

                        //ADD BRAND ANSWERS (in config file there is a list of brand IDs to use)
                        foreach (int brandID in QuestionInfo.NomenclatureAnswerBrandIDs)
                        {
                            // Brand IDs not found in config.Brands, and brands that define a
                            // nomenclature, are skipped, so the list can be shorter than
                            // NomenclatureAnswerBrandIDs.
                            Brand brand = config.Brands.Find(brandID);
                            if (brand != null && !brand.DefinesNomenclature)
                            {
                                tempans = new AnswerTag();
                                tempans.AnswerText = brand.DisplayName;
                                tempans.Answer = new Answer();
                                tempans.Answer.DisplayName = brand.DisplayName;
                                tempans.Answer.BackendName = brand.BackendName;
                                tempans.Answer.HelpImage = brand.ProductTreeImageLocation;
                                tempans.BrandID = brand.BrandID;
                                alPossibleAnswers.Add(tempans);
                                if (SelectedAnswer == null && tempans.BrandID == QuestionInfo.AnswerBrandID)
                                    SelectedAnswer = tempans;
                            }
                        }

                        // With data access available, the list is rebuilt. The unanswered entry at
                        // index 0 stays first. Then, for each ID in the randomized order, the
                        // first tag with that BrandID is appended. Brand tags whose ID does not
                        // appear in that order are dropped, and the null-ID entry never matches.
                        // For brands 3, 5 and 8 with the order 8, 3, the result is unanswered, 8,
                        // 3.
                        if (AllDataAccess != null)
                        {
                            AnswerTagList randomizedList = new AnswerTagList();
                            randomizedList.Add(alPossibleAnswers[0]);

                            foreach (int index in BusinessLogicNomenclature.GetRandomizedBrandOrder(AllDataAccess))
                            {
                                foreach (AnswerTag tag in alPossibleAnswers)
                                {
                                    if (tag.BrandID == index)
                                    {
                                        randomizedList.Add(tag);
                                        break;
                                    }
                                }
                            }
                            // SelectedAnswer is not reassigned here; it keeps referring to the tag
                            // object chosen above.
                            alPossibleAnswers.Clear();
                            alPossibleAnswers = randomizedList;
                        }
                        break;

                    // Any stacking type other than Custom selects the standard-alignment answer,
                    // so exactly one of the two answers is selected.
                    case QuestionClass.StackingType:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.StackingType = StackingTypes.BottomCenter;
                        // Localize the message.
                        tempans.AnswerText = Strings.StackingTypeAnswerTextStandardAlignment;
                        if (QuestionInfo.Windowset.StackingType != StackingTypes.Custom) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);

                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.StackingType = StackingTypes.Custom;

                        // Localize the message.
                        tempans.AnswerText = Strings.StackingTypeAnswerTextCustomAlignment;
                        if (QuestionInfo.Windowset.StackingType == StackingTypes.Custom) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        break;

                    // No is listed before Yes, and the selection comes from the window set's
                    // CenterStacked flag.
                    case QuestionClass.CenterStacked:
                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = false;
                        tempans.AnswerText = Strings.No;
                        if (!QuestionInfo.Windowset.CenterStacked) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);

                        tempans = new AnswerTag();
                        tempans.CanDisplayHover = true;
                        tempans.HardcodedTrueFalseAnswer = true;
                        tempans.AnswerText = Strings.Yes;
                        if (QuestionInfo.Windowset.CenterStacked) SelectedAnswer = tempans;
                        alPossibleAnswers.Add(tempans);
                        break;
                }
            }
            #endregion
            
            // The list can be empty when the chosen source has no visible entries or the class is
            // not handled; in that case SelectedAnswer is null.
            return alPossibleAnswers;
        }

        #endregion

        #region GetHardCodedImage
        /// <summary>
        /// Retrieves a hard-coded image from the Resources.resx of the Business Logic domain.
        /// Images are normalized to 170 x 170 pixels in the image lists.
        /// </summary>
        /// <param name="imageType"></param>
        /// <param name="format"></param>
        /// <returns></returns>
        public static System.IO.MemoryStream GetHardCodedImage(HardcodedImageType imageType, ImageFormat format)
        {
            // This overload keeps no list for reuse. Any image list built during the call is
            // disposed before returning, so every call for a GraphicDEC image loads the list
            // again.
            ImageList graphicDECImageList = null;
            MemoryStream ms = BusinessLogicQandA.GetHardCodedImage(imageType, format, ref graphicDECImageList);
            if (graphicDECImageList != null) graphicDECImageList.Dispose();
            return ms;
        }

        /// <summary>
        /// Retrieves a hard-coded image from the Resources.resx of the Business Logic domain.
        /// Images are normalized to 170 x 170 pixels in the image lists.
        /// </summary>
        /// <param name="imageType"></param>
        /// <param name="format"></param>
        /// <param name="graphicDECImageList">
        /// This object is not thread safe, so care should be taken when reusing it.
        /// </param>
        /// <returns></returns>
        
        public static MemoryStream GetHardCodedImage(
            HardcodedImageType imageType, ImageFormat format, ref ImageList graphicDECImageList)
        {
            // The switch sets exactly one of img, icon or imageFileName. Resource images and the
            // Star icon come from the project resources, while the facing and sizing images are
            // looked up by file name in the GraphicDEC image list.
            System.Drawing.Icon icon = null;
            System.Drawing.Image img = null;
            string imageFileName = null;
            
            switch (imageType)
            {
                case HardcodedImageType.AlignedWith:
                    img = WeltaRia.BusinessLogic.Resources.Resources.GCMulls_AlignWithMull;
                    break;
                case HardcodedImageType.CommonFrame:
                    img = WeltaRia.BusinessLogic.Resources.Resources.GCMulls_CommonMull;
                    break;
                case HardcodedImageType.FactoryMull:
                    img = WeltaRia.BusinessLogic.Resources.Resources.GCMulls_FactoryMull;
                    break;
                case HardcodedImageType.FieldMull:
                    img = WeltaRia.BusinessLogic.Resources.Resources.GCMulls_FieldMull;
                    break;
                case HardcodedImageType.Yes:
                    img = WeltaRia.BusinessLogic.Resources.Resources.XPYes;
                    break;
                case HardcodedImageType.No:
                    img = WeltaRia.BusinessLogic.Resources.Resources.XPNo;
                    break;
                case HardcodedImageType.MissingImage:
                    img = WeltaRia.BusinessLogic.Resources.Resources.XPMissingImage;
                    break;
                case HardcodedImageType.NoImageProduct:
                    img = WeltaRia.BusinessLogic.Resources.Resources.ComingSoon;
                    break;
                case HardcodedImageType.NoImageFolder:
                    img = WeltaRia.BusinessLogic.Resources.Resources.XPFolder;
                    break;
                case HardcodedImageType.MyFavoritesFolder:
                    icon = WeltaRia.BusinessLogic.Resources.Resources.Star;
                    break;

                // Add support for Grille Styles dialog facing images and sizing images.
                case HardcodedImageType.LeftFacing:
                    // These four types only set a key; the image itself is fetched from the image
                    // list after the switch.
                    imageFileName = "XPLeftFacing.jpg";
                    break;
                case HardcodedImageType.RightFacing:
                    imageFileName = "XPRightFacing.jpg";
                    break;
                case HardcodedImageType.GrowAsNeeded:
                    imageFileName = "XPGrowAsNeeded.jpg";
                    break;
                case HardcodedImageType.KeepSize:
                    imageFileName = "XPKeepSize.jpg";
                    break;      
                // None is rejected as an argument error, and any type without a case raises
                // NotImplementedException, so an unknown type never falls through to an empty
                // result.
                case HardcodedImageType.None:
                    throw new ArgumentException("Image type cannot be None.");
                default:
                    throw new NotImplementedException(string.Format("Have not implemented image type {0}.", imageType.ToString()));
            }
            
            // Handle the GraphicDEC images.
            
            if (imageFileName != null)
            {
                // The image list is created on first need and handed back through the ref
                // parameter. A caller that passes the same variable across calls builds it only
                // once and is responsible for disposing it.
                if (graphicDECImageList == null)
                {
                    graphicDECImageList = new GraphicDECStaticImages(false).Images;
                }

                // ImageList's string indexer returns null for a key it does not contain, which
                // leads to a null result below.
                img = graphicDECImageList.Images[imageFileName];
            }


            // Stays null when neither an image nor an icon was obtained.
            MemoryStream ms = null;
            if (img != null)
            {
                ms = new MemoryStream();
                // Bitmaps are encoded in the requested format. The stream position is left at the
                // end of the written data, so readers must rewind it or use ToArray.
                img.Save(ms, format);
            }
            else if (icon != null)
            {
                ms = new MemoryStream();
                // Icons are written in icon format through Icon.Save, so the format argument has
                // no effect for the favorites-folder icon.
                icon.Save(ms);
            }
            return ms;
        }

        /// <summary>
        /// A grille app counts as blank when its display name is null, empty or only whitespace.
        /// </summary>
        internal static bool IsBlankAnswer(AGrilleApp grille)
        {
            return string.IsNullOrWhiteSpace(grille.DisplayName);
        }

        /// <summary>
        /// Applies the same blank test to grille patterns, using the pattern's display name.
        /// </summary>
        internal static bool IsBlankAnswer(AGrillePattern grille)
        {
            return string.IsNullOrWhiteSpace(grille.DisplayName);
        }
        #endregion

    }
}
