/*
 * Static helpers behind a WPF product configurator screen. They load and merge encrypted XAML
 * style dictionaries per brand, drive the side-by-side stacking (mulling) workflow and its
 * dialogs, build answer controls for questions and fill their images on a background worker, and
 * export pricing and NFRC history to CSV. The class keeps no state of its own. Callers hold the
 * style cache, the hard-coded image list and the image folder paths and pass them in by ref, so
 * later calls reuse what earlier calls built. Stacking goes through
 * PerformSideBySideStackingLogic, which may call DoCustom, which loops over CollectStackingPoints
 * until the business layer accepts the points. Image work runs off the UI thread, freezes each
 * bitmap it creates and hands it to the owning control through that control's Dispatcher.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.UI;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Holds no fields; every method is static and works on the objects passed in, plus files found
    /// beside the running assemblies.
    /// </summary>
    internal static class ConfigurationHelper
    {
        /// <summary>
        /// Rebuilds the per-brand style cache only when it is missing or was built for the other
        /// rendering mode, and returns the dictionary type the caller should record as current for
        /// the next call. allStyles is replaced with a new dictionary rather than cleared, so an
        /// earlier reference the caller holds is left as it was. stylesLoaded reports whether a
        /// rebuild happened. When the cache already matches, the passed-in type comes back
        /// unchanged with stylesLoaded false.
        /// </summary>
        public static LineItemControlDictionaryTypes EnsureStyleDictionaryBuilt(bool runningFromThread, ZALDETIA.User.clsUser user, BrandList brands, LineItemControlDictionaryTypes currentStylesDictionaryType, ref Dictionary<string, ResourceDictionary> allStyles, out bool stylesLoaded)
        {
            // Held at true, this flag sends every machine that reports a rendering tier down the
            // software branch below, so boolSoftwareRendering ends up true for every tier.
            bool boolDisableHardwareRendering = true;

            LineItemControlDictionaryTypes lineItemStyleDictionaryTypeToUse = currentStylesDictionaryType;

            bool boolSoftwareRendering = false;
            bool boolHardwareRendering = false;

            // RenderCapability.Tier keeps the tier in its high word, so shifting right by 16 gives
            // the tier number that is compared with RenderingTiers.
            RenderingTiers renderingTier = (RenderingTiers)(RenderCapability.Tier >> 16);

            //No Hardware 3D, tier 0
            //feature switch HardwareRendering false, any hardware.
            //Have hardware but are instructed to disable it.
            if (renderingTier == RenderingTiers.None)
            {
                boolSoftwareRendering = true;
            }
            else if (boolDisableHardwareRendering == true)
            {
                boolSoftwareRendering = true;
            }

            //Both of the Implicit triggers for hardware rendering are false.
            if ((boolSoftwareRendering == true) && (renderingTier == RenderingTiers.Hardware)) //Supported and wanted.
            {
                // Hardware rendering is marked only when software rendering was chosen and the
                // tier reports full hardware support. It then puts the software-mode-for-hardware
                // files first in the selection chain below.
                boolHardwareRendering = true;
            }

            // Starts false, so a call that finds the cache already matching reports that nothing
            // was loaded.
            stylesLoaded = false;

            //Only do this if we're not currently using the right rendering mode.
            if ((allStyles == null) || (((boolSoftwareRendering == true) && (currentStylesDictionaryType == LineItemControlDictionaryTypes.Hardware)) || ((boolSoftwareRendering == false) && (currentStylesDictionaryType == LineItemControlDictionaryTypes.Software))))
            {
                // Reached when there is no cache yet, when the cache was built as Hardware while
                // software is now wanted, or when it was built as Software while it is not. Any
                // other combination keeps the existing cache.
                stylesLoaded = true;
                allStyles = new Dictionary<string, ResourceDictionary>();

                // The style files are looked for next to the executing assembly. The file name
                // after the last backslash is cut off and a backslash appended, giving the folder
                // every path below starts from.
                string fileLocation = Assembly.GetExecutingAssembly().Location;
                fileLocation = fileLocation.Substring(0, fileLocation.LastIndexOf("\\"));
                string dlldir = fileLocation + "\\";


                // Three base dictionaries, one per mode, shared by all brands. One of them becomes
                // the base XAML text for each brand.
                string zeroBrandHardwareFile = dlldir + "WPFCombinedConfiguratorStyleDictionary.enc";
                string zeroBrandSoftwareFile = dlldir + "WPFCombinedConfiguratorStyleDictionarySoftwareMode.enc";
                string zeroBrandForHardware = dlldir + "WPFCombinedConfiguratorStyleDictionarySoftwareModeForHardware.enc";

                // Custom files at the folder root. They are the fallback customization when a
                // brand has no backend folder, or no custom file in it.
                string zeroBrandHardwareCustom = dlldir + "CustomWPFCombinedConfiguratorStyleDictionary.enc";
                string zeroBrandSoftwareCustom = dlldir + "CustomWPFCombinedConfiguratorStyleDictionarySoftwareMode.enc";
                string zeroBrandForHardwareCustom = dlldir + "CustomWPFCombinedConfiguratorStyleDictionarySoftwareModeForHardware.enc";

                // Each top-level brand is handled on its own, but results are keyed by
                // brandString. Brands that end up with no brand-specific custom file all share the
                // empty-string key, so only the first of them is built.
                foreach (Brand brand in brands)
                {
                    if (brand.IsTopLevel == true)
                    {
                        string backendName = brand.BackendName;

                        // These stay null when the brand has no backend name. That skips every
                        // brand-folder check and falls through to the root custom files.
                        string brandHardwareCustom = null;
                        string brandSoftwareCustom = null;
                        string brandForHardwareCustom = null;

                        if (!String.IsNullOrEmpty(backendName))
                        {
                            // Brand custom files sit in a subfolder named after the backend name.
                            // For example, a backend name Abc gives
                            // Abc\CustomWPFCombinedConfiguratorStyleDictionary.enc under the
                            // assembly folder.
                            brandHardwareCustom = dlldir + backendName + "\\CustomWPFCombinedConfiguratorStyleDictionary.enc";
                            brandSoftwareCustom = dlldir + backendName + "\\CustomWPFCombinedConfiguratorStyleDictionarySoftwareMode.enc";
                            brandForHardwareCustom = dlldir + backendName + "\\CustomWPFCombinedConfiguratorStyleDictionarySoftwareModeForHardware.enc";
                        }


                        //First check for version-specific domination of styles.
                        string baseFileForBrand = null;
                        string customFileForBrand = null;
                        string brandString = string.Empty;
                        // First choice is the software-mode-for-hardware base, taken only when
                        // hardware rendering was marked and the file exists. Custom files are then
                        // tried from most specific down: the brand's own for-hardware, software
                        // and hardware files, then the root files in the same order. The first one
                        // that exists wins.
                        if ((boolHardwareRendering == true) && File.Exists(zeroBrandForHardware))
                        {
                            // Recorded as Software even though hardware rendering is in use,
                            // because this base is a software-mode dictionary. The caller's next
                            // call compares against this value.
                            lineItemStyleDictionaryTypeToUse = LineItemControlDictionaryTypes.Software;
                            baseFileForBrand = zeroBrandForHardware;

                            //handle if customization resources are present
                            if ((brandForHardwareCustom != null) && File.Exists(brandForHardwareCustom))
                            {
                                customFileForBrand = brandForHardwareCustom;
                                // Using the backend name as the key gives this brand its own cache
                                // entry, apart from brands that only use root files.
                                brandString = backendName;
                            }
                            else if ((brandSoftwareCustom != null) && File.Exists(brandSoftwareCustom))
                            {
                                customFileForBrand = brandSoftwareCustom;
                                brandString = backendName;
                            }
                            else if ((brandHardwareCustom != null) && File.Exists(brandHardwareCustom))
                            {
                                customFileForBrand = brandHardwareCustom;
                                brandString = backendName;
                            }
                            else if (File.Exists(zeroBrandForHardwareCustom))
                            {
                                customFileForBrand = zeroBrandForHardwareCustom;
                            }
                            else if (File.Exists(zeroBrandSoftwareCustom))
                            {
                                customFileForBrand = zeroBrandSoftwareCustom;
                            }
                            else if (File.Exists(zeroBrandHardwareCustom))
                            {
                                customFileForBrand = zeroBrandHardwareCustom;
                            }
                        }

                        // Second choice, only when no base was picked yet: the software-mode base.
                        // The for-hardware custom files are still tried first here, but only when
                        // hardware rendering was marked.
                        if ((baseFileForBrand == null) && (boolSoftwareRendering == true) && File.Exists(zeroBrandSoftwareFile))
                        {
                            lineItemStyleDictionaryTypeToUse = LineItemControlDictionaryTypes.Software;
                            baseFileForBrand = zeroBrandSoftwareFile;

                            //handle if customization resources are present
                            if ((brandForHardwareCustom != null) && (boolHardwareRendering == true) && File.Exists(brandForHardwareCustom))
                            {
                                customFileForBrand = brandForHardwareCustom;
                                brandString = backendName;
                            }
                            else if ((brandSoftwareCustom != null) && File.Exists(brandSoftwareCustom))
                            {
                                customFileForBrand = brandSoftwareCustom;
                                brandString = backendName;
                            }
                            else if ((brandHardwareCustom != null) && File.Exists(brandHardwareCustom))
                            {
                                customFileForBrand = brandHardwareCustom;
                                brandString = backendName;
                            }
                            else if ((boolHardwareRendering == true) && File.Exists(zeroBrandForHardwareCustom))
                            {
                                customFileForBrand = zeroBrandForHardwareCustom;
                            }
                            else if (File.Exists(zeroBrandSoftwareCustom))
                            {
                                customFileForBrand = zeroBrandSoftwareCustom;
                            }
                            else if (File.Exists(zeroBrandHardwareCustom))
                            {
                                customFileForBrand = zeroBrandHardwareCustom;
                            }
                        }

                        // Last choice: the hardware base, used when neither software-side base was
                        // picked. In this branch each custom variant is gated by its matching mode
                        // flag, except the plain hardware custom files, which are always eligible.
                        if ((baseFileForBrand == null) && File.Exists(zeroBrandHardwareFile))
                        {
                            // Returning Hardware makes the reload condition above true on a later
                            // call whenever software rendering is wanted.
                            lineItemStyleDictionaryTypeToUse = LineItemControlDictionaryTypes.Hardware;
                            baseFileForBrand = zeroBrandHardwareFile;

                            //handle if customization resources are present
                            if ((brandForHardwareCustom != null) && (boolHardwareRendering == true) && File.Exists(brandForHardwareCustom))
                            {
                                customFileForBrand = brandForHardwareCustom;
                                brandString = backendName;
                            }
                            else if ((brandSoftwareCustom != null) && (boolSoftwareRendering == true) && File.Exists(brandSoftwareCustom))
                            {
                                customFileForBrand = brandSoftwareCustom;
                                brandString = backendName;
                            }
                            else if ((brandHardwareCustom != null) && File.Exists(brandHardwareCustom))
                            {
                                customFileForBrand = brandHardwareCustom;
                                brandString = backendName;
                            }
                            else if ((boolHardwareRendering == true) && File.Exists(zeroBrandForHardwareCustom))
                            {
                                customFileForBrand = zeroBrandForHardwareCustom;
                            }
                            else if ((boolSoftwareRendering == true) && File.Exists(zeroBrandSoftwareCustom))
                            {
                                customFileForBrand = zeroBrandSoftwareCustom;
                            }
                            else if (File.Exists(zeroBrandHardwareCustom))
                            {
                                customFileForBrand = zeroBrandHardwareCustom;
                            }
                        }

                        // Keys already present are skipped, so each distinct key is decrypted and
                        // parsed once per rebuild even when several brands map to it.
                        if (!allStyles.ContainsKey(brandString))
                        {
                            Encryption decrypt = new Encryption();
                            // Decrypt is given the file path, and its result is used directly as
                            // XAML text.
                            string templateString = decrypt.Decrypt(baseFileForBrand) + Environment.NewLine;

                            if (!String.IsNullOrEmpty(customFileForBrand))
                            {
                                string customTemplateString = decrypt.Decrypt(customFileForBrand);

                                // The custom text is inserted just before the last closing
                                // ResourceDictionary tag, so its resources land inside the base
                                // dictionary rather than after it. The base text must therefore
                                // contain that tag. For example, a base ending in <Style
                                // .../></ResourceDictionary> gets the custom entries between the
                                // style and the closing tag.
                                int indexOfEnd = templateString.LastIndexOf("</ResourceDictionary>");
                                templateString = templateString.Insert(indexOfEnd, customTemplateString);
                            }

                            // XamlReader.Load builds live WPF objects from the merged text.
                            // Invalid XAML in either the base or the custom file makes the load
                            // fail for the whole key.
                            ResourceDictionary line_item_styles = (ResourceDictionary)XamlReader.Load(System.Xml.XmlReader.Create(new StringReader(templateString)));

                            allStyles[brandString] = line_item_styles;

                            // When the build runs off the UI thread, each resource must be frozen
                            // or sealed so the UI thread can use it. Any type that is neither,
                            // other than the two converter types passed over below, stops the
                            // build with an exception.
                            if (runningFromThread)
                            {
                                //freeze all styles.
                                foreach (DictionaryEntry resourceEntry in line_item_styles)
                                {
                                    // Freezable is tested first. A freezable that cannot freeze
                                    // falls through to the later checks and ends in the exception,
                                    // since it is none of the other listed types.
                                    if ((resourceEntry.Value is Freezable) && (((Freezable)resourceEntry.Value).CanFreeze == true))
                                    {
                                        ((Freezable)resourceEntry.Value).Freeze();
                                    }
                                    else if (resourceEntry.Value is FrameworkTemplate)
                                    {
                                        ((FrameworkTemplate)resourceEntry.Value).Seal();
                                    }
                                    else if (resourceEntry.Value is Style)
                                    {
                                        ((Style)resourceEntry.Value).Seal();
                                    }
                                    else if ((resourceEntry.Value is ImagePathConversion) ||
                                            (resourceEntry.Value is BooleanToVisibilityConverter))
                                    {
                                        //no-op,  nothing needs to be done.
                                    }
                                    else
                                    {
                                        throw new Exception(String.Format("Cannot seal/freeze object {0} used for style {1}.", resourceEntry.Value.ToString(), resourceEntry.Key.ToString()));
                                    }
                                }
                            }
                        }

                    }
                }
            }
            // Every top-level brand overwrites this value before its key check, so the result
            // reflects the base chosen for the last top-level brand. With no top-level brands, or
            // no rebuild, it is the value passed in.
            return lineItemStyleDictionaryTypeToUse;

        }



        /// <summary>
        /// Running flex mull or a booked configuration needs to
        /// potentially reapply windowset addition and extra logic.
        /// </summary>
        public static void ProcessWindowsetAddWindow(
            AWindowGroup windowGroup,
            CombinedProductSelectionAndDECConfiguration configInfo,
            AddFormBusinessLogic addFormBusinessLogic,
            NumericDisplayParameters numericDisplayParameters)
        {
            // Nothing is replayed while a configuration is still loading or when the group cannot
            // be drawn. In that case the AddUnit flags are left as they are.
            if (!windowGroup.LoadingConfiguration && !windowGroup.UnableToDrawMe())//there are windows
            {
                // The add is replayed only for a group with exactly one windowset that is marked
                // as added. With any other count the flags are simply cleared in the else branch.
                if ((windowGroup.WindowSets.Count == 1) && windowGroup.WindowSets[0].AddWindowset.AddUnit)//only 1 window and it was added
                {
                    AWindowset lowerWindowset = windowGroup.WindowSets[0];

                    // Layout questions are updated before the mulling sites are read, so the site
                    // lookup below runs against the updated layout.
                    BusinessLogicQandA.AttemptLayoutQuestionChangeUpdate(windowGroup,
                                                                            addFormBusinessLogic,
                                                                            configInfo.ConfiguratorAppObject,
                                                                            configInfo.ConfiguratorAppConfig);

                    MullingSite mullingSite;
                    MullingSiteList mullingSites;

                    // Only the single site returned as mullingSite is used. Without one, no new
                    // windowset is fetched and only the AddUnit flag is cleared.
                    BusinessLogicStacking.GetMullingSites(windowGroup, out mullingSites, out mullingSite);
                    if (mullingSite != null)
                    {
                        // The windowset to add is fetched again using the ID stored on the lower
                        // windowset's add record, for the group's current brand.
                        AWindowset newWindowset = addFormBusinessLogic.RetrieveChosenWindowsetObject(lowerWindowset.AddWindowset.WindowSetID, windowGroup.DataAccess.CurrentBrandID, windowGroup, false, true);
                        if (newWindowset != null)
                        {
                            // The re-added windowset is locked against deletion by the user.
                            newWindowset.AllowUserDelete = false;

                            if (configInfo.UserConfigurationChanges != null)
                            {
                                // Tracking for the FlexMull workflow is cancelled before stacking
                                // starts, when change tracking exists at all.
                                configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.FlexMull);
                            }

                            // Stacking runs with skipGui true, no copied windowset and just this
                            // one site, in AddUnit mode, with -1 as the replaced index. The layout
                            // answers below are queued whatever it returns.
                            PerformSideBySideStackingLogic(newWindowset, false, -1, new MullingSiteList() { mullingSite }, true, null, BeforeStackingRulesDisplayedParameters.StackingRulesMode.AddUnit, addFormBusinessLogic, windowGroup, configInfo, numericDisplayParameters);

                            // Each stored name/value pair is matched by name to a layout question
                            // on the new windowset. Pairs with no matching question are skipped.
                            foreach (clsNameValue nv in lowerWindowset.AddWindowset.LayoutQuestionAnswers)
                            {
                                Question newQuestion = newWindowset.LayoutQuestions[nv.Name];

                                if (newQuestion != null)
                                {
                                    Answer newAnswer = null;

                                    // The stored value becomes an answer according to the question
                                    // type. Choice and picture questions look up an existing
                                    // answer by the value, Float parses it with the current
                                    // culture, and String keeps it as is. Other types, or a Float
                                    // value that does not parse such as abc, leave newAnswer null
                                    // and nothing is added.
                                    switch (newQuestion.QuestionType)
                                    {
                                        case QuestionTypes.MultiChoiceText:
                                        case QuestionTypes.Picture:
                                            newAnswer = newQuestion.Answers[nv.Value];
                                            break;
                                        case QuestionTypes.Float:
                                            float FloatValue;
                                            if (Single.TryParse(nv.Value, out FloatValue))
                                            {
                                                newAnswer = new Answer(nv.Value, true, FloatValue);
                                            }
                                            break;
                                        case QuestionTypes.String:
                                            newAnswer = new Answer(nv.Value, true, nv.Value);
                                            break;
                                    }

                                    if (newAnswer != null)
                                    {
                                        // Answers are queued on UpdateLayoutQuestionList after
                                        // stacking has run, not applied to the question directly.
                                        newWindowset.UpdateLayoutQuestionList.Add(new UpdateLayoutQuestion(newQuestion, newAnswer));
                                    }
                                }
                            }
                        }
                    }

                    // Cleared whether or not the re-add went through, so the same add is not
                    // replayed on a later call.
                    lowerWindowset.AddWindowset.AddUnit = false;
                }
                else
                {
                    foreach (AWindowset set in windowGroup.WindowSets)
                    {
                        // With several windowsets, or none marked, no replay happens; every add
                        // flag is just reset.
                        set.AddWindowset.AddUnit = false;
                    }
                }
            }
        }

        /// <summary>
        /// Performs the side by side stacking logic. If the stacking rules ui is visible it
        /// will be shown and can be cancelled. If copiedWindowset is sent in then the layout
        /// questions will transferred from that windowset to the NewWindowSet after the stacking
        /// rules are applied.
        /// </summary>
        /// <param name="changeUnit">if true it will show user the stacking rules and check for customers points.</param>
        /// <param name="stackingRulesMode">indicates whether the user is adding a new unit or replacing an existing one</param>
        /// <returns> True on success, false otherwise. </returns>
        public static bool PerformSideBySideStackingLogic(AWindowset newWindowset, bool changeUnit, int indexOfReplacedWindowset, MullingSiteList mullingSites, bool skipGui, AWindowset copiedWindowset, BeforeStackingRulesDisplayedParameters.StackingRulesMode stackingRulesMode, AddFormBusinessLogic addFormBusinessLogic, AWindowGroup windowGroup, CombinedProductSelectionAndDECConfiguration configInfo, NumericDisplayParameters numericDisplayParameters)
        {
            // One SideBySideStackingParams object is shared by every step. It is passed through
            // the initial, before-start, check-custom and then cancel or finish calls, in that
            // order, with the business layer filling and reading it.
            SideBySideStackingParams param = new SideBySideStackingParams(windowGroup, newWindowset, mullingSites, changeUnit);
            param.CopiedWindowset = copiedWindowset;
            param.IndexOfReplacedWindowset = indexOfReplacedWindowset;

            addFormBusinessLogic.PerformSideBySideInitialLogic(param);

            // Only ClearExistingMullRules overrides the mode on the parameters. Other modes keep
            // whatever the initial logic set.
            if (stackingRulesMode == BeforeStackingRulesDisplayedParameters.StackingRulesMode.ClearExistingMullRules)
            {
                param.BeforeStackingRulesDisplayed.Mode = stackingRulesMode;
            }


            bool isCanceled = false;
            // With no mulling sites, the before-start step and the rules dialog are both skipped.
            // Layout copying, the custom check and cancel or finish still run.
            if (mullingSites.Count > 0)
            {
                addFormBusinessLogic.PerformBeforeSideBySideStackStart(param);

                // The rules dialog is shown only when configuration does not hide it and the
                // caller did not ask to skip UI. Its display parameters use the configured display
                // measurement type with the ThirtySecondsOver tolerance.
                if (!configInfo.ConfiguratorAppConfig.HideStackingRules && !skipGui)
                {
                    using (FormSideBySideStackingRules frmSideBySideStackingRules =
                        new FormSideBySideStackingRules(
                            param.BeforeStackingRulesDisplayed,
                            configInfo.ConfiguratorAppConfig,
                            new NumericDisplayParameters(configInfo.DisplayMeasurementType, numericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.ThirtySecondsOver)),
                            configInfo.ConfiguratorAppObject))
                    {
                        frmSideBySideStackingRules.Icon = configInfo.FormIcon;
                        frmSideBySideStackingRules.ShowInTaskbar = false;
                        frmSideBySideStackingRules.ShowDialog();

                        // Only an explicit Cancel result counts as cancelling. Any other way of
                        // closing lets stacking continue.
                        if (frmSideBySideStackingRules.DialogResult == System.Windows.Forms.DialogResult.Cancel)
                        {
                            isCanceled = true;
                        }
                    }
                }
            }

            // If the windowset was duplicated then copy the layout questions over from the old windowset.
            // This had originally been done as part of assiging new mull attributes. Handling
            // duplication later also fits better with the logic (if only questions and not full
            // attributes would be on mulls).

            //If we ran the dialog and had rules (HideStackingRules is false) and the user did not cancel
            //Or, HideStackingRules is true
            //Or, we didn't display (skipGui true)

            //AND... We have a copied windowset

            if (!isCanceled && copiedWindowset != null)
            {
                // Questions are matched by backend name and copied only where the destination has
                // the same question type. A destination with a different type keeps its current
                // answer. AnsweredBy is carried over with each value.
                foreach (Question question in copiedWindowset.LayoutQuestions)
                {
                    Question destinationQuestion = newWindowset.LayoutQuestions[question.BackendName];
                    if ((destinationQuestion != null) && (destinationQuestion.QuestionType == question.QuestionType))
                    {
                        switch (question.QuestionType)
                        {
                            case QuestionTypes.MultiChoiceText:
                            case QuestionTypes.Picture:
                                // Choice answers are found on the destination by the source's
                                // current answer backend name.
                                destinationQuestion.SetCurrentAnswerAndAnsweredBy(destinationQuestion.Answers[question.CurrentAnswerBackendName], question.AnsweredBy);
                                break;
                            case QuestionTypes.Float:
                                destinationQuestion.SetCurrentFloatValueAndAnsweredBy(question.CurrentFloatValue, question.AnsweredBy);
                                break;
                            case QuestionTypes.String:
                                destinationQuestion.SetCurrentStringValueAndAnsweredBy(question.CurrentStringValue, question.AnsweredBy);
                                break;
                        }
                    }
                }
            }

            // Reset before the custom check, so the flag tells only whether custom alignment ran
            // on this call.
            param.DidCustomAlignment = false;
            // Custom point picking runs only when the business layer asks for it and nothing was
            // cancelled so far. A false from DoCustom, meaning the user backed out, becomes a
            // cancel.
            if (!isCanceled && addFormBusinessLogic.PerformSideBySideStackCheckCustom(param))
            {
                isCanceled = !DoCustom(configInfo, addFormBusinessLogic, param.BeforeStackingRulesDisplayed, numericDisplayParameters, param.ChooseNumberWideBeforeStackingType);
                param.DidCustomAlignment = true;
            }

            if (isCanceled)
            {
                // A cancel at any stage, whether in the rules dialog or during custom points, goes
                // to the cancel handler and returns false. Otherwise the finish step runs with
                // true.
                addFormBusinessLogic.PerformUserCanceledSideBySideStack(param);
                return false;
            }
            else
            {
                addFormBusinessLogic.PerformBeforeSideBySideStackFinish(param, true);
                return true;
            }
        }

        /// <summary>
        /// Show the position the new window in section and will allow the user to select custom
        /// mulling places.
        /// </summary>
        /// <param name="BSRDP">
        /// used for getting the number mods at beginning and some other
        /// settings
        /// </param>
        /// <param name="numericDisplayParameters">
        /// used for creating rule copy
        /// used for numeric display of UnitConfigurator
        /// used for dimension defaults display
        /// </param>
        /// <returns>
        /// True on a user succesful mulling process, otherwise false if the user cancel in any way.
        /// </returns>
        public static bool DoCustom(CombinedProductSelectionAndDECConfiguration configInfo, AddFormBusinessLogic addFormBusinessLogic, BeforeStackingRulesDisplayedParameters BSRDP, NumericDisplayParameters numericDisplayParameters, bool chooseNumberWideBeforeStackingType)
        {
            // Loops until the business layer accepts the collected points. Each pass asks the user
            // for a fresh set of points and tries to mull with them; on an error it shows the
            // message and starts over. Returns false only when point collection is cancelled.
            while (true)
            {
                // The normal cursor is shown while the user works in the dialogs, and the wait
                // cursor from the moment the points are handed over for mulling.
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                PointMakerList makers;
                PointList points;
                bool collected = CollectStackingPoints(configInfo, addFormBusinessLogic, BSRDP, numericDisplayParameters, chooseNumberWideBeforeStackingType, out points, out makers);
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                if (!collected)
                {
                    return false;
                }
                // A null or empty string means the mull succeeded. Any text is an error to show
                // the user before asking again.
                string error = BusinessLogicStacking.TryMullUsingCustomStackingPoints(BSRDP.WindowGroup, BSRDP, points, makers, addFormBusinessLogic, chooseNumberWideBeforeStackingType);
                if (string.IsNullOrEmpty(error))
                {
                    break;
                }
                System.Windows.Forms.MessageBox.Show(error, DecGraphicResources.Strings.MullUnit);
            }
            return true;
        }

        /// <summary>
        /// Collects the stacking points using the stacking points form.
        /// </summary>
        private static bool CollectStackingPoints(CombinedProductSelectionAndDECConfiguration configInfo, AddFormBusinessLogic addFormBusinessLogic, BeforeStackingRulesDisplayedParameters bsrdp, NumericDisplayParameters numericDisplayParameters, bool chooseNumberWideBeforeStackingType, out PointList points, out PointMakerList makers)
        {
            // Extra mull details are asked for only outside the steps configurator. In the steps
            // configurator a mull is added without asking.
            bool showInfo = !configInfo.IsStepsConfigurator;

            AWindowGroup windowGroup = bsrdp.WindowGroup;
            AWindowset currentWindowset = bsrdp.LowerWindowset;
            AWindowset newWindowset = bsrdp.NewWindowSet;

            // When the number wide is chosen before the stacking type, the dialog is forced to one
            // more than the new windowset's current number wide. For example, 2 becomes 3.
            int? forceNumberWide = null;

            if (chooseNumberWideBeforeStackingType)
            {
                forceNumberWide = BusinessLogicStacking.GetNewWindowsetNumberWide(bsrdp) + 1;
            }

            // points and makers grow together. Each accepted point adds a PointMaker built from a
            // clone of the selected point, while points keeps the selected point itself. Back
            // removes the last entry of each.
            makers = new PointMakerList();
            points = new PointList();

            StackingPoints dialog;
            // The loop repeats while done is true; the two finishing paths set it to false.
            bool done = true;

            // The dialog is recreated on every pass, and its last location and size are kept here
            // for the next one. A zero width means there was no previous dialog, so the first one
            // opens with its default placement.
            System.Drawing.Point formOldLocation = new System.Drawing.Point();
            System.Drawing.Size formOldSize = new System.Drawing.Size(0, 0);

            do
            {
                dialog = new StackingPoints(currentWindowset, points, configInfo.FormIcon, true, forceNumberWide);

                if (formOldSize.Width > 0)
                {
                    dialog.FormLocation = formOldLocation;
                    dialog.Size = formOldSize;
                }

                dialog.ShowInTaskbar = false;
                dialog.ShowDialog();

                if (dialog.DialogResult != System.Windows.Forms.DialogResult.Cancel)
                {
                    // The first accepted point only starts the run. It gets a maker with no mull,
                    // and the loop asks for the next point.
                    if (points.Count == 0)
                    {
                        if (dialog.SelectedPoint != null)
                        {
                            makers.Add(new PointMaker(dialog.SelectedPoint.CloneMe()));
                            points.Add(dialog.SelectedPoint);
                        }
                    }
                    else
                    {
                        // Finish adds the last point, if one is selected, and ends the loop.
                        if (dialog.PressedFinish)
                        {
                            if (dialog.SelectedPoint != null)
                            {
                                makers.Add(new PointMaker(dialog.SelectedPoint.CloneMe()));
                                points.Add(dialog.SelectedPoint);
                            }
                            done = false;
                        }
                        else
                        {
                            //single mull
                            if (dialog.SelectedPoint != null)
                            {
                                // Any later point that is not a finish becomes a mull position,
                                // and a mull for the new windowset is created for it first.
                                Mull newMull = addFormBusinessLogic.CreateMullForStacking(windowGroup, newWindowset);


                                bool addPoint = true;

                                if (showInfo)
                                {

                                    // The mull details dialog can add another point, end the run
                                    // here, or reject the point. It uses the same
                                    // ThirtySecondsOver display parameters as the rules dialog.
                                    StackingMull mullingInfo = new StackingMull(newWindowset, newMull, configInfo.ConfiguratorAppConfig, new NumericDisplayParameters(configInfo.DisplayMeasurementType, numericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.ThirtySecondsOver)));
                                    mullingInfo.Icon = configInfo.FormIcon;
                                    mullingInfo.ShowInTaskbar = false;
                                    mullingInfo.ShowDialog();
                                    if (mullingInfo.DialogResult == System.Windows.Forms.DialogResult.OK)
                                    {
                                        if (mullingInfo.AddAnother)
                                        {
                                            // The maker carries the new mull and the
                                            // RemoveFromBoth choice. When it reports SplitMull,
                                            // its point is moved left by half the mull value. For
                                            // example, X at 100 with a mull value of 2 becomes 99.
                                            PointMaker maker = new PointMaker(dialog.SelectedPoint.CloneMe(), newMull, mullingInfo.RemoveFromBoth);
                                            makers.Add(maker);
                                            if (maker.SplitMull)
                                            {
                                                maker.Point.X = Convert.ToSingle(maker.Point.X - (maker.Mull.Value / 2));
                                            }
                                        }
                                        else
                                        {
                                            //add a last pointmaker.
                                            makers.Add(new PointMaker(dialog.SelectedPoint.CloneMe()));
                                            // Choosing not to add another closes the run with a
                                            // plain maker for this point. The point itself is
                                            // still added below.
                                            done = false;
                                        }
                                    }
                                    else
                                    {
                                        // Any result other than OK drops this point. No maker and
                                        // no point are added, and the dialog is shown again.
                                        addPoint = false;
                                    }
                                }
                                else
                                {
                                    // In the steps configurator, a mull is automatically added to the left
                                    PointMaker maker = new PointMaker(dialog.SelectedPoint.CloneMe(), newMull, true);
                                    // The maker is created with true, and its point is shifted
                                    // left by half the mull value every time, without asking the
                                    // user.
                                    makers.Add(maker);
                                    maker.Point.X = Convert.ToSingle(maker.Point.X - (maker.Mull.Value / 2));
                                }

                                if (addPoint)
                                {
                                    points.Add(dialog.SelectedPoint);
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Back undoes the most recent point and maker pair. Any other cancel clears
                    // both lists and ends collection with false.
                    if (dialog.PressedBack)
                    {
                        points.RemoveAt(points.Count - 1);
                        makers.RemoveAt(makers.Count - 1);
                    }
                    else
                    {
                        makers.Clear();
                        points.Clear();
                        return false;
                    }
                }
                if (dialog != null)
                {
                    // Location and size are saved before the dialog is disposed, so the next
                    // dialog can reuse them.
                    formOldLocation = dialog.FormLocation;
                    formOldSize = dialog.FormSize;
                    dialog.Dispose();
                    dialog = null;
                }
            } while (done);
            // Reached only after a finishing path has ended the loop.
            return true;
        }

        /// <summary>
        /// Creates the visualization control for the product photos. Returns null when
        /// there are no drawings or when running in a subconfigurator.
        /// </summary>
        public static VisualizationControl SetupProductPhotos(DrawingSectionList availableDrawings, int currentConfigurationBrandID, CombinedProductSelectionAndDECConfiguration configInfo, bool inSubConfigurator, ResourceDictionary currentStyles, Collection<ResourceDictionary> mergedDictionary)
        {
            // Returns null for a null or empty drawing list, or inside a subconfigurator, before
            // any brand lookup is made.
            if (((availableDrawings == null) || (availableDrawings.Count == 0)) || (inSubConfigurator))
            {
                return null;
            }

            int productPhotosBrandID = currentConfigurationBrandID;

            // Both the images path and the visualization text come from the data access entry of
            // the current configuration's brand.
            string brandFilePath = configInfo.AllDataAccess.All[productPhotosBrandID].ConfiguratorImagesPath;

            string visualizationText = configInfo.AllDataAccess.All[productPhotosBrandID].ParadigmPlusAppConfig.VisualizationText;

            VisualizationControl visualization = null;

            // The single style dictionary is preferred. The merged dictionaries are used only when
            // it is null.
            if (currentStyles != null)
            {
                visualization = new VisualizationControl(availableDrawings, visualizationText, currentStyles, brandFilePath);
            }
            else
            {
                visualization = new VisualizationControl(availableDrawings, visualizationText, mergedDictionary, brandFilePath);
            }

            return visualization;
        }

        /// <summary>
        /// Returns whether the mull unit button can be displayed.
        /// </summary>
        public static bool CanMullUnit(AWindowGroup windowGroup, bool wasBooked, CombinedProductSelectionAndDECConfiguration configInfo, DrawingContainer ctrlDrawingContainer)
        {
            // The rotated-image flag counts only once the drawing container is initialized; before
            // that it is passed as false.
            return BusinessLogicDEC.CanMullUnit(windowGroup, wasBooked, configInfo.AddingStandard, configInfo.AddingWindowSetStandard, ((ctrlDrawingContainer.DrawingContainerInitialized) && (ctrlDrawingContainer.ImageIsRotated)), configInfo.User, configInfo.Debug);                   
        }

        /// <summary>
        /// Runs an optional post-processing plugin over the window group. Returns true when no
        /// plugin is configured or it reports no data, and otherwise whatever the plugin's Run
        /// returns. Errors while loading or creating the plugin reach the caller.
        /// </summary>
        public static bool DoPostProcess(AWindowGroup windowGroup, System.Drawing.Icon formIcon, string postProcessAssembly, string postProcessClass, string postProcessAssemblyLocation)
        {
            bool result = true;
            AConfiguratorPostProcess configPostProcess = CreatePostProcessDLL(postProcessAssembly, postProcessClass, postProcessAssemblyLocation);
            if (configPostProcess != null)
            {
                // The plugin is given the icon and window group before it is asked whether it has
                // data.
                configPostProcess.Initialize(formIcon, windowGroup);
                if (configPostProcess.HaveDataToProcess)
                {
                    result = configPostProcess.Run();
                }
            }

            return result;
        }

        /// <summary>
        /// Creates the post process object from the configured assembly and class.
        /// </summary>
        private static AConfiguratorPostProcess CreatePostProcessDLL(string postProcessAssembly, string postProcessClass, string postProcessAssemblyLocation)
        {
            AConfiguratorPostProcess configPostProcess = null;
            // Both the assembly name and the class name must be non-blank; otherwise no plugin is
            // created and null is returned.
            if ((!String.IsNullOrWhiteSpace(postProcessAssembly)) && (!String.IsNullOrWhiteSpace(postProcessClass)))
            {
                string assemblyPostProcess = postProcessAssembly;
                string classPostProcess = postProcessClass;

                System.Reflection.Assembly assembly;
                // With a location, the assembly is loaded from that file path; without one, it is
                // loaded by its name.
                if (!String.IsNullOrWhiteSpace(postProcessAssemblyLocation))
                {
                    assembly = System.Reflection.Assembly.LoadFrom(postProcessAssemblyLocation);
                }
                else
                {
                    assembly = System.Reflection.Assembly.Load(assemblyPostProcess);
                }

                if (assembly != null)
                {
                    // The class name is matched ignoring case and must name a type deriving from
                    // AConfiguratorPostProcess, or the cast fails. A null instance, such as when
                    // no type has that name, becomes an ApplicationException naming the assembly
                    // and class.
                    configPostProcess = (AConfiguratorPostProcess)assembly.CreateInstance(classPostProcess, true);
                    if (configPostProcess == null)
                    {
                        throw new ApplicationException("Could not create object " + assemblyPostProcess + "." + classPostProcess);
                    }
                }
            }
            return configPostProcess;
        }

        public static AnswerControlWPF CreateAnswerControl(QuestionInformation question, bool displayHover, CombinedProductSelectionAndDECConfiguration configInfo, ResourceDictionary styles, Collection<ResourceDictionary> mergedDictionary, AnswerPredictionParameters answerPredictionParams, ZALDETIA.CommonLibrary.Quotation.clsQuotation clonedQuote, NumericDisplayParameters numericDisplayParameters, List<QuestionSectionInformation> questionSections, QuoteClonedEventHandler quoteClonedDelegate, bool inStepConfigurator)
        {
            // Builds one answer control and wires its QuoteCloned event to the caller's handler.
            // Styles go on after the question is set, preferring the single dictionary over the
            // merged list; with both null, no styles are applied.
            AnswerControlWPF ctrlQuotationLineItem = new AnswerControlWPF(configInfo, displayHover, inStepConfigurator, answerPredictionParams, clonedQuote, numericDisplayParameters, questionSections);
            ctrlQuotationLineItem.QuoteCloned += quoteClonedDelegate;

            ctrlQuotationLineItem.Question = question;
            // Locked questions get a control that cannot take focus and has its cursor cleared.
            if (question.IsLocked)
            {
                ctrlQuotationLineItem.Focusable = false;
                ctrlQuotationLineItem.Cursor = null;
            }

            if (styles != null)
            {
                ctrlQuotationLineItem.SetStyles(styles);
            }
            else if (mergedDictionary != null)
            {
                ctrlQuotationLineItem.ApplyDictionaryStyles(mergedDictionary);
            }
            return ctrlQuotationLineItem;
        }

        /// <summary>
        /// loads images off disk for all answers for a question in BackgroundWorker.DoWork
        /// </summary>
        public static void LoadImageBackground(BackgroundWorker worker, List<BaseAnswerControlWPF> answerImages, int questionBrandID, ThreadCultureParameters applicationCulture, CombinedProductSelectionAndDECConfiguration configInfo, ref System.Windows.Forms.ImageList staticImages, ref string imagesFolderPath, ref string imagesLocalizedFolderPath, bool includeInfoLinks)
        {
            // set the culture since new thread will not have one
            ConfigurationSessionHelper.SetWorkerThreadCultureInfo(applicationCulture);

            // Answers are handled in list order. Each one gets its main image, its overlay and, if
            // wanted, its info link icon before the next starts. A cancel request is checked after
            // the image step, so an answer whose image was set may not get its info link.
            foreach (BaseAnswerControlWPF oNextImageData in answerImages)
            {
                AnswerTag answer = oNextImageData.AnswerTag;

                HardcodedImageType eHardcodedImageType = HardcodedImageType.None;

                string answerImagePath = null;
                Stream imageStream = null;

                string imageFileOverride;

                // The override file name, stream and hard-coded type are read together. A file
                // name takes priority over a stream, and the hard-coded type is used only when
                // neither gives an image.
                imageFileOverride = answer.HelpImageRespectingOverrides;
                imageStream = answer.HelpImageStream;
                eHardcodedImageType = answer.HelpImageHardCodedType;

                if (!String.IsNullOrEmpty(imageFileOverride))
                {
                    // The override file name is joined with a backslash to the answer's image base
                    // path for the question's brand.
                    answerImagePath = BusinessLogicQandA.GetAnswerImageBasePath(answer, configInfo.AllDataAccess, questionBrandID) + "\\" + imageFileOverride;
                }

                SetAnswerImageFromBackgroundThread(oNextImageData, answerImagePath, eHardcodedImageType, imageStream, worker, configInfo, ref staticImages, ref imagesFolderPath, ref imagesLocalizedFolderPath);
                // worker may be null; every cancel check in these helpers allows for that.
                if ((worker != null) && (worker.CancellationPending))
                {
                    return;
                }

                //support info links
                if (includeInfoLinks)
                {
                    AddInfoLinksOrSelectiveHover(configInfo, answer, oNextImageData, questionBrandID, worker, ref staticImages, ref imagesFolderPath, ref imagesLocalizedFolderPath);
                }
            }
        }


        /// <summary>
        /// Loads the answer image from the file system or the given stream and hands it to the
        /// answer control on its dispatcher. If neither can be loaded, a hard coded image is shown
        /// together with a tool tip describing the failure. Finally the image overlay, if any, is set.
        /// This runs on a background thread in the BackgroundWorker DoWork handler.
        /// </summary>
        private static void SetAnswerImageFromBackgroundThread(BaseAnswerControlWPF oNextImageData, string ImageLocationOnFileSystem, HardcodedImageType eHardcodedImageType, Stream oImageStream, BackgroundWorker worker, CombinedProductSelectionAndDECConfiguration configInfo, ref System.Windows.Forms.ImageList staticImages, ref string imagesFolderPath, ref string imagesLocalizedFolderPath)
        {
            // Stays null unless a file fails to load or cannot be found. When set, it becomes the
            // tool tip shown with the stop image.
            string sFailureToolTip = null;
            if (!String.IsNullOrEmpty(ImageLocationOnFileSystem))
            {
                // A file path clears the hard-coded type first, so the fallback image below is
                // used only if this load fails.
                eHardcodedImageType = HardcodedImageType.None;

                if (System.IO.File.Exists(ImageLocationOnFileSystem))
                {
                    // FullName gives an absolute path, which the Uri inside
                    // LoadImageFromFileLocation needs.
                    string imageFileToLoad = new System.IO.FileInfo(ImageLocationOnFileSystem).FullName;

                    try
                    {
                        BitmapImage loadedBitmap = LoadImageFromFileLocation(imageFileToLoad);

                        //when ConfigPagePanel's ControlRemoved event gets handled,
                        //it cancels workers like this one.
                        if ((worker != null) && (worker.CancellationPending))
                        {
                            return;
                        }

                        SetCombinedConfiguratorAnswerImageDelegate SetAnswerImage = new SetCombinedConfiguratorAnswerImageDelegate(oNextImageData.SetImage);
                        // BeginInvoke queues SetImage on the control's own thread without waiting.
                        // The bitmap is frozen, so it can be handed across threads.
                        oNextImageData.Dispatcher.BeginInvoke(SetAnswerImage, loadedBitmap, false);
                    }
                    catch (Exception e)
                    {
                        // A load failure is shown through the stop image, with the file name and
                        // the exception message in the tool tip.
                        eHardcodedImageType = HardcodedImageType.StopImage;
                        sFailureToolTip = String.Format(DecGraphicResources.Strings.FailedToLoadFile, imageFileToLoad, e.Message);
                    }
                }
                else
                {
                    eHardcodedImageType = HardcodedImageType.StopImage;

                    // For the tool tip, forward slashes are turned into backslashes and the path
                    // is resolved to a full path; if resolving throws, the requested text is kept.
                    // When both match, one path is shown, otherwise both. For example, a relative
                    // Images\a.png resolves against the current directory and gives the two-path
                    // message.
                    string requested = ImageLocationOnFileSystem.Replace('/', '\\');
                    string resolved = requested;
                    try
                    {
                        resolved = new System.IO.FileInfo(resolved).FullName;
                    }
                    catch
                    {
                    }

                    if (String.Equals(requested, resolved, StringComparison.OrdinalIgnoreCase))
                    {
                        sFailureToolTip = String.Format(DecGraphicResources.Strings.FailedToFindFile, requested);
                    }
                    else
                    {
                        sFailureToolTip = String.Format(DecGraphicResources.Strings.FailedToFindFileTwoPaths, requested, resolved);
                    }
                }
            }
            else if (oImageStream != null)
            {
                // With no file path, the stream is loaded directly. A failure falls back to the
                // stop image, without a tool tip.
                eHardcodedImageType = HardcodedImageType.None;

                try
                {
                    BitmapImage bit = new BitmapImage();
                    bit.BeginInit();
                    bit.StreamSource = oImageStream;
                    bit.EndInit();
                    bit.Freeze();

                    //when ConfigPagePanel's ControlRemoved event gets handled,
                    //it cancels workers like this one.
                    if ((worker != null) && (worker.CancellationPending))
                    {
                        return;
                    }

                    SetCombinedConfiguratorAnswerImageDelegate SetAnswerImage = new SetCombinedConfiguratorAnswerImageDelegate(oNextImageData.SetImage);
                    oNextImageData.Dispatcher.BeginInvoke(SetAnswerImage, bit, false);
                }
                catch
                {
                    eHardcodedImageType = HardcodedImageType.StopImage;
                }
            }

            //when ConfigPagePanel's ControlRemoved event gets handled,
            //it cancels workers like this one.
            if ((worker != null) && (worker.CancellationPending))
            {
                // Returning here also skips the fallback image and the overlay search for this
                // answer.
                return;
            }

            // Any remaining hard-coded type, whether passed in or set by a failure above, is drawn
            // from the shared image list as PNG. Errors here are swallowed, so the caller's loop
            // goes on to the next answer.
            if (eHardcodedImageType != HardcodedImageType.None)
            {
                try
                {
                    // staticImages is passed by ref, so whatever list GetHardCodedImage sets up
                    // stays with the caller across answers.
                    oImageStream = BusinessLogicQandA.GetHardCodedImage(eHardcodedImageType, ImageFormat.Png, ref staticImages);

                    // have to reset to beginning of image data or we won't be able to load it
                    oImageStream.Position = 0;

                    // Create source.
                    BitmapImage bit = new BitmapImage();

                    // BitmapImage properties must be set in a BeginInit/EndInit block.
                    bit.BeginInit();
                    bit.StreamSource = oImageStream;
                    bit.EndInit();

                    // Freeze() is important to prevent CROSS INVALID THREAD problems.
                    bit.Freeze();

                    SetCombinedConfiguratorAnswerImageDelegate SetAnswerImage = new SetCombinedConfiguratorAnswerImageDelegate(oNextImageData.SetImage);
                    oNextImageData.Dispatcher.BeginInvoke(SetAnswerImage, bit, false);

                    if (sFailureToolTip != null)
                    {
                        // The tool tip is also set through the dispatcher, because a control's
                        // properties may only be changed on its own thread.
                        oNextImageData.Dispatcher.BeginInvoke(new Action(() => oNextImageData.ToolTip = sFailureToolTip));
                    }
                }
                catch
                {
                }
            }

            //Handle image overlay creation
            IOperationResult resultOfSearchTask = SearchImageOverlay(oNextImageData, configInfo, ref imagesFolderPath, ref imagesLocalizedFolderPath);
            // The overlay search runs after the main image for every answer, including ones that
            // fell back to the stop image. A failed search just skips the overlay; a file that
            // vanished since the search gives a null bitmap.
            if (resultOfSearchTask.Success)
            {
                ProdNodeImageOverlayResult prodNodeImageOverlayResult = (ProdNodeImageOverlayResult)resultOfSearchTask;

                BitmapImage loadedBitmap = RenderOverlayImage(prodNodeImageOverlayResult.ImageFileLocation);

                SetCombinedConfiguratorOverlayImageDelegate SetOverlayImage = new SetCombinedConfiguratorOverlayImageDelegate(oNextImageData.SetOverlayImage);
                oNextImageData.Dispatcher.BeginInvoke(SetOverlayImage, loadedBitmap);
            }
        }

        /// <summary>
        /// Adds, through the control's dispatcher, the selective hover icon and the info link icon
        /// or image for one answer. The info link step is skipped when the hover icon takes its
        /// place.
        /// </summary>
        private static void AddInfoLinksOrSelectiveHover(CombinedProductSelectionAndDECConfiguration configInfo, AnswerTag answerTag, BaseAnswerControlWPF nextImageData, int questionBrandID, BackgroundWorker worker, ref System.Windows.Forms.ImageList staticImages, ref string imagesFolderPath, ref string imagesLocalizedFolderPath)
        {
            bool selectiveAnswerHoverRequired = false;

            if (DoesThisAnswerNeedToDisplayImageHoverIcon(configInfo, answerTag))
            {
                CombinedProductSelectionAndDEC.AddAnswerIcon addIcon = new CombinedProductSelectionAndDEC.AddAnswerIcon(nextImageData.AddIcon);
                nextImageData.Dispatcher.BeginInvoke(addIcon, ImageTypes.SelectiveAnswerHover, null);
                selectiveAnswerHoverRequired = true;
            }

            // The info link is skipped only when the hover icon was added and the info link URL
            // points to an image file. In every other case it is processed.
            if (!selectiveAnswerHoverRequired || !BusinessLogicDEC.IsInfoLinkURLImageFile(answerTag.InfoLinkURLRespectingOverrides))
            {
                string iconPathName = String.Empty;
                if (answerTag.InfoLinkDefinedRespectingOverrides() == true)
                {
                    string baseImageFolderPath = BusinessLogicQandA.GetAnswerImageBasePath(answerTag, configInfo.AllDataAccess, questionBrandID);

                    //Case where Icon path is not defined or does not exist then use the default configurator Infolink Icon URL
                    if (!answerTag.InfoLinkIconDefinedRespectingOverrides() || !File.Exists(Path.Combine(baseImageFolderPath, answerTag.InfoLinkIconURLRespectingOverrides.TrimStart("\\/".ToCharArray()))))
                    {
                        // A missing custom icon, or one whose file is absent, is replaced by the
                        // configured default icon URL. That URL is written into the answer's
                        // overrides, so later reads of the icon URL see it.
                        answerTag.OverriddenProperties.InfoLinkIconURL = configInfo.ConfiguratorAppConfig.DefaultInfolinkIconURL;

                        if (!File.Exists(Path.Combine(baseImageFolderPath, answerTag.OverriddenProperties.InfoLinkIconURL.TrimStart("\\/".ToCharArray()))))
                        {
                            // If the default is not found under the answer's image folder, it is
                            // looked for one folder up by prefixing ..\ to it. No further check is
                            // made.
                            answerTag.OverriddenProperties.InfoLinkIconURL = "..\\" + answerTag.OverriddenProperties.InfoLinkIconURL;
                        }
                    }
                    // Leading slashes are trimmed because Path.Combine drops the base folder when
                    // the second part is rooted.
                    iconPathName = Path.Combine(baseImageFolderPath, answerTag.InfoLinkIconURLRespectingOverrides.TrimStart("\\/".ToCharArray()));
                }

                BitmapImage loadedBitmap = null;
                // An empty iconPathName, meaning no info link, fails this check and leaves the
                // bitmap null.
                if (File.Exists(iconPathName))
                {

                    string imageFileToLoad = new FileInfo(iconPathName).FullName;

                    loadedBitmap = LoadImageFromFileLocation(imageFileToLoad);

                    if ((worker != null) && (worker.CancellationPending))
                    {
                        return;
                    }
                }

                // Since iconPathName is set whenever an info link is defined, this passes for any
                // info link even when its icon file was missing. Without an info link, nothing is
                // added.
                if ((loadedBitmap != null) || !string.IsNullOrWhiteSpace(iconPathName))
                {
                    // OnImage adds the icon, which may be null, onto the answer image. Otherwise
                    // the icon is set as the image with the flag true, using the built-in i.png
                    // resource when no file was loaded.
                    if (configInfo.ConfiguratorAppConfig.DefaultInfolinkIconDrawLocation == InfolinkIconDrawLocation.OnImage)
                    {
                        CombinedProductSelectionAndDEC.AddAnswerIcon addIcon = new CombinedProductSelectionAndDEC.AddAnswerIcon(nextImageData.AddIcon);
                        nextImageData.Dispatcher.BeginInvoke(addIcon, ImageTypes.InfoLink, loadedBitmap);
                    }
                    else
                    {
                        if (loadedBitmap == null)
                        {
                            loadedBitmap = new BitmapImage(new Uri("pack://application:,,,/DecGraphic;component/resources/i.png"));
                            loadedBitmap.Freeze();
                        }
                        SetCombinedConfiguratorAnswerImageDelegate overlaySetAnswerImage = new SetCombinedConfiguratorAnswerImageDelegate(nextImageData.SetImage);
                        nextImageData.Dispatcher.BeginInvoke(overlaySetAnswerImage, loadedBitmap, true);
                    }
                }
            }
        }

        private static bool DoesThisAnswerNeedToDisplayImageHoverIcon(CombinedProductSelectionAndDECConfiguration configInfo, AnswerTag answerTag)
        {
            // True only when selective hover is switched on in configuration, enabled for this
            // answer, and the answer allows hover.
            return configInfo.ConfiguratorAppConfig.EnableSelectiveAnswerImageHover && BusinessLogicDEC.IsSelectiveAnswerHoverEnabled(configInfo.ConfiguratorAppConfig, answerTag) && answerTag != null && answerTag.CanDisplayHover;
        }

        /// <summary>
        /// Loads and freezes a bitmap from an absolute file path; new Uri rejects relative paths,
        /// which is why callers pass FileInfo.FullName. The frozen image can then be handed to the
        /// UI thread.
        /// </summary>
        private static BitmapImage LoadImageFromFileLocation(string imageLocation)
        {
            Uri uri = new Uri(imageLocation);

            BitmapImage answerImageBitmap = new BitmapImage();
            answerImageBitmap.BeginInit();
            answerImageBitmap.UriSource = uri;
            answerImageBitmap.EndInit();
            answerImageBitmap.Freeze();

            return answerImageBitmap;
        }

        /// <summary>
        /// Loads the same way as LoadImageFromFileLocation, but returns null for an empty or
        /// missing file instead of failing.
        /// </summary>
        private static BitmapImage RenderOverlayImage(string imageFileToLoad)
        {
            BitmapImage bitMap = null;

            if (!string.IsNullOrEmpty(imageFileToLoad) && File.Exists(imageFileToLoad))
            {
                bitMap = new BitmapImage();
                bitMap.BeginInit();
                bitMap.UriSource = new Uri(imageFileToLoad);
                bitMap.EndInit();
                bitMap.Freeze();
            }

            return bitMap;
        }

        /// <summary>
        /// Returns a ProdNodeImageOverlayResult in every case: success with the file path, or
        /// failure with a message. Exceptions are caught and returned as text, so callers only need
        /// to test Success.
        /// </summary>
        private static IOperationResult SearchImageOverlay(BaseAnswerControlWPF imageData, CombinedProductSelectionAndDECConfiguration configInfo, ref string imagesFolderPath, ref string imagesLocalizedFolderPath)
        {
            IImageOverlaySearcher imageOverlaySearcherStrategy;
            string possibleIssueRunningImageSearch = IsImageOverlaySupported(imageData, out imageOverlaySearcherStrategy);
            // IsImageOverlaySupported returns an empty string exactly when it sets a searcher, so
            // this stops every unsupported answer.
            if (!string.IsNullOrEmpty(possibleIssueRunningImageSearch) && imageOverlaySearcherStrategy == null)
            {
                return new ProdNodeImageOverlayResult(false, possibleIssueRunningImageSearch);
            }

            // A missing repository, or one with no data loaded, ends the search before any
            // criteria are built.
            if (configInfo.ProdNodeImageOverlayRepository == null || !configInfo.ProdNodeImageOverlayRepository.IsDataLoaded)
            {
                return new ProdNodeImageOverlayResult(false, DecGraphicResources.Strings.No_Data_Loaded_Into_Repository);
            }

            try
            {
                // The searcher picked for the answer's image kind turns the control into brand,
                // tree node and node type criteria for the repository lookup.
                IImageOverlaySearchCriteria searchCriteria = imageOverlaySearcherStrategy.GetImageOverlaySearchData((AnswerControlWPF)imageData);

                if (searchCriteria == null)
                {
                    return new ProdNodeImageOverlayResult(false, "Unable to determine search criteria.");
                }

                string imageFileName = configInfo.ProdNodeImageOverlayRepository.GetProductNodeImageOverlayFileName(searchCriteria.BrandId, searchCriteria.TreeNodeId, searchCriteria.NodeType);

                if (string.IsNullOrEmpty(imageFileName))
                {
                    return new ProdNodeImageOverlayResult(false, string.Format(CultureInfo.CurrentCulture, DecGraphicResources.Strings.No_Image_Overlay_Found, searchCriteria.BrandId, searchCriteria.TreeNodeId, searchCriteria.NodeType));
                }

                // The repository gives only a file name. The file is then looked for on disk, in
                // the localized images folder first and then in the main one.
                string found = FindOverlayImage(imageFileName, ref imagesFolderPath, ref imagesLocalizedFolderPath, configInfo);

                if (string.IsNullOrEmpty(found))
                {
                    return new ProdNodeImageOverlayResult(false, string.Format(CultureInfo.CurrentCulture, DecGraphicResources.Strings.Image_Overlay_File_Not_Found_on_Disk, imageFileName));
                }

                return new ProdNodeImageOverlayResult(true, string.Empty, found);
            }
            catch (Exception ex)
            {
                return new ProdNodeImageOverlayResult(false, ex.ToString());
            }
        }

        /// <summary>
        /// The folder paths are filled on first use and kept by the caller through ref, so later
        /// calls skip the setup. An empty main path triggers the setup again.
        /// </summary>
        private static string FindOverlayImage(string imageFileName, ref string imagesFolderPath, ref string imagesLocalizedFolderPath, CombinedProductSelectionAndDECConfiguration configInfo)
        {
            // Idea was taken from inside BusinessLogicQandA.GetHardCodedImage().
            if (string.IsNullOrEmpty(imagesFolderPath))
            {
                SetImagesFolderPath(configInfo, ref imagesFolderPath, ref imagesLocalizedFolderPath);
            }

            // First check in the Localized\\Images folder.
            if (!string.IsNullOrEmpty(imagesLocalizedFolderPath))
            {
                string found = CheckIfImageExists(imagesLocalizedFolderPath, imageFileName);

                if (!string.IsNullOrEmpty(found))
                {
                    return found; // If we find it then, no need to check in next sub folder.
                }
            }

            // Then we fall back to the the main Images folder.
            return CheckIfImageExists(imagesFolderPath, imageFileName);
        }

        private static string CheckIfImageExists(string directory, string imageFileName)
        {
            // Returns the combined path when the file exists, or an empty string. A leading
            // backslash is trimmed so Path.Combine keeps the directory: \a.png under Images gives
            // Images\a.png rather than \a.png.
            string fileToSearch = Path.Combine(directory, imageFileName.TrimStart('\\'));

            if (!File.Exists(fileToSearch)) return string.Empty;

            return fileToSearch;
        }

        private static void SetImagesFolderPath(CombinedProductSelectionAndDECConfiguration configInfo, ref string imagesFolderPath, ref string imagesLocalizedFolderPath)
        {
            bool usePKImagesFolderForOverlayImages = false;

            // Folders are resolved from the entry assembly's directory, not from the assembly that
            // holds this code.
            string executableLocation = Directory.GetParent(Assembly.GetEntryAssembly().Location).ToString();

            // A missing, empty or unparsable global setting leaves the flag false. bool.TryParse
            // accepts only true or false, in any case.
            string strUsePKImagesFolderForOverlayImages = configInfo.CenterpointApplicationObject.DataAccess.GetGlobalSetting("UsePKImagesFolderForOverlayImages");
            if (!string.IsNullOrEmpty(strUsePKImagesFolderForOverlayImages))
            {
                bool.TryParse(strUsePKImagesFolderForOverlayImages, out usePKImagesFolderForOverlayImages);
            }

            if (usePKImagesFolderForOverlayImages)
            {
                // This option uses a single folder and never sets a localized folder.
                imagesFolderPath = Path.Combine(executableLocation, "Configurators\\PP\\Images");
            }
            else
            {
                imagesFolderPath = Path.Combine(executableLocation, "Images");

                string currentCulture = Thread.CurrentThread.CurrentCulture.Name;
                // en-US uses the main folder alone. Any other culture adds
                // Localizations\<culture>\Images under the executable folder; for example, fr-CA
                // gives Localizations\fr-CA\Images.
                if (!currentCulture.Equals("en-US"))
                {
                    string localizationFolder = Path.Combine(executableLocation, "Localizations");
                    localizationFolder = Path.Combine(localizationFolder, currentCulture);

                    imagesLocalizedFolderPath = Path.Combine(localizationFolder, "Images");
                }
            }
        }

        /// <summary>
        /// Returns an empty string and a searcher for the four supported image kinds, or a message
        /// and a null searcher otherwise.
        /// </summary>
        private static string IsImageOverlaySupported(BaseAnswerControlWPF imageData, out IImageOverlaySearcher searcher)
        {
            searcher = null;

            AnswerControlWPF answerControlWpf = imageData as AnswerControlWPF;
            if (answerControlWpf == null)
            {
                return "Unable to cast into AnswerControlWPF type.";
            }

            if (answerControlWpf.AnswerTag == null)
            {
                return "AnserTag is null";
            }

            if (!answerControlWpf.AnswerTag.ProductTreeImageKind.HasValue)
            {
                return "Unable to determine the type of ProductTreeImage.";
            }

            // Equals on the nullable compares the held value, so each branch matches exactly one
            // kind.
            if (answerControlWpf.AnswerTag.ProductTreeImageKind.Equals(ProductTreeImageType.TreeNode))
            {
                searcher = new TreeNodeSearcher();
            }
            else if (answerControlWpf.AnswerTag.ProductTreeImageKind.Equals(ProductTreeImageType.WindowSet))
            {
                searcher = new WindowSetSearcher();
            }
            else if (answerControlWpf.AnswerTag.ProductTreeImageKind.Equals(ProductTreeImageType.Brand))
            {
                searcher = new BrandNodeSearcher();
            }
            else if (answerControlWpf.AnswerTag.ProductTreeImageKind.Equals(ProductTreeImageType.SeriesFamily))
            {
                searcher = new SeriesFamilyNodeSearcher();
            }
            else
            {
                return "Image overlay is only supported for ProductTreeImageTypes of TreeNode, WindowSet, Brand, and SeriesFamily";
            }

            return string.Empty;
        }


        /// <summary>
        /// Builds the answer controls for one question and reports the selected one, if any.
        /// Product tree questions get tree nodes, window sets, quick codes and part nodes;
        /// MyFavorites gets a single filtering control; every other question gets one control per
        /// answer from the business layer. Afterwards, lists of AnswerControlWPF are resized to one
        /// common size. showDimensionGrid is returned false on every path.
        /// </summary>
        public static List<BaseAnswerControlWPF> RefreshQuestionAnswers(QuestionInformation question, 
            out BaseAnswerControlWPF selectedAnswer, CombinedProductSelectionAndDECConfiguration configInfo, 
            ResourceDictionary styles, ref Favorites favorites, NumericDisplayParameters numericDisplayParameters, 
            bool callWidthDimensionUsesDiffersBreakout, bool callHeightDimensionUsesDiffersBreakout, 
            ProductTreeInfo productTree, QuestionSectionInformation productSelectionSection, 
            out bool showDimensionGrid, Collection<ResourceDictionary> mergedDictionary, 
            AnswerPredictionParameters answerPredictionParams, ZALDETIA.CommonLibrary.Quotation.clsQuotation clonedQuote, 
            List<QuestionSectionInformation> questionSections, 
            QuoteClonedEventHandler quoteClonedDelegate, bool inStepConfigurator, int productImageSize, int answerImageSize)
        {
            selectedAnswer = null;
            List<BaseAnswerControlWPF> newAnswers = new List<BaseAnswerControlWPF>();

            showDimensionGrid = false;

            if (BusinessLogicReconstruction.IsProductTreeQuestion(question.QuestionClass))
            {
                // Handle quick codes and windowset questions
                AddTreeNodesWindowSetsQuickCodes(question, ref selectedAnswer, newAnswers, configInfo, productTree, productSelectionSection, styles, mergedDictionary, answerPredictionParams, clonedQuote, numericDisplayParameters, questionSections, quoteClonedDelegate, inStepConfigurator);                

                // Handle Parts question
                if (question.PartsTreeNodeAnswers != null)
                {
                    // Each part node becomes an answer whose images come from the part images
                    // folder of the node's brand.
                    foreach (NormalTreeNode treeNode in question.PartsTreeNodeAnswers)
                    {
                        int brandID = treeNode.BrandID;
                        WeltaRia.BusinessLogic.TreeNodeInTree partTreeImage = new WeltaRia.BusinessLogic.TreeNodeInTree();
                        partTreeImage.DisplayName = treeNode.DisplayName;

                        //find the brand of the part tree node so the image path matches that brand
                        foreach (Brand brand in configInfo.Brands)
                        {
                            if (brand.BrandID == brandID)
                            {
                                // The brand backend name is put in front of Images. With backend
                                // Abc, a path ending in \Images\ becomes one ending in \AbcImages,
                                // since the replace consumes the trailing backslash. A brand
                                // missing from the list leaves ImageBasePath unset.
                                partTreeImage.ImageBasePath = configInfo.PartsImagesPath.Replace("Images\\", brand.BackendName + "Images");
                                break;
                            }
                        }
                        partTreeImage.ImageRelativePath = treeNode.ImageRelativePath;
                        partTreeImage.Type = ProductTreeImageType.PartTreeNode;

                        AnswerControlWPF ctrlQuotationLineItemPart = CreateAnswerControl(question, false, configInfo, styles, mergedDictionary, answerPredictionParams, clonedQuote, numericDisplayParameters, questionSections, quoteClonedDelegate, inStepConfigurator);
                        AnswerTag answerTag = new AnswerTag();

                        answerTag.AnswerText = treeNode.DisplayName;
                        // The node's Tag must be a PartTreeNode; its tool tip becomes the answer's
                        // additional info.
                        answerTag.AdditionalInfo = ((ZALDETIA.PartsConfigurator.PartTreeNode)treeNode.Tag).ToolTip;
                        answerTag.TreeNode = treeNode;
                        answerTag.ProductTreeImageKind = partTreeImage.Type;
                        answerTag.IntID = null;
                        answerTag.BrandID = answerTag.TreeNode.BrandID;
                        answerTag.ProductTreeImage = partTreeImage;
                        // Part answers never show the selective hover icon.
                        answerTag.CanDisplayHover = false;

                        ctrlQuotationLineItemPart.AnswerTag = answerTag;
                        ctrlQuotationLineItemPart.SetOverallSize(productImageSize, false);

                        // A later matching part replaces any earlier selection, including one made
                        // by the tree node pass, so the last match wins.
                        if (BusinessLogicQandA.ProductTreeQuestionAnswerMatches(question, answerTag))
                        {
                            ctrlQuotationLineItemPart.Selected = true;
                            selectedAnswer = ctrlQuotationLineItemPart;
                        }

                        newAnswers.Add(ctrlQuotationLineItemPart);
                    }
                }
            }
            else if (question.QuestionClass == QuestionClass.MyFavorites)
            {
                if (configInfo.CenterpointApplicationObject != null)
                {
                    Favorites filteredFavorites = null;
                    if (favorites == null)
                    {
                        // Favorites are read once and handed back through ref, so later refreshes
                        // reuse them. Filtering still runs on every call.
                        favorites = configInfo.CenterpointApplicationObject.DataAccess.GetAllUserFavorites(configInfo.CenterpointApplicationObject.User.UserID, false, true);
                    }
                    filteredFavorites = ConfigurationSessionHelper.FilteringMyFavorites(favorites, configInfo);

                    // No control is added when filtering leaves nothing.
                    if (filteredFavorites != null && filteredFavorites.Count > 0)
                    {
                        FilterMyFavoriteUserControl ctrlFilterMyFavorites = new FilterMyFavoriteUserControl();

                        ctrlFilterMyFavorites.InitializedFiteringControl(filteredFavorites, configInfo.CenterpointApplicationObject.AppConfig.SystemNameClientSingular);
                        newAnswers.Add(ctrlFilterMyFavorites);
                    }
                }
            }
            else
            {
                AnswerTag tagForTheAnswerSelected;
                bool useCachedData = false;

                if (!showDimensionGrid)
                {
                    // The business layer returns the answers and, through the out parameter, the
                    // tag of the current answer. The control holding that same tag instance is
                    // marked as selected.
                    foreach (AnswerTag ans_tag in BusinessLogicQandA.GetAnswersForQuestion(question, out tagForTheAnswerSelected, useCachedData, numericDisplayParameters, configInfo.WindowGroup, false, configInfo.AllDataAccess))
                    {
                        AnswerControlWPF ctrlQuotationLineItem = CreateAnswerControl(question, true, configInfo, styles, mergedDictionary, answerPredictionParams, clonedQuote, numericDisplayParameters, questionSections, quoteClonedDelegate, inStepConfigurator);
                        ctrlQuotationLineItem.SetOverallSize(answerImageSize, false);
                        ctrlQuotationLineItem.AnswerTag = ans_tag;

                        if (ans_tag == tagForTheAnswerSelected)
                        {
                            ctrlQuotationLineItem.Selected = true;
                            selectedAnswer = ctrlQuotationLineItem;
                        }

                        newAnswers.Add(ctrlQuotationLineItem);
                    }
                }
            }

            bool EnableMarketingText = configInfo.ConfiguratorAppConfig.EnableMarketingText;
            bool atLeaseOneAnswerControlHasMarketingText = false;

            // Marketing text counts only when at least one answer has some, and it is checked only
            // for lists whose first control's type is named AnswerControlWPF.
            if (EnableMarketingText && ((newAnswers.Count > 0) && (newAnswers[0].GetType().Name == "AnswerControlWPF")))
            {
                // We know all answer controls are the same type
                foreach (AnswerControlWPF newAnswercontrol in newAnswers)
                {
                    if (newAnswercontrol.AnswerTag.MarketingTextRespectingOverrides.Count > 0)
                    {
                        atLeaseOneAnswerControlHasMarketingText = true;
                        break;
                    }
                }
            }

            bool IsProductSelectionQuestion = BusinessLogicReconstruction.IsProductSelectionQuestion(question.QuestionClass);
            bool IsProductTreeQuestion = BusinessLogicReconstruction.IsProductTreeQuestion(question.QuestionClass);

            // 135 and 150 are the values treated here as defaults. If the step size is still at
            // its default but the tree size was changed, the tree size wins; otherwise the step
            // size is used. With step 150 and tree 200 the result is 200; with step 180 it is 180.
            int imageSize = 135;
            if ((IsProductSelectionQuestion || IsProductTreeQuestion))
            {
                bool StepProductImageSizeIsTheDefault = (configInfo.ConfiguratorAppConfig.StepProductImageSize == 150);
                bool ProductTreeImageSizeIsTheDefault = (configInfo.ConfiguratorAppConfig.ProductTreeImageSize == 135);
                if (StepProductImageSizeIsTheDefault && !ProductTreeImageSizeIsTheDefault)
                {
                    imageSize = configInfo.ConfiguratorAppConfig.ProductTreeImageSize;
                }
                else
                {
                    imageSize = configInfo.ConfiguratorAppConfig.StepProductImageSize;
                }
            }
            else
            {
                // Questions outside product selection and the product tree use the size the caller
                // passed.
                imageSize = answerImageSize;
            }

            if ((newAnswers.Count > 0) && (newAnswers[0].GetType().Name == "AnswerControlWPF"))
            {
                // We know all answer controls are the same type
                foreach (AnswerControlWPF newAnswercontrol in newAnswers)
                {
                    // This final size overrides any size set while the controls were created, and
                    // turns on marketing text layout only when some answer has it.
                    newAnswercontrol.SetOverallSize(imageSize, EnableMarketingText && atLeaseOneAnswerControlHasMarketingText);
                }
            }

            return newAnswers;
        }

        /// <summary>
        /// Adds one control per product selection answer from the tree. The control whose tag is
        /// the selected one is marked, but only if nothing was selected before.
        /// </summary>
        private static void AddTreeNodesWindowSetsQuickCodes(QuestionInformation question, ref BaseAnswerControlWPF selectedAnswer, List<BaseAnswerControlWPF> newAnswers, CombinedProductSelectionAndDECConfiguration configInfo, ProductTreeInfo productTreeInfo, QuestionSectionInformation productSelectionSection, ResourceDictionary styles, Collection<ResourceDictionary> mergedDictionary, AnswerPredictionParameters answerPredictionParams, ZALDETIA.CommonLibrary.Quotation.clsQuotation clonedQuote, NumericDisplayParameters numericDisplayParameters, List<QuestionSectionInformation> questionSections, QuoteClonedEventHandler quoteClonedDelegate, bool inStepConfigurator)
        {
            List<QuickCode> validQuickCodes = new List<QuickCode>();
            AnswerTag ansTagSelected = null;
            AnswerTagList tree_content = ItemBusinessLogic.GetAnswersForProductSelectionQuestion(question, out ansTagSelected, productTreeInfo, validQuickCodes, configInfo.AllDataAccess, productSelectionSection);

            // Loop through and create menu.
            foreach (AnswerTag tags in tree_content)
            {
                AnswerControlWPF ctrlQuotationLineItem = CreateAnswerControl(question, false, configInfo, styles, mergedDictionary, answerPredictionParams, clonedQuote, numericDisplayParameters, questionSections, quoteClonedDelegate, inStepConfigurator);
                ctrlQuotationLineItem.AnswerTag = tags;
                ctrlQuotationLineItem.AnswerTextForAutoComplete = tags.ProductTreeImage.DisplayName;

                // Marketing text is judged for the whole list, so every control in it gets the
                // same layout.
                bool EnableMarketingText = tree_content.HasMarketingText();
                ctrlQuotationLineItem.SetOverallSize(configInfo.ConfiguratorAppConfig.ProductTreeImageSize, EnableMarketingText);

                //Allows us to see those marketing texts
                if (EnableMarketingText && (styles != null))
                {
                    // Marketing border styles are looked up only in the single dictionary; when
                    // only merged dictionaries are given, they are left alone.
                    ctrlQuotationLineItem.brdImage.Style = UIHelper.GetStyle(StyleTarget.Border, "AnswerImageMarketingText", styles);
                    ctrlQuotationLineItem.brdAnswerText.Style = UIHelper.GetStyle(StyleTarget.Border, "AnswerTextMarketingText", styles);
                    ctrlQuotationLineItem.brdAnswerPrice.Style = UIHelper.GetStyle(StyleTarget.Border, "AnswerPriceTextMarketingText", styles);
                }

                //Force to show publish version
                if (configInfo.CenterpointAppConfig.ShowPublishVersion)
                {
                    // The publish version replaces the price text only for model-brand nodes whose
                    // brand is loaded and has a version above zero.
                    if (tags.TreeNode != null && tags.TreeNode.NodeType == TreeNodeType.ModelBrand && tags.BrandID.HasValue && configInfo.AllDataAccess.All.ContainsKey(tags.BrandID.Value))
                    {
                        int brandPublishVersionID = configInfo.AllDataAccess.All[tags.BrandID.Value].GetPublishVersion();
                        if (brandPublishVersionID > 0)
                        {
                            ctrlQuotationLineItem.AnswerPriceText = DecGraphicResources.Strings.Version + brandPublishVersionID.ToString();
                        }
                    }
                }

                newAnswers.Add(ctrlQuotationLineItem);
                if (selectedAnswer == null && ansTagSelected == tags)
                {
                    ctrlQuotationLineItem.Selected = true;
                    selectedAnswer = ctrlQuotationLineItem;
                }
            }
        }

        public static string GetPricingDifference(AnswerPricing answerPricing, ParadigmPlusAppConfig configs, 
            out LegendIcons iconUsed, out AnswerPriceDifferenceType oType)
        {
            // Formats an answer's price difference in brackets with a sign and reports its
            // direction and any promotion icon. A positive 12.5 gives (+ then 12.50 as currency),
            // and a negative value shows (- then its absolute value). Zero is formatted as
            // currency with no decimals. Added promotions take precedence over removed ones.
            // Invalid pricing returns the configured invalid message with no icon.
            iconUsed = LegendIcons.None;
            string price_message = "";
            oType = AnswerPriceDifferenceType.NoChange; // used for UI customizations
            
            if (answerPricing.PricingValid)
            {
                if (answerPricing.PriceDifference > 0.0)
                {
                    oType = AnswerPriceDifferenceType.PriceIncrease;
                    price_message = "(+" + answerPricing.PriceDifference.ToString("c", System.Globalization.CultureInfo.CurrentCulture) + ")";
                }
                else if (answerPricing.PriceDifference < 0.0)
                {
                    oType = AnswerPriceDifferenceType.PriceDecrease;
                    price_message = "(-" + Math.Abs(answerPricing.PriceDifference).ToString("c", System.Globalization.CultureInfo.CurrentCulture) + ")";
                }
                else
                {
                    price_message = "(+" + answerPricing.PriceDifference.ToString("c0") + ")";
                }
                if (answerPricing.AddedPromotions > 0)
                {
                    iconUsed = LegendIcons.AddsPromotion;

                }
                else if (answerPricing.RemovedPromotions > 0)
                {
                    iconUsed = LegendIcons.RemovesPromotion;
                }
            }
            else
            {
                price_message = configs.InvalidCustomerPriceMessageForAnswers;
                oType = AnswerPriceDifferenceType.InvalidPrice;
            }

            return price_message;

        }
        /// <summary>
        /// Recalculates the pricing.
        /// </summary>
        internal static void ReCalcPricingHistory(AWindowGroup windowGroup, ParadigmPlusAppConfig ConfiguratorConfig, ConfiguratorAppObject ConfiguratorAppObject, bool ForUXConfigurator)
        {
            StringBuilder returnMsg = new StringBuilder();
            // The business logic computes the display pricing and is given SavePricingHistoryToCSV
            // as its callback.
            BusinessLogicDEC.ComputePricingForDisplayLogic(windowGroup, ConfiguratorConfig, ConfiguratorAppObject, ForUXConfigurator, SavePricingHistoryToCSV, returnMsg);
        }

        private static void SavePricingHistoryToCSV(AWindowGroup windowGroup, ConfiguratorAppObject ConfiguratorAppObject, object State)
        {

            // Asks for a file name and writes each pricing history entry as one CSV line, mull
            // groups first and then additional lines. All of them are numbered together as line
            // items 1, 2, 3 and so on. Any failure while writing is shown in an error box.
            System.Windows.Forms.SaveFileDialog fileDialog = new System.Windows.Forms.SaveFileDialog();

            fileDialog.InitialDirectory = ".";
            fileDialog.Filter = "CSV Files (*.CSV)|*.csv";
            fileDialog.FilterIndex = 1;
            fileDialog.OverwritePrompt = true;
            fileDialog.RestoreDirectory = true;
            fileDialog.FileName = "";

            if (fileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    string sTheOutputString;
                    int modelNumber = 0;

                    var outputFile = new StreamWriter(fileDialog.FileName);
                    sTheOutputString = "Line Item, Rule ID, Mod Name, Temp Price Mods, Action, Rule Value, " +
                      "After Value, Unit Number, Subunit Number, Subunit Type, Mull Number";
                    outputFile.WriteLine(sTheOutputString);


                    foreach (AMullWindowGroup curMullWindowGroup in windowGroup.mullWindowGroups)
                    {
                        modelNumber++;

                        PricingHistoryList pricingHistoryList = curMullWindowGroup.CommonDLL.PricingHistoryList;

                        for (int PriceHistEntries = 0; PriceHistEntries < pricingHistoryList.Count; PriceHistEntries++)
                        {
                            PricingHistoryEntry pricingHistoryEntry = (PricingHistoryEntry)curMullWindowGroup.CommonDLL.PricingHistoryList[PriceHistEntries];
                            string strModName = "";
                            string strAction = "";
                            string strRuleValue = "";
                            string strAfterValue = "";

                            strModName = pricingHistoryEntry.ModName;
                            strAction = pricingHistoryEntry.Action;
                            strRuleValue = pricingHistoryEntry.RuleValue;
                            strAfterValue = pricingHistoryEntry.AfterValue;

                            // A field is quoted, with any inner quotes doubled, only when it
                            // contains a comma; for example, a,b becomes "a,b". Fields without a
                            // comma are written as they are, even if they contain quotes.
                            if (pricingHistoryEntry.ModName.IndexOf(',') >= 0)
                            {
                                strModName = "\"" + pricingHistoryEntry.ModName.Replace("\"", "\"\"") + "\"";
                            }
                            if (pricingHistoryEntry.Action.IndexOf(',') >= 0)
                            {
                                strAction = "\"" + pricingHistoryEntry.Action.Replace("\"", "\"\"") + "\"";
                            }
                            if (pricingHistoryEntry.RuleValue.IndexOf(',') >= 0)
                            {
                                strRuleValue = "\"" + pricingHistoryEntry.RuleValue.Replace("\"", "\"\"") + "\"";
                            }
                            if (pricingHistoryEntry.AfterValue.IndexOf(',') >= 0)
                            {
                                strAfterValue = "\"" + pricingHistoryEntry.AfterValue.Replace("\"", "\"\"") + "\"";
                            }
                            // Columns follow the header order, and the line item is the running
                            // model number.
                            sTheOutputString = modelNumber.ToString() + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.RuleID.ToString() + ",";
                            sTheOutputString = sTheOutputString + strModName + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.TempPriceMods + "," + strAction + ",";
                            sTheOutputString = sTheOutputString + strRuleValue + "," + strAfterValue + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.UnitNumber + "," +
                                pricingHistoryEntry.SubUnitNumber + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.SubUnitType + "," +
                                pricingHistoryEntry.MullNumber;
                            outputFile.WriteLine(sTheOutputString);
                        }
                    }

                    // Additional lines continue the same numbering, so with two mull groups the
                    // first additional line is line item 3.
                    foreach (MIREVELCommon curVSAWindowGroup in windowGroup.AdditionalLines)
                    {
                        modelNumber++;

                        PricingHistoryList pricingHistoryList = curVSAWindowGroup.PricingHistoryList;

                        for (int PriceHistEntries = 0; PriceHistEntries < pricingHistoryList.Count; PriceHistEntries++)
                        {
                            PricingHistoryEntry pricingHistoryEntry = (PricingHistoryEntry)curVSAWindowGroup.PricingHistoryList[PriceHistEntries];
                            string strModName = "";
                            string strAction = "";
                            string strRuleValue = "";
                            string strAfterValue = "";

                            strModName = pricingHistoryEntry.ModName;
                            strAction = pricingHistoryEntry.Action;
                            strRuleValue = pricingHistoryEntry.RuleValue;
                            strAfterValue = pricingHistoryEntry.AfterValue;

                            if (pricingHistoryEntry.ModName.IndexOf(',') >= 0)
                            {
                                strModName = "\"" + pricingHistoryEntry.ModName.Replace("\"", "\"\"") + "\"";
                            }
                            if (pricingHistoryEntry.Action.IndexOf(',') >= 0)
                            {
                                strAction = "\"" + pricingHistoryEntry.Action.Replace("\"", "\"\"") + "\"";
                            }
                            if (pricingHistoryEntry.RuleValue.IndexOf(',') >= 0)
                            {
                                strRuleValue = "\"" + pricingHistoryEntry.RuleValue.Replace("\"", "\"\"") + "\"";
                            }
                            if (pricingHistoryEntry.AfterValue.IndexOf(',') >= 0)
                            {
                                strAfterValue = "\"" + pricingHistoryEntry.AfterValue.Replace("\"", "\"\"") + "\"";
                            }
                            sTheOutputString = modelNumber.ToString() + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.RuleID.ToString() + ",";
                            sTheOutputString = sTheOutputString + strModName + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.TempPriceMods + "," + strAction + ",";
                            sTheOutputString = sTheOutputString + strRuleValue + "," + strAfterValue + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.UnitNumber + "," +
                                pricingHistoryEntry.SubUnitNumber + ",";
                            sTheOutputString = sTheOutputString + pricingHistoryEntry.SubUnitType + "," +
                                pricingHistoryEntry.MullNumber;
                            outputFile.WriteLine(sTheOutputString);
                        }
                    }
                    outputFile.Close();
                }
                catch (Exception ex)
                {
                    ZALDETIABox.Show(WeltaRia.BusinessLogic.Resources.Strings.UnableToWriteToTheHistoryFile + " " + ex.Message, WeltaRia.BusinessLogic.Resources.Strings.SavePricingHistory, System.Windows.Forms.MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
                }
            }
        }

        internal static void SaveNFRCHistoryToCSV(AWindowGroup sourceWindowGroup)
        {
            // Writes NFRC rule history for every window and subunit that has some. The user is
            // told and nothing is written when no window has data. Writing is refused when the
            // chosen file is held by another process.
            List<AWindow> windowsWithData = new List<AWindow>();
            WindowList allWindows = sourceWindowGroup.GetAllWindowsAndSubunits();

            foreach (AWindow window in allWindows)
            {
                if (window.NFRCHasHistoryData() == true)
                {
                    windowsWithData.Add(window);
                }
            }

            if (windowsWithData.Count == 0)
            {
                System.Windows.Forms.MessageBox.Show("No NFRC history data has been collected.");
                return;
            }

            System.Windows.Forms.SaveFileDialog fileDialog = new System.Windows.Forms.SaveFileDialog();

            fileDialog.InitialDirectory = ".";
            fileDialog.Filter = "CSV Files (*.CSV)|*.csv";
            fileDialog.FilterIndex = 1;
            fileDialog.OverwritePrompt = true;
            fileDialog.RestoreDirectory = true;

            if (fileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                if (IsFileInUse(fileDialog.FileName))
                {
                    System.Windows.Forms.MessageBox.Show("The file is opened by another process and must be closed before you can save NFRC rule history.");
                    return;
                }

                using (StreamWriter outputFile = new StreamWriter(fileDialog.FileName))
                {
                    foreach (AWindow window in windowsWithData)
                    {
                        // Each window writes its own block followed by a blank line. Blocks are
                        // numbered by the window's position in the full window list, so windows
                        // without data leave gaps: the first and third windows are written as 1
                        // and 3.
                        window.NFRCPrintHistoryCSV(outputFile, allWindows.IndexOf(window) + 1);
                        outputFile.WriteLine();
                    }

                    System.Windows.Forms.MessageBox.Show("NFRC history data output complete.");
                }
            }
        }

        private static bool IsFileInUse(string fileName)
        {
            // Starts as true and becomes false only when the file does not exist, or when it can
            // be opened for reading with no sharing. Any exception, such as another process
            // holding the file, leaves it true.
            bool fileInUse = true;

            try
            {
                if (!File.Exists(fileName)) fileInUse = false;
                else
                {
                    using (new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.None)) { fileInUse = false; }
                }
            }
            catch 
            {
            }
            
            return fileInUse;
        }
        /// <summary>
        /// Returns the possible size recommendations of the windowset's look, making sure they
        /// use the given UI dispatcher. Returns an empty collection when there are none.
        /// </summary>
        public static IStandardSizeRecommendationCollection GetStandardSizeRecommendationCollection(AWindowset SourceWindowset, System.Windows.Threading.Dispatcher uiDispatch)
        {
            // An existing dispatcher on the recommendations is kept; only a missing one is set.
            // Without a windowset, look or recommendations, a new empty collection tied to the
            // given dispatcher is returned.
            if (SourceWindowset != null)
            {
                ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> look = SourceWindowset.Look;

                if ((look != null) && (look.PossibleSizeRecommendations != null))
                {
                    if (look.PossibleSizeRecommendations.Recommendations.UIDispatcher == null)
                    {
                        look.PossibleSizeRecommendations.Recommendations.UIDispatcher = uiDispatch;
                    }
                    return look.PossibleSizeRecommendations;
                }
            }
            return new StandardSizeRecommendationCollection(0, 0, uiDispatch);
        }

        public static void SetupClearAnswersButton(ClearAnswersButtonSetupParams param, UIElement buttonClearAnswers)
        {
            // Visibility is decided first, and the enabled state is updated only for a visible
            // button, so a hidden one keeps its previous IsEnabled.
            buttonClearAnswers.Visibility = ConfigurationHelper.ShowOrHideClearAnswersButton(param);
            if (buttonClearAnswers.Visibility == Visibility.Visible)
            {
                buttonClearAnswers.IsEnabled = ConfigurationHelper.EnableOrDisableClearAnswersButton(param);
            }
        }

        private static bool EnableOrDisableClearAnswersButton(ClearAnswersButtonSetupParams param)
        {
            // Disabled while answers are being cleared, when the configurator is read-only, or
            // while initializing a load from a saved configuration. Enabled in every other case,
            // including initialization in other contexts.
            if (param.ClearingAnswers) { return false; }
            if (param.IsConfiguratorReadOnly) { return false; }
            if (param.IsInitializingConfiguration)
            {
                if (param.Context.Equals(ConfigurationSessionContexts.LoadFromConfiguration))
                {
                    return false;
                }
            }

            return true;
        }

        private static Visibility ShowOrHideClearAnswersButton(ClearAnswersButtonSetupParams param)
        {
            // Hidden in subconfigurators and when a product list is used; shown otherwise.
            if (param.IsSubconfigurator) { return Visibility.Collapsed; }
            if (param.UsingProductList) { return Visibility.Collapsed; }
            
            return Visibility.Visible;
        }

        /// <summary>
        /// Launches the infolink viewer dialog.
        /// </summary>
        public static void OnClickAnswerInfoLink(AnswerTag answer, QuestionInformation question, CombinedProductSelectionAndDECConfiguration configInfo, System.Windows.Window parentWindow)
        {
            if (answer.InfoLinkDefinedRespectingOverrides())
            {
                // The brand comes from the answer, else the question, else the first product
                // selection brand. It picks the image folder the link is resolved against and is
                // recorded with the performance entry.
                int brandID = answer.BrandID ?? question?.BrandID ?? configInfo.AllDataAccess.FirstProductSelectionBrandID;
                WeltaRia.UI.InfoLinkViewerForm.LaunchInfoLinkViewerForm(answer.InfoLinkURLRespectingOverrides, configInfo.ConfiguratorAppConfig, null, configInfo.FormIcon, BusinessLogicQandA.GetAnswerImageBasePath(answer, configInfo.AllDataAccess, brandID), parentWindow);
                // One InfoLink operation is recorded, only when performance data may be recorded.
                if (configInfo.CanRecordPerformanceData)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.InfoLink, true, ConfiguratorTypes.CombinedConfigurator, 1, true, brandID);
                }
            }
        }

        public static void OnClickQuestionInfoLink(InfoLinkInfo link, CombinedProductSelectionAndDECConfiguration configInfo, System.Windows.Window parentWindow)
        {
            // A null link does nothing. Otherwise the link is resolved against the configurator
            // images folder of the link's own brand, which must be present in the data access
            // list.
            if (link != null)
            {
                int brandID = link.BrandID;
                WeltaRia.UI.InfoLinkViewerForm.LaunchInfoLinkViewerForm(link.InfoLinkURL, configInfo.ConfiguratorAppConfig, null, configInfo.FormIcon, configInfo.AllDataAccess.All[brandID].ConfiguratorImagesPath, parentWindow);
                if (configInfo.CanRecordPerformanceData)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.InfoLink, true, ConfiguratorTypes.CombinedConfigurator, 1, true, brandID);
                }
            }
        }
    }
}
