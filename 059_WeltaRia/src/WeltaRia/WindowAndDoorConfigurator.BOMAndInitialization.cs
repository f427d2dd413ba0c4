/*
 * Converts quote line item masters into window groups and back again, so it can produce bills of
 * material, lead-time XML, drawing prime containers, translated line descriptions and current
 * question answers. Most public methods rebuild a window group from the line with
 * ConvertExistingLIMToWG, work on that group, and where needed write the result back through one
 * of the ConvertWGToLIM methods. InitializeNoDomain prepares the state these methods read: the app
 * config, brand list, class factory and the data access object oDA that translation and
 * unit-config conversion use. Several methods bracket their work with ModfifyPkErrorXML(true) and
 * ModfifyPkErrorXML(false).
 */
#region Common Code
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Drawing.Printing;
using System.Linq;
using System.ComponentModel;
using System.Runtime.Remoting.Lifetime;
using System.Text;
using System.Xml;
using System.Runtime.Versioning;
using System.Windows.Forms;
using System.Xml.XPath;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Preferences;

using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using WeltaRia.Data;


using System.IO;
using ZALDETIA.StockUnitDataAccess;
#endregion

namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator : MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        /// <summary>
        /// Builds one EmailMessageList per mull window group of the current windowgroup, or an
        /// empty group when no windowgroup is loaded. The getter recalculates limitations, pricing,
        /// BOM and descriptions before it collects messages, so reading it changes the state of
        /// each mull group.
        /// </summary>
        public EmailMessageGroup EmailMessagesNoDomain
        {
            get
            {
                EmailMessageGroup oemailmessages = new EmailMessageGroup();
                if (windowgroup != null)
                {
                    // The true argument is passed on to GetMullWindowGroups, so the list here is
                    // whatever that call returns for it, and each returned group gets its own
                    // list.
                    foreach (AMullWindowGroup oMullWG in windowgroup.GetMullWindowGroups(true))
                    {
                        EmailMessageList oEmailMessageList = new EmailMessageList();
                        // Limitations and pricing run before the BOM and descriptions so that the
                        // messages gathered below come from freshly calculated results rather than
                        // from an earlier pass.
                        oMullWG.CommonDLL.CalcLimitations();
                        // DCTime marks the start of the pricing call so the performance record
                        // below covers only the Pricing step, and only when recording is on and a
                        // performance data object exists.
                        var DCTime = DateTime.Now;
                        oMullWG.CommonDLL.Pricing();
                        if (m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                        {
                            AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(DCTime, DateTime.Now, TimedInfoOperation.RetrieveDataFromIWindowDoorViaLineItemMaster,
                                true, ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(oMullWG.CommonDLL.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), oMullWG.DataAccess.CurrentBrandID);
                        }
                        // BOM generation must follow pricing and come before GenerateDescriptions,
                        // because the message sources read below are filled by these calls.
                        oMullWG.GenerateBOM();
                        oMullWG.CommonDLL.GenerateDescriptions();
                        // Messages are appended source by source: common library, library object,
                        // wrapping library, grille engine, window sets, then each window with its
                        // grille application and grille pattern, so one list keeps that order.
                        foreach (EmailMessage oMessage in oMullWG.CommonDLL.EmailMessages)
                            oEmailMessageList.Add(oMessage);
                        foreach (EmailMessage oMessage in oMullWG.CommonDLL.LibraryObject.EmailMessages)
                            oEmailMessageList.Add(oMessage);
                        foreach (EmailMessage oMessage in oMullWG.WrappingDLL.EmailMessages)
                            oEmailMessageList.Add(oMessage);
                        // Only the grille engine of the first window in CommonDLL.Windows is read,
                        // so this line expects that collection to hold at least one window.
                        foreach (EmailMessage oMessage in oMullWG.CommonDLL.Windows[0].GrilleEngine.EmailMessages)
                            oEmailMessageList.Add(oMessage);
                        foreach (AWindowset oWindowset in oMullWG.CommonDLL.WindowSets)
                            foreach (EmailMessage oMessage in oWindowset.EmailMessages)
                                oEmailMessageList.Add(oMessage);
                        foreach (AWindow oWin in oMullWG.Windows)
                        {
                            foreach (EmailMessage oMessage in oWin.EmailMessages)
                                oEmailMessageList.Add(oMessage);
                            // Grille application and grille pattern are optional on a window and
                            // are skipped when null.
                            if (oWin.Grilleapp != null)
                                foreach (EmailMessage oMessage in oWin.Grilleapp.EmailMessages)
                                    oEmailMessageList.Add(oMessage);
                            if (oWin.Grillepattern != null)
                                foreach (EmailMessage oMessage in oWin.Grillepattern.EmailMessages)
                                    oEmailMessageList.Add(oMessage);
                        }
                        // Each mull group adds exactly one list, even an empty one, so list
                        // positions line up with the order GetMullWindowGroups returned.
                        oemailmessages.Add(oEmailMessageList);
                    }
                }
                return oemailmessages;
            }
        }
        /// <summary>
        /// Rebuilds the window group from the line, generates the BOM XML into it, then writes the
        /// group back as a new line with no configuration status. The ref parameter is replaced by
        /// the new object, and the method always returns true when no exception escapes.
        /// </summary>
        public virtual bool GenerateBOMForUnitConfig(ref clsLineItemMaster lom)
        {
            WeltaRia.BusinessLogic.Convertor cnvrtr = GetConvertor();
            // The converter is fetched before the conversion and is the one that produces the BOM
            // XML on the rebuilt group.
            AWindowGroup wrkwi = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);
            cnvrtr.GenerateBOMXml(wrkwi);
            lom = ConvertWGToLIMForNewLine(lom, wrkwi, ConfigurationStatus.NoConfiguration, false, false);
            return true;
        }
        /// <summary>
        /// Same round trip as GenerateBOMForUnitConfig, but writes back through
        /// ConvertWGToLIMForExistingLine so the result keeps the identity of the existing line. The
        /// debug messages are built and written only when CallerVerboseDebugLog is set.
        /// </summary>
        public virtual bool GenerateBOM(ref clsLineItemMaster lom)
        {
            WeltaRia.BusinessLogic.Convertor cnvrtr = GetConvertor();

            string preText = "In configurator prior to bom generation and conversion to WG ";
            string postText = "In configurator prior to bom generation (after ConvertLIMToWG) ";

            // The line-side IDs are captured before conversion so the log can compare them with
            // the window-group IDs taken afterwards.
            if (CallerVerboseDebugLog != null)
            {
                preText += lom.BuildLineItemNumberAndIDsDebugString();
            }

            // With verbose logging on, preText and postText are both written after this
            // conversion, so a failure here leaves neither message logged.
            AWindowGroup wrkwi = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);

            if (CallerVerboseDebugLog != null)
            {
                postText += BuildWGIDsString(wrkwi);

                WriteVerboseDebugMessage(preText);
                WriteVerboseDebugMessage(postText);
            }

            // BOM XML is generated on the window group, and only the conversion back to a line
            // item master carries it into the returned line.
            cnvrtr.GenerateBOMXml(wrkwi);
            // The resulting line is kept in olim rather than assigned to lom at once, so the debug
            // output below can still describe both sides before the caller's reference is
            // replaced.
            clsLineItemMaster olim = ConvertWGToLIMForExistingLine(lom, wrkwi, false, false, false, false, false, false, false, InitialConfigurationMethods.NA, true, null, false);

            string preText2 = "In configurator post BOM generation prior to conversion back to LIM ";
            if (CallerVerboseDebugLog != null)
            {
                preText2 += BuildWGIDsString(wrkwi);
            }

            // Both post-generation messages are written together and only in verbose mode;
            // preText2 is still built without logging but then goes unused.
            if (CallerVerboseDebugLog != null)
            {
                string postText2 = "In configurator post BOM generation post SYNC " + olim.BuildLineItemNumberAndIDsDebugString();

                WriteVerboseDebugMessage(preText2);
                WriteVerboseDebugMessage(postText2);
            }

            // The caller's reference now points to the rebuilt line, so any other reference the
            // caller held to the old object is not updated.
            lom = olim;
            return true;
        }

        /// <summary>
        /// Wraps the typed overload for callers that pass parameters as a serialized string. The
        /// params object is serialized back after the call, so values set on it, such as
        /// ErrorMessage, return to the caller through the ref string.
        /// </summary>
        public virtual TranslatorReturnCodes TranslateLineItemDescription(ref string paramsSerialization)
        {
            CallConfiguratorTranslateLineItemDescriptionParams paramsObj = new CallConfiguratorTranslateLineItemDescriptionParams();
            paramsObj.LoadSerialization(paramsSerialization);
            TranslatorReturnCodes result = TranslateLineItemDescription(paramsObj);
            paramsSerialization = paramsObj.GetSerialization();
            return result;
        }
        /// <summary>
        /// Translates the descriptions of a line into mainParams.TranslationCulture and returns
        /// Success only when the converter reports it. In every other path the result stays
        /// UnknownError or the custom-logic code, and any error detail is placed in
        /// mainParams.ErrorMessage.
        /// </summary>
        public TranslatorReturnCodes TranslateLineItemDescription(CallConfiguratorTranslateLineItemDescriptionParams mainParams)
        {
            TranslatorReturnCodes oReturn = TranslatorReturnCodes.UnknownError;
            try
            {
                // Custom programming-point logic runs first and may veto the translation. Any code
                // other than Success is returned at once with its error message, and the finally
                // block still runs.
                if (this.ProgrammingPoints != null && this.ApplicationObject != null)
                {
                    ConfiguratorTranslateLineItemDescriptionSettings ppSettings = new ConfiguratorTranslateLineItemDescriptionSettings(this.ApplicationObject, m_oQuote, mainParams.LineItemMaster);
                    ppSettings.TranslationCulture = mainParams.TranslationCulture;
                    ppSettings.ErrorMessage = "";
                    ppSettings.ParentWindowHandle = this.ParentWindowHandle;
                    if (oClientInfo != null)
                    {
                        ppSettings.ClientID = oClientInfo.ClientID;
                    }
                    else if (m_oQuote != null)
                    {
                        ppSettings.ClientID = m_oQuote.ClientID;
                    }
                    // Even after this early return, the finally block calls
                    // ModfifyPkErrorXML(false), although the matching true call further down was
                    // never reached on this path.
                    TranslatorReturnCodes retCode = ProgrammingPoints.RunCustomLogicForConfiguratorTranslateLineItemDescription(ppSettings);
                    if (retCode != TranslatorReturnCodes.Success)
                    {
                        mainParams.ErrorMessage = ppSettings.ErrorMessage;
                        return retCode;
                    }
                }
                // The reports culture is set on the shared data access object before conversion,
                // so it stays changed for later users of oDA after this method returns.
                oDA.ReportsCulture = mainParams.TranslationCulture;
                mainParams.ErrorMessage = "";

                AWindowGroup oGrp;

                // A line holding an assessment without a configuration is allowed to differ from
                // the current brand, because it is later loaded through its own assessment brand.
                bool bAssessmentBrand = mainParams.LineItemMaster.HasAssessmentWithoutConfiguration();

                // For a normal line whose brand differs from the current brand, a fatal error XML
                // is produced and the return code stays UnknownError. For example, current brand 3
                // with a line of brand 5 is refused.
                if (!bAssessmentBrand && mainParams.LineItemMaster.BrandID != m_iCurrentBrandID)
                {
                    string sMessage = string.Format(Strings.TheCurrentBrand0DoesNotMatchTheBrandOfTheLineBeingUpdated1, m_iCurrentBrandID, mainParams.LineItemMaster.BrandID);
                    mainParams.ErrorMessage = GenerateErrorXML(sMessage, PKConversionErrorLevels.Fatal, sMessage);
                }
                else
                {

                    // Switched on here and switched off in the finally block, so the pairing holds
                    // even when conversion throws.
                    ModfifyPkErrorXML(true);

                    WeltaRia.BusinessLogic.Convertor oConvertor = GetConvertor();

                    IAppDataAccess oLoadAssessmentDataAccess = oDA;
                    TQWinAssessmentTypes loadAssessmentConfiguration = TQWinAssessmentTypes.None;

                    // For assessment lines the data access comes from m_dctDataAccess keyed by the
                    // assessment brand ID. Its brand configuration file is loaded before use, and
                    // the load is marked as a plenum assessment.
                    if (bAssessmentBrand)
                    {
                        oLoadAssessmentDataAccess = m_dctDataAccess.All[mainParams.LineItemMaster.TouchQuote.AssessmentBrandID];
                        oLoadAssessmentDataAccess.LoadBrandConfigurationFile();
                        loadAssessmentConfiguration = TQWinAssessmentTypes.Plenum;
                    }

                    // Preferences are passed only when the chosen brand's app config enables
                    // ApplyPrefsToLostAnswersOnUpdate, so otherwise lost answers are not refilled
                    // from m_lPreferences.
                    BusinessLogic.ConvertLIMToWGParams convertOptions = new BusinessLogic.ConvertLIMToWGParams
                    {
                        LoadAssessmentConfiguration = loadAssessmentConfiguration,
                        DataAccess = oLoadAssessmentDataAccess,
                        ScreensRequired = bScreensRequired,
                        Preferences = (oLoadAssessmentDataAccess.ParadigmPlusAppConfig.ApplyPrefsToLostAnswersOnUpdate) ? m_lPreferences : null,
                        ParentConfiguratorType = ParentConfiguratorType,
                        UpdateTheWorld = true
                    };

                    // PKUpdateMessages is filled during this conversion and copied into
                    // ErrorMessage, replacing the empty string set earlier.
                    oGrp = oConvertor.ConvertLIMToWG(mainParams.LineItemMaster, convertOptions);
                    mainParams.ErrorMessage = convertOptions.PKUpdateMessages;

                    // Only a true result from the converter turns the return value into Success; a
                    // false result leaves UnknownError while ErrorMessage may still hold only
                    // conversion messages.
                    if (oConvertor.TranslateLineDescriptions(mainParams.LineItemMaster, oGrp))
                        oReturn = TranslatorReturnCodes.Success;
                }
            }
            catch (Exception ex)
            {
                // Any exception becomes fatal error XML in ErrorMessage, and the method returns
                // UnknownError instead of throwing.
                mainParams.ErrorMessage = GenerateFatalErrorXML(ex);
            }
            finally
            {
                // Exceptions from switching the PK error XML back are swallowed so that the
                // cleanup step cannot replace the method's result.
                try
                {
                    ModfifyPkErrorXML(false);
                }
                catch
                {
                } 
            }
            return oReturn;
        }
        /// <summary>
        /// Produces a debug listing of every mull window group in the tree, including nested
        /// children, one line each with number, unit type and ID.
        /// </summary>
        private string BuildWGIDsString(AWindowGroup winGroup)
        {
            StringBuilder sb = new StringBuilder("MullWindowGroupIDs (These correlate to LineItemIDs): " + Environment.NewLine);
            // An explicit stack walks the tree depth first. Top-level groups are pushed in list
            // order and popped in reverse, so with groups A, B the listing starts with B and its
            // children before A.
            System.Collections.Generic.Stack<AMullWindowGroup> mullsToCheck = new System.Collections.Generic.Stack<AMullWindowGroup>();
            foreach (AMullWindowGroup mullWin in winGroup.mullWindowGroups)
            {
                mullsToCheck.Push(mullWin);
            }

            // Each popped group pushes its children, so the loop ends only after every descendant
            // has been printed once.
            while (mullsToCheck.Count > 0)
            {
                AMullWindowGroup mullToCheck = mullsToCheck.Pop();
                sb.AppendLine("Number: " + mullToCheck.LineNumber.ToString() + ", UnitType: " + mullToCheck.CommonDLL.UnitType + ", ID: " + mullToCheck.ID.ToString());
                foreach (AMullWindowGroup childMull in mullToCheck.Children)
                {
                    mullsToCheck.Push(childMull);
                }
            }
            return sb.ToString();
        }
        /// <summary>
        /// Returns XML of the form leadtime version 1.0 holding one LI element per top-level mull
        /// window group, each with ID, lead time LT and purchasing lead time PLT.
        /// </summary>
        public virtual string GetLeadTime(clsLineItemMaster lom)
        {
            MullWindowGroupList oMullWinList;

            XmlDocument xmldoc;
            XmlAttribute xmlatt;
            XmlNode xmlnode;

            int intLeadTime;
            int count = 0;

            xmldoc = new XmlDocument();
            // The outer LeadTime element is only a container; root is moved onto the leadtime
            // child, and only that child's OuterXml is returned.
            xmldoc.LoadXml("<LeadTime></LeadTime>");

            XmlNode root = xmldoc.DocumentElement;
            //add version info
            xmlnode = xmldoc.CreateNode(XmlNodeType.Element, "leadtime", "");
            xmlatt = xmldoc.CreateAttribute("version");
            xmlatt.Value = "1.0";
            xmlnode.Attributes.Append(xmlatt);
            root.AppendChild(xmlnode);

            root = root.FirstChild;

            WeltaRia.BusinessLogic.Convertor cnvrtr = GetConvertor();

            AWindowGroup wg = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);
            oMullWinList = wg.mullWindowGroups;
            // Mull groups are matched to line items by position only: the nth group takes the ID
            // of the nth entry in lom.LineItems.
            foreach (AMullWindowGroup oMullWin in oMullWinList)
            {
                intLeadTime = oMullWin.LeadTime;
                xmlnode = xmldoc.CreateNode(XmlNodeType.Element, "LI", "");

                xmlatt = xmldoc.CreateAttribute("ID");
                // When there are more groups than line items, the extra groups get Guid.Empty. For
                // example, 3 groups and 2 line items give the third LI an all-zero ID.
                if (count < lom.LineItems.Count)
                {
                    clsLineItem li = (clsLineItem)lom.LineItems[count];
                    xmlatt.Value = li.LineItemID.ToString();
                }
                else
                {
                    xmlatt.Value = System.Guid.Empty.ToString();
                }

                xmlnode.Attributes.Append(xmlatt);

                xmlatt = xmldoc.CreateAttribute("LT");
                xmlatt.Value = intLeadTime.ToString();
                xmlnode.Attributes.Append(xmlatt);

                xmlatt = xmldoc.CreateAttribute("PLT");
                xmlatt.Value = oMullWin.PurchasingLeadTime.ToString();
                xmlnode.Attributes.Append(xmlatt);

                root.AppendChild(xmlnode);
                count++;
            }

            // Because root now points at the leadtime element, the outer LeadTime wrapper is not
            // part of the returned string.
            return root.OuterXml;
        }

        /// <summary>
        /// Writes the currently loaded windowgroup out as a new line, replacing the caller's
        /// reference. It returns false and leaves lom unchanged when nothing is loaded.
        /// </summary>
        public bool GetLineItemMaster(ref clsLineItemMaster lom)
        {
            bool bResult = false;

            if (windowgroup != null)
            {

                lom = ConvertWGToLIMForNewLine(lom, windowgroup, ConfigurationStatus.NoConfiguration, false, true);
                bResult = true;
            }

            return bResult;
        }

        /// <summary>
        /// Builds a line from a window group supplied by the caller: a brand-new line when no
        /// original line is given, otherwise an update of that original. OutputLine stays null and
        /// the result is false when oWG is null.
        /// </summary>
        public bool GenerateLineItemMaster(AWindowGroup oWG, out clsLineItemMaster OutputLine, clsLineItemMaster oOriginalLine = null)
        {
            bool bResult = false;
            OutputLine = null;
            if (oWG != null)
            {
                if (oOriginalLine == null)
                {
                    OutputLine = ConvertWGToLIMForNewLine(null, oWG, ConfigurationStatus.NoConfiguration, false, true);
                }
                else
                {
                    OutputLine = ConvertWGToLIMForExistingLine(oOriginalLine, oWG, false, true, false, true, false, false, true, InitialConfigurationMethods.NA, false, null, false);
                }
                bResult = true;
            }

            return bResult;
        }

        /// <summary>
        /// Data carries a serialized list of name, ID and value entries. Each entry's value is
        /// replaced with the current answer from the rebuilt window group, and the list is
        /// serialized back into Data.
        /// </summary>
        public bool GetPKData(clsLineItemMaster lom, ref string Data)
        {
            NameGuidValueList ahAnswers = new NameGuidValueList();
            ahAnswers.LoadSerialization(Data);
            bool bSucceeded = false;
            try
            {
                ModfifyPkErrorXML(true);

                GetConvertor();

                // The window group is rebuilt from the line, so answers come from its current
                // state rather than from the loaded windowgroup.
                AWindowGroup oGrp = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);

                foreach (NameGuidValue value in ahAnswers)
                {
                    foreach (AWindowset wset in oGrp.WindowSets)
                    {
                        foreach (AWindow oWin in wset.Windows)
                        {
                            // An entry whose ID is Guid.Empty applies to every window, while a
                            // non-empty ID applies only to the window with that ID.
                            if (value.ID == Guid.Empty || oWin.ID == value.ID)
                            {
                                foreach (QuestionGroup qg in oWin.QuestionGroups)
                                {
                                    foreach (Question q in qg.Questions)
                                    {
                                        // A question matches on either its display name or its
                                        // backend name. The break only leaves the current question
                                        // group, so a later matching group or window overwrites
                                        // the value; with Guid.Empty the last window in the loop
                                        // wins.
                                        if (q.DisplayName == value.Name || q.BackendName == value.Name)
                                        {
                                            value.Value = q.CurrentStringValue;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // Data is rewritten only when the whole search completes; an exception leaves Data
                // unchanged because the catch block does nothing.
                Data = ahAnswers.GetSerialization();
            }
            catch
            { }
            finally
            {
                ModfifyPkErrorXML(false);
            }
            return bSucceeded;
        }
        /* Need to get containers based on the draw section */
        public ArrayList GetPrimeContainers(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lom, int DrawSection)
        {
            // The window group is rebuilt from the line and then handed to the private overload
            // that looks up the drawing section.
            AWindowGroup wg = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);
            return GetPrimeContainers(wg, DrawSection);
        }
        /// <summary>
        /// Builds the window group directly from a unit configuration string instead of a line item
        /// master. It uses the shared oDA and the current screens setting, then collects prime
        /// containers the same way as the line-based overload.
        /// </summary>
        public ArrayList GetPrimeContainersFromUnitConfig(string UnitConfiguration, int DrawSection)
        {
            ArrayList holder = new ArrayList();
            WeltaRia.BusinessLogic.Convertor oConvertor = GetConvertor();
            BusinessLogic.ConvertLIMToWGParams convParams = new BusinessLogic.ConvertLIMToWGParams { DataAccess = oDA, ScreensRequired = bScreensRequired, ParentConfiguratorType = ParentConfiguratorType, UpdateTheWorld = true };
            AWindowGroup oGrp = oConvertor.ConvertConfigToWG(UnitConfiguration, convParams);
            return GetPrimeContainers(oGrp, DrawSection);
        }
        /// <summary>
        /// The returned ArrayList holds the window group's containers first, followed by one entry
        /// per mull window group in the order GetMullWindowGroups(true) yields them.
        /// </summary>
        private ArrayList GetPrimeContainers(AWindowGroup oWG, int DrawSection)
        {
            DrawingSection ds = null;
            // The draw-section number is resolved to a DrawingSection when the group offers one.
            // If the list is null or no section matches, ds stays null.
            DrawingSectionList dsl = oWG.GetAvailableDrawings();
            if (dsl != null)
            {
                ds = dsl.FindByDrawMeNumber(DrawSection);
            }
            ArrayList holder = new ArrayList();
            // Grille steps are set up before any containers are collected, so container results
            // can rely on them.
            oWG.GrilleEngine.SetupSteps();
            // Without a matching section the window group falls back to the number-based overload,
            // but the mull groups below still receive ds, which may then be null.
            if (ds == null)
                holder.Add(oWG.GetPrimeContainers(DrawSection));
            else
                holder.Add(oWG.GetPrimeContainers(ds));

            foreach (AMullWindowGroup mwg in oWG.GetMullWindowGroups(true))
            {
                holder.Add(mwg.GetPrimeContainers(ds));
            }
            return holder;
        }
        /// <summary>
        /// Variant with no draw section: the group's containers are gathered with false, then each
        /// mull group's containers in GetMullWindowGroups(true) order.
        /// </summary>
        public ArrayList GetPrimeContainers(clsLineItemMaster lom)
        {
            ArrayList holder = new ArrayList();
            AWindowGroup oWG = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.None, true);
            holder.Add(oWG.GetPrimeContainers(false));
            foreach (AMullWindowGroup mwg in oWG.GetMullWindowGroups(true))
            {
                holder.Add(mwg.GetPrimeContainers());
            }

            return holder;
        }

        /// <summary>
        /// Prepares the configurator for work in the current domain. The steps must keep their
        /// order: app config, brand PK versions and file paths, programming points and application
        /// object, brands, class factory, then data access. Each later step reads fields set by the
        /// earlier ones.
        /// </summary>
        public void InitializeNoDomain(InitializeNoDomainParams inputParams)
        {
            clsPreferencesList lPrefs = null;
            string ParadigmPlusConfigFileOverridePath = null;
            if (inputParams != null)
            {
                lPrefs = inputParams.PreferencesList;
                ParadigmPlusConfigFileOverridePath = inputParams.ParadigmPlusConfigFileOverridePath;
            }

            // setting up local variable to hold the state. This is the simplest way of starting simply.
            m_bRunNomenclaturePKTesting = RunNomenclaturePKTest;

            m_lPreferences = lPrefs;
            // String Hastables for PreferenceNames and ManagerList for each brand, wholesaler, etc.
            m_ahPropertyBag = new Hashtable();

            #region Set bool properties in property bag based on Context
            // Exactly one context flag, named after the web context, is placed in the property
            // bag; an unlisted context adds none.
            if (WebContext == WebConfiguratorContext.DesignPoint)
            {
                m_ahPropertyBag.Add("DesignPoint", true);
            }
            else if (WebContext == WebConfiguratorContext.TabletCenterPoint)
            {
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.TabletCenterPoint.ToString("G"), true);
            }
            else if (WebContext == WebConfiguratorContext.SecondMeasure)
            {
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.SecondMeasure.ToString("G"), true);
            }
            else if (WebContext == WebConfiguratorContext.WebAPI)
            {
                // API, web, Inspire and view contexts switch off brand changes on edit here, and
                // the check further down can only keep it on, never turn it back on.
                AllowChangeBrandOnEdit = false;
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.WebAPI.ToString("G"), true);
            }
            else if (WebContext == WebConfiguratorContext.WebCenterPoint)
            {
                AllowChangeBrandOnEdit = false;
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.WebCenterPoint.ToString("G"), true);
            }
            else if (WebContext == WebConfiguratorContext.Inspire)
            {
                AllowChangeBrandOnEdit = false;
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.Inspire.ToString("G"), true);
            }
            else if (WebContext == WebConfiguratorContext.TouchQuoteForWindows)
            {
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.TouchQuoteForWindows.ToString("G"), true);
            }
            else if (WebContext == WebConfiguratorContext.View)
            {
                AllowChangeBrandOnEdit = false;
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.View.ToString("G"), true);
            }
            else if (WebContext == WebConfiguratorContext.ImportUnit)
            {
                m_ahPropertyBag.Add(ProgrammingPointConditionCheckType.ImportUnit.ToString("G"), true);
            }
            #endregion

            // We need to instantiate the appConfig early so we can know the types and where to load the brand for things such as the classfactory
            // Create the new AppConfig  
            ParadigmPlusAppConfig appConfig = new ParadigmPlusAppConfig(UserXML, ParadigmPlusConfigFileOverridePath ?? string.Empty);
            // The app config is attached to m_ConfigAppObject before PrepareAppConfigCP runs and
            // before the copied settings are set; later steps read it through this object and
            // through FilePaths.
            m_ConfigAppObject.AppConfig = appConfig;
            appConfig.CalculateDPRatings = bCalculateDPRatings;
            appConfig.LockMullType = bLockMullType;
            // Assign it's properties
            PrepareAppConfigCP();
            // These values are copied from m_oAppConfigCP, which PrepareAppConfigCP has just
            // prepared, so that call must come first.
            appConfig.CommentDefaultValue = m_oAppConfigCP.CommentDefaultValue;
            appConfig.CommentRoomFieldLength = m_oAppConfigCP.CommentRoomFieldLength;
            appConfig.CommentRoomFieldTitle = m_oAppConfigCP.CommentRoomFieldTitle;
            appConfig.CustomRenderBackgroundImage = m_oAppConfigCP.CustomRenderBackgroundImage;
            appConfig.TerminalServerDatabaseDirectory = m_oAppConfigCP.TerminalServerDatabaseDirectory;
            appConfig.UseSharedAppFolderForTerminalServices = m_oAppConfigCP.UseSharedAppFolderForTerminalServices;
            appConfig.SharedDatabasesForTerminalServices = m_oAppConfigCP.SharedDatabasesForTerminalServices;
            appConfig.TerminalServicesSharedPKDatabaseMinimumPKVersion = m_oAppConfigCP.TerminalServicesSharedPKDatabaseMinimumPKVersion;
            if (DebugMode)
                appConfig.CanViewQAScriptHistory = true;

            QuotingPreferences.CheckForTranslation = m_oAppConfigCP.CheckForTranslatedPrefsGlobalChanges;

            #region Setup the FilePaths and geographic token, Validates the AppConfig, PKVersion, etc.
            // Brand PK versions are validated before FilePaths is built, because FilePaths is
            // constructed with BrandPKVersions and decides from it how PK locations are formed.
            InitializeBrandPKVersions();
            FilePaths = new ConfiguratorFilePaths(appConfig, PKVersionNumber, PKPath, PrivatePath, BrandPKVersions);
            m_ConfigAppObject.AppPath = FilePaths.AppPath;
            #endregion

            #region Programming Points: Create the programming points object if it has not been created
            // Create the ProgrammingPoints object if needed
            if (this.ProgrammingPoints == null)
            {
                // Programming points are created only once; an instance supplied beforehand is
                // kept.
                this.ProgrammingPoints = ProgrammingPointsHelper.CreateProgrammingPoints(m_oAppConfigCP, FilePaths.AppPath);
            }

            // if they did not provide a serialized application object then create it with a deserialization of the serializeduser
            if (this.ApplicationObject == null && !string.IsNullOrEmpty(ApplicationObjectSerialized))
            {
                // Create the ApplicationObject from the serializations provided
                this.ApplicationObject = new ZALDETIA.ApplicationObject.clsApplicationObject(true);

                // Create the ApplicationObject Creation Paramaters
                ZALDETIA.ApplicationObject.ApplicationObjectCreationParams ApplicationObjectCreationParametersGoHere = new ZALDETIA.ApplicationObject.ApplicationObjectCreationParams();
                ApplicationObjectCreationParametersGoHere.AppConfig = m_oAppConfigCP;
                ApplicationObjectCreationParametersGoHere.User = m_oUser;

                // Deserialize the ApplicationObject
                this.ApplicationObject.LoadSerialization(ApplicationObjectSerialized, ApplicationObjectCreationParametersGoHere);
            }

            // The overlay repository is taken from the shared Instance and filled from the
            // serialization only when no repository was set and a serialization was supplied.
            if (ProdNodeImageOverlayRepository == null && !string.IsNullOrEmpty(ProdNodeImageOverlayRepositorySerialized))
            {
                ProdNodeImageOverlayRepository = CommonLibrary.ProdNodeImageOverlayRepository.Instance;
                ProdNodeImageOverlayRepository.LoadSerialization(ProdNodeImageOverlayRepositorySerialized);
            }

            #endregion

            // The performance list exists only when performance counters are enabled; otherwise
            // ppl is set to null.
            if (appConfig.GeneratePerformanceCounters)
            {
                ppl = new ParadigmPerformanceList();
            }
            else
            {
                ppl = null;
            }

            // Stock units are disabled when there is no user or the user lacks that permission.
            // The flag is only ever set true here, never reset.
            if (m_oUser == null || !m_oUser.ValidateSecurity("CanUseStockUnits"))
            {
                m_NoClientStockUnits = true;
            }

            // we only want the user to be able to change the brand when it's appropriate
            // 1. Load all brands in tree is on.
            // 2. No token filtering 
            // 3. Do not allow brand change for sunroom
            // 4. The UX configurator is used
            if (AllowChangeBrandOnEdit)
            {
                // All four conditions must hold for brand change to stay allowed; failing any one
                // turns it off.
                AllowChangeBrandOnEdit = appConfig.LoadAllBrandsIntoProductTree &&
                                          !appConfig.UseTokenFiltering &&
                                          this.WindowAndDoorConfiguratorType != WindowAndDoorConfiguratorTypes.Sunroom &&
                                          this.UseUXConfigurator(appConfig);
            }
            #region Get Brands from Local or Remote DB, Setup Brand connection strings
            // Initialize/Instantiate the m_lBrands (BrandList of all brands) and m_oBrandIDToFilterReason (A dictionary of brands to the reason they were filtered out of the brand list)
            InitializeBrands(appConfig);
            #endregion

            #region Setup the classfactory - TelvoTia

            // Initialize the classfacory after the pk version has been determined
            InitializeClassFactory(appConfig);

            #endregion

            #region Setup the Data Access object

            // Initialize the DataAccess object.
            oDA = InitializeDataAccess(GetDataAccessMode(appConfig), false, false, null, appConfig);
            // The token can be translated only after oDA exists, since the translation uses it.
            m_iToken = TranslateToken(m_sToken, oDA);
            // The previous brand starts equal to the current brand, and -1 for the previous tree
            // marks that no tree has been used yet.
            m_iPrevBrandID = m_iCurrentBrandID;
            m_iPrevTreeID = -1;

            #endregion

            // Validates DataAccessMode, bDebug, PKDataMethods combination is allowed.
            if (oDA.DataAccessMode != DataAccessModes.None && bDebug && ePKDataMethod == PKDataMethods.DBDriven && ((LocalDataAccess)oDA).CannotUseDBDriven())
            {
                // This check casts oDA to LocalDataAccess, so it depends on that combination of
                // mode, debug flag and DB-driven PK data occurring only with a local data access
                // object.
                throw new ApplicationException(Strings.TheLocalDatabaseForThisPKVersionDoesNotSupportTheFromDBOptionDBDrivenPKSwitchToTheFromPKOptionPKDrivenPKOrUseTheRemoteDatabase);
            }

            // The session performance data learns whether the UX configurator is used, judged from
            // the app config held by the new data access object.
            if (ConfigurationSessionPerformanceData != null)
            {
                ConfigurationSessionPerformanceData.UseUXConfigurator = UseUXConfigurator(oDA.ParadigmPlusAppConfig);
            }
        }

        /// <summary>
        /// Initializes the versions of the brand PKDLLs.
        /// </summary>
        /// <exception cref="MissingPKException">Thrown if no versions are given or no version is specified for the main brand.</exception>
        private bool InitializeBrandPKVersions()
        {
            bool bUseVersions;
            // A negative pkversionnum means versions are not used at all. Otherwise
            // m_brandPKversions must already be set, or a MissingPKException is thrown.
            if (pkversionnum < 0)
                bUseVersions = false;
            else if (m_brandPKversions != null)
                bUseVersions = true;
            else
                // m_brandPKversions should be set at this point, throw an exception if it isn't.
                throw new MissingPKException(Strings.NoVersionsError);

            // Key 0 stands for the main brand; a version map without it is rejected.
            if (bUseVersions && !m_brandPKversions.ContainsKey(0))
                throw new MissingPKException(Strings.NoMainPKVersionError);

            // When versions are off, both version maps are cleared so later steps treat all brands
            // as unversioned.
            if (!bUseVersions)
            {
                m_brandPKversions = null;
                BrandConfiguratorVersions = null;
            }

            return bUseVersions;
        }

        /// <summary>
        /// Builds m_lBrands with the main brand at index 0 followed by the brands that pass
        /// filtering, records why each removed brand was dropped, and gives the app config copies
        /// with no connection strings.
        /// </summary>
        private void InitializeBrands(ParadigmPlusAppConfig appConfig)
        {
            bool loadFromSql = ShouldLoadBrandsFromSqlServer(appConfig);

            // Create a dummy main brand
            Brand mainBrand = ZALDETIA.CommonLibrary.Brands.BrandsHelper.GetDefaultBrand(new SqlConnectionStringBuilder(appConfig.SqlSeverConnectionString).InitialCatalog);
            // Stays null on the SQL path; on the local path it is set by GetMainPKDatabaseFile and
            // later passed to the local brand lookup.
            DataProviderType? databaseType = null;

            // Get the brands.
            if (loadFromSql)
            {
                SetBrandSqlConnectionString(mainBrand, appConfig, false);                
            }
            else
            {
                // Only SQLite local storage is accepted. A missing database file throws, with the
                // test-database wording when pkversionnum is negative.
                switch (eLocalDataAccessType)
                {
                    case LocalDataAccessTypes.SQLite:
                        string localDbLocation;
                        FilePaths.GetMainPKDatabaseFile(out databaseType, out localDbLocation);
                        if (!databaseType.HasValue)
                        {
                            throw new MissingTestHarnessLocalDBException(string.Format(((pkversionnum < 0) ? Strings.ErrorForMissingLocalTestDatabase : Strings.ErrorForMissingLocalDatabase), FilePaths.MainPKDatabaseFolder));
                        }
                        mainBrand.LocalDatabaseLocation = localDbLocation;
                        break;
                    case LocalDataAccessTypes.CodeBase:
                        throw new System.NotSupportedException(Strings.TheCodeBaseDataAccessTypeIsNoLongerSupported);
                    default:
                        throw new Exception(Strings.UnknownLocalDatabaseType);
                }                
            }

            // The other brands are read from the same source as the main brand, using its
            // connection string or local file location.
            BrandList remainingBrands;
            if (loadFromSql)
            {
                remainingBrands = GetBrandsFromRemoteDatabase(mainBrand.SqlConnectionString);
            }
            else
            {
                remainingBrands = GetBrandsFromLocalDatabase(mainBrand.LocalDatabaseLocation, databaseType);
            }

            Dictionary<int, string> oBrandIDToFilterReason = new Dictionary<int, string>();

            // Remove brands that do not have a supported version
            for (int i = remainingBrands.Count - 1; i >= 0; --i)
            {
                // The loop runs backwards so RemoveAt never shifts an entry that has not yet been
                // visited.
                Brand oBrand = remainingBrands[i];

                // Checks run in a fixed order and each removal records a single reason. Because
                // the reason dictionary uses Add, a BrandID appearing twice in the list would
                // throw.
                if (m_brandPKversions != null && !m_brandPKversions.ContainsKey(oBrand.BrandID))
                {
                    remainingBrands.RemoveAt(i);
                    oBrandIDToFilterReason.Add(oBrand.BrandID, string.Format(Strings.BrandIsNotAccessible, oBrand.DisplayName));
                    continue;
                }

                // A brand whose DLL folder is missing is dropped; the reason names the folder
                // unless a test PK (negative version) is in use.
                if (!Directory.Exists(FilePaths.GetBrandDllFolder(oBrand)))
                {
                    remainingBrands.RemoveAt(i);

                    if (pkversionnum < 0)
                        oBrandIDToFilterReason.Add(oBrand.BrandID, string.Format(Strings.BrandIsNotInTestPK, oBrand.DisplayName));
                    else
                        oBrandIDToFilterReason.Add(oBrand.BrandID, string.Format(Strings.MissingRequiredPKFolderForBrand, oBrand.DisplayName, FilePaths.GetBrandDllFolder(oBrand)));

                    continue;
                }

                // For top-level brands the current brand is always kept, even when inactive or
                // outside the allowed list.
                if (oBrand.IsTopLevel)
                {
                    if (oBrand.BrandID == m_iCurrentBrandID)
                        continue;

                    // A null allowed list means every brand passes the security check.
                    bool isBrandInAllowedList = (m_lBrandIdsAllowed == null || m_lBrandIdsAllowed.Contains(oBrand.BrandID));

                    // If the brand is not in the brandList or is inactive, we'll remove it
                    if (!isBrandInAllowedList || oBrand.Status != BrandStatus.Active)
                    {
                        remainingBrands.RemoveAt(i);

                        if (!isBrandInAllowedList)
                            oBrandIDToFilterReason.Add(oBrand.BrandID, String.Format(Strings.BrandBlockedBySecurity, oBrand.DisplayName));
                        else
                            oBrandIDToFilterReason.Add(oBrand.BrandID, String.Format(Strings.BrandIsInactive, oBrand.DisplayName));
                    }
                }
                else if (oBrand.Status != BrandStatus.Active)
                {
                    // Non-top-level brands are dropped only for being inactive; the allowed list
                    // is not checked for them.
                    remainingBrands.RemoveAt(i);
                    oBrandIDToFilterReason.Add(oBrand.BrandID, String.Format(Strings.BrandIsInactive, oBrand.DisplayName));
                    continue;
                }
            }

            // Setup the Brands Connection strings
            foreach (Brand oBrand in remainingBrands)
            {
                // Connection strings are set on the remaining brands before the main brand is
                // inserted, since the main brand already got its connection string or database
                // location above.
                SetBrandConnectionString(oBrand, loadFromSql, false, appConfig);
            }

            // The main brand goes in at index 0 after filtering, so it is never removed by the
            // checks above.
            remainingBrands.Insert(0, mainBrand);
            m_lBrands = remainingBrands;
            m_oBrandIDToFilterReason = oBrandIDToFilterReason;

            // clone only the necessary parts of the brands:
            BrandList brands = new BrandList(remainingBrands.Count);

            foreach (Brand brand in remainingBrands)
            {
                // for security, we don't want to send the connection strings back in the app config

                Brand clonedBrand = brand.Clone();
                // clear the connection strings so they don't get serialized
                clonedBrand.ClearConnectionStrings();
                // The app config receives clones with their connection strings cleared, while
                // m_lBrands keeps the original brands with connection strings.
                brands.Add(clonedBrand);
            }

            //Update the AppConfig (and its Brands = m_lBrands) with the values from the new (filtered) m_lBrands
            appConfig.Brands = brands;
        }

        /// <summary>
        /// Creates a new class factory on each call and initializes it with the PK location, DLL
        /// list, PK data cache and the filtered brand list, so InitializeBrands must run first.
        /// </summary>
        private void InitializeClassFactory(ParadigmPlusAppConfig appConfig)
        {
            // Create a new TelvoTia.
            moClassFactory = new TelvoTia();

            // If the pk is the right version, set the version information for the brands.
            if (FilePaths.UseBrandPKVersions)
            {
                PopulateBrandVersionInformation();
            }

            // With brand PK versions the version number is appended directly to the PK location;
            // for example, version 12 adds "12" to the end of that path.
            string pkLocation = ((FilePaths.UseBrandPKVersions) ? FilePaths.PKLocation + pkversionnum : FilePaths.PKLocation);

            // m_lBrands is passed as a plain object, and the PK cache log level is cast from the
            // app config setting to PKCacheLogLevels.
            moClassFactory.Initialize(false, null, pkLocation, null, FilePaths.ConfiguratorPath,
                m_alPKDLLList, Convert.ToInt32(m_eCompiledPKDLLTypes), m_oPKDataCache, (object)m_lBrands,
                pkversionnum, false, false, null, false, false, (CommonLibrary.PKCacheLogLevels)appConfig.LogPKCacheUsage, false);
        }

    }
}
